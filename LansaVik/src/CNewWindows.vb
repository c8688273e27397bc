' Keeps CNewWindow entries in the generic keyed collection and adds typed lookups by 1-based
' position or by key. Each lookup tests ItemExists first and returns Nothing on a miss, so callers
' must check for Nothing. A diagnostics object can be attached and read back.
Option Strict Off
Option Explicit On

Imports EvlaRo.CDiag
Imports FTCollection.CGeneric_Collection
<ComClass()> _
Public Class CNewWindows
	Inherits FTCollection.CGeneric_Collection
	
	''' <summary>
	''' Only stored and returned through Diagnostics; nothing else in this class reads it.
	''' </summary>
	Private mobjDiagnostics As EvlaRo.CDiag
	
	Public Overrides ReadOnly Property Count() As Integer
		Get
			Count = MyBase.Count
		End Get
	End Property
	
	Public Property Diagnostics() As EvlaRo.CDiag
		Get
			Diagnostics = mobjDiagnostics
		End Get
		Set(ByVal Value As EvlaRo.CDiag)
			mobjDiagnostics = Value
		End Set
	End Property
	
	''' <summary>
	''' Default indexer by position; an absent position yields Nothing instead of calling
	''' ItemByIndex.
	''' </summary>
	Default Public ReadOnly Property NewWindow(ByVal intPositionIndex As Integer) As CNewWindow
		Get
			
			If ItemExists(intPositionIndex) Then
				NewWindow = ItemByIndex(intPositionIndex)
			Else
				NewWindow = Nothing
			End If
			
		End Get
	End Property
	
	Default Public ReadOnly Property NewWindow(ByVal strKey As String) As CNewWindow
		Get
			
			If ItemExists(strKey) Then
				NewWindow = ItemByKey(strKey)
			Else
				NewWindow = Nothing
			End If
			
		End Get
	End Property
	
	Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CNewWindow
		Get
			If ItemExists(intPositionIndex) Then
				Item = ItemByIndex(intPositionIndex)
			Else
				Item = Nothing
			End If
			
		End Get
	End Property
	
	Public ReadOnly Property ItemExistsByKey(ByVal strKey As String) As Boolean
		Get
			
			ItemExistsByKey = ItemExists(strKey)
			
		End Get
	End Property
	
	Public ReadOnly Property ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
		Get
			
			ItemExistsByPosIndex = ItemExists(intPositionIndex)
			
		End Get
	End Property
	
	
	''' <summary>
	''' Any exception from the base Clear is caught and dropped, so a failed clear gives the caller
	''' no sign.
	''' </summary>
	Public Overrides Sub Clear()
		Try
			
			MyBase.Clear()
			
		Catch objError As System.Exception
		End Try
		
	End Sub
End Class
