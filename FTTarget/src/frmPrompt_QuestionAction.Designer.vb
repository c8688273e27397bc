<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrompt_QuestionAction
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
        Me.components = New System.ComponentModel.Container
        Me.chkFocus = New System.Windows.Forms.CheckBox
        Me.pnlButtonList = New System.Windows.Forms.Panel
        Me.rtfQuestion = New System.Windows.Forms.RichTextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'chkFocus
        '
        Me.chkFocus.AutoSize = True
        Me.chkFocus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFocus.Location = New System.Drawing.Point(93, 297)
        Me.chkFocus.Name = "chkFocus"
        Me.chkFocus.Size = New System.Drawing.Size(186, 17)
        Me.chkFocus.TabIndex = 1
        Me.chkFocus.Text = "(This control is hidden at runtime)"
        Me.chkFocus.UseVisualStyleBackColor = True
        '
        'pnlButtonList
        '
        Me.pnlButtonList.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlButtonList.Location = New System.Drawing.Point(384, 0)
        Me.pnlButtonList.Name = "pnlButtonList"
        Me.pnlButtonList.Size = New System.Drawing.Size(156, 381)
        Me.pnlButtonList.TabIndex = 3
        '
        'rtfQuestion
        '
        Me.rtfQuestion.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfQuestion.Location = New System.Drawing.Point(21, 23)
        Me.rtfQuestion.MaxLength = 0
        Me.rtfQuestion.Name = "rtfQuestion"
        Me.rtfQuestion.Size = New System.Drawing.Size(336, 255)
        Me.rtfQuestion.TabIndex = 4
        Me.rtfQuestion.Text = ""
        '
        'frmPrompt_QuestionAction
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(540, 381)
        Me.Controls.Add(Me.rtfQuestion)
        Me.Controls.Add(Me.pnlButtonList)
        Me.Controls.Add(Me.chkFocus)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrompt_QuestionAction"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Question"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkFocus As System.Windows.Forms.CheckBox
    Friend WithEvents pnlButtonList As System.Windows.Forms.Panel
    Friend WithEvents rtfQuestion As System.Windows.Forms.RichTextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
