Option Explicit On

Namespace Global.FOXControls

    ''' <summary>The sort the items grid shows its rows in (the search sorts its results the same way).</summary>
    Public Class CItemsGridContents
        Public venmSortOrder As FOXEnum.genmSortOrder = FOXEnum.genmSortOrder.genmSortOrder_None
    End Class

    ''' <summary>
    ''' The grid of the items view: one row per item of the view shown (task, variable, record,
    ''' connection ...), the item's key in the first column. Rows and columns count from 1 here, as
    ''' the main window's search compares them.
    ''' </summary>
    Public Class ucItemsGrid
        Inherits DataGridView

        Private ReadOnly mobjGridContents As New CItemsGridContents

        Public Sub New()
            Me.AllowUserToAddRows = False
            Me.AllowUserToDeleteRows = False
            Me.AllowUserToResizeRows = False
            Me.ReadOnly = True
            Me.MultiSelect = True
            Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            Me.RowHeadersVisible = False
            Me.BackgroundColor = Color.White
            Me.BorderStyle = BorderStyle.None
        End Sub

        Public ReadOnly Property GridContents As CItemsGridContents
            Get
                Return mobjGridContents
            End Get
        End Property

        ''' <summary>The current row (1 = first), 0 when none.</summary>
        Public Property ActiveRow As Integer
            Get
                If Me.CurrentRow Is Nothing Then Return 0
                Return Me.CurrentRow.Index + 1
            End Get
            Set(value As Integer)
                If value < 1 OrElse value > Me.Rows.Count Then Exit Property
                Dim intColumn As Integer = If(Me.CurrentCell Is Nothing, FirstVisibleColumn(), Me.CurrentCell.ColumnIndex)
                Me.CurrentCell = Me.Rows(value - 1).Cells(intColumn)
                Me.Rows(value - 1).Selected = True
            End Set
        End Property

        ''' <summary>The row (1 = first) whose cell in column intColumn (1 = first) holds the text, 0 when none.</summary>
        Public Function GetRowIndexByCellText(ByVal strText As String, ByVal intColumn As Integer) As Integer
            If intColumn < 1 OrElse intColumn > Me.Columns.Count Then Return 0
            For Each objRow As DataGridViewRow In Me.Rows
                If String.Equals(CStr(objRow.Cells(intColumn - 1).Value), strText, StringComparison.OrdinalIgnoreCase) Then Return objRow.Index + 1
            Next
            Return 0
        End Function

        Private Function FirstVisibleColumn() As Integer
            For Each objColumn As DataGridViewColumn In Me.Columns
                If objColumn.Visible Then Return objColumn.Index
            Next
            Return 0
        End Function

        Protected Overrides Sub OnSorted(e As EventArgs)
            MyBase.OnSorted(e)
            Select Case Me.SortOrder
                Case SortOrder.Ascending
                    mobjGridContents.venmSortOrder = FOXEnum.genmSortOrder.genmSortOrder_Ascending
                Case SortOrder.Descending
                    mobjGridContents.venmSortOrder = FOXEnum.genmSortOrder.genmSortOrder_Descending
                Case Else
                    mobjGridContents.venmSortOrder = FOXEnum.genmSortOrder.genmSortOrder_None
            End Select
        End Sub

        ''' <summary>Back to the items' own order (a new view fills the grid).</summary>
        Public Sub ClearSort()
            mobjGridContents.venmSortOrder = FOXEnum.genmSortOrder.genmSortOrder_None
        End Sub

    End Class

End Namespace
