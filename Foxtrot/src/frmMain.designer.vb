Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Const mintCYTEMEX_FOXTROT_LOGO_LEFT_ADJUST As Integer = 40

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.pnlSplash = New System.Windows.Forms.Panel()
        Me.pnlActivationMessages = New System.Windows.Forms.Panel()
        Me.lblStartupStatus = New System.Windows.Forms.Label()
        Me.picFoxtrotLogo = New System.Windows.Forms.PictureBox()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.tbrSearch = New FOXCommonControls.ccToolbar()
        Me.pnlHome = New System.Windows.Forms.Panel()
        Me.pnlProject = New System.Windows.Forms.Panel()
        Me.pnlDivider = New FOXCommonControls.ccDoubleBufferedPanel()
        Me.ccInfoPanel1 = New FOXCommonControls.ccInfoPanel()
        Me.tbrMain = New FOXCommonControls.ccToolbar()
        Me.ilMain = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tbrDiag = New FOXCommonControls.ccToolbar()
        Me.ucTrialCountdownBar1 = New FOXControls.ucTrialCountdownBar()
        Me.ucNotificationBar1 = New FOXControls.ucNotificationBar()
        Me.ucHomeScreen1 = New FOXControls.ucHomeScreen()
        Me.UcUnpublishedBar1 = New FOXControls.ucUnpublishedBar()
        Me.ucBuilderBar1 = New FOXControls.ucBuilderBar()
        Me.ucProjectBar1 = New FOXControls.ucProjectBar()
        Me.ucRunBar1 = New FOXControls.ucRunBar()
        Me.ucTaskEditor1 = New FOXControls.ucTaskEditor()
        Me.ucItemsView1 = New FOXControls.ucItemsView()
        Me.pnlSplash.SuspendLayout()
        CType(Me.picFoxtrotLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        Me.pnlHome.SuspendLayout()
        Me.pnlProject.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSplash
        '
        Me.pnlSplash.BackColor = System.Drawing.Color.Red
        Me.pnlSplash.Controls.Add(Me.pnlActivationMessages)
        Me.pnlSplash.Controls.Add(Me.lblStartupStatus)
        Me.pnlSplash.Controls.Add(Me.picFoxtrotLogo)
        Me.pnlSplash.Location = New System.Drawing.Point(12, 105)
        Me.pnlSplash.Name = "pnlSplash"
        Me.pnlSplash.Size = New System.Drawing.Size(342, 519)
        Me.pnlSplash.TabIndex = 6
        '
        'pnlActivationMessages
        '
        Me.pnlActivationMessages.Location = New System.Drawing.Point(40, 295)
        Me.pnlActivationMessages.Name = "pnlActivationMessages"
        Me.pnlActivationMessages.Size = New System.Drawing.Size(244, 153)
        Me.pnlActivationMessages.TabIndex = 2
        '
        'lblStartupStatus
        '
        Me.lblStartupStatus.AutoSize = True
        Me.lblStartupStatus.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartupStatus.ForeColor = System.Drawing.Color.White
        Me.lblStartupStatus.Location = New System.Drawing.Point(92, 258)
        Me.lblStartupStatus.Name = "lblStartupStatus"
        Me.lblStartupStatus.Size = New System.Drawing.Size(141, 25)
        Me.lblStartupStatus.TabIndex = 1
        Me.lblStartupStatus.Text = "[Startup Status]"
        '
        'picFoxtrotLogo
        '
        Me.picFoxtrotLogo.BackColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.picFoxtrotLogo.Location = New System.Drawing.Point(38, 117)
        Me.picFoxtrotLogo.Name = "picFoxtrotLogo"
        Me.picFoxtrotLogo.Size = New System.Drawing.Size(247, 116)
        Me.picFoxtrotLogo.TabIndex = 0
        Me.picFoxtrotLogo.TabStop = False
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.pnlMain.Controls.Add(Me.UcUnpublishedBar1)
        Me.pnlMain.Controls.Add(Me.tbrSearch)
        Me.pnlMain.Controls.Add(Me.ucNotificationBar1)
        Me.pnlMain.Controls.Add(Me.pnlHome)
        Me.pnlMain.Controls.Add(Me.pnlProject)
        Me.pnlMain.Controls.Add(Me.tbrMain)
        Me.pnlMain.Location = New System.Drawing.Point(360, 105)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(718, 519)
        Me.pnlMain.TabIndex = 16
        '
        'tbrSearch
        '
        Me.tbrSearch.BackcolorExpanded = System.Drawing.Color.White
        Me.tbrSearch.BackcolorHovered = System.Drawing.Color.DarkBlue
        Me.tbrSearch.BlackedOut = False
        Me.tbrSearch.BlackOutColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.tbrSearch.ColorStyle = FOXCommonControls.ccToolbar.genmToolbarColorStyle.Cooereate
        Me.tbrSearch.ControlCore = Nothing
        Me.tbrSearch.ForecolorExpanded = System.Drawing.Color.Black
        Me.tbrSearch.ForecolorHovered = System.Drawing.Color.White
        Me.tbrSearch.LabelDimmedForecolor = System.Drawing.Color.Gray
        Me.tbrSearch.LabelForecolor = System.Drawing.Color.Gray
        Me.tbrSearch.LineColor = System.Drawing.Color.Gray
        Me.tbrSearch.Location = New System.Drawing.Point(16, 84)
        Me.tbrSearch.MenuBackcolor = System.Drawing.Color.Gray
        Me.tbrSearch.MenuBackcolorHovered = System.Drawing.Color.Blue
        Me.tbrSearch.MenuForecolor = System.Drawing.Color.Black
        Me.tbrSearch.MenuForecolorHovered = System.Drawing.Color.Black
        Me.tbrSearch.MenuLineColor = System.Drawing.Color.Black
        Me.tbrSearch.Name = "tbrSearch"
        Me.tbrSearch.Redraw = True
        Me.tbrSearch.Size = New System.Drawing.Size(685, 33)
        Me.tbrSearch.TabIndex = 35
        '
        'pnlHome
        '
        Me.pnlHome.BackColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pnlHome.Controls.Add(Me.ucHomeScreen1)
        Me.pnlHome.Location = New System.Drawing.Point(31, 155)
        Me.pnlHome.Name = "pnlHome"
        Me.pnlHome.Size = New System.Drawing.Size(655, 128)
        Me.pnlHome.TabIndex = 17
        '
        'pnlProject
        '
        Me.pnlProject.BackColor = System.Drawing.Color.Orange
        Me.pnlProject.Controls.Add(Me.pnlDivider)
        Me.pnlProject.Controls.Add(Me.ucBuilderBar1)
        Me.pnlProject.Controls.Add(Me.ccInfoPanel1)
        Me.pnlProject.Controls.Add(Me.ucProjectBar1)
        Me.pnlProject.Controls.Add(Me.ucRunBar1)
        Me.pnlProject.Controls.Add(Me.ucTaskEditor1)
        Me.pnlProject.Controls.Add(Me.ucItemsView1)
        Me.pnlProject.Location = New System.Drawing.Point(31, 295)
        Me.pnlProject.Name = "pnlProject"
        Me.pnlProject.Size = New System.Drawing.Size(655, 240)
        Me.pnlProject.TabIndex = 32
        '
        'pnlDivider
        '
        Me.pnlDivider.BackColor = System.Drawing.Color.Black
        Me.pnlDivider.Location = New System.Drawing.Point(326, 48)
        Me.pnlDivider.Name = "pnlDivider"
        Me.pnlDivider.Size = New System.Drawing.Size(15, 82)
        Me.pnlDivider.TabIndex = 32
        Me.pnlDivider.Text = "CcDoubleBufferedPanel1"
        '
        'ccInfoPanel1
        '
        Me.ccInfoPanel1.AverageSpeed = "-"
        Me.ccInfoPanel1.BlackedOut = False
        Me.ccInfoPanel1.CompletionTime = ""
        Me.ccInfoPanel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ccInfoPanel1.Location = New System.Drawing.Point(22, 140)
        Me.ccInfoPanel1.Name = "ccInfoPanel1"
        Me.ccInfoPanel1.PerMinute = "-"
        Me.ccInfoPanel1.Redraw = True
        Me.ccInfoPanel1.RunsCompleted = "-"
        Me.ccInfoPanel1.RunsRemaining = "-"
        Me.ccInfoPanel1.Size = New System.Drawing.Size(613, 27)
        Me.ccInfoPanel1.TabIndex = 31
        Me.ccInfoPanel1.Text = "CcInfoPanel1"
        Me.ccInfoPanel1.TimeElapsed = "-"
        Me.ccInfoPanel1.TimeRemaining = "-"
        '
        'tbrMain
        '
        Me.tbrMain.BackcolorExpanded = System.Drawing.Color.White
        Me.tbrMain.BackcolorHovered = System.Drawing.Color.DarkBlue
        Me.tbrMain.BlackedOut = False
        Me.tbrMain.BlackOutColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.tbrMain.ColorStyle = FOXCommonControls.ccToolbar.genmToolbarColorStyle.Cooereate
        Me.tbrMain.ControlCore = Nothing
        Me.tbrMain.ForecolorExpanded = System.Drawing.Color.Black
        Me.tbrMain.ForecolorHovered = System.Drawing.Color.White
        Me.tbrMain.LabelDimmedForecolor = System.Drawing.Color.Gray
        Me.tbrMain.LabelForecolor = System.Drawing.Color.Gray
        Me.tbrMain.LineColor = System.Drawing.Color.Gray
        Me.tbrMain.Location = New System.Drawing.Point(17, 48)
        Me.tbrMain.MenuBackcolor = System.Drawing.Color.Gray
        Me.tbrMain.MenuBackcolorHovered = System.Drawing.Color.Blue
        Me.tbrMain.MenuForecolor = System.Drawing.Color.Black
        Me.tbrMain.MenuForecolorHovered = System.Drawing.Color.Black
        Me.tbrMain.MenuLineColor = System.Drawing.Color.Black
        Me.tbrMain.Name = "tbrMain"
        Me.tbrMain.Redraw = True
        Me.tbrMain.Size = New System.Drawing.Size(684, 30)
        Me.tbrMain.TabIndex = 28
        '
        'ilMain
        '
        Me.ilMain.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ilMain.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilMain.TransparentColor = System.Drawing.Color.Transparent
        '
        'tbrDiag
        '
        Me.tbrDiag.BackcolorExpanded = System.Drawing.Color.White
        Me.tbrDiag.BackcolorHovered = System.Drawing.Color.DarkBlue
        Me.tbrDiag.BlackedOut = False
        Me.tbrDiag.BlackOutColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.tbrDiag.ColorStyle = FOXCommonControls.ccToolbar.genmToolbarColorStyle.Cooereate
        Me.tbrDiag.ControlCore = Nothing
        Me.tbrDiag.ForecolorExpanded = System.Drawing.Color.Black
        Me.tbrDiag.ForecolorHovered = System.Drawing.Color.White
        Me.tbrDiag.LabelDimmedForecolor = System.Drawing.Color.Gray
        Me.tbrDiag.LabelForecolor = System.Drawing.Color.Gray
        Me.tbrDiag.LineColor = System.Drawing.Color.Gray
        Me.tbrDiag.Location = New System.Drawing.Point(12, 12)
        Me.tbrDiag.MenuBackcolor = System.Drawing.Color.Gray
        Me.tbrDiag.MenuBackcolorHovered = System.Drawing.Color.Blue
        Me.tbrDiag.MenuForecolor = System.Drawing.Color.Black
        Me.tbrDiag.MenuForecolorHovered = System.Drawing.Color.Black
        Me.tbrDiag.MenuLineColor = System.Drawing.Color.Black
        Me.tbrDiag.Name = "tbrDiag"
        Me.tbrDiag.Redraw = True
        Me.tbrDiag.Size = New System.Drawing.Size(1066, 37)
        Me.tbrDiag.TabIndex = 30
        '
        'ucTrialCountdownBar1
        '
        Me.ucTrialCountdownBar1.DisplayText = ""
        Me.ucTrialCountdownBar1.Location = New System.Drawing.Point(12, 57)
        Me.ucTrialCountdownBar1.Name = "ucTrialCountdownBar1"
        Me.ucTrialCountdownBar1.Redraw = True
        Me.ucTrialCountdownBar1.Size = New System.Drawing.Size(1066, 37)
        Me.ucTrialCountdownBar1.TabIndex = 20
        '
        'ucNotificationBar1
        '
        Me.ucNotificationBar1.BackColor = System.Drawing.Color.White
        Me.ucNotificationBar1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ucNotificationBar1.Location = New System.Drawing.Point(17, 11)
        Me.ucNotificationBar1.Name = "ucNotificationBar1"
        Me.ucNotificationBar1.Redraw = True
        Me.ucNotificationBar1.Size = New System.Drawing.Size(684, 31)
        Me.ucNotificationBar1.TabIndex = 34
        Me.ucNotificationBar1.TabStop = False
        '
        'ucHomeScreen1
        '
        Me.ucHomeScreen1.BackColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ucHomeScreen1.BlackedOut = False
        Me.ucHomeScreen1.BotMode = False
        Me.ucHomeScreen1.Location = New System.Drawing.Point(22, 12)
        Me.ucHomeScreen1.Name = "ucHomeScreen1"
        Me.ucHomeScreen1.Redraw = True
        Me.ucHomeScreen1.Size = New System.Drawing.Size(613, 182)
        Me.ucHomeScreen1.TabIndex = 31
        '
        'UcUnpublishedBar1
        '
        Me.UcUnpublishedBar1.Location = New System.Drawing.Point(17, 123)
        Me.UcUnpublishedBar1.Name = "UcUnpublishedBar1"
        Me.UcUnpublishedBar1.Redraw = True
        Me.UcUnpublishedBar1.Size = New System.Drawing.Size(684, 23)
        Me.UcUnpublishedBar1.TabIndex = 33
        Me.UcUnpublishedBar1.TabStop = False
        '
        'ucBuilderBar1
        '
        Me.ucBuilderBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.ucBuilderBar1.BlackedOut = False
        Me.ucBuilderBar1.Location = New System.Drawing.Point(22, 47)
        Me.ucBuilderBar1.Name = "ucBuilderBar1"
        Me.ucBuilderBar1.Redraw = True
        Me.ucBuilderBar1.Size = New System.Drawing.Size(125, 87)
        Me.ucBuilderBar1.Style = FOXControls.ucBuilderBar.menmBuilderBarStyle.Simple
        Me.ucBuilderBar1.TabIndex = 26
        '
        'ucProjectBar1
        '
        Me.ucProjectBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.ucProjectBar1.BlackedOut = False
        Me.ucProjectBar1.BotMode = False
        Me.ucProjectBar1.FullSpeedLock = False
        Me.ucProjectBar1.Location = New System.Drawing.Point(510, 47)
        Me.ucProjectBar1.Name = "ucProjectBar1"
        Me.ucProjectBar1.Project = Nothing
        Me.ucProjectBar1.ProjectBarType = FOXControls.ucProjectBar.menmProjectBarType.Normal
        Me.ucProjectBar1.Redraw = True
        Me.ucProjectBar1.Size = New System.Drawing.Size(125, 87)
        Me.ucProjectBar1.TabIndex = 25
        '
        'ucRunBar1
        '
        Me.ucRunBar1.BackColor = System.Drawing.Color.White
        Me.ucRunBar1.BlackedOut = False
        Me.ucRunBar1.Location = New System.Drawing.Point(22, 173)
        Me.ucRunBar1.Name = "ucRunBar1"
        Me.ucRunBar1.Redraw = True
        Me.ucRunBar1.Size = New System.Drawing.Size(613, 45)
        Me.ucRunBar1.TabIndex = 30
        '
        'ucTaskEditor1
        '
        Me.ucTaskEditor1.ActiveAction = 0
        Me.ucTaskEditor1.BackColor = System.Drawing.Color.White
        Me.ucTaskEditor1.BlackedOut = False
        Me.ucTaskEditor1.Diag = Nothing
        Me.ucTaskEditor1.DrawHighlight = True
        Me.ucTaskEditor1.FullSpeedLock = False
        Me.ucTaskEditor1.Location = New System.Drawing.Point(153, 47)
        Me.ucTaskEditor1.Name = "ucTaskEditor1"
        Me.ucTaskEditor1.Redraw = True
        Me.ucTaskEditor1.ShowingTaskRecording = False
        Me.ucTaskEditor1.ShowMenuButton = False
        Me.ucTaskEditor1.Size = New System.Drawing.Size(167, 87)
        Me.ucTaskEditor1.TabIndex = 27
        Me.ucTaskEditor1.TaskToDisplay = Nothing
        '
        'ucItemsView1
        '
        Me.ucItemsView1.BackColor = System.Drawing.Color.White
        Me.ucItemsView1.BlackedOut = False
        Me.ucItemsView1.ItemsViewType = FOXControls.ucItemsView.menmItemsViewType.VariablesView
        Me.ucItemsView1.Location = New System.Drawing.Point(345, 47)
        Me.ucItemsView1.Name = "ucItemsView1"
        Me.ucItemsView1.Project = Nothing
        Me.ucItemsView1.ProjectBar = Nothing
        Me.ucItemsView1.Redraw = True
        Me.ucItemsView1.ShowMenuButton = False
        Me.ucItemsView1.Size = New System.Drawing.Size(159, 87)
        Me.ucItemsView1.TabIndex = 0
        '
        'frmMain
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1123, 643)
        Me.Controls.Add(Me.tbrDiag)
        Me.Controls.Add(Me.ucTrialCountdownBar1)
        Me.Controls.Add(Me.pnlSplash)
        Me.Controls.Add(Me.pnlMain)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.Text = "Cytemex Foxtrot RPA"
        Me.pnlSplash.ResumeLayout(False)
        Me.pnlSplash.PerformLayout()
        CType(Me.picFoxtrotLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlHome.ResumeLayout(False)
        Me.pnlProject.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents pnlMain As System.Windows.Forms.Panel
    Private WithEvents pnlActivationMessages As Panel
End Class
