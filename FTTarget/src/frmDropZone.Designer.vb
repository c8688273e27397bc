<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDropZone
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDropZone))
        Me.pnlPDF_AdobeAcrobat = New System.Windows.Forms.Panel()
        Me.pnlHllapi_ScreenDivider = New System.Windows.Forms.Panel()
        Me.pnlExcel_SheetsDivider = New System.Windows.Forms.Panel()
        Me.pnlExcel_ExcelDivider = New System.Windows.Forms.Panel()
        Me.pnlMenuBottomBorder = New System.Windows.Forms.Panel()
        Me.pnlMenuTopBorder = New System.Windows.Forms.Panel()
        Me.pnlExcel_Excel = New System.Windows.Forms.Panel()
        Me.pnlHllapi_ExactPosition = New System.Windows.Forms.Panel()
        Me.pnlExcel_Sheets = New System.Windows.Forms.Panel()
        Me.pnlExcel_Workbook = New System.Windows.Forms.Panel()
        Me.pnlExcel_Rows = New System.Windows.Forms.Panel()
        Me.pnlExcel_Columns = New System.Windows.Forms.Panel()
        Me.pnlExcel_Cells = New System.Windows.Forms.Panel()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.pnlHllapi_Screen = New System.Windows.Forms.Panel()
        Me.pnlHllapi_CursorPosition = New System.Windows.Forms.Panel()
        Me.pnlPDF_AdobeDivider = New System.Windows.Forms.Panel()
        Me.pnlPDF_PDFDocument = New System.Windows.Forms.Panel()
        Me.pnlPDF_AdobeReader = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'pnlPDF_AdobeAcrobat
        '
        Me.pnlPDF_AdobeAcrobat.BackgroundImage = My.Resources.Resources.PDF_AdobeAcrobat
        Me.pnlPDF_AdobeAcrobat.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlPDF_AdobeAcrobat.Location = New System.Drawing.Point(450, 80)
        Me.pnlPDF_AdobeAcrobat.Name = "pnlPDF_AdobeAcrobat"
        Me.pnlPDF_AdobeAcrobat.Size = New System.Drawing.Size(213, 55)
        Me.pnlPDF_AdobeAcrobat.TabIndex = 7
        '
        'pnlHllapi_ScreenDivider
        '
        Me.pnlHllapi_ScreenDivider.BackgroundImage = My.Resources.Resources.Menu_Divider
        Me.pnlHllapi_ScreenDivider.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlHllapi_ScreenDivider.Location = New System.Drawing.Point(231, 141)
        Me.pnlHllapi_ScreenDivider.Name = "pnlHllapi_ScreenDivider"
        Me.pnlHllapi_ScreenDivider.Size = New System.Drawing.Size(213, 15)
        Me.pnlHllapi_ScreenDivider.TabIndex = 10
        '
        'pnlExcel_SheetsDivider
        '
        Me.pnlExcel_SheetsDivider.BackgroundImage = My.Resources.Resources.Menu_Divider
        Me.pnlExcel_SheetsDivider.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_SheetsDivider.Location = New System.Drawing.Point(12, 284)
        Me.pnlExcel_SheetsDivider.Name = "pnlExcel_SheetsDivider"
        Me.pnlExcel_SheetsDivider.Size = New System.Drawing.Size(213, 15)
        Me.pnlExcel_SheetsDivider.TabIndex = 10
        '
        'pnlExcel_ExcelDivider
        '
        Me.pnlExcel_ExcelDivider.BackgroundImage = My.Resources.Resources.Menu_Divider
        Me.pnlExcel_ExcelDivider.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_ExcelDivider.Location = New System.Drawing.Point(12, 141)
        Me.pnlExcel_ExcelDivider.Name = "pnlExcel_ExcelDivider"
        Me.pnlExcel_ExcelDivider.Size = New System.Drawing.Size(213, 15)
        Me.pnlExcel_ExcelDivider.TabIndex = 9
        '
        'pnlMenuBottomBorder
        '
        Me.pnlMenuBottomBorder.BackgroundImage = My.Resources.Resources.Menu_TopBottomBorder
        Me.pnlMenuBottomBorder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlMenuBottomBorder.Location = New System.Drawing.Point(12, 488)
        Me.pnlMenuBottomBorder.Name = "pnlMenuBottomBorder"
        Me.pnlMenuBottomBorder.Size = New System.Drawing.Size(213, 11)
        Me.pnlMenuBottomBorder.TabIndex = 8
        '
        'pnlMenuTopBorder
        '
        Me.pnlMenuTopBorder.BackgroundImage = My.Resources.Resources.Menu_TopBottomBorder
        Me.pnlMenuTopBorder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlMenuTopBorder.Location = New System.Drawing.Point(12, 63)
        Me.pnlMenuTopBorder.Name = "pnlMenuTopBorder"
        Me.pnlMenuTopBorder.Size = New System.Drawing.Size(213, 11)
        Me.pnlMenuTopBorder.TabIndex = 7
        '
        'pnlExcel_Excel
        '
        Me.pnlExcel_Excel.BackgroundImage = My.Resources.Resources.Excel_Excel
        Me.pnlExcel_Excel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_Excel.Location = New System.Drawing.Point(12, 80)
        Me.pnlExcel_Excel.Name = "pnlExcel_Excel"
        Me.pnlExcel_Excel.Size = New System.Drawing.Size(213, 55)
        Me.pnlExcel_Excel.TabIndex = 6
        '
        'pnlHllapi_ExactPosition
        '
        Me.pnlHllapi_ExactPosition.BackgroundImage = My.Resources.Resources.Hllapi_ExactPosition
        Me.pnlHllapi_ExactPosition.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlHllapi_ExactPosition.Location = New System.Drawing.Point(231, 162)
        Me.pnlHllapi_ExactPosition.Name = "pnlHllapi_ExactPosition"
        Me.pnlHllapi_ExactPosition.Size = New System.Drawing.Size(213, 55)
        Me.pnlHllapi_ExactPosition.TabIndex = 1
        '
        'pnlExcel_Sheets
        '
        Me.pnlExcel_Sheets.BackgroundImage = My.Resources.Resources.Excel_Sheets
        Me.pnlExcel_Sheets.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_Sheets.Location = New System.Drawing.Point(12, 223)
        Me.pnlExcel_Sheets.Name = "pnlExcel_Sheets"
        Me.pnlExcel_Sheets.Size = New System.Drawing.Size(213, 55)
        Me.pnlExcel_Sheets.TabIndex = 6
        '
        'pnlExcel_Workbook
        '
        Me.pnlExcel_Workbook.BackgroundImage = CType(resources.GetObject("pnlExcel_Workbook.BackgroundImage"), System.Drawing.Image)
        Me.pnlExcel_Workbook.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_Workbook.Location = New System.Drawing.Point(12, 162)
        Me.pnlExcel_Workbook.Name = "pnlExcel_Workbook"
        Me.pnlExcel_Workbook.Size = New System.Drawing.Size(213, 55)
        Me.pnlExcel_Workbook.TabIndex = 5
        '
        'pnlExcel_Rows
        '
        Me.pnlExcel_Rows.BackgroundImage = My.Resources.Resources.Excel_Rows
        Me.pnlExcel_Rows.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_Rows.Location = New System.Drawing.Point(12, 427)
        Me.pnlExcel_Rows.Name = "pnlExcel_Rows"
        Me.pnlExcel_Rows.Size = New System.Drawing.Size(213, 55)
        Me.pnlExcel_Rows.TabIndex = 3
        '
        'pnlExcel_Columns
        '
        Me.pnlExcel_Columns.BackgroundImage = My.Resources.Resources.Excel_Columns
        Me.pnlExcel_Columns.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_Columns.Location = New System.Drawing.Point(12, 366)
        Me.pnlExcel_Columns.Name = "pnlExcel_Columns"
        Me.pnlExcel_Columns.Size = New System.Drawing.Size(213, 55)
        Me.pnlExcel_Columns.TabIndex = 3
        '
        'pnlExcel_Cells
        '
        Me.pnlExcel_Cells.BackgroundImage = My.Resources.Resources.Excel_Cells
        Me.pnlExcel_Cells.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlExcel_Cells.Location = New System.Drawing.Point(12, 305)
        Me.pnlExcel_Cells.Name = "pnlExcel_Cells"
        Me.pnlExcel_Cells.Size = New System.Drawing.Size(213, 55)
        Me.pnlExcel_Cells.TabIndex = 2
        '
        'pnlHeader
        '
        Me.pnlHeader.AutoSize = True
        Me.pnlHeader.BackgroundImage = My.Resources.Resources.Header
        Me.pnlHeader.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlHeader.Location = New System.Drawing.Point(12, 12)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(213, 45)
        Me.pnlHeader.TabIndex = 3
        '
        'pnlHllapi_Screen
        '
        Me.pnlHllapi_Screen.BackgroundImage = My.Resources.Resources.Hllapi_Screen
        Me.pnlHllapi_Screen.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlHllapi_Screen.Location = New System.Drawing.Point(231, 80)
        Me.pnlHllapi_Screen.Name = "pnlHllapi_Screen"
        Me.pnlHllapi_Screen.Size = New System.Drawing.Size(213, 55)
        Me.pnlHllapi_Screen.TabIndex = 1
        '
        'pnlHllapi_CursorPosition
        '
        Me.pnlHllapi_CursorPosition.BackgroundImage = My.Resources.Resources.Hllapi_CursorPosition
        Me.pnlHllapi_CursorPosition.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlHllapi_CursorPosition.Location = New System.Drawing.Point(231, 223)
        Me.pnlHllapi_CursorPosition.Name = "pnlHllapi_CursorPosition"
        Me.pnlHllapi_CursorPosition.Size = New System.Drawing.Size(213, 55)
        Me.pnlHllapi_CursorPosition.TabIndex = 0
        '
        'pnlPDF_AdobeDivider
        '
        Me.pnlPDF_AdobeDivider.BackgroundImage = My.Resources.Resources.Menu_Divider
        Me.pnlPDF_AdobeDivider.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlPDF_AdobeDivider.Location = New System.Drawing.Point(450, 141)
        Me.pnlPDF_AdobeDivider.Name = "pnlPDF_AdobeDivider"
        Me.pnlPDF_AdobeDivider.Size = New System.Drawing.Size(213, 15)
        Me.pnlPDF_AdobeDivider.TabIndex = 10
        '
        'pnlPDF_PDFDocument
        '
        Me.pnlPDF_PDFDocument.BackgroundImage = My.Resources.Resources.PDF_PDFDocument
        Me.pnlPDF_PDFDocument.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlPDF_PDFDocument.Location = New System.Drawing.Point(450, 162)
        Me.pnlPDF_PDFDocument.Name = "pnlPDF_PDFDocument"
        Me.pnlPDF_PDFDocument.Size = New System.Drawing.Size(213, 55)
        Me.pnlPDF_PDFDocument.TabIndex = 6
        '
        'pnlPDF_AdobeReader
        '
        Me.pnlPDF_AdobeReader.BackgroundImage = My.Resources.Resources.PDF_AdobeReader
        Me.pnlPDF_AdobeReader.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlPDF_AdobeReader.Location = New System.Drawing.Point(482, 41)
        Me.pnlPDF_AdobeReader.Name = "pnlPDF_AdobeReader"
        Me.pnlPDF_AdobeReader.Size = New System.Drawing.Size(213, 55)
        Me.pnlPDF_AdobeReader.TabIndex = 8
        '
        'frmDropZone
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(768, 551)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlPDF_AdobeReader)
        Me.Controls.Add(Me.pnlPDF_PDFDocument)
        Me.Controls.Add(Me.pnlPDF_AdobeDivider)
        Me.Controls.Add(Me.pnlPDF_AdobeAcrobat)
        Me.Controls.Add(Me.pnlHllapi_ScreenDivider)
        Me.Controls.Add(Me.pnlExcel_SheetsDivider)
        Me.Controls.Add(Me.pnlExcel_ExcelDivider)
        Me.Controls.Add(Me.pnlMenuBottomBorder)
        Me.Controls.Add(Me.pnlMenuTopBorder)
        Me.Controls.Add(Me.pnlExcel_Excel)
        Me.Controls.Add(Me.pnlHllapi_ExactPosition)
        Me.Controls.Add(Me.pnlExcel_Sheets)
        Me.Controls.Add(Me.pnlExcel_Workbook)
        Me.Controls.Add(Me.pnlExcel_Rows)
        Me.Controls.Add(Me.pnlExcel_Columns)
        Me.Controls.Add(Me.pnlExcel_Cells)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.pnlHllapi_Screen)
        Me.Controls.Add(Me.pnlHllapi_CursorPosition)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmDropZone"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlHllapi_CursorPosition As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_Cells As System.Windows.Forms.Panel
    Friend WithEvents pnlHllapi_Screen As System.Windows.Forms.Panel
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_Columns As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_Rows As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_Workbook As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_Sheets As System.Windows.Forms.Panel
    Friend WithEvents pnlHllapi_ExactPosition As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_Excel As System.Windows.Forms.Panel
    Friend WithEvents pnlMenuTopBorder As System.Windows.Forms.Panel
    Friend WithEvents pnlMenuBottomBorder As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_ExcelDivider As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel_SheetsDivider As System.Windows.Forms.Panel
    Friend WithEvents pnlHllapi_ScreenDivider As System.Windows.Forms.Panel
    Friend WithEvents pnlPDF_AdobeAcrobat As System.Windows.Forms.Panel
    Friend WithEvents pnlPDF_AdobeDivider As System.Windows.Forms.Panel
    Friend WithEvents pnlPDF_PDFDocument As System.Windows.Forms.Panel
    Friend WithEvents pnlPDF_AdobeReader As System.Windows.Forms.Panel
End Class
