<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataImportWizard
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
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.pnlDataSource = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboDataSource = New System.Windows.Forms.ComboBox()
        Me.btnBrowseSourceFile = New System.Windows.Forms.Button()
        Me.txtSourceFilePath = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.pnlWelcome = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnlSheets = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboSheets = New System.Windows.Forms.ComboBox()
        Me.pnlDataSource.SuspendLayout()
        Me.pnlWelcome.SuspendLayout()
        Me.pnlSheets.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(609, 361)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.Location = New System.Drawing.Point(481, 361)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 2
        Me.btnNext.Text = "Next"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBack.Location = New System.Drawing.Point(400, 361)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(75, 23)
        Me.btnBack.TabIndex = 3
        Me.btnBack.Text = "Back"
        Me.btnBack.UseVisualStyleBackColor = True
        '
        'pnlDataSource
        '
        Me.pnlDataSource.Controls.Add(Me.Label1)
        Me.pnlDataSource.Controls.Add(Me.cboDataSource)
        Me.pnlDataSource.Controls.Add(Me.btnBrowseSourceFile)
        Me.pnlDataSource.Controls.Add(Me.txtSourceFilePath)
        Me.pnlDataSource.Controls.Add(Me.Label2)
        Me.pnlDataSource.Location = New System.Drawing.Point(12, 99)
        Me.pnlDataSource.Name = "pnlDataSource"
        Me.pnlDataSource.Size = New System.Drawing.Size(673, 101)
        Me.pnlDataSource.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(149, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Select the type of source file:"
        '
        'cboDataSource
        '
        Me.cboDataSource.FormattingEnabled = True
        Me.cboDataSource.Location = New System.Drawing.Point(3, 16)
        Me.cboDataSource.Name = "cboDataSource"
        Me.cboDataSource.Size = New System.Drawing.Size(657, 21)
        Me.cboDataSource.TabIndex = 6
        '
        'btnBrowseSourceFile
        '
        Me.btnBrowseSourceFile.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowseSourceFile.Location = New System.Drawing.Point(636, 66)
        Me.btnBrowseSourceFile.Name = "btnBrowseSourceFile"
        Me.btnBrowseSourceFile.Size = New System.Drawing.Size(24, 20)
        Me.btnBrowseSourceFile.TabIndex = 5
        Me.btnBrowseSourceFile.Text = "..."
        Me.btnBrowseSourceFile.UseVisualStyleBackColor = True
        '
        'txtSourceFilePath
        '
        Me.txtSourceFilePath.Location = New System.Drawing.Point(3, 66)
        Me.txtSourceFilePath.Name = "txtSourceFilePath"
        Me.txtSourceFilePath.Size = New System.Drawing.Size(627, 21)
        Me.txtSourceFilePath.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(172, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Select the name of the source file:"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'pnlWelcome
        '
        Me.pnlWelcome.Controls.Add(Me.Label3)
        Me.pnlWelcome.Location = New System.Drawing.Point(12, 12)
        Me.pnlWelcome.Name = "pnlWelcome"
        Me.pnlWelcome.Size = New System.Drawing.Size(673, 67)
        Me.pnlWelcome.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(14, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(242, 16)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Welcome to the data import wizard!"
        '
        'pnlSheets
        '
        Me.pnlSheets.Controls.Add(Me.Label4)
        Me.pnlSheets.Controls.Add(Me.cboSheets)
        Me.pnlSheets.Location = New System.Drawing.Point(12, 206)
        Me.pnlSheets.Name = "pnlSheets"
        Me.pnlSheets.Size = New System.Drawing.Size(673, 54)
        Me.pnlSheets.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Select a Sheet:"
        '
        'cboSheets
        '
        Me.cboSheets.FormattingEnabled = True
        Me.cboSheets.Location = New System.Drawing.Point(6, 21)
        Me.cboSheets.Name = "cboSheets"
        Me.cboSheets.Size = New System.Drawing.Size(657, 21)
        Me.cboSheets.TabIndex = 8
        '
        'frmDataImportWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(696, 396)
        Me.Controls.Add(Me.pnlSheets)
        Me.Controls.Add(Me.pnlWelcome)
        Me.Controls.Add(Me.pnlDataSource)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmDataImportWizard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Data Import Wizard"
        Me.pnlDataSource.ResumeLayout(False)
        Me.pnlDataSource.PerformLayout()
        Me.pnlWelcome.ResumeLayout(False)
        Me.pnlWelcome.PerformLayout()
        Me.pnlSheets.ResumeLayout(False)
        Me.pnlSheets.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnCancel As Button
    Friend WithEvents btnNext As Button
    Friend WithEvents btnBack As Button
    Friend WithEvents pnlDataSource As Panel
    Friend WithEvents txtSourceFilePath As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents pnlWelcome As Panel
    Friend WithEvents Label3 As Label
    Friend WithEvents btnBrowseSourceFile As Button
    Friend WithEvents pnlSheets As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents cboDataSource As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents cboSheets As ComboBox
End Class
