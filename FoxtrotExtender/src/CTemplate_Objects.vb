' Holds CTemplate_Object items in the CGeneric_Collection base and offers typed lookups by
' position index or by key. Each lookup checks the base ItemExists first and returns Nothing
' instead of reading an absent entry. Diagnostics stores a CDiag reference that none of these
' members read.
Imports FTCollection

''' <summary>
''' Template for class to be added.
''' </summary>
<ComClass()>
Public Class CTemplate_Objects
    Inherits CGeneric_Collection
    Private mobjDiagnostics As EvlaRo.CDiag

    ''' <summary>
    ''' Overridden only to return the base count unchanged.
    ''' </summary>
    Public Overrides ReadOnly Property Count As Integer
        Get
            Count = MyBase.Count
        End Get
    End Property
    Public Property Diagnostics As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(value As EvlaRo.CDiag)
            mobjDiagnostics = value
        End Set
    End Property
    ''' <summary>
    ''' Template_Object and Item share this guarded position lookup.
    ''' </summary>
    Public ReadOnly Property Template_Object(intPositionIndex As Integer) As CTemplate_Object
        Get
            If Me.ItemExists(intPositionIndex) = True Then
                Template_Object = Me.ItemByIndex(intPositionIndex)
            Else
                Template_Object = Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Key lookup is offered only through Template_Object; ItemExistsByKey gives the same check on
    ''' its own.
    ''' </summary>
    Public ReadOnly Property Template_Object(strKey As String) As CTemplate_Object
        Get
            If Me.ItemExists(strKey) = True Then
                Template_Object = Me.ItemByKey(strKey)
            Else
                Template_Object = Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property Item(intPositionIndex As Integer) As CTemplate_Object
        Get
            If Me.ItemExists(intPositionIndex) = True Then
                Item = Me.ItemByIndex(intPositionIndex)
            Else
                Item = Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property ItemExistsByKey(strKey As String) As Boolean
        Get
            ItemExistsByKey = Me.ItemExists(strKey)
        End Get
    End Property
    Public ReadOnly Property ItemExistsByPosIndex(intPositionIndex As Integer) As Boolean
        Get
            ItemExistsByPosIndex = Me.ItemExists(intPositionIndex)
        End Get
    End Property
    Public Sub New()
        MyBase.New
    End Sub
    ''' <summary>
    ''' Errors raised while the base clears are swallowed, so Clear never fails its caller.
    ''' </summary>
    Public Overrides Sub Clear()
        Try
            MyBase.Clear()
        Catch ex As Exception
        End Try
    End Sub
End Class
