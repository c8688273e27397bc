Option Strict On
Option Explicit On

''' <summary>
''' The LE toolbars of a user's preferences (1-based, in display order). Toolbar names are unique
''' and looked up without regard to case.
''' </summary>
<ComClass()>
Public Class CLEToolbars
    Inherits FTCollection.CGeneric_Collection

    Public Sub New()
    End Sub

    ''' <summary>The toolbar at a 1-based position, or Nothing.</summary>
    Public ReadOnly Property ToolbarByIndex(ByVal intPositionIndex As Integer) As CLEToolbar
        Get
            If MyBase.ItemExists(intPositionIndex) Then Return CType(MyBase.ItemByIndex(intPositionIndex), CLEToolbar)
            Return Nothing
        End Get
    End Property

    ''' <summary>The toolbar with this name, or Nothing.</summary>
    Public ReadOnly Property ToolbarByToolbarName(ByVal strToolbarName As String) As CLEToolbar
        Get
            For Each objToolbar As CLEToolbar In Me
                If String.Compare(objToolbar.ToolbarName, strToolbarName, StringComparison.OrdinalIgnoreCase) = 0 Then Return objToolbar
            Next
            Return Nothing
        End Get
    End Property

    Public Function RemoveToolbar(ByVal strToolbarName As String) As Boolean
        For intIndex As Integer = 1 To MyBase.Count
            If String.Compare(ToolbarByIndex(intIndex).ToolbarName, strToolbarName, StringComparison.OrdinalIgnoreCase) = 0 Then
                MyBase.RemoveAt(intIndex)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>Numbers the toolbars 1 to Count in collection order.</summary>
    Public Sub FixToolbarPositions_BasedOnCollectionIndex()
        For intIndex As Integer = 1 To MyBase.Count
            ToolbarByIndex(intIndex).ToolbarPosition = intIndex
        Next
    End Sub

    ''' <summary>
    ''' Puts the toolbars in the order of their stored ToolbarPosition (equal positions keep their
    ''' order), then numbers them 1 to Count.
    ''' </summary>
    Public Sub FixToolbarPositions_BasedOnToolbarPos()
        Dim lstToolbars As New List(Of CLEToolbar)
        For Each objToolbar As CLEToolbar In Me
            lstToolbars.Add(objToolbar)
        Next

        MyBase.Clear()
        For Each objToolbar As CLEToolbar In lstToolbars.OrderBy(Function(objItem) objItem.ToolbarPosition)
            MyBase.Add(objToolbar)
        Next

        FixToolbarPositions_BasedOnCollectionIndex()
    End Sub

    Public Sub Copy(ByVal objSource As CLEToolbars)
        If objSource Is Nothing Then Exit Sub

        MyBase.Clear()
        For Each objSourceToolbar As CLEToolbar In objSource
            Dim objToolbar As New CLEToolbar
            objToolbar.Copy(objSourceToolbar)
            MyBase.Add(objToolbar)
        Next
    End Sub

End Class
