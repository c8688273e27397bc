<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDropZoneSubMenu
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDropZoneSubMenu))
        Me.pnlExcel_Cells_CellRange = New System.Windows.Forms.Panel()
        Me.pnlExcel_Cells_CurrentCell = New System.Windows.Forms.Panel()
        Me.pnlExcel_Cells_ExactCell = New System.Windows.Forms.Panel()
        Me.pnlExcel_Columns_ColumnRange = New System.Windows.Forms.Panel()
        Me.pnlExcel_Columns_CurrentColumn = New System.Windows.Forms.Panel()
        Me.pnlExcel_Columns_ExactColumn = New System.Windows.Forms.Panel()
        Me.pnlExcel_Rows_RowRange = New System.Windows.Forms.Panel()
        Me.pnlExcel_Rows_CurrentRow = New System.Windows.Forms.Panel()
        Me.pnlExcel_Rows_ExactRow = New System.Windows.Forms.Panel()
        Me.pnlMenuTopBorder = New System.Windows.Forms.Panel()
        Me.pnlMenuBottomBorder = New System.Windows.Forms.Panel()
        Me.pnlExcel_Cells_NamedRange = New System.Windows.Forms.Panel()
        Me.pnlExcel_Cells_CellRangeDivider = New System.Windows.Forms.Panel()
        Me.pnlHllapi_CursorPosition = New System.Windows.Forms.Panel()
        Me.pnlHllapi_ExactPosition = New System.Windows.Forms.Panel()
        Me.pnlWebTable_HighlightedTarget = New System.Windows.Forms.Panel()
        Me.pnlWebTable_ExactTarget = New System.Windows.Forms.Panel()
        Me.pnlWebTable_Table = New System.Windows.Forms.Panel()
        Me.pnlWebTable_TableDivider = New System.Windows.Forms.Panel()
        Me.pnlImages_OpenImage = New System.Windows.Forms.Panel()
        Me.pnlimages_ImageFile = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'pnlExcel_Cells_CellRange
        '
        Me.pnlExcel_Cells_CellRange.BackgroundImage = CType(resources.GetObject("pnlExcel_Cells_CellRange.BackgroundImage"), System.Drawing.Image)
        Me.pnlExcel_Cells_CellRange.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_Cells_CellRange.Location = New System.Drawing.Point(12, 182)
        Me.pnlExcel_Cells_CellRange.Name = "pnlExcel_Cells_CellRange"
        Me.pnlExcel_Cells_CellRange.Size = New System.Drawing.Size(213, 55)
        Me.pnlExcel_Cells_CellRange.TabIndex = 4
        '
        'pnlExcel_Cells_CurrentCell
        '
        Me.pnlExcel_Cells_CurrentCell.BackgroundImage = CType(resources.GetObject("pnlExcel_Cells_CurrentCell.BackgroundImage"), System.Drawing.Image)
        Me.pnlExcel_Cells_CurrentCell.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_Cells_CurrentCell.Location = New System.Drawing.Point(12, 121)
        Me.pnlExcel_Cells_CurrentCell.Name = "pnlExcel_Cells_CurrentCell"
        Me.pnlExcel_Cells_CurrentCell.Size = New System.Drawing.Size(213, 55)
        Me.pnlExcel_Cells_CurrentCell.TabIndex = 3
        '
        'pnlExcel_Cells_ExactCell
        '
        Me.pnlExcel_Cells_ExactCell.BackgroundImage = CType(resources.GetObject("pnlExcel_Cells_ExactCell.BackgroundImage"), System.Drawing.Image)
        Me.pnlExcel_Cells_ExactCell.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_Cells_ExactCell.Location = New System.Drawing.Point(12, 60)
        Me.pnlExcel_Cells_ExactCell.Name = "pnlExcel_Cells_ExactCell"
        Me.pnlExcel_Cells_ExactCell.Size = New System.Drawing.Size(213, 55)
        Me.pnlExcel_Cells_ExactCell.TabIndex = 2
        '
        'pnlExcel_Columns_ColumnRange
        '
        Me.pnlExcel_Columns_ColumnRange.BackgroundImage = CType(resources.GetObject("pnlExcel_Columns_ColumnRange.BackgroundImage"), System.Drawing.Image)
        Me.pnlExcel_Columns_ColumnRange.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_Columns_ColumnRange.Location = New System.Drawing.Point(231, 182)
        Me.pnlExcel_Columns_ColumnRange.Name = "pnlExcel_Columns_ColumnRange"
        Me.pnlExcel_Columns_ColumnRange.Size = New System.Drawing.Size(213, 55)
        Me.pnlExcel_Columns_ColumnRange.TabIndex = 7
        '
        'pnlExcel_Columns_CurrentColumn
        '
        Me.pnlExcel_Columns_CurrentColumn.BackgroundImage = CType(resources.GetObject("pnlExcel_Columns_CurrentColumn.BackgroundImage"), System.Drawing.Image)
        Me.pnlExcel_Columns_CurrentColumn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_Columns_CurrentColumn.Location = New System.Drawing.Point(231, 121)
        Me.pnlExcel_Columns_CurrentColumn.Name = "pnlExcel_Columns_CurrentColumn"
        Me.pnlExcel_Columns_CurrentColumn.Size = New System.Drawing.Size(213, 55)
        Me.pnlExcel_Columns_CurrentColumn.TabIndex = 6
        '
        'pnlExcel_Columns_ExactColumn
        '
        Me.pnlExcel_Columns_ExactColumn.BackgroundImage = CType(resources.GetObject("pnlExcel_Columns_ExactColumn.BackgroundImage"), System.Drawing.Image)
        Me.pnlExcel_Columns_ExactColumn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_Columns_ExactColumn.Location = New System.Drawing.Point(231, 60)
        Me.pnlExcel_Columns_ExactColumn.Name = "pnlExcel_Columns_ExactColumn"
        Me.pnlExcel_Columns_ExactColumn.Size = New System.Drawing.Size(213, 55)
        Me.pnlExcel_Columns_ExactColumn.TabIndex = 5
        '
        'pnlExcel_Rows_RowRange
        '
        Me.pnlExcel_Rows_RowRange.BackgroundImage = CType(resources.GetObject("pnlExcel_Rows_RowRange.BackgroundImage"), System.Drawing.Image)
        Me.pnlExcel_Rows_RowRange.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_Rows_RowRange.Location = New System.Drawing.Point(450, 182)
        Me.pnlExcel_Rows_RowRange.Name = "pnlExcel_Rows_RowRange"
        Me.pnlExcel_Rows_RowRange.Size = New System.Drawing.Size(213, 55)
        Me.pnlExcel_Rows_RowRange.TabIndex = 7
        '
        'pnlExcel_Rows_CurrentRow
        '
        Me.pnlExcel_Rows_CurrentRow.BackgroundImage = CType(resources.GetObject("pnlExcel_Rows_CurrentRow.BackgroundImage"), System.Drawing.Image)
        Me.pnlExcel_Rows_CurrentRow.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_Rows_CurrentRow.Location = New System.Drawing.Point(450, 121)
        Me.pnlExcel_Rows_CurrentRow.Name = "pnlExcel_Rows_CurrentRow"
        Me.pnlExcel_Rows_CurrentRow.Size = New System.Drawing.Size(213, 55)
        Me.pnlExcel_Rows_CurrentRow.TabIndex = 6
        '
        'pnlExcel_Rows_ExactRow
        '
        Me.pnlExcel_Rows_ExactRow.BackgroundImage = CType(resources.GetObject("pnlExcel_Rows_ExactRow.BackgroundImage"), System.Drawing.Image)
        Me.pnlExcel_Rows_ExactRow.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_Rows_ExactRow.Location = New System.Drawing.Point(450, 60)
        Me.pnlExcel_Rows_ExactRow.Name = "pnlExcel_Rows_ExactRow"
        Me.pnlExcel_Rows_ExactRow.Size = New System.Drawing.Size(213, 55)
        Me.pnlExcel_Rows_ExactRow.TabIndex = 5
        '
        'pnlMenuTopBorder
        '
        Me.pnlMenuTopBorder.BackgroundImage = CType(resources.GetObject("pnlMenuTopBorder.BackgroundImage"), System.Drawing.Image)
        Me.pnlMenuTopBorder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlMenuTopBorder.Location = New System.Drawing.Point(12, 12)
        Me.pnlMenuTopBorder.Name = "pnlMenuTopBorder"
        Me.pnlMenuTopBorder.Size = New System.Drawing.Size(213, 11)
        Me.pnlMenuTopBorder.TabIndex = 8
        '
        'pnlMenuBottomBorder
        '
        Me.pnlMenuBottomBorder.BackgroundImage = CType(resources.GetObject("pnlMenuBottomBorder.BackgroundImage"), System.Drawing.Image)
        Me.pnlMenuBottomBorder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlMenuBottomBorder.Location = New System.Drawing.Point(12, 593)
        Me.pnlMenuBottomBorder.Name = "pnlMenuBottomBorder"
        Me.pnlMenuBottomBorder.Size = New System.Drawing.Size(213, 11)
        Me.pnlMenuBottomBorder.TabIndex = 9
        '
        'pnlExcel_Cells_NamedRange
        '
        Me.pnlExcel_Cells_NamedRange.BackgroundImage = CType(resources.GetObject("pnlExcel_Cells_NamedRange.BackgroundImage"), System.Drawing.Image)
        Me.pnlExcel_Cells_NamedRange.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_Cells_NamedRange.Location = New System.Drawing.Point(12, 260)
        Me.pnlExcel_Cells_NamedRange.Name = "pnlExcel_Cells_NamedRange"
        Me.pnlExcel_Cells_NamedRange.Size = New System.Drawing.Size(213, 55)
        Me.pnlExcel_Cells_NamedRange.TabIndex = 5
        '
        'pnlExcel_Cells_CellRangeDivider
        '
        Me.pnlExcel_Cells_CellRangeDivider.BackgroundImage = CType(resources.GetObject("pnlExcel_Cells_CellRangeDivider.BackgroundImage"), System.Drawing.Image)
        Me.pnlExcel_Cells_CellRangeDivider.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_Cells_CellRangeDivider.Location = New System.Drawing.Point(12, 243)
        Me.pnlExcel_Cells_CellRangeDivider.Name = "pnlExcel_Cells_CellRangeDivider"
        Me.pnlExcel_Cells_CellRangeDivider.Size = New System.Drawing.Size(213, 11)
        Me.pnlExcel_Cells_CellRangeDivider.TabIndex = 10
        '
        'pnlHllapi_CursorPosition
        '
        Me.pnlHllapi_CursorPosition.BackgroundImage = CType(resources.GetObject("pnlHllapi_CursorPosition.BackgroundImage"), System.Drawing.Image)
        Me.pnlHllapi_CursorPosition.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlHllapi_CursorPosition.Location = New System.Drawing.Point(231, 410)
        Me.pnlHllapi_CursorPosition.Name = "pnlHllapi_CursorPosition"
        Me.pnlHllapi_CursorPosition.Size = New System.Drawing.Size(213, 55)
        Me.pnlHllapi_CursorPosition.TabIndex = 12
        '
        'pnlHllapi_ExactPosition
        '
        Me.pnlHllapi_ExactPosition.BackgroundImage = CType(resources.GetObject("pnlHllapi_ExactPosition.BackgroundImage"), System.Drawing.Image)
        Me.pnlHllapi_ExactPosition.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlHllapi_ExactPosition.Location = New System.Drawing.Point(231, 349)
        Me.pnlHllapi_ExactPosition.Name = "pnlHllapi_ExactPosition"
        Me.pnlHllapi_ExactPosition.Size = New System.Drawing.Size(213, 55)
        Me.pnlHllapi_ExactPosition.TabIndex = 11
        '
        'pnlWebTable_HighlightedTarget
        '
        Me.pnlWebTable_HighlightedTarget.BackgroundImage = My.Resources.WebTable_HighlightedTarget
        Me.pnlWebTable_HighlightedTarget.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlWebTable_HighlightedTarget.Location = New System.Drawing.Point(450, 488)
        Me.pnlWebTable_HighlightedTarget.Name = "pnlWebTable_HighlightedTarget"
        Me.pnlWebTable_HighlightedTarget.Size = New System.Drawing.Size(239, 55)
        Me.pnlWebTable_HighlightedTarget.TabIndex = 10
        '
        'pnlWebTable_ExactTarget
        '
        Me.pnlWebTable_ExactTarget.BackgroundImage = My.Resources.WebTable_ExactTarget
        Me.pnlWebTable_ExactTarget.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlWebTable_ExactTarget.Location = New System.Drawing.Point(450, 427)
        Me.pnlWebTable_ExactTarget.Name = "pnlWebTable_ExactTarget"
        Me.pnlWebTable_ExactTarget.Size = New System.Drawing.Size(239, 55)
        Me.pnlWebTable_ExactTarget.TabIndex = 9
        '
        'pnlWebTable_Table
        '
        Me.pnlWebTable_Table.BackgroundImage = My.Resources.WebTable_Table
        Me.pnlWebTable_Table.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlWebTable_Table.Location = New System.Drawing.Point(450, 349)
        Me.pnlWebTable_Table.Name = "pnlWebTable_Table"
        Me.pnlWebTable_Table.Size = New System.Drawing.Size(239, 55)
        Me.pnlWebTable_Table.TabIndex = 8
        '
        'pnlWebTable_TableDivider
        '
        Me.pnlWebTable_TableDivider.BackgroundImage = My.Resources.Menu_Divider_Wide
        Me.pnlWebTable_TableDivider.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlWebTable_TableDivider.Location = New System.Drawing.Point(450, 410)
        Me.pnlWebTable_TableDivider.Name = "pnlWebTable_TableDivider"
        Me.pnlWebTable_TableDivider.Size = New System.Drawing.Size(239, 11)
        Me.pnlWebTable_TableDivider.TabIndex = 11
        '
        'pnlImages_OpenImage
        '
        Me.pnlImages_OpenImage.BackgroundImage = My.Resources.Images_OpenImage
        Me.pnlImages_OpenImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlImages_OpenImage.Location = New System.Drawing.Point(685, 121)
        Me.pnlImages_OpenImage.Name = "pnlImages_OpenImage"
        Me.pnlImages_OpenImage.Size = New System.Drawing.Size(213, 55)
        Me.pnlImages_OpenImage.TabIndex = 14
        '
        'pnlimages_ImageFile
        '
        Me.pnlimages_ImageFile.BackgroundImage = CType(resources.GetObject("pnlimages_ImageFile.BackgroundImage"), System.Drawing.Image)
        Me.pnlimages_ImageFile.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlimages_ImageFile.Location = New System.Drawing.Point(685, 60)
        Me.pnlimages_ImageFile.Name = "pnlimages_ImageFile"
        Me.pnlimages_ImageFile.Size = New System.Drawing.Size(213, 55)
        Me.pnlimages_ImageFile.TabIndex = 13
        '
        'frmDropZoneSubMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(988, 631)
        Me.Controls.Add(Me.pnlImages_OpenImage)
        Me.Controls.Add(Me.pnlimages_ImageFile)
        Me.Controls.Add(Me.pnlWebTable_TableDivider)
        Me.Controls.Add(Me.pnlWebTable_HighlightedTarget)
        Me.Controls.Add(Me.pnlHllapi_CursorPosition)
        Me.Controls.Add(Me.pnlWebTable_ExactTarget)
        Me.Controls.Add(Me.pnlHllapi_ExactPosition)
        Me.Controls.Add(Me.pnlWebTable_Table)
        Me.Controls.Add(Me.pnlExcel_Cells_CellRangeDivider)
        Me.Controls.Add(Me.pnlExcel_Cells_NamedRange)
        Me.Controls.Add(Me.pnlMenuBottomBorder)
        Me.Controls.Add(Me.pnlMenuTopBorder)
        Me.Controls.Add(Me.pnlExcel_Rows_RowRange)
        Me.Controls.Add(Me.pnlExcel_Columns_ColumnRange)
        Me.Controls.Add(Me.pnlExcel_Rows_CurrentRow)
        Me.Controls.Add(Me.pnlExcel_Rows_ExactRow)
        Me.Controls.Add(Me.pnlExcel_Cells_CellRange)
        Me.Controls.Add(Me.pnlExcel_Columns_CurrentColumn)
        Me.Controls.Add(Me.pnlExcel_Columns_ExactColumn)
        Me.Controls.Add(Me.pnlExcel_Cells_CurrentCell)
        Me.Controls.Add(Me.pnlExcel_Cells_ExactCell)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDropZoneSubMenu"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlExcel_Cells_CellRange As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_Cells_CurrentCell As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_Cells_ExactCell As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_Columns_ColumnRange As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_Columns_CurrentColumn As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_Columns_ExactColumn As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_Rows_RowRange As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_Rows_CurrentRow As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_Rows_ExactRow As System.Windows.Forms.Panel
    Friend WithEvents pnlMenuTopBorder As System.Windows.Forms.Panel
    Friend WithEvents pnlMenuBottomBorder As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_Cells_NamedRange As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_Cells_CellRangeDivider As System.Windows.Forms.Panel
    Friend WithEvents pnlHllapi_CursorPosition As System.Windows.Forms.Panel
    Friend WithEvents pnlHllapi_ExactPosition As System.Windows.Forms.Panel
    Friend WithEvents pnlWebTable_HighlightedTarget As System.Windows.Forms.Panel
    Friend WithEvents pnlWebTable_ExactTarget As System.Windows.Forms.Panel
    Friend WithEvents pnlWebTable_Table As System.Windows.Forms.Panel
    Friend WithEvents pnlWebTable_TableDivider As System.Windows.Forms.Panel
    Friend WithEvents pnlImages_OpenImage As System.Windows.Forms.Panel
    Friend WithEvents pnlimages_ImageFile As System.Windows.Forms.Panel
End Class
