<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmColorPicker
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    Private components As ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmColorPicker))
        Me.lblThemeColors = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlHighlight = New System.Windows.Forms.Panel()
        Me.picColor67 = New System.Windows.Forms.PictureBox()
        Me.picColor66 = New System.Windows.Forms.PictureBox()
        Me.pnlStandardColorsHeader = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.picColor65 = New System.Windows.Forms.PictureBox()
        Me.pnlThemeColorsHeader = New System.Windows.Forms.Panel()
        Me.picColor64 = New System.Windows.Forms.PictureBox()
        Me.picColor70 = New System.Windows.Forms.PictureBox()
        Me.picColor69 = New System.Windows.Forms.PictureBox()
        Me.picColor68 = New System.Windows.Forms.PictureBox()
        Me.picColor63 = New System.Windows.Forms.PictureBox()
        Me.picColor62 = New System.Windows.Forms.PictureBox()
        Me.picColor61 = New System.Windows.Forms.PictureBox()
        Me.picColor60 = New System.Windows.Forms.PictureBox()
        Me.picColor59 = New System.Windows.Forms.PictureBox()
        Me.picColor58 = New System.Windows.Forms.PictureBox()
        Me.picColor57 = New System.Windows.Forms.PictureBox()
        Me.picColor56 = New System.Windows.Forms.PictureBox()
        Me.picColor55 = New System.Windows.Forms.PictureBox()
        Me.picColor54 = New System.Windows.Forms.PictureBox()
        Me.picColor53 = New System.Windows.Forms.PictureBox()
        Me.picColor52 = New System.Windows.Forms.PictureBox()
        Me.picColor51 = New System.Windows.Forms.PictureBox()
        Me.picColor50 = New System.Windows.Forms.PictureBox()
        Me.picColor49 = New System.Windows.Forms.PictureBox()
        Me.picColor48 = New System.Windows.Forms.PictureBox()
        Me.picColor47 = New System.Windows.Forms.PictureBox()
        Me.picColor46 = New System.Windows.Forms.PictureBox()
        Me.picColor45 = New System.Windows.Forms.PictureBox()
        Me.picColor44 = New System.Windows.Forms.PictureBox()
        Me.picColor43 = New System.Windows.Forms.PictureBox()
        Me.picColor42 = New System.Windows.Forms.PictureBox()
        Me.picColor41 = New System.Windows.Forms.PictureBox()
        Me.picColor40 = New System.Windows.Forms.PictureBox()
        Me.picColor39 = New System.Windows.Forms.PictureBox()
        Me.picColor38 = New System.Windows.Forms.PictureBox()
        Me.picColor37 = New System.Windows.Forms.PictureBox()
        Me.picColor36 = New System.Windows.Forms.PictureBox()
        Me.picColor35 = New System.Windows.Forms.PictureBox()
        Me.picColor34 = New System.Windows.Forms.PictureBox()
        Me.picColor33 = New System.Windows.Forms.PictureBox()
        Me.picColor32 = New System.Windows.Forms.PictureBox()
        Me.picColor31 = New System.Windows.Forms.PictureBox()
        Me.picColor30 = New System.Windows.Forms.PictureBox()
        Me.picColor29 = New System.Windows.Forms.PictureBox()
        Me.picColor28 = New System.Windows.Forms.PictureBox()
        Me.picColor27 = New System.Windows.Forms.PictureBox()
        Me.picColor26 = New System.Windows.Forms.PictureBox()
        Me.picColor25 = New System.Windows.Forms.PictureBox()
        Me.picColor24 = New System.Windows.Forms.PictureBox()
        Me.picColor23 = New System.Windows.Forms.PictureBox()
        Me.picColor22 = New System.Windows.Forms.PictureBox()
        Me.picColor21 = New System.Windows.Forms.PictureBox()
        Me.picColor20 = New System.Windows.Forms.PictureBox()
        Me.picColor19 = New System.Windows.Forms.PictureBox()
        Me.picColor18 = New System.Windows.Forms.PictureBox()
        Me.picColor17 = New System.Windows.Forms.PictureBox()
        Me.picColor16 = New System.Windows.Forms.PictureBox()
        Me.picColor15 = New System.Windows.Forms.PictureBox()
        Me.picColor14 = New System.Windows.Forms.PictureBox()
        Me.picColor13 = New System.Windows.Forms.PictureBox()
        Me.picColor12 = New System.Windows.Forms.PictureBox()
        Me.picColor11 = New System.Windows.Forms.PictureBox()
        Me.picColor10 = New System.Windows.Forms.PictureBox()
        Me.picColor9 = New System.Windows.Forms.PictureBox()
        Me.picColor8 = New System.Windows.Forms.PictureBox()
        Me.picColor7 = New System.Windows.Forms.PictureBox()
        Me.picColor6 = New System.Windows.Forms.PictureBox()
        Me.picColor5 = New System.Windows.Forms.PictureBox()
        Me.picColor4 = New System.Windows.Forms.PictureBox()
        Me.picColor3 = New System.Windows.Forms.PictureBox()
        Me.picColor2 = New System.Windows.Forms.PictureBox()
        Me.picColor1 = New System.Windows.Forms.PictureBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.picColorCopy = New System.Windows.Forms.PictureBox()
        Me.Panel1.SuspendLayout()
        Me.pnlHighlight.SuspendLayout()
        CType(Me.picColor67, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor66, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStandardColorsHeader.SuspendLayout()
        CType(Me.picColor65, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlThemeColorsHeader.SuspendLayout()
        CType(Me.picColor64, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor70, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor69, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor68, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor63, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor62, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor61, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor60, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor59, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor58, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor57, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor56, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor55, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor54, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor53, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor52, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor51, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor50, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor49, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor48, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor47, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor46, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor45, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor44, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor43, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor42, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor41, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor40, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor39, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor38, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor37, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor36, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor35, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor34, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor33, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor31, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor30, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor29, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor28, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor27, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor26, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor25, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor24, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor23, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor22, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor21, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor19, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.picColorCopy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblThemeColors
        '
        Me.lblThemeColors.AutoSize = True
        Me.lblThemeColors.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThemeColors.Location = New System.Drawing.Point(5, 9)
        Me.lblThemeColors.Name = "lblThemeColors"
        Me.lblThemeColors.Size = New System.Drawing.Size(84, 13)
        Me.lblThemeColors.TabIndex = 0
        Me.lblThemeColors.Text = "Theme Colors"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.pnlHighlight)
        Me.Panel1.Controls.Add(Me.picColor67)
        Me.Panel1.Controls.Add(Me.picColor66)
        Me.Panel1.Controls.Add(Me.pnlStandardColorsHeader)
        Me.Panel1.Controls.Add(Me.picColor65)
        Me.Panel1.Controls.Add(Me.pnlThemeColorsHeader)
        Me.Panel1.Controls.Add(Me.picColor64)
        Me.Panel1.Controls.Add(Me.picColor70)
        Me.Panel1.Controls.Add(Me.picColor69)
        Me.Panel1.Controls.Add(Me.picColor68)
        Me.Panel1.Controls.Add(Me.picColor63)
        Me.Panel1.Controls.Add(Me.picColor62)
        Me.Panel1.Controls.Add(Me.picColor61)
        Me.Panel1.Controls.Add(Me.picColor60)
        Me.Panel1.Controls.Add(Me.picColor59)
        Me.Panel1.Controls.Add(Me.picColor58)
        Me.Panel1.Controls.Add(Me.picColor57)
        Me.Panel1.Controls.Add(Me.picColor56)
        Me.Panel1.Controls.Add(Me.picColor55)
        Me.Panel1.Controls.Add(Me.picColor54)
        Me.Panel1.Controls.Add(Me.picColor53)
        Me.Panel1.Controls.Add(Me.picColor52)
        Me.Panel1.Controls.Add(Me.picColor51)
        Me.Panel1.Controls.Add(Me.picColor50)
        Me.Panel1.Controls.Add(Me.picColor49)
        Me.Panel1.Controls.Add(Me.picColor48)
        Me.Panel1.Controls.Add(Me.picColor47)
        Me.Panel1.Controls.Add(Me.picColor46)
        Me.Panel1.Controls.Add(Me.picColor45)
        Me.Panel1.Controls.Add(Me.picColor44)
        Me.Panel1.Controls.Add(Me.picColor43)
        Me.Panel1.Controls.Add(Me.picColor42)
        Me.Panel1.Controls.Add(Me.picColor41)
        Me.Panel1.Controls.Add(Me.picColor40)
        Me.Panel1.Controls.Add(Me.picColor39)
        Me.Panel1.Controls.Add(Me.picColor38)
        Me.Panel1.Controls.Add(Me.picColor37)
        Me.Panel1.Controls.Add(Me.picColor36)
        Me.Panel1.Controls.Add(Me.picColor35)
        Me.Panel1.Controls.Add(Me.picColor34)
        Me.Panel1.Controls.Add(Me.picColor33)
        Me.Panel1.Controls.Add(Me.picColor32)
        Me.Panel1.Controls.Add(Me.picColor31)
        Me.Panel1.Controls.Add(Me.picColor30)
        Me.Panel1.Controls.Add(Me.picColor29)
        Me.Panel1.Controls.Add(Me.picColor28)
        Me.Panel1.Controls.Add(Me.picColor27)
        Me.Panel1.Controls.Add(Me.picColor26)
        Me.Panel1.Controls.Add(Me.picColor25)
        Me.Panel1.Controls.Add(Me.picColor24)
        Me.Panel1.Controls.Add(Me.picColor23)
        Me.Panel1.Controls.Add(Me.picColor22)
        Me.Panel1.Controls.Add(Me.picColor21)
        Me.Panel1.Controls.Add(Me.picColor20)
        Me.Panel1.Controls.Add(Me.picColor19)
        Me.Panel1.Controls.Add(Me.picColor18)
        Me.Panel1.Controls.Add(Me.picColor17)
        Me.Panel1.Controls.Add(Me.picColor16)
        Me.Panel1.Controls.Add(Me.picColor15)
        Me.Panel1.Controls.Add(Me.picColor14)
        Me.Panel1.Controls.Add(Me.picColor13)
        Me.Panel1.Controls.Add(Me.picColor12)
        Me.Panel1.Controls.Add(Me.picColor11)
        Me.Panel1.Controls.Add(Me.picColor10)
        Me.Panel1.Controls.Add(Me.picColor9)
        Me.Panel1.Controls.Add(Me.picColor8)
        Me.Panel1.Controls.Add(Me.picColor7)
        Me.Panel1.Controls.Add(Me.picColor6)
        Me.Panel1.Controls.Add(Me.picColor5)
        Me.Panel1.Controls.Add(Me.picColor4)
        Me.Panel1.Controls.Add(Me.picColor3)
        Me.Panel1.Controls.Add(Me.picColor2)
        Me.Panel1.Controls.Add(Me.picColor1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Panel1.Location = New System.Drawing.Point(16, 16)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(15)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(539, 269)
        Me.Panel1.TabIndex = 0
        '
        'pnlHighlight
        '
        Me.pnlHighlight.BackColor = System.Drawing.Color.Transparent
        Me.pnlHighlight.BackgroundImage = CType(resources.GetObject("pnlHighlight.BackgroundImage"), System.Drawing.Image)
        Me.pnlHighlight.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlHighlight.Controls.Add(Me.picColorCopy)
        Me.pnlHighlight.Location = New System.Drawing.Point(282, 58)
        Me.pnlHighlight.Name = "pnlHighlight"
        Me.pnlHighlight.Size = New System.Drawing.Size(199, 177)
        Me.pnlHighlight.TabIndex = 2
        '
        'picColor67
        '
        Me.picColor67.Image = CType(resources.GetObject("picColor67.Image"), System.Drawing.Image)
        Me.picColor67.Location = New System.Drawing.Point(120, 204)
        Me.picColor67.Name = "picColor67"
        Me.picColor67.Size = New System.Drawing.Size(13, 13)
        Me.picColor67.TabIndex = 68
        Me.picColor67.TabStop = False
        '
        'picColor66
        '
        Me.picColor66.Image = CType(resources.GetObject("picColor66.Image"), System.Drawing.Image)
        Me.picColor66.Location = New System.Drawing.Point(101, 204)
        Me.picColor66.Name = "picColor66"
        Me.picColor66.Size = New System.Drawing.Size(13, 13)
        Me.picColor66.TabIndex = 67
        Me.picColor66.TabStop = False
        '
        'pnlStandardColorsHeader
        '
        Me.pnlStandardColorsHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.pnlStandardColorsHeader.Controls.Add(Me.Label1)
        Me.pnlStandardColorsHeader.Location = New System.Drawing.Point(6, 170)
        Me.pnlStandardColorsHeader.Name = "pnlStandardColorsHeader"
        Me.pnlStandardColorsHeader.Size = New System.Drawing.Size(184, 28)
        Me.pnlStandardColorsHeader.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Standard Colors"
        '
        'picColor65
        '
        Me.picColor65.Image = CType(resources.GetObject("picColor65.Image"), System.Drawing.Image)
        Me.picColor65.Location = New System.Drawing.Point(82, 204)
        Me.picColor65.Name = "picColor65"
        Me.picColor65.Size = New System.Drawing.Size(13, 13)
        Me.picColor65.TabIndex = 66
        Me.picColor65.TabStop = False
        '
        'pnlThemeColorsHeader
        '
        Me.pnlThemeColorsHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.pnlThemeColorsHeader.Controls.Add(Me.lblThemeColors)
        Me.pnlThemeColorsHeader.Location = New System.Drawing.Point(6, 5)
        Me.pnlThemeColorsHeader.Name = "pnlThemeColorsHeader"
        Me.pnlThemeColorsHeader.Size = New System.Drawing.Size(184, 28)
        Me.pnlThemeColorsHeader.TabIndex = 0
        '
        'picColor64
        '
        Me.picColor64.Image = CType(resources.GetObject("picColor64.Image"), System.Drawing.Image)
        Me.picColor64.Location = New System.Drawing.Point(63, 204)
        Me.picColor64.Name = "picColor64"
        Me.picColor64.Size = New System.Drawing.Size(13, 13)
        Me.picColor64.TabIndex = 65
        Me.picColor64.TabStop = False
        '
        'picColor70
        '
        Me.picColor70.Image = CType(resources.GetObject("picColor70.Image"), System.Drawing.Image)
        Me.picColor70.Location = New System.Drawing.Point(177, 204)
        Me.picColor70.Name = "picColor70"
        Me.picColor70.Size = New System.Drawing.Size(13, 13)
        Me.picColor70.TabIndex = 71
        Me.picColor70.TabStop = False
        '
        'picColor69
        '
        Me.picColor69.Image = CType(resources.GetObject("picColor69.Image"), System.Drawing.Image)
        Me.picColor69.Location = New System.Drawing.Point(158, 204)
        Me.picColor69.Name = "picColor69"
        Me.picColor69.Size = New System.Drawing.Size(13, 13)
        Me.picColor69.TabIndex = 70
        Me.picColor69.TabStop = False
        '
        'picColor68
        '
        Me.picColor68.Image = CType(resources.GetObject("picColor68.Image"), System.Drawing.Image)
        Me.picColor68.Location = New System.Drawing.Point(139, 204)
        Me.picColor68.Name = "picColor68"
        Me.picColor68.Size = New System.Drawing.Size(13, 13)
        Me.picColor68.TabIndex = 69
        Me.picColor68.TabStop = False
        '
        'picColor63
        '
        Me.picColor63.Image = CType(resources.GetObject("picColor63.Image"), System.Drawing.Image)
        Me.picColor63.Location = New System.Drawing.Point(44, 204)
        Me.picColor63.Name = "picColor63"
        Me.picColor63.Size = New System.Drawing.Size(13, 13)
        Me.picColor63.TabIndex = 64
        Me.picColor63.TabStop = False
        '
        'picColor62
        '
        Me.picColor62.Image = CType(resources.GetObject("picColor62.Image"), System.Drawing.Image)
        Me.picColor62.Location = New System.Drawing.Point(25, 204)
        Me.picColor62.Name = "picColor62"
        Me.picColor62.Size = New System.Drawing.Size(13, 13)
        Me.picColor62.TabIndex = 63
        Me.picColor62.TabStop = False
        '
        'picColor61
        '
        Me.picColor61.Image = CType(resources.GetObject("picColor61.Image"), System.Drawing.Image)
        Me.picColor61.Location = New System.Drawing.Point(6, 204)
        Me.picColor61.Name = "picColor61"
        Me.picColor61.Size = New System.Drawing.Size(13, 13)
        Me.picColor61.TabIndex = 62
        Me.picColor61.TabStop = False
        '
        'picColor60
        '
        Me.picColor60.Image = CType(resources.GetObject("picColor60.Image"), System.Drawing.Image)
        Me.picColor60.Location = New System.Drawing.Point(177, 144)
        Me.picColor60.Name = "picColor60"
        Me.picColor60.Size = New System.Drawing.Size(13, 13)
        Me.picColor60.TabIndex = 61
        Me.picColor60.TabStop = False
        '
        'picColor59
        '
        Me.picColor59.Image = CType(resources.GetObject("picColor59.Image"), System.Drawing.Image)
        Me.picColor59.Location = New System.Drawing.Point(177, 125)
        Me.picColor59.Name = "picColor59"
        Me.picColor59.Size = New System.Drawing.Size(13, 13)
        Me.picColor59.TabIndex = 60
        Me.picColor59.TabStop = False
        '
        'picColor58
        '
        Me.picColor58.Image = CType(resources.GetObject("picColor58.Image"), System.Drawing.Image)
        Me.picColor58.Location = New System.Drawing.Point(177, 106)
        Me.picColor58.Name = "picColor58"
        Me.picColor58.Size = New System.Drawing.Size(13, 13)
        Me.picColor58.TabIndex = 59
        Me.picColor58.TabStop = False
        '
        'picColor57
        '
        Me.picColor57.Image = CType(resources.GetObject("picColor57.Image"), System.Drawing.Image)
        Me.picColor57.Location = New System.Drawing.Point(177, 87)
        Me.picColor57.Name = "picColor57"
        Me.picColor57.Size = New System.Drawing.Size(13, 13)
        Me.picColor57.TabIndex = 58
        Me.picColor57.TabStop = False
        '
        'picColor56
        '
        Me.picColor56.Image = CType(resources.GetObject("picColor56.Image"), System.Drawing.Image)
        Me.picColor56.Location = New System.Drawing.Point(177, 68)
        Me.picColor56.Name = "picColor56"
        Me.picColor56.Size = New System.Drawing.Size(13, 13)
        Me.picColor56.TabIndex = 57
        Me.picColor56.TabStop = False
        '
        'picColor55
        '
        Me.picColor55.Image = CType(resources.GetObject("picColor55.Image"), System.Drawing.Image)
        Me.picColor55.Location = New System.Drawing.Point(177, 39)
        Me.picColor55.Name = "picColor55"
        Me.picColor55.Size = New System.Drawing.Size(13, 13)
        Me.picColor55.TabIndex = 56
        Me.picColor55.TabStop = False
        '
        'picColor54
        '
        Me.picColor54.Image = CType(resources.GetObject("picColor54.Image"), System.Drawing.Image)
        Me.picColor54.Location = New System.Drawing.Point(158, 144)
        Me.picColor54.Name = "picColor54"
        Me.picColor54.Size = New System.Drawing.Size(13, 13)
        Me.picColor54.TabIndex = 55
        Me.picColor54.TabStop = False
        '
        'picColor53
        '
        Me.picColor53.Image = CType(resources.GetObject("picColor53.Image"), System.Drawing.Image)
        Me.picColor53.Location = New System.Drawing.Point(158, 125)
        Me.picColor53.Name = "picColor53"
        Me.picColor53.Size = New System.Drawing.Size(13, 13)
        Me.picColor53.TabIndex = 54
        Me.picColor53.TabStop = False
        '
        'picColor52
        '
        Me.picColor52.Image = CType(resources.GetObject("picColor52.Image"), System.Drawing.Image)
        Me.picColor52.Location = New System.Drawing.Point(158, 106)
        Me.picColor52.Name = "picColor52"
        Me.picColor52.Size = New System.Drawing.Size(13, 13)
        Me.picColor52.TabIndex = 53
        Me.picColor52.TabStop = False
        '
        'picColor51
        '
        Me.picColor51.Image = CType(resources.GetObject("picColor51.Image"), System.Drawing.Image)
        Me.picColor51.Location = New System.Drawing.Point(158, 87)
        Me.picColor51.Name = "picColor51"
        Me.picColor51.Size = New System.Drawing.Size(13, 13)
        Me.picColor51.TabIndex = 52
        Me.picColor51.TabStop = False
        '
        'picColor50
        '
        Me.picColor50.Image = CType(resources.GetObject("picColor50.Image"), System.Drawing.Image)
        Me.picColor50.Location = New System.Drawing.Point(158, 68)
        Me.picColor50.Name = "picColor50"
        Me.picColor50.Size = New System.Drawing.Size(13, 13)
        Me.picColor50.TabIndex = 51
        Me.picColor50.TabStop = False
        '
        'picColor49
        '
        Me.picColor49.Image = CType(resources.GetObject("picColor49.Image"), System.Drawing.Image)
        Me.picColor49.Location = New System.Drawing.Point(158, 39)
        Me.picColor49.Name = "picColor49"
        Me.picColor49.Size = New System.Drawing.Size(13, 13)
        Me.picColor49.TabIndex = 50
        Me.picColor49.TabStop = False
        '
        'picColor48
        '
        Me.picColor48.Image = CType(resources.GetObject("picColor48.Image"), System.Drawing.Image)
        Me.picColor48.Location = New System.Drawing.Point(139, 144)
        Me.picColor48.Name = "picColor48"
        Me.picColor48.Size = New System.Drawing.Size(13, 13)
        Me.picColor48.TabIndex = 49
        Me.picColor48.TabStop = False
        '
        'picColor47
        '
        Me.picColor47.Image = CType(resources.GetObject("picColor47.Image"), System.Drawing.Image)
        Me.picColor47.Location = New System.Drawing.Point(139, 125)
        Me.picColor47.Name = "picColor47"
        Me.picColor47.Size = New System.Drawing.Size(13, 13)
        Me.picColor47.TabIndex = 48
        Me.picColor47.TabStop = False
        '
        'picColor46
        '
        Me.picColor46.Image = CType(resources.GetObject("picColor46.Image"), System.Drawing.Image)
        Me.picColor46.Location = New System.Drawing.Point(139, 106)
        Me.picColor46.Name = "picColor46"
        Me.picColor46.Size = New System.Drawing.Size(13, 13)
        Me.picColor46.TabIndex = 47
        Me.picColor46.TabStop = False
        '
        'picColor45
        '
        Me.picColor45.Image = CType(resources.GetObject("picColor45.Image"), System.Drawing.Image)
        Me.picColor45.Location = New System.Drawing.Point(139, 87)
        Me.picColor45.Name = "picColor45"
        Me.picColor45.Size = New System.Drawing.Size(13, 13)
        Me.picColor45.TabIndex = 46
        Me.picColor45.TabStop = False
        '
        'picColor44
        '
        Me.picColor44.Image = CType(resources.GetObject("picColor44.Image"), System.Drawing.Image)
        Me.picColor44.Location = New System.Drawing.Point(139, 68)
        Me.picColor44.Name = "picColor44"
        Me.picColor44.Size = New System.Drawing.Size(13, 13)
        Me.picColor44.TabIndex = 45
        Me.picColor44.TabStop = False
        '
        'picColor43
        '
        Me.picColor43.Image = CType(resources.GetObject("picColor43.Image"), System.Drawing.Image)
        Me.picColor43.Location = New System.Drawing.Point(139, 39)
        Me.picColor43.Name = "picColor43"
        Me.picColor43.Size = New System.Drawing.Size(13, 13)
        Me.picColor43.TabIndex = 44
        Me.picColor43.TabStop = False
        '
        'picColor42
        '
        Me.picColor42.Image = CType(resources.GetObject("picColor42.Image"), System.Drawing.Image)
        Me.picColor42.Location = New System.Drawing.Point(120, 144)
        Me.picColor42.Name = "picColor42"
        Me.picColor42.Size = New System.Drawing.Size(13, 13)
        Me.picColor42.TabIndex = 43
        Me.picColor42.TabStop = False
        '
        'picColor41
        '
        Me.picColor41.Image = CType(resources.GetObject("picColor41.Image"), System.Drawing.Image)
        Me.picColor41.Location = New System.Drawing.Point(120, 125)
        Me.picColor41.Name = "picColor41"
        Me.picColor41.Size = New System.Drawing.Size(13, 13)
        Me.picColor41.TabIndex = 42
        Me.picColor41.TabStop = False
        '
        'picColor40
        '
        Me.picColor40.Image = CType(resources.GetObject("picColor40.Image"), System.Drawing.Image)
        Me.picColor40.Location = New System.Drawing.Point(120, 106)
        Me.picColor40.Name = "picColor40"
        Me.picColor40.Size = New System.Drawing.Size(13, 13)
        Me.picColor40.TabIndex = 41
        Me.picColor40.TabStop = False
        '
        'picColor39
        '
        Me.picColor39.Image = CType(resources.GetObject("picColor39.Image"), System.Drawing.Image)
        Me.picColor39.Location = New System.Drawing.Point(120, 87)
        Me.picColor39.Name = "picColor39"
        Me.picColor39.Size = New System.Drawing.Size(13, 13)
        Me.picColor39.TabIndex = 40
        Me.picColor39.TabStop = False
        '
        'picColor38
        '
        Me.picColor38.Image = CType(resources.GetObject("picColor38.Image"), System.Drawing.Image)
        Me.picColor38.Location = New System.Drawing.Point(120, 68)
        Me.picColor38.Name = "picColor38"
        Me.picColor38.Size = New System.Drawing.Size(13, 13)
        Me.picColor38.TabIndex = 39
        Me.picColor38.TabStop = False
        '
        'picColor37
        '
        Me.picColor37.Image = CType(resources.GetObject("picColor37.Image"), System.Drawing.Image)
        Me.picColor37.Location = New System.Drawing.Point(120, 39)
        Me.picColor37.Name = "picColor37"
        Me.picColor37.Size = New System.Drawing.Size(13, 13)
        Me.picColor37.TabIndex = 38
        Me.picColor37.TabStop = False
        '
        'picColor36
        '
        Me.picColor36.Image = CType(resources.GetObject("picColor36.Image"), System.Drawing.Image)
        Me.picColor36.Location = New System.Drawing.Point(101, 144)
        Me.picColor36.Name = "picColor36"
        Me.picColor36.Size = New System.Drawing.Size(13, 13)
        Me.picColor36.TabIndex = 37
        Me.picColor36.TabStop = False
        '
        'picColor35
        '
        Me.picColor35.Image = CType(resources.GetObject("picColor35.Image"), System.Drawing.Image)
        Me.picColor35.Location = New System.Drawing.Point(101, 125)
        Me.picColor35.Name = "picColor35"
        Me.picColor35.Size = New System.Drawing.Size(13, 13)
        Me.picColor35.TabIndex = 36
        Me.picColor35.TabStop = False
        '
        'picColor34
        '
        Me.picColor34.Image = CType(resources.GetObject("picColor34.Image"), System.Drawing.Image)
        Me.picColor34.Location = New System.Drawing.Point(101, 106)
        Me.picColor34.Name = "picColor34"
        Me.picColor34.Size = New System.Drawing.Size(13, 13)
        Me.picColor34.TabIndex = 35
        Me.picColor34.TabStop = False
        '
        'picColor33
        '
        Me.picColor33.Image = CType(resources.GetObject("picColor33.Image"), System.Drawing.Image)
        Me.picColor33.Location = New System.Drawing.Point(101, 87)
        Me.picColor33.Name = "picColor33"
        Me.picColor33.Size = New System.Drawing.Size(13, 13)
        Me.picColor33.TabIndex = 34
        Me.picColor33.TabStop = False
        '
        'picColor32
        '
        Me.picColor32.Image = CType(resources.GetObject("picColor32.Image"), System.Drawing.Image)
        Me.picColor32.Location = New System.Drawing.Point(101, 68)
        Me.picColor32.Name = "picColor32"
        Me.picColor32.Size = New System.Drawing.Size(13, 13)
        Me.picColor32.TabIndex = 33
        Me.picColor32.TabStop = False
        '
        'picColor31
        '
        Me.picColor31.Image = CType(resources.GetObject("picColor31.Image"), System.Drawing.Image)
        Me.picColor31.Location = New System.Drawing.Point(101, 39)
        Me.picColor31.Name = "picColor31"
        Me.picColor31.Size = New System.Drawing.Size(13, 13)
        Me.picColor31.TabIndex = 32
        Me.picColor31.TabStop = False
        '
        'picColor30
        '
        Me.picColor30.Image = CType(resources.GetObject("picColor30.Image"), System.Drawing.Image)
        Me.picColor30.Location = New System.Drawing.Point(82, 144)
        Me.picColor30.Name = "picColor30"
        Me.picColor30.Size = New System.Drawing.Size(13, 13)
        Me.picColor30.TabIndex = 31
        Me.picColor30.TabStop = False
        '
        'picColor29
        '
        Me.picColor29.Image = CType(resources.GetObject("picColor29.Image"), System.Drawing.Image)
        Me.picColor29.Location = New System.Drawing.Point(82, 125)
        Me.picColor29.Name = "picColor29"
        Me.picColor29.Size = New System.Drawing.Size(13, 13)
        Me.picColor29.TabIndex = 30
        Me.picColor29.TabStop = False
        '
        'picColor28
        '
        Me.picColor28.Image = CType(resources.GetObject("picColor28.Image"), System.Drawing.Image)
        Me.picColor28.Location = New System.Drawing.Point(82, 106)
        Me.picColor28.Name = "picColor28"
        Me.picColor28.Size = New System.Drawing.Size(13, 13)
        Me.picColor28.TabIndex = 29
        Me.picColor28.TabStop = False
        '
        'picColor27
        '
        Me.picColor27.Image = CType(resources.GetObject("picColor27.Image"), System.Drawing.Image)
        Me.picColor27.Location = New System.Drawing.Point(82, 87)
        Me.picColor27.Name = "picColor27"
        Me.picColor27.Size = New System.Drawing.Size(13, 13)
        Me.picColor27.TabIndex = 28
        Me.picColor27.TabStop = False
        '
        'picColor26
        '
        Me.picColor26.Image = CType(resources.GetObject("picColor26.Image"), System.Drawing.Image)
        Me.picColor26.Location = New System.Drawing.Point(82, 68)
        Me.picColor26.Name = "picColor26"
        Me.picColor26.Size = New System.Drawing.Size(13, 13)
        Me.picColor26.TabIndex = 27
        Me.picColor26.TabStop = False
        '
        'picColor25
        '
        Me.picColor25.Image = CType(resources.GetObject("picColor25.Image"), System.Drawing.Image)
        Me.picColor25.Location = New System.Drawing.Point(82, 39)
        Me.picColor25.Name = "picColor25"
        Me.picColor25.Size = New System.Drawing.Size(13, 13)
        Me.picColor25.TabIndex = 26
        Me.picColor25.TabStop = False
        '
        'picColor24
        '
        Me.picColor24.Image = CType(resources.GetObject("picColor24.Image"), System.Drawing.Image)
        Me.picColor24.Location = New System.Drawing.Point(63, 144)
        Me.picColor24.Name = "picColor24"
        Me.picColor24.Size = New System.Drawing.Size(13, 13)
        Me.picColor24.TabIndex = 25
        Me.picColor24.TabStop = False
        '
        'picColor23
        '
        Me.picColor23.Image = CType(resources.GetObject("picColor23.Image"), System.Drawing.Image)
        Me.picColor23.Location = New System.Drawing.Point(63, 125)
        Me.picColor23.Name = "picColor23"
        Me.picColor23.Size = New System.Drawing.Size(13, 13)
        Me.picColor23.TabIndex = 24
        Me.picColor23.TabStop = False
        '
        'picColor22
        '
        Me.picColor22.Image = CType(resources.GetObject("picColor22.Image"), System.Drawing.Image)
        Me.picColor22.Location = New System.Drawing.Point(63, 106)
        Me.picColor22.Name = "picColor22"
        Me.picColor22.Size = New System.Drawing.Size(13, 13)
        Me.picColor22.TabIndex = 23
        Me.picColor22.TabStop = False
        '
        'picColor21
        '
        Me.picColor21.Image = CType(resources.GetObject("picColor21.Image"), System.Drawing.Image)
        Me.picColor21.Location = New System.Drawing.Point(63, 87)
        Me.picColor21.Name = "picColor21"
        Me.picColor21.Size = New System.Drawing.Size(13, 13)
        Me.picColor21.TabIndex = 22
        Me.picColor21.TabStop = False
        '
        'picColor20
        '
        Me.picColor20.Image = CType(resources.GetObject("picColor20.Image"), System.Drawing.Image)
        Me.picColor20.Location = New System.Drawing.Point(63, 68)
        Me.picColor20.Name = "picColor20"
        Me.picColor20.Size = New System.Drawing.Size(13, 13)
        Me.picColor20.TabIndex = 21
        Me.picColor20.TabStop = False
        '
        'picColor19
        '
        Me.picColor19.Image = CType(resources.GetObject("picColor19.Image"), System.Drawing.Image)
        Me.picColor19.Location = New System.Drawing.Point(63, 39)
        Me.picColor19.Name = "picColor19"
        Me.picColor19.Size = New System.Drawing.Size(13, 13)
        Me.picColor19.TabIndex = 20
        Me.picColor19.TabStop = False
        '
        'picColor18
        '
        Me.picColor18.Image = CType(resources.GetObject("picColor18.Image"), System.Drawing.Image)
        Me.picColor18.Location = New System.Drawing.Point(44, 144)
        Me.picColor18.Name = "picColor18"
        Me.picColor18.Size = New System.Drawing.Size(13, 13)
        Me.picColor18.TabIndex = 19
        Me.picColor18.TabStop = False
        '
        'picColor17
        '
        Me.picColor17.Image = CType(resources.GetObject("picColor17.Image"), System.Drawing.Image)
        Me.picColor17.Location = New System.Drawing.Point(44, 125)
        Me.picColor17.Name = "picColor17"
        Me.picColor17.Size = New System.Drawing.Size(13, 13)
        Me.picColor17.TabIndex = 18
        Me.picColor17.TabStop = False
        '
        'picColor16
        '
        Me.picColor16.Image = CType(resources.GetObject("picColor16.Image"), System.Drawing.Image)
        Me.picColor16.Location = New System.Drawing.Point(44, 106)
        Me.picColor16.Name = "picColor16"
        Me.picColor16.Size = New System.Drawing.Size(13, 13)
        Me.picColor16.TabIndex = 17
        Me.picColor16.TabStop = False
        '
        'picColor15
        '
        Me.picColor15.Image = CType(resources.GetObject("picColor15.Image"), System.Drawing.Image)
        Me.picColor15.Location = New System.Drawing.Point(44, 87)
        Me.picColor15.Name = "picColor15"
        Me.picColor15.Size = New System.Drawing.Size(13, 13)
        Me.picColor15.TabIndex = 16
        Me.picColor15.TabStop = False
        '
        'picColor14
        '
        Me.picColor14.Image = CType(resources.GetObject("picColor14.Image"), System.Drawing.Image)
        Me.picColor14.Location = New System.Drawing.Point(44, 68)
        Me.picColor14.Name = "picColor14"
        Me.picColor14.Size = New System.Drawing.Size(13, 13)
        Me.picColor14.TabIndex = 15
        Me.picColor14.TabStop = False
        '
        'picColor13
        '
        Me.picColor13.Image = CType(resources.GetObject("picColor13.Image"), System.Drawing.Image)
        Me.picColor13.Location = New System.Drawing.Point(44, 39)
        Me.picColor13.Name = "picColor13"
        Me.picColor13.Size = New System.Drawing.Size(13, 13)
        Me.picColor13.TabIndex = 14
        Me.picColor13.TabStop = False
        '
        'picColor12
        '
        Me.picColor12.Image = CType(resources.GetObject("picColor12.Image"), System.Drawing.Image)
        Me.picColor12.Location = New System.Drawing.Point(25, 144)
        Me.picColor12.Name = "picColor12"
        Me.picColor12.Size = New System.Drawing.Size(13, 13)
        Me.picColor12.TabIndex = 13
        Me.picColor12.TabStop = False
        '
        'picColor11
        '
        Me.picColor11.Image = CType(resources.GetObject("picColor11.Image"), System.Drawing.Image)
        Me.picColor11.Location = New System.Drawing.Point(25, 125)
        Me.picColor11.Name = "picColor11"
        Me.picColor11.Size = New System.Drawing.Size(13, 13)
        Me.picColor11.TabIndex = 12
        Me.picColor11.TabStop = False
        '
        'picColor10
        '
        Me.picColor10.Image = CType(resources.GetObject("picColor10.Image"), System.Drawing.Image)
        Me.picColor10.Location = New System.Drawing.Point(25, 106)
        Me.picColor10.Name = "picColor10"
        Me.picColor10.Size = New System.Drawing.Size(13, 13)
        Me.picColor10.TabIndex = 11
        Me.picColor10.TabStop = False
        '
        'picColor9
        '
        Me.picColor9.Image = CType(resources.GetObject("picColor9.Image"), System.Drawing.Image)
        Me.picColor9.Location = New System.Drawing.Point(25, 87)
        Me.picColor9.Name = "picColor9"
        Me.picColor9.Size = New System.Drawing.Size(13, 13)
        Me.picColor9.TabIndex = 10
        Me.picColor9.TabStop = False
        '
        'picColor8
        '
        Me.picColor8.Image = CType(resources.GetObject("picColor8.Image"), System.Drawing.Image)
        Me.picColor8.Location = New System.Drawing.Point(25, 68)
        Me.picColor8.Name = "picColor8"
        Me.picColor8.Size = New System.Drawing.Size(13, 13)
        Me.picColor8.TabIndex = 9
        Me.picColor8.TabStop = False
        '
        'picColor7
        '
        Me.picColor7.Image = CType(resources.GetObject("picColor7.Image"), System.Drawing.Image)
        Me.picColor7.Location = New System.Drawing.Point(25, 39)
        Me.picColor7.Name = "picColor7"
        Me.picColor7.Size = New System.Drawing.Size(13, 13)
        Me.picColor7.TabIndex = 8
        Me.picColor7.TabStop = False
        '
        'picColor6
        '
        Me.picColor6.Image = CType(resources.GetObject("picColor6.Image"), System.Drawing.Image)
        Me.picColor6.Location = New System.Drawing.Point(6, 144)
        Me.picColor6.Name = "picColor6"
        Me.picColor6.Size = New System.Drawing.Size(13, 13)
        Me.picColor6.TabIndex = 7
        Me.picColor6.TabStop = False
        '
        'picColor5
        '
        Me.picColor5.Image = CType(resources.GetObject("picColor5.Image"), System.Drawing.Image)
        Me.picColor5.Location = New System.Drawing.Point(6, 125)
        Me.picColor5.Name = "picColor5"
        Me.picColor5.Size = New System.Drawing.Size(13, 13)
        Me.picColor5.TabIndex = 6
        Me.picColor5.TabStop = False
        '
        'picColor4
        '
        Me.picColor4.Image = CType(resources.GetObject("picColor4.Image"), System.Drawing.Image)
        Me.picColor4.Location = New System.Drawing.Point(6, 106)
        Me.picColor4.Name = "picColor4"
        Me.picColor4.Size = New System.Drawing.Size(13, 13)
        Me.picColor4.TabIndex = 5
        Me.picColor4.TabStop = False
        '
        'picColor3
        '
        Me.picColor3.Image = CType(resources.GetObject("picColor3.Image"), System.Drawing.Image)
        Me.picColor3.Location = New System.Drawing.Point(6, 87)
        Me.picColor3.Name = "picColor3"
        Me.picColor3.Size = New System.Drawing.Size(13, 13)
        Me.picColor3.TabIndex = 4
        Me.picColor3.TabStop = False
        '
        'picColor2
        '
        Me.picColor2.Image = CType(resources.GetObject("picColor2.Image"), System.Drawing.Image)
        Me.picColor2.Location = New System.Drawing.Point(6, 68)
        Me.picColor2.Name = "picColor2"
        Me.picColor2.Size = New System.Drawing.Size(13, 13)
        Me.picColor2.TabIndex = 3
        Me.picColor2.TabStop = False
        '
        'picColor1
        '
        Me.picColor1.Image = CType(resources.GetObject("picColor1.Image"), System.Drawing.Image)
        Me.picColor1.Location = New System.Drawing.Point(6, 39)
        Me.picColor1.Name = "picColor1"
        Me.picColor1.Size = New System.Drawing.Size(13, 13)
        Me.picColor1.TabIndex = 2
        Me.picColor1.TabStop = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Color_01.gif")
        Me.ImageList1.Images.SetKeyName(1, "Color_02.gif")
        Me.ImageList1.Images.SetKeyName(2, "Color_03.gif")
        Me.ImageList1.Images.SetKeyName(3, "Color_04.gif")
        Me.ImageList1.Images.SetKeyName(4, "Color_05.gif")
        Me.ImageList1.Images.SetKeyName(5, "Color_06.gif")
        Me.ImageList1.Images.SetKeyName(6, "Color_07.gif")
        Me.ImageList1.Images.SetKeyName(7, "Color_08.gif")
        Me.ImageList1.Images.SetKeyName(8, "Color_09.gif")
        Me.ImageList1.Images.SetKeyName(9, "Color_10.gif")
        Me.ImageList1.Images.SetKeyName(10, "Color_11.gif")
        Me.ImageList1.Images.SetKeyName(11, "Color_12.gif")
        Me.ImageList1.Images.SetKeyName(12, "Color_13.gif")
        Me.ImageList1.Images.SetKeyName(13, "Color_14.gif")
        Me.ImageList1.Images.SetKeyName(14, "Color_15.gif")
        Me.ImageList1.Images.SetKeyName(15, "Color_16.gif")
        Me.ImageList1.Images.SetKeyName(16, "Color_17.gif")
        Me.ImageList1.Images.SetKeyName(17, "Color_18.gif")
        Me.ImageList1.Images.SetKeyName(18, "Color_19.gif")
        Me.ImageList1.Images.SetKeyName(19, "Color_20.gif")
        Me.ImageList1.Images.SetKeyName(20, "Color_21.gif")
        Me.ImageList1.Images.SetKeyName(21, "Color_22.gif")
        Me.ImageList1.Images.SetKeyName(22, "Color_23.gif")
        Me.ImageList1.Images.SetKeyName(23, "Color_24.gif")
        Me.ImageList1.Images.SetKeyName(24, "Color_25.gif")
        Me.ImageList1.Images.SetKeyName(25, "Color_26.gif")
        Me.ImageList1.Images.SetKeyName(26, "Color_27.gif")
        Me.ImageList1.Images.SetKeyName(27, "Color_28.gif")
        Me.ImageList1.Images.SetKeyName(28, "Color_29.gif")
        Me.ImageList1.Images.SetKeyName(29, "Color_30.gif")
        Me.ImageList1.Images.SetKeyName(30, "Color_31.gif")
        Me.ImageList1.Images.SetKeyName(31, "Color_32.gif")
        Me.ImageList1.Images.SetKeyName(32, "Color_33.gif")
        Me.ImageList1.Images.SetKeyName(33, "Color_34.gif")
        Me.ImageList1.Images.SetKeyName(34, "Color_35.gif")
        Me.ImageList1.Images.SetKeyName(35, "Color_36.gif")
        Me.ImageList1.Images.SetKeyName(36, "Color_37.gif")
        Me.ImageList1.Images.SetKeyName(37, "Color_38.gif")
        Me.ImageList1.Images.SetKeyName(38, "Color_39.gif")
        Me.ImageList1.Images.SetKeyName(39, "Color_40.gif")
        Me.ImageList1.Images.SetKeyName(40, "Color_41.gif")
        Me.ImageList1.Images.SetKeyName(41, "Color_42.gif")
        Me.ImageList1.Images.SetKeyName(42, "Color_43.gif")
        Me.ImageList1.Images.SetKeyName(43, "Color_44.gif")
        Me.ImageList1.Images.SetKeyName(44, "Color_45.gif")
        Me.ImageList1.Images.SetKeyName(45, "Color_46.gif")
        Me.ImageList1.Images.SetKeyName(46, "Color_47.gif")
        Me.ImageList1.Images.SetKeyName(47, "Color_48.gif")
        Me.ImageList1.Images.SetKeyName(48, "Color_49.gif")
        Me.ImageList1.Images.SetKeyName(49, "Color_50.gif")
        Me.ImageList1.Images.SetKeyName(50, "Color_51.gif")
        Me.ImageList1.Images.SetKeyName(51, "Color_52.gif")
        Me.ImageList1.Images.SetKeyName(52, "Color_53.gif")
        Me.ImageList1.Images.SetKeyName(53, "Color_54.gif")
        Me.ImageList1.Images.SetKeyName(54, "Color_55.gif")
        Me.ImageList1.Images.SetKeyName(55, "Color_56.gif")
        Me.ImageList1.Images.SetKeyName(56, "Color_57.gif")
        Me.ImageList1.Images.SetKeyName(57, "Color_58.gif")
        Me.ImageList1.Images.SetKeyName(58, "Color_59.gif")
        Me.ImageList1.Images.SetKeyName(59, "Color_60.gif")
        Me.ImageList1.Images.SetKeyName(60, "Color_61.gif")
        Me.ImageList1.Images.SetKeyName(61, "Color_62.gif")
        Me.ImageList1.Images.SetKeyName(62, "Color_63.gif")
        Me.ImageList1.Images.SetKeyName(63, "Color_64.gif")
        Me.ImageList1.Images.SetKeyName(64, "Color_65.gif")
        Me.ImageList1.Images.SetKeyName(65, "Color_66.gif")
        Me.ImageList1.Images.SetKeyName(66, "Color_67.gif")
        Me.ImageList1.Images.SetKeyName(67, "Color_68.gif")
        Me.ImageList1.Images.SetKeyName(68, "Color_69.gif")
        Me.ImageList1.Images.SetKeyName(69, "Color_70.gif")
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.DarkGray
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 1, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(9, 9)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(15)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(571, 301)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'picColorCopy
        '
        Me.picColorCopy.BackColor = System.Drawing.Color.Gold
        Me.picColorCopy.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picColorCopy.Location = New System.Drawing.Point(62, 29)
        Me.picColorCopy.Name = "picColorCopy"
        Me.picColorCopy.Size = New System.Drawing.Size(71, 70)
        Me.picColorCopy.TabIndex = 66
        Me.picColorCopy.TabStop = False
        '
        'frmColorPicker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(604, 325)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmColorPicker"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TopMost = True
        Me.Panel1.ResumeLayout(False)
        Me.pnlHighlight.ResumeLayout(False)
        CType(Me.picColor67, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor66, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStandardColorsHeader.ResumeLayout(False)
        Me.pnlStandardColorsHeader.PerformLayout()
        CType(Me.picColor65, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlThemeColorsHeader.ResumeLayout(False)
        Me.pnlThemeColorsHeader.PerformLayout()
        CType(Me.picColor64, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor70, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor69, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor68, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor63, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor62, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor61, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor60, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor59, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor58, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor57, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor56, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor55, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor54, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor53, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor52, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor51, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor50, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor49, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor48, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor47, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor46, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor45, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor44, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor43, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor42, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor41, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor40, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor39, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor38, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor37, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor36, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor35, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor34, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor33, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor31, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor30, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor29, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor28, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor27, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor26, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor25, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor19, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.picColorCopy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblThemeColors As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents picColor1 As PictureBox
    Friend WithEvents picColor2 As PictureBox
    Friend WithEvents picColor4 As PictureBox
    Friend WithEvents picColor3 As PictureBox
    Friend WithEvents picColor70 As PictureBox
    Friend WithEvents picColor69 As PictureBox
    Friend WithEvents picColor68 As PictureBox
    Friend WithEvents picColor67 As PictureBox
    Friend WithEvents picColor66 As PictureBox
    Friend WithEvents picColor65 As PictureBox
    Friend WithEvents picColor64 As PictureBox
    Friend WithEvents picColor63 As PictureBox
    Friend WithEvents picColor62 As PictureBox
    Friend WithEvents picColor61 As PictureBox
    Friend WithEvents picColor60 As PictureBox
    Friend WithEvents picColor59 As PictureBox
    Friend WithEvents picColor58 As PictureBox
    Friend WithEvents picColor57 As PictureBox
    Friend WithEvents picColor56 As PictureBox
    Friend WithEvents picColor55 As PictureBox
    Friend WithEvents picColor54 As PictureBox
    Friend WithEvents picColor53 As PictureBox
    Friend WithEvents picColor52 As PictureBox
    Friend WithEvents picColor51 As PictureBox
    Friend WithEvents picColor50 As PictureBox
    Friend WithEvents picColor49 As PictureBox
    Friend WithEvents picColor48 As PictureBox
    Friend WithEvents picColor47 As PictureBox
    Friend WithEvents picColor46 As PictureBox
    Friend WithEvents picColor45 As PictureBox
    Friend WithEvents picColor44 As PictureBox
    Friend WithEvents picColor43 As PictureBox
    Friend WithEvents picColor42 As PictureBox
    Friend WithEvents picColor41 As PictureBox
    Friend WithEvents picColor40 As PictureBox
    Friend WithEvents picColor39 As PictureBox
    Friend WithEvents picColor38 As PictureBox
    Friend WithEvents picColor37 As PictureBox
    Friend WithEvents picColor36 As PictureBox
    Friend WithEvents picColor35 As PictureBox
    Friend WithEvents picColor34 As PictureBox
    Friend WithEvents picColor33 As PictureBox
    Friend WithEvents picColor32 As PictureBox
    Friend WithEvents picColor31 As PictureBox
    Friend WithEvents picColor30 As PictureBox
    Friend WithEvents picColor29 As PictureBox
    Friend WithEvents picColor28 As PictureBox
    Friend WithEvents picColor27 As PictureBox
    Friend WithEvents picColor26 As PictureBox
    Friend WithEvents picColor25 As PictureBox
    Friend WithEvents picColor24 As PictureBox
    Friend WithEvents picColor23 As PictureBox
    Friend WithEvents picColor22 As PictureBox
    Friend WithEvents picColor21 As PictureBox
    Friend WithEvents picColor20 As PictureBox
    Friend WithEvents picColor19 As PictureBox
    Friend WithEvents picColor18 As PictureBox
    Friend WithEvents picColor17 As PictureBox
    Friend WithEvents picColor16 As PictureBox
    Friend WithEvents picColor15 As PictureBox
    Friend WithEvents picColor14 As PictureBox
    Friend WithEvents picColor13 As PictureBox
    Friend WithEvents picColor12 As PictureBox
    Friend WithEvents picColor11 As PictureBox
    Friend WithEvents picColor10 As PictureBox
    Friend WithEvents picColor9 As PictureBox
    Friend WithEvents picColor8 As PictureBox
    Friend WithEvents picColor7 As PictureBox
    Friend WithEvents picColor6 As PictureBox
    Friend WithEvents picColor5 As PictureBox
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents pnlThemeColorsHeader As Panel
    Friend WithEvents pnlStandardColorsHeader As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents pnlHighlight As Panel
    Friend WithEvents picColorCopy As PictureBox
End Class
