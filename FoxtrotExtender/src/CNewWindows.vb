' Holds CNewWindow objects in the CGeneric_Collection base and offers typed lookups by position
' index or by key. Each lookup first asks the base ItemExists and returns Nothing rather than
' reading an absent entry. Diagnostics stores a CDiag reference that the members of this class do
' not read.
Imports EvlaRo
Imports FTCollection

''' <summary>
''' Container for newly created windows.
''' </summary>
<ComClass()>
Public Class CNewWindows
    Inherits CGeneric_Collection
    Private mobjDiagnostics As CDiag

    ''' <summary>
    ''' Overridden only to hand back the base count unchanged.
    ''' </summary>
    Public Overrides ReadOnly Property Count As Integer
        Get
            Count = MyBase.Count
        End Get
    End Property
    Public Property Diagnostics As CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(value As CDiag)
            mobjDiagnostics = value
        End Set
    End Property
    Public ReadOnly Property NewWindow(intPositionIndex As Integer) As CNewWindow
        Get
            If Me.ItemExists(intPositionIndex) = True Then
                NewWindow = Me.ItemByIndex(intPositionIndex)
            Else
                NewWindow = Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property NewWindow(strKey As String) As CNewWindow
        Get
            If Me.ItemExists(strKey) = True Then
                NewWindow = Me.ItemByKey(strKey)
            Else
                NewWindow = Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Same position lookup as NewWindow; the key form is reachable only through NewWindow.
    ''' </summary>
    Public ReadOnly Property Item(intPositionIndex As Integer) As CNewWindow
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
