<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPanel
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPanel))
        Me.picBackground = New System.Windows.Forms.PictureBox()
        Me.btnMain = New System.Windows.Forms.Button()
        Me.tmrShow = New System.Windows.Forms.Timer(Me.components)
        Me.tmrHide = New System.Windows.Forms.Timer(Me.components)
        CType(Me.picBackground, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picBackground
        '
        Me.picBackground.Image = CType(resources.GetObject("picBackground.Image"), System.Drawing.Image)
        Me.picBackground.Location = New System.Drawing.Point(12, 12)
        Me.picBackground.Name = "picBackground"
        Me.picBackground.Size = New System.Drawing.Size(225, 95)
        Me.picBackground.TabIndex = 0
        Me.picBackground.TabStop = False
        '
        'btnMain
        '
        Me.btnMain.AutoEllipsis = True
        Me.btnMain.BackColor = System.Drawing.SystemColors.Control
        Me.btnMain.Location = New System.Drawing.Point(68, 45)
        Me.btnMain.Name = "btnMain"
        Me.btnMain.Size = New System.Drawing.Size(114, 30)
        Me.btnMain.TabIndex = 0
        Me.btnMain.UseVisualStyleBackColor = True
        '
        'tmrShow
        '
        Me.tmrShow.Interval = 20
        '
        'tmrHide
        '
        Me.tmrHide.Interval = 20
        '
        'frmPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(252, 123)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnMain)
        Me.Controls.Add(Me.picBackground)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPanel"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Foxtrot Extender Panel"
        Me.TopMost = True
        CType(Me.picBackground, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picBackground As System.Windows.Forms.PictureBox
    Friend WithEvents btnMain As System.Windows.Forms.Button
    Friend WithEvents tmrShow As System.Windows.Forms.Timer
    Friend WithEvents tmrHide As System.Windows.Forms.Timer

End Class
