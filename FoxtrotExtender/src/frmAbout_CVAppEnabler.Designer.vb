<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout_CVAppEnabler
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout_CVAppEnabler))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.picLogo = New System.Windows.Forms.Panel()
        Me.lblURL = New System.Windows.Forms.LinkLabel()
        Me.lblAlvitroCopyright = New System.Windows.Forms.Label()
        Me.lblValreLixCopyright = New System.Windows.Forms.Label()
        Me.lblNotice = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(446, 346)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(0)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(74, 24)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'picLogo
        '
        Me.picLogo.AutoSize = True
        Me.picLogo.BackgroundImage = CType(resources.GetObject("picLogo.BackgroundImage"), System.Drawing.Image)
        Me.picLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.picLogo.Location = New System.Drawing.Point(0, 0)
        Me.picLogo.Margin = New System.Windows.Forms.Padding(0)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(529, 184)
        Me.picLogo.TabIndex = 3
        '
        'lblURL
        '
        Me.lblURL.AutoSize = True
        Me.lblURL.BackColor = System.Drawing.Color.Transparent
        Me.lblURL.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblURL.ForeColor = System.Drawing.Color.White
        Me.lblURL.LinkColor = System.Drawing.Color.White
        Me.lblURL.Location = New System.Drawing.Point(218, 199)
        Me.lblURL.Name = "lblURL"
        Me.lblURL.Size = New System.Drawing.Size(102, 14)
        Me.lblURL.TabIndex = 0
        Me.lblURL.TabStop = True
        Me.lblURL.Text = "[SUPPORT URL]"
        Me.lblURL.VisitedLinkColor = System.Drawing.Color.White
        '
        'lblAlvitroCopyright
        '
        Me.lblAlvitroCopyright.AutoSize = True
        Me.lblAlvitroCopyright.ForeColor = System.Drawing.Color.White
        Me.lblAlvitroCopyright.Location = New System.Drawing.Point(29, 235)
        Me.lblAlvitroCopyright.Name = "lblAlvitroCopyright"
        Me.lblAlvitroCopyright.Size = New System.Drawing.Size(213, 13)
        Me.lblAlvitroCopyright.TabIndex = 4
        Me.lblAlvitroCopyright.Text = "Copyright © 1994-[Year] Alvitro, Inc."
        '
        'lblValreLixCopyright
        '
        Me.lblValreLixCopyright.AutoSize = True
        Me.lblValreLixCopyright.ForeColor = System.Drawing.Color.White
        Me.lblValreLixCopyright.Location = New System.Drawing.Point(29, 257)
        Me.lblValreLixCopyright.Name = "lblValreLixCopyright"
        Me.lblValreLixCopyright.Size = New System.Drawing.Size(196, 13)
        Me.lblValreLixCopyright.TabIndex = 5
        Me.lblValreLixCopyright.Text = "Copyright © 1995-[Year] Cytemex UK Ltd"
        '
        'lblNotice
        '
        Me.lblNotice.ForeColor = System.Drawing.Color.White
        Me.lblNotice.Location = New System.Drawing.Point(29, 281)
        Me.lblNotice.Name = "lblNotice"
        Me.lblNotice.Size = New System.Drawing.Size(477, 46)
        Me.lblNotice.TabIndex = 6
        Me.lblNotice.Text = "All rights reserved..."
        '
        'frmAbout_CVAppEnabler
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(529, 379)
        Me.Controls.Add(Me.lblNotice)
        Me.Controls.Add(Me.lblValreLixCopyright)
        Me.Controls.Add(Me.lblAlvitroCopyright)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblURL)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout_CVAppEnabler"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As Button
    Friend WithEvents picLogo As Panel
    Friend WithEvents lblURL As LinkLabel
    Friend WithEvents lblAlvitroCopyright As Label
    Friend WithEvents lblValreLixCopyright As Label
    Friend WithEvents lblNotice As Label
End Class
