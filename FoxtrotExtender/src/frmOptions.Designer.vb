<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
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
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.tabOptions = New System.Windows.Forms.TabControl()
        Me.tpGeneral = New System.Windows.Forms.TabPage()
        Me.pnlGeneral = New System.Windows.Forms.Panel()
        Me.txtScriptProjectVersion = New System.Windows.Forms.TextBox()
        Me.lblScriptProjectVersion = New System.Windows.Forms.Label()
        Me.txtScriptProjectID = New System.Windows.Forms.TextBox()
        Me.lblScriptProjectID = New System.Windows.Forms.Label()
        Me.btnBrowseScriptProject = New System.Windows.Forms.Button()
        Me.lblScriptProject = New System.Windows.Forms.Label()
        Me.txtScriptProjectPath = New System.Windows.Forms.TextBox()
        Me.chkStartWithWindows = New System.Windows.Forms.CheckBox()
        Me.tpButtons = New System.Windows.Forms.TabPage()
        Me.tvwMenuItems = New System.Windows.Forms.TreeView()
        Me.lvwButtons = New System.Windows.Forms.ListView()
        Me.pnlHotButton = New System.Windows.Forms.Panel()
        Me.lblNoMenuItems = New System.Windows.Forms.Label()
        Me.tpUpdates = New System.Windows.Forms.TabPage()
        Me.btnCheckForUpdates = New System.Windows.Forms.Button()
        Me.btnBrowseUpdatePath = New System.Windows.Forms.Button()
        Me.lblUpdatePath = New System.Windows.Forms.Label()
        Me.txtUpdatePath = New System.Windows.Forms.TextBox()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.tabOptions.SuspendLayout()
        Me.tpGeneral.SuspendLayout()
        Me.pnlGeneral.SuspendLayout()
        Me.tpButtons.SuspendLayout()
        Me.pnlHotButton.SuspendLayout()
        Me.tpUpdates.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(526, 344)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 26)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(445, 344)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 26)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(6, 344)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 26)
        Me.btnHelp.TabIndex = 1
        Me.btnHelp.TabStop = False
        Me.btnHelp.Text = "&Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'tabOptions
        '
        Me.tabOptions.Controls.Add(Me.tpGeneral)
        Me.tabOptions.Controls.Add(Me.tpButtons)
        Me.tabOptions.Controls.Add(Me.tpUpdates)
        Me.tabOptions.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabOptions.Location = New System.Drawing.Point(6, 12)
        Me.tabOptions.Name = "tabOptions"
        Me.tabOptions.SelectedIndex = 0
        Me.tabOptions.Size = New System.Drawing.Size(595, 326)
        Me.tabOptions.TabIndex = 4
        '
        'tpGeneral
        '
        Me.tpGeneral.Controls.Add(Me.pnlGeneral)
        Me.tpGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tpGeneral.Name = "tpGeneral"
        Me.tpGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.tpGeneral.Size = New System.Drawing.Size(587, 300)
        Me.tpGeneral.TabIndex = 0
        Me.tpGeneral.Text = "General"
        Me.tpGeneral.UseVisualStyleBackColor = True
        '
        'pnlGeneral
        '
        Me.pnlGeneral.Controls.Add(Me.txtScriptProjectVersion)
        Me.pnlGeneral.Controls.Add(Me.lblScriptProjectVersion)
        Me.pnlGeneral.Controls.Add(Me.txtScriptProjectID)
        Me.pnlGeneral.Controls.Add(Me.lblScriptProjectID)
        Me.pnlGeneral.Controls.Add(Me.btnBrowseScriptProject)
        Me.pnlGeneral.Controls.Add(Me.lblScriptProject)
        Me.pnlGeneral.Controls.Add(Me.txtScriptProjectPath)
        Me.pnlGeneral.Controls.Add(Me.chkStartWithWindows)
        Me.pnlGeneral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGeneral.Location = New System.Drawing.Point(3, 3)
        Me.pnlGeneral.Name = "pnlGeneral"
        Me.pnlGeneral.Size = New System.Drawing.Size(581, 294)
        Me.pnlGeneral.TabIndex = 10
        '
        'txtScriptProjectVersion
        '
        Me.txtScriptProjectVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScriptProjectVersion.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtScriptProjectVersion.ForeColor = System.Drawing.SystemColors.GrayText
        Me.txtScriptProjectVersion.Location = New System.Drawing.Point(18, 168)
        Me.txtScriptProjectVersion.Name = "txtScriptProjectVersion"
        Me.txtScriptProjectVersion.ReadOnly = True
        Me.txtScriptProjectVersion.Size = New System.Drawing.Size(65, 21)
        Me.txtScriptProjectVersion.TabIndex = 12
        '
        'lblScriptProjectVersion
        '
        Me.lblScriptProjectVersion.AutoSize = True
        Me.lblScriptProjectVersion.Location = New System.Drawing.Point(15, 152)
        Me.lblScriptProjectVersion.Name = "lblScriptProjectVersion"
        Me.lblScriptProjectVersion.Size = New System.Drawing.Size(86, 13)
        Me.lblScriptProjectVersion.TabIndex = 11
        Me.lblScriptProjectVersion.Text = "Version Number:"
        '
        'txtScriptProjectID
        '
        Me.txtScriptProjectID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScriptProjectID.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtScriptProjectID.ForeColor = System.Drawing.SystemColors.GrayText
        Me.txtScriptProjectID.Location = New System.Drawing.Point(18, 116)
        Me.txtScriptProjectID.Name = "txtScriptProjectID"
        Me.txtScriptProjectID.ReadOnly = True
        Me.txtScriptProjectID.Size = New System.Drawing.Size(507, 21)
        Me.txtScriptProjectID.TabIndex = 10
        '
        'lblScriptProjectID
        '
        Me.lblScriptProjectID.AutoSize = True
        Me.lblScriptProjectID.Location = New System.Drawing.Point(15, 100)
        Me.lblScriptProjectID.Name = "lblScriptProjectID"
        Me.lblScriptProjectID.Size = New System.Drawing.Size(89, 13)
        Me.lblScriptProjectID.TabIndex = 9
        Me.lblScriptProjectID.Text = "Script Project ID:"
        '
        'btnBrowseScriptProject
        '
        Me.btnBrowseScriptProject.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowseScriptProject.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowseScriptProject.Location = New System.Drawing.Point(531, 62)
        Me.btnBrowseScriptProject.Name = "btnBrowseScriptProject"
        Me.btnBrowseScriptProject.Size = New System.Drawing.Size(22, 21)
        Me.btnBrowseScriptProject.TabIndex = 7
        Me.btnBrowseScriptProject.Text = "..."
        Me.btnBrowseScriptProject.UseVisualStyleBackColor = True
        '
        'lblScriptProject
        '
        Me.lblScriptProject.AutoSize = True
        Me.lblScriptProject.Location = New System.Drawing.Point(15, 46)
        Me.lblScriptProject.Name = "lblScriptProject"
        Me.lblScriptProject.Size = New System.Drawing.Size(75, 13)
        Me.lblScriptProject.TabIndex = 8
        Me.lblScriptProject.Text = "Script Project:"
        '
        'txtScriptProjectPath
        '
        Me.txtScriptProjectPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScriptProjectPath.Location = New System.Drawing.Point(18, 62)
        Me.txtScriptProjectPath.Name = "txtScriptProjectPath"
        Me.txtScriptProjectPath.Size = New System.Drawing.Size(507, 21)
        Me.txtScriptProjectPath.TabIndex = 5
        '
        'chkStartWithWindows
        '
        Me.chkStartWithWindows.AutoSize = True
        Me.chkStartWithWindows.Location = New System.Drawing.Point(18, 15)
        Me.chkStartWithWindows.Name = "chkStartWithWindows"
        Me.chkStartWithWindows.Size = New System.Drawing.Size(119, 17)
        Me.chkStartWithWindows.TabIndex = 6
        Me.chkStartWithWindows.Text = "Start with Windows"
        Me.chkStartWithWindows.UseVisualStyleBackColor = True
        '
        'tpButtons
        '
        Me.tpButtons.Controls.Add(Me.tvwMenuItems)
        Me.tpButtons.Controls.Add(Me.lvwButtons)
        Me.tpButtons.Controls.Add(Me.pnlHotButton)
        Me.tpButtons.Location = New System.Drawing.Point(4, 22)
        Me.tpButtons.Name = "tpButtons"
        Me.tpButtons.Padding = New System.Windows.Forms.Padding(3)
        Me.tpButtons.Size = New System.Drawing.Size(587, 300)
        Me.tpButtons.TabIndex = 1
        Me.tpButtons.Text = "Buttons"
        Me.tpButtons.UseVisualStyleBackColor = True
        '
        'tvwMenuItems
        '
        Me.tvwMenuItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvwMenuItems.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwMenuItems.Location = New System.Drawing.Point(156, 6)
        Me.tvwMenuItems.Name = "tvwMenuItems"
        Me.tvwMenuItems.Size = New System.Drawing.Size(421, 288)
        Me.tvwMenuItems.TabIndex = 2
        '
        'lvwButtons
        '
        Me.lvwButtons.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvwButtons.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwButtons.Location = New System.Drawing.Point(6, 6)
        Me.lvwButtons.Name = "lvwButtons"
        Me.lvwButtons.Size = New System.Drawing.Size(144, 288)
        Me.lvwButtons.TabIndex = 1
        Me.lvwButtons.UseCompatibleStateImageBehavior = False
        '
        'pnlHotButton
        '
        Me.pnlHotButton.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlHotButton.BackColor = System.Drawing.SystemColors.Window
        Me.pnlHotButton.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHotButton.Controls.Add(Me.lblNoMenuItems)
        Me.pnlHotButton.Location = New System.Drawing.Point(156, 6)
        Me.pnlHotButton.Name = "pnlHotButton"
        Me.pnlHotButton.Size = New System.Drawing.Size(421, 288)
        Me.pnlHotButton.TabIndex = 4
        '
        'lblNoMenuItems
        '
        Me.lblNoMenuItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNoMenuItems.AutoSize = True
        Me.lblNoMenuItems.Location = New System.Drawing.Point(111, 72)
        Me.lblNoMenuItems.Name = "lblNoMenuItems"
        Me.lblNoMenuItems.Size = New System.Drawing.Size(225, 13)
        Me.lblNoMenuItems.TabIndex = 0
        Me.lblNoMenuItems.Text = "There is no menu associated with this button."
        '
        'tpUpdates
        '
        Me.tpUpdates.Controls.Add(Me.btnCheckForUpdates)
        Me.tpUpdates.Controls.Add(Me.btnBrowseUpdatePath)
        Me.tpUpdates.Controls.Add(Me.lblUpdatePath)
        Me.tpUpdates.Controls.Add(Me.txtUpdatePath)
        Me.tpUpdates.Location = New System.Drawing.Point(4, 22)
        Me.tpUpdates.Name = "tpUpdates"
        Me.tpUpdates.Size = New System.Drawing.Size(587, 300)
        Me.tpUpdates.TabIndex = 2
        Me.tpUpdates.Text = "Updates"
        Me.tpUpdates.UseVisualStyleBackColor = True
        '
        'btnCheckForUpdates
        '
        Me.btnCheckForUpdates.Location = New System.Drawing.Point(18, 73)
        Me.btnCheckForUpdates.Name = "btnCheckForUpdates"
        Me.btnCheckForUpdates.Size = New System.Drawing.Size(156, 25)
        Me.btnCheckForUpdates.TabIndex = 12
        Me.btnCheckForUpdates.Text = "Check for updates now"
        Me.btnCheckForUpdates.UseVisualStyleBackColor = True
        '
        'btnBrowseUpdatePath
        '
        Me.btnBrowseUpdatePath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowseUpdatePath.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowseUpdatePath.Location = New System.Drawing.Point(527, 36)
        Me.btnBrowseUpdatePath.Name = "btnBrowseUpdatePath"
        Me.btnBrowseUpdatePath.Size = New System.Drawing.Size(22, 21)
        Me.btnBrowseUpdatePath.TabIndex = 10
        Me.btnBrowseUpdatePath.Text = "..."
        Me.btnBrowseUpdatePath.UseVisualStyleBackColor = True
        '
        'lblUpdatePath
        '
        Me.lblUpdatePath.AutoSize = True
        Me.lblUpdatePath.Location = New System.Drawing.Point(15, 20)
        Me.lblUpdatePath.Name = "lblUpdatePath"
        Me.lblUpdatePath.Size = New System.Drawing.Size(259, 13)
        Me.lblUpdatePath.TabIndex = 11
        Me.lblUpdatePath.Text = "Specify the path to check for Script Project updates:"
        '
        'txtUpdatePath
        '
        Me.txtUpdatePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUpdatePath.Location = New System.Drawing.Point(18, 36)
        Me.txtUpdatePath.Name = "txtUpdatePath"
        Me.txtUpdatePath.Size = New System.Drawing.Size(503, 21)
        Me.txtUpdatePath.TabIndex = 9
        '
        'btnReset
        '
        Me.btnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReset.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReset.Location = New System.Drawing.Point(364, 344)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(75, 26)
        Me.btnReset.TabIndex = 5
        Me.btnReset.Text = "Reset"
        Me.btnReset.UseVisualStyleBackColor = True
        Me.btnReset.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'frmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(609, 376)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.tabOptions)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnHelp)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Options"
        Me.tabOptions.ResumeLayout(False)
        Me.tpGeneral.ResumeLayout(False)
        Me.pnlGeneral.ResumeLayout(False)
        Me.pnlGeneral.PerformLayout()
        Me.tpButtons.ResumeLayout(False)
        Me.pnlHotButton.ResumeLayout(False)
        Me.pnlHotButton.PerformLayout()
        Me.tpUpdates.ResumeLayout(False)
        Me.tpUpdates.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents tabOptions As TabControl
    Friend WithEvents tpGeneral As TabPage
    Friend WithEvents pnlGeneral As Panel
    Friend WithEvents txtScriptProjectVersion As TextBox
    Friend WithEvents lblScriptProjectVersion As Label
    Friend WithEvents txtScriptProjectID As TextBox
    Friend WithEvents lblScriptProjectID As Label
    Friend WithEvents btnBrowseScriptProject As Button
    Friend WithEvents lblScriptProject As Label
    Friend WithEvents txtScriptProjectPath As TextBox
    Friend WithEvents chkStartWithWindows As CheckBox
    Friend WithEvents tpButtons As TabPage
    Friend WithEvents tvwMenuItems As TreeView
    Friend WithEvents lvwButtons As ListView
    Friend WithEvents pnlHotButton As Panel
    Friend WithEvents lblNoMenuItems As Label
    Friend WithEvents tpUpdates As TabPage
    Friend WithEvents btnCheckForUpdates As Button
    Friend WithEvents btnBrowseUpdatePath As Button
    Friend WithEvents lblUpdatePath As Label
    Friend WithEvents txtUpdatePath As TextBox
    Friend WithEvents btnReset As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
End Class
