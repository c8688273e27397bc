Option Explicit On
Option Strict On
Option Infer Off

Imports FTCollection.CGeneric_Collection

''' <summary>
''' Holds search candidates of the single kind given by SearchCandidateType. Positions are 1-based
''' throughout, from 1 to Count. Lookups by position or key return Nothing instead of raising when
''' no item exists.
''' </summary>
<ComClass()> _
Public Class CSearchCandidates
Inherits FTCollection.CGeneric_Collection

Implements System.IDisposable

#Region " Class Description... "
'===============================================================================
' Class:	CSearchCandidates
'-------------------------------------------------------------------------------
'
' Description:	
'
' Supports:		Most specifically - CSearchCandidates
'
'
' Notes:		
'
' Usage:		
'
'===============================================================================
'
' Revision History (Started 2014)
'-------------------------------------------------------------------------------
'
' [03/14/03]	
'			Development Started
'
'===============================================================================
#End Region 'Class Description...

#Region " Instance Variables... "
'******************************************************************
'vars to hold property value
'
	Private mvenmSearchCandidateType As GalvoTra.genmSearchCandidateType

	Private mblnDisposedValue As Boolean
'******************************************************************

#End Region 'Instance Variables...

#Region " Properties... "
'******************************************************************
'
Public Overrides ReadOnly Property Count() As Integer
	Get
		' Passes straight to the base count. It is used as the upper bound of positions and to
		' build generated keys.
		Return MyBase.Count
	End Get
End Property
'******************************************************************
'Class Diagnostic Object
'03/10/04
'******************************************************************
'
Public Property Diagnostics() As EvlaRo.CDiag
	Get
'UPGRADE_NOTE: Object mobjDiagnostics may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Return Me.mobjDiagnostics
	End Get
	Set(ByVal Value As EvlaRo.CDiag)
'UPGRADE_NOTE: Object mobjDiagnostics may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		mobjDiagnostics = Value
	End Set
End Property

Default Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CSearchCandidate
	Get
		' An index outside 1 to Count gives Nothing, so callers must test the result before using
		' it.
		If ItemExists(intPositionIndex) Then
'UPGRADE_WARNING: Couldn't resolve default property of object get_ItemByIndex(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Return CType(MyBase.ItemByIndex(intPositionIndex), CSearchCandidate)
		Else
			Return Nothing
		End If
	End Get
End Property

Public ReadOnly Property ItemByStrKey(ByVal strKey As String) As CSearchCandidate
	Get
		If ItemExists(strKey) Then
'UPGRADE_WARNING: Couldn't resolve default property of object get_ItemByKey. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Return CType(MyBase.ItemByKey(strKey), CSearchCandidate)
		Else
			Return Nothing
		End If
	End Get
End Property

''' <summary>
''' Checks key presence only. Keys generated from the count are stored on the candidate, while the
''' unkeyed base Add is used for them.
''' </summary>
Public ReadOnly Property ItemExistsByKey(ByVal strKey As String) As Boolean
	Get
		Return ItemExists(strKey)
	End Get
End Property

Public ReadOnly Property ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
	Get
		Return ItemExists(intPositionIndex)
	End Get
End Property

Public ReadOnly Property SearchCandidate(ByVal intPositionIndex As Integer) As CSearchCandidate
	Get
		If ItemExists(intPositionIndex) Then
'UPGRADE_WARNING: Couldn't resolve default property of object get_ItemByIndex(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Return CType(MyBase.ItemByIndex(intPositionIndex), CSearchCandidate)
		Else
			Return Nothing
		End If
	End Get
End Property

Public ReadOnly Property SearchCandidate(ByVal strKey As String) As CSearchCandidate
	Get
		If ItemExists(strKey) Then
'UPGRADE_WARNING: Couldn't resolve default property of object get_ItemByKey. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Return CType(MyBase.ItemByKey(strKey), CSearchCandidate)
		Else
			Return Nothing
		End If
	End Get
End Property

Public Property SearchCandidateType() As GalvoTra.genmSearchCandidateType
'********************************************************************************
'Description:  The type of objects that are contained by this collection.
'
'Assumes:      
'Effects:      
'********************************************************************************
	Get
		SearchCandidateType = mvenmSearchCandidateType
	End Get
	Set(ByVal Value As GalvoTra.genmSearchCandidateType)
		' Changing the type does not touch entries already held. It only decides which
		' Add*Candidate method will accept new entries.
		mvenmSearchCandidateType = Value
	End Set
End Property
'******************************************************************

#End Region 'Properties...

#Region " Inner Classes... (Continued from Base Class)"
#End Region 'Inner Classes... (Continued from Base Class)

#Region " Constructors / Destructors"
'********************************************************************************
'Description:  Used for early binding of child classes.
'
'Assumes:      
'Effects:      
'********************************************************************************
'
Public Sub New()
    MyBase.New()
	Try
		' With the type left at mprmNothing, AddDocCandidate, AddElemCandidate and
		' AddTableCandidate all refuse to add until SearchCandidateType is set.
		mvenmSearchCandidateType = GalvoTra.genmSearchCandidateType.mprmNothing
	Catch objException As System.Exception
	End Try
End Sub

''' <summary>
''' The diagnostics object is shared with the caller and not copied. Passing Nothing turns off all
''' tracing for this collection.
''' </summary>
Public Sub New(ByRef objDiagnostics As EvlaRo.CDiag, ByVal venmSearchCandidateType As GalvoTra.genmSearchCandidateType)
    MyBase.New()
	Dim lngErrNum As Integer
    Dim strErrDescrip As String
	
	On Error GoTo ErrorHandler

'UPGRADE_NOTE: Object mobjDiagnostics may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
	mobjDiagnostics = objDiagnostics
	mvenmSearchCandidateType = venmSearchCandidateType
	
	On Error Resume Next
	Exit Sub
	
' Errors are traced, and then Resume Next carries on with the statement after the one that failed,
' so the remaining assignments still run.
ErrorHandler:
	lngErrNum = Err.Number
    strErrDescrip = Err.Description
    
	If Not mobjDiagnostics Is Nothing Then
		If mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDescrip, 0, GalvoTra.genmTraceLineColor.mprmRed)
		End If
	End If
	
	Resume Next
End Sub

Protected Overridable Overloads Sub Dispose(ByVal blnDisposing As Boolean)
'********************************************************************************
'Description:  This code added by Visual Basic to correctly implement the 
'              disposable pattern.
'
'Parameters:   blnDisposing - set to True when called from user code, False
'                             when called by the run-time.  Because we have 
'                             no unmanaged objects, it won't do anything when 
'                             set to False.  If the class is managing handles
'                             to resources then do the work under 'If
'                             blnDisposing' and add code to free unmanaged
'                             resources here.
' 
'Effects:      
'********************************************************************************
	Dim lngErrNum As Integer
    Dim strErrDescrip As String
	
    On Error GoTo ErrorHandler

	' The flag makes a second call do nothing. The collection is cleared and its children disposed
	' for both values of blnDisposing; the flag only changes the trace text.
	If Not Me.mblnDisposedValue Then
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.mprmBlack)
				If blnDisposing Then
					mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "blnDisposing = True -> Explicitly called programmatically", 0, 0, False, GalvoTra.genmTraceLineColor.mprmBlack, True, False)
				Else
					mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "blnDisposing = False -> Called by Garbage Collection via Finalize() method", 0, 0, False, GalvoTra.genmTraceLineColor.mprmBlack, True, False)
				End If
			End If
		End If
		
		'free other state (managed objects).
        ClearCollection(True)

        ' Diagnostics are released only after the exit trace is written. After Dispose this object
        ' writes no more trace lines.
        If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.mprmBlack)
			End If
		End If
        'UPGRADE_NOTE: Object mobjDiagnostics may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        mobjDiagnostics = Nothing
                
    End If
    
    ' The error handler resumes at the next statement, so this flag is still set after an error
    ' inside the block above.
    Me.mblnDisposedValue = True
    On Error Resume Next
    Exit Sub
ErrorHandler:
	lngErrNum = Err.Number
    strErrDescrip = Err.Description
	
    If Not (mobjDiagnostics Is Nothing) Then
        If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDescrip, 0, GalvoTra.genmTraceLineColor.mprmRed)
        End If
    End If

    Resume Next
End Sub

Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(ByVal blnDisposing As Boolean) Above.
	Dispose(True)
	' Dispose(True) has already released everything, so finalization is not needed.
	System.GC.SuppressFinalize(Me)
End Sub
#End Region 'Constructors / Destructors


#Region " Methods... "
'******************************************************************
'	strParentBrowserKey - key of the parent browser
'	strHTMLDocKey - SOURCE Object key in the parent's HTML document collection
'
'	SUCCESS CASE - Returns True
'	FAIL CASE - Returns False
'******************************************************************
'
Public Function AddDocCandidate(ByVal strParentBrowserKey As String, ByVal strHTMLDocKey As String) As Boolean
	Dim objSearchCandidate As CSearchCandidate = Nothing

	Dim lngErrNum As Integer
	Dim strErrDescrip As String
	
	On Error GoTo ErrorHandler

	'Default return value
	AddDocCandidate = False

	' Only a collection of type mprmHTMLDoc accepts document candidates. Any other type returns
	' False without adding anything.
	If mvenmSearchCandidateType <> GalvoTra.genmSearchCandidateType.mprmHTMLDoc Then
		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "mvenmSearchCandidateType = " & mvenmSearchCandidateType.ToString & " -> Invalid Type -> Abort", 0, 0, False, GalvoTra.genmTraceLineColor.mprmBlack, True, False)
			End If
		End If
		GoTo CleanUp
	End If

	' An empty key in either argument aborts with False. A key of Nothing also compares equal to
	' "" in Visual Basic, so it aborts the same way.
	If strParentBrowserKey = "" Or strHTMLDocKey = "" Then
		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Invalid Param -> strParentBrowserKey = '" & strParentBrowserKey & "' -> strHTMLDocKey = '" & strHTMLDocKey & "' -> Abort", 0, 0, False, GalvoTra.genmTraceLineColor.mprmBlack, True, False)
			End If
		End If
		GoTo CleanUp
	End If
	
	objSearchCandidate = New CSearchCandidate()
	With objSearchCandidate
'UPGRADE_NOTE: Object .Diagnostics may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		.Diagnostics = mobjDiagnostics
		.SearchCandidateType = GalvoTra.genmSearchCandidateType.mprmHTMLDoc
		.ParentBrowserKey = strParentBrowserKey
		.HTMLDocKey = strHTMLDocKey
		.HTMLTableKey = ""
		' -1 marks a candidate that refers to no single element. Table candidates use the same
		' marker.
		.ElemSourceIndex = -1
	End With
	
	' The key is the position the entry takes at the end of the collection. With 3 entries held,
	' the new key is "4".
	objSearchCandidate.Key = CStr(MyBase.Count + 1)
	
'UPGRADE_WARNING: Couldn't resolve default property of object objSearchCandidate. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
	MyBase.Add(objSearchCandidate)

	AddDocCandidate = True
	
CleanUp:
	On Error Resume Next
	'UPGRADE_NOTE: Object objSearchCandidate may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
	objSearchCandidate = Nothing
	Exit Function
	
' Resume Next continues after the failing statement, so steps after a failure still run.
ErrorHandler:
	lngErrNum = Err.Number
	strErrDescrip = Err.Description
	
	If mobjDiagnostics Is Nothing = False Then
		If mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDescrip, 0, GalvoTra.genmTraceLineColor.mprmRed)
		End If
	End If
	
	Resume Next
End Function
'******************************************************************
'	strParentBrowserKey - key of the parent browser
'	strParentHTMLDocKey - key of the parent HTML document
'	intElemSourceIndex - source index of the element
'
'	SUCCESS CASE - Returns True
'	FAIL CASE - Returns False
'******************************************************************
'
Public Function AddElemCandidate(ByVal strParentBrowserKey As String, ByVal strParentHTMLDocKey As String, ByVal intElemSourceIndex As Integer) As Boolean
	Dim objSearchCandidate As CSearchCandidate = Nothing
	
	Dim lngErrNum As Integer
	Dim strErrDescrip As String
	
	On Error GoTo ErrorHandler
	
	'Default return value
	AddElemCandidate = False
	
	' Only a collection of type mprmHTMLElem accepts element candidates.
	If mvenmSearchCandidateType <> GalvoTra.genmSearchCandidateType.mprmHTMLElem Then
		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "mvenmSearchCandidateType = " & mvenmSearchCandidateType.ToString & " -> Invalid Type -> Abort", 0, 0, False, GalvoTra.genmTraceLineColor.mprmBlack, True, False)
			End If
		End If
		GoTo CleanUp
	End If
	
	If strParentBrowserKey = "" Or strParentHTMLDocKey = "" Then
		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Invalid Param -> strParentBrowserKey = '" & strParentBrowserKey & "' -> strParentHTMLDocKey = '" & strParentHTMLDocKey & "' -> Abort", 0, 0, False, GalvoTra.genmTraceLineColor.mprmBlack, True, False)
			End If
		End If
		GoTo CleanUp
	End If
	
	objSearchCandidate = New CSearchCandidate()
	With objSearchCandidate
'UPGRADE_NOTE: Object .Diagnostics may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		.Diagnostics = mobjDiagnostics
		.SearchCandidateType = GalvoTra.genmSearchCandidateType.mprmHTMLElem
		.ParentBrowserKey = strParentBrowserKey
		.HTMLDocKey = strParentHTMLDocKey
		.HTMLTableKey = ""
		' The element is kept only by its source index within the parent document, not as an
		' object reference.
		.ElemSourceIndex = intElemSourceIndex
	End With
	
	objSearchCandidate.Key = CStr(MyBase.Count + 1)
	
'UPGRADE_WARNING: Couldn't resolve default property of object objSearchCandidate. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
	MyBase.Add(objSearchCandidate)
	
	AddElemCandidate = True
	
CleanUp: 
	On Error Resume Next
	'UPGRADE_NOTE: Object objSearchCandidate may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
	objSearchCandidate = Nothing
	Exit Function
	
ErrorHandler: 
	lngErrNum = Err.Number
	strErrDescrip = Err.Description
	
	If mobjDiagnostics Is Nothing = False Then
		If mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDescrip, 0, GalvoTra.genmTraceLineColor.mprmRed)
		End If
	End If
	
	Resume Next
End Function
'******************************************************************
'Param blnCopyObject - if true - creates a new instance of objSearchCandidate
'   and copies to that then adds it
'
' SUCCESS CASE - Returns True
' FAIL CASE - Returns False
'******************************************************************
'
Public Function AddSearchCandidateObj(ByRef objSearchCandidate As CSearchCandidate, ByVal strKey As String, ByVal blnCopyObject As Boolean) As Boolean
	Dim objSearchCandidateNew As CSearchCandidate = Nothing

	Dim lngErrNum As Integer
	Dim strErrDescrip As String
	
	On Error GoTo ErrorHandler

	'Default return value
	AddSearchCandidateObj = False

	If objSearchCandidate Is Nothing = True Then
		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "objSearchCandidate Is Nothing -> Abort", 0, 0, False, GalvoTra.genmTraceLineColor.mprmBlack, True, False)
			End If
		End If
		GoTo CleanUp
	End If
	
	'Use the Key passed in... do not create one.
	If blnCopyObject = False Then
	  	' An empty key gets one generated from the count, and the add always reports True.
	  	If strKey = "" Then
      		'Create one by incrementing the count
      		objSearchCandidate.Key = CStr(MyBase.Count + 1)
      		MyBase.Add(objSearchCandidate)
      		AddSearchCandidateObj = True
    	Else
      		'Use this one-- if it is not already used
      		If Me.ItemExistsByKey(strKey) = False Then
				objSearchCandidate.Key = strKey
          		AddSearchCandidateObj = MyBase.Add(objSearchCandidate, strKey) 'Actual instance of object
      		End If
    	End If
	Else
    	'Items passed in by reference are copied first, so that changes made inside
    	'of this collection do not affect the item passed into this method.
		objSearchCandidateNew = New CSearchCandidate()
		' With copying, the caller's instance is left untouched, including its Key.
		objSearchCandidateNew.Copy(objSearchCandidate)
		
    	If strKey = "" Then
      		'Create one by incrementing the count
			objSearchCandidateNew.Key = CStr(MyBase.Count + 1)
      		MyBase.Add(objSearchCandidateNew)
      		AddSearchCandidateObj = True
    	Else
      		'Use this one-- if it is not already used
      		If Me.ItemExistsByKey(strKey) = False Then
        		' The generated or given key is set on the copy before it is added.
        		objSearchCandidateNew.Key = strKey
          		AddSearchCandidateObj = MyBase.Add(objSearchCandidateNew, strKey)
      		End If
    	End If
	End If
	
CleanUp:
	On Error Resume Next
	'UPGRADE_NOTE: Object objSearchCandidateNew may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
	objSearchCandidateNew = Nothing
	Exit Function
	
ErrorHandler:
	lngErrNum = Err.Number
	strErrDescrip = Err.Description
	
	If mobjDiagnostics Is Nothing = False Then
		If mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDescrip, 0, GalvoTra.genmTraceLineColor.mprmRed)
		End If
	End If
	
	Resume Next
End Function
'******************************************************************
'	strParentBrowserKey - key of the parent browser
'	strParentHTMLDocKey - key of the parent HTML document
'	strHTMLTableKey - key of the HTML table
'
'	SUCCESS CASE - Returns True
'	FAIL CASE - Returns False
'******************************************************************
'
Public Function AddTableCandidate(ByVal strParentBrowserKey As String, ByVal strParentHTMLDocKey As String, ByVal strHTMLTableKey As String) As Boolean
	Dim objSearchCandidate As CSearchCandidate = Nothing
	
	Dim lngErrNum As Integer
	Dim strErrDescrip As String
	
	On Error GoTo ErrorHandler
	
	'Default return value
	AddTableCandidate = False
	
	' Only a collection of type mprmHTMLTable accepts table candidates, and all three keys must be
	' non-empty.
	If mvenmSearchCandidateType <> GalvoTra.genmSearchCandidateType.mprmHTMLTable Then
		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "mvenmSearchCandidateType = " & mvenmSearchCandidateType.ToString & " -> Invalid Type -> Abort", 0, 0, False, GalvoTra.genmTraceLineColor.mprmBlack, True, False)
			End If
		End If
		GoTo CleanUp
	End If
	
	If strParentBrowserKey = "" Or strParentHTMLDocKey = "" Or strHTMLTableKey = "" Then
		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Invalid Param -> strParentBrowserKey = '" & strParentBrowserKey & "' -> strParentHTMLDocKey = '" & strParentHTMLDocKey & "' -> strHTMLTableKey = '" & strHTMLTableKey & "' -> Abort", 0, 0, False, GalvoTra.genmTraceLineColor.mprmBlack, True, False)
			End If
		End If
		GoTo CleanUp
	End If
	
	objSearchCandidate = New CSearchCandidate()
	With objSearchCandidate
'UPGRADE_NOTE: Object .Diagnostics may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		.Diagnostics = mobjDiagnostics
		.SearchCandidateType = GalvoTra.genmSearchCandidateType.mprmHTMLTable
		.ParentBrowserKey = strParentBrowserKey
		.HTMLDocKey = strParentHTMLDocKey
		.HTMLTableKey = strHTMLTableKey
		.ElemSourceIndex = -1
	End With
	
	objSearchCandidate.Key = CStr(MyBase.Count + 1)
	
'UPGRADE_WARNING: Couldn't resolve default property of object objSearchCandidate. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
	MyBase.Add(objSearchCandidate)
	
	AddTableCandidate = True
	
CleanUp: 
	On Error Resume Next
	'UPGRADE_NOTE: Object objSearchCandidate may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
	objSearchCandidate = Nothing
	Exit Function
	
ErrorHandler: 
	lngErrNum = Err.Number
	strErrDescrip = Err.Description
	
	If mobjDiagnostics Is Nothing = False Then
		If mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDescrip, 0, GalvoTra.genmTraceLineColor.mprmRed)
		End If
	End If
	
	Resume Next
End Function
'******************************************************************
'Description:  Removes all of the objects that are in the collection.
'
'				1) First removes objects from the collection
'				2) Secondly clears the collection itself
'Parameters:
'Assumes:
'******************************************************************
'
Public Sub ClearCollection(Optional ByVal blnDisposeChildObjects As Boolean = True)
    Dim lngErrNum As Integer
    Dim strErrDescrip As String
    
    On Error GoTo ErrorHandler

    If Not mobjDiagnostics Is Nothing Then
        If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.mprmBlack)
        End If
    End If

	' Removes from the last position down, so the positions of the items still waiting to be
	' removed never shift. Each item is disposed by RemoveByIndex. With False the items are only
	' dropped by Clear and are not disposed.
	If blnDisposeChildObjects Then
		'Delete all objects from the Collection (because these are not Reference counted due to the vb bug with collections)
		'We only need to do this IF this collection was used instead of the underlying Collection Class Module in Visual Basic.
		'
		'UPGRADE_WARNING: Couldn't resolve default property of object Count. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Do While MyBase.Count > 0
			'UPGRADE_WARNING: Couldn't resolve default property of object Count. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			RemoveByIndex(MyBase.Count)
		Loop 
	End If
	
    MyBase.Clear()

    ' From here any error is ignored, so a failing exit trace cannot re-enter the handler.
    On Error Resume Next
    
    If Not mobjDiagnostics Is Nothing Then
        If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.mprmBlack)
        End If
    End If
    
    Exit Sub
ErrorHandler:
	lngErrNum = Err.Number
    strErrDescrip = Err.Description
	
    If Not mobjDiagnostics Is Nothing Then
		If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDescrip, 0, GalvoTra.genmTraceLineColor.mprmRed)
		End If
	End If
	
    Resume Next
End Sub
'******************************************************************
'
'******************************************************************
'
Public Sub Copy(ByRef objSourceObjects As CSearchCandidates, ByVal blnClearDestinationBefCopy As Boolean)
	Dim objSearchCandidateNew As CSearchCandidate
	Dim lngErrNum As Integer
	Dim strErrDescrip As String
	
	On Error GoTo ErrorHandler

	If objSourceObjects Is Nothing Then
		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Incoming objSourceObjects (CSearchCandidates) is NOTHING -> Exit Funct", 0, 0, False, GalvoTra.genmTraceLineColor.mprmBlack, True, False)
			End If
		End If
		GoTo CleanUp
	End If

	' With False, the copies are appended after the entries already held.
	If blnClearDestinationBefCopy Then
		ClearCollection(True)
	End If

	' Every entry is stored as a new instance, and the source collection is never modified. Source
	' keys are kept, and entries without a key are added unkeyed.
	For Each objParam As CSearchCandidate In objSourceObjects
		objSearchCandidateNew = New CSearchCandidate()
		objSearchCandidateNew.Copy(objParam)
		objSearchCandidateNew.Key = objParam.Key
		' A source entry with an empty key is added without a key, so it can only be found by
		' position.
		If objSearchCandidateNew.Key = "" Then
			MyBase.Add(objSearchCandidateNew)
		Else
			MyBase.Add(objSearchCandidateNew, objSearchCandidateNew.Key)
		End If
		'UPGRADE_NOTE: Object objSearchCandidateNew may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objSearchCandidateNew = Nothing
	Next objParam
	
CleanUp:
	On Error Resume Next
	'UPGRADE_NOTE: Object objSearchCandidateNew may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
	objSearchCandidateNew = Nothing
	Exit Sub
ErrorHandler:
	lngErrNum = Err.Number
	strErrDescrip = Err.Description
	
	If mobjDiagnostics Is Nothing = False Then
		If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDescrip, 0, GalvoTra.genmTraceLineColor.mprmRed)
		End If
	End If
	
	Resume Next
End Sub
'******************************************************************
'Param objElems - the HTML elements to add as element candidates
'Param blnClearBefCopy - If True then this collection is cleared
'   before the elements are added.
'******************************************************************
'
Public Sub CopyIHTMLElementCollection(ByRef objElems As mshtml.IHTMLElementCollection, ByVal strParentBrowserKey As String, ByVal strParentHTMLDocKey As String, ByVal blnClearBefCopy As Boolean)
	Dim lngErrNum As Integer
	Dim strErrDescrip As String
	
	On Error GoTo ErrorHandler
	
	' A missing element collection does nothing, and this collection is not cleared.
	If objElems Is Nothing Then
	Else
		If blnClearBefCopy Then
			ClearCollection(True)
		End If
		
		' Each element adds one entry, in the order the element collection enumerates them.
		For Each objNext As mshtml.IHTMLElement In objElems
			' The result is ignored. If this collection is not of type mprmHTMLElem, every element
			' is silently rejected.
			AddElemCandidate(strParentBrowserKey, strParentHTMLDocKey, objNext.sourceIndex)
		Next objNext
	End If
	
	On Error Resume Next
	Exit Sub
ErrorHandler:
	lngErrNum = Err.Number
	strErrDescrip = Err.Description
	
	If mobjDiagnostics Is Nothing = False Then
		If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDescrip, 0, GalvoTra.genmTraceLineColor.mprmRed)
		End If
	End If
	
	Resume Next
End Sub
'******************************************************************
'Param intPositionIndex - position of the item to dispose and remove
'   from this collection.
'******************************************************************
'
Public Function RemoveByIndex(ByVal intPositionIndex As Integer) As Boolean
	Dim objSearchCandidate As CSearchCandidate = Nothing
	
	Dim lngErrNum As Integer
	Dim strErrDescrip As String
	
	On Error GoTo ErrorHandler
	
	RemoveByIndex = False
	
	'Get obj from collection
	objSearchCandidate = SearchCandidate(intPositionIndex)
	' An index outside 1 to Count returns False and removes nothing.
	If Not objSearchCandidate Is Nothing Then
		'Free resources associated with object
'UPGRADE_NOTE: Object objSearchCandidate may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objSearchCandidate.Dispose()
		'UPGRADE_NOTE: Object objSearchCandidate may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objSearchCandidate = Nothing
		
		MyBase.RemoveAt(intPositionIndex)
		
		RemoveByIndex = True
	End If
	
CleanUp: 
	On Error Resume Next
	'UPGRADE_NOTE: Object objSearchCandidate may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
	objSearchCandidate = Nothing
	Exit Function
	
ErrorHandler: 
	lngErrNum = Err.Number
	strErrDescrip = Err.Description
	
	If mobjDiagnostics Is Nothing = False Then
		If mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDescrip, 0, GalvoTra.genmTraceLineColor.mprmRed)
		End If
	End If
	
	' Unlike the other methods, an error here ends the method. The result stays False unless the
	' error came after it was set.
	GoTo CleanUp
End Function
'****************************************************************
'procedure : SyncCollectionWithMatchCollection
'updated : 04/05/2005
'purpose : Iterates through the MatchCollection and for each CMatchObject we
'look at the ExtCollectionIndex which points to an index in this collection
'and copies that entry into a new collection in the order of the MatchCollection.
'
'ExtCollectionIndex is then updated to point to the item's new position.
'
'Replaces this collection with the reordered collection.
'
'****************************************************************
'
Public Sub SyncCollectionWithMatchCollection(ByRef objMatchCollection As JalriRel.CMatchCollection)
	Dim lngErrNum As Integer
	Dim strErrDescrip As String
	Dim objNewCandidates As CSearchCandidates = Nothing
	Dim objMatchObject As JalriRel.CMatchObject = Nothing
	
	'These results will overwrite any previous results stored in this collection
	
	On Error GoTo ErrorHandler
	
	' A missing match collection leaves this collection unchanged.
	If objMatchCollection Is Nothing = True Then
		GoTo CleanUp
	End If
	
	objNewCandidates = New CSearchCandidates(mobjDiagnostics, mvenmSearchCandidateType)
	
	Dim lngCount As Integer
	Dim x As Integer
	
	lngCount = objMatchCollection.Count
	' Builds the new order in a separate collection. For matches whose ExtCollectionIndex values
	' are 5 and 2, the new entry "1" is a copy of old entry 5 and entry "2" a copy of old entry 2.
	' Old entries that no match points at are dropped, and an index used by two matches is copied
	' twice.
	For x = 1 To lngCount
		objMatchObject = objMatchCollection.Item(x)
		
'UPGRADE_WARNING: Couldn't resolve default property of object objNewCandidates.AddSearchCandidateObj(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		objNewCandidates.AddSearchCandidateObj(SearchCandidate(objMatchObject.ExtCollectionIndex), CStr(x), True)
		'Modify the ExtCollectionIndex in the matchcollection so it points to the same item in the new collection
		'as in the source collection... keeps them in sync.
		objMatchObject.ExtCollectionIndex = x
	Next x
	
	' Clearing must wait until every copy above is made, because the copies are read from this
	' collection by their old positions. The entries held by objNewCandidates are disposed at
	' CleanUp, so they are copied back again (blnCopyObject = True) rather than shared.
	ClearCollection(True)
	
	Dim objCandidate As CSearchCandidate
	Dim lngIndex As Integer
	
'UPGRADE_WARNING: Couldn't resolve default property of object objNewCandidates.Count. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
	For lngIndex = 1 To objNewCandidates.Count
'UPGRADE_WARNING: Couldn't resolve default property of object objNewCandidates.SearchCandidate(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		objCandidate = objNewCandidates.SearchCandidate(lngIndex)
		' Keys are rebuilt as "1" to n, matching the new positions.
		Me.AddSearchCandidateObj(objCandidate, CStr(lngIndex), True)
	Next lngIndex
	
CleanUp: 
	On Error Resume Next
	'UPGRADE_NOTE: Object objMatchObject may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
	objMatchObject = Nothing
	
	' The temporary collection is disposed even when the method ends early through the error
	' handler.
	If Not objNewCandidates Is Nothing Then
		objNewCandidates.Dispose()
		'UPGRADE_NOTE: Object objNewCandidates may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objNewCandidates = Nothing
	End If
	
	Exit Sub
	
ErrorHandler: 
	lngErrNum = Err.Number
	strErrDescrip = Err.Description
	
	If mobjDiagnostics Is Nothing = False Then
		If mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDescrip, 0, GalvoTra.genmTraceLineColor.mprmRed)
		End If
	End If
	
	Resume Next
End Sub
#End Region 'Methods...

End Class
