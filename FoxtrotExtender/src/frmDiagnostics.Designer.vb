<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDiagnostics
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
        Me.tabctlDiagnostics = New System.Windows.Forms.TabControl()
        Me.tabTrace = New System.Windows.Forms.TabPage()
        Me.cmdSaveTrace = New System.Windows.Forms.Button()
        Me.cmdClearTrace = New System.Windows.Forms.Button()
        Me.cmdStartStopTrace = New System.Windows.Forms.Button()
        Me.gridTrace = New System.Windows.Forms.DataGridView()
        Me.tabFTXButtons = New System.Windows.Forms.TabPage()
        Me.cmdRefreshButtons = New System.Windows.Forms.Button()
        Me.cmdSaveButtons = New System.Windows.Forms.Button()
        Me.gridFTXButtons = New System.Windows.Forms.DataGridView()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.cmdShowFoxtrotOne = New System.Windows.Forms.Button()
        Me.tabctlDiagnostics.SuspendLayout()
        Me.tabTrace.SuspendLayout()
        CType(Me.gridTrace, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabFTXButtons.SuspendLayout()
        CType(Me.gridFTXButtons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabctlDiagnostics
        '
        Me.tabctlDiagnostics.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabctlDiagnostics.Controls.Add(Me.tabTrace)
        Me.tabctlDiagnostics.Controls.Add(Me.tabFTXButtons)
        Me.tabctlDiagnostics.Location = New System.Drawing.Point(4, 7)
        Me.tabctlDiagnostics.Name = "tabctlDiagnostics"
        Me.tabctlDiagnostics.SelectedIndex = 0
        Me.tabctlDiagnostics.Size = New System.Drawing.Size(707, 385)
        Me.tabctlDiagnostics.TabIndex = 0
        '
        'tabTrace
        '
        Me.tabTrace.Controls.Add(Me.cmdSaveTrace)
        Me.tabTrace.Controls.Add(Me.cmdClearTrace)
        Me.tabTrace.Controls.Add(Me.cmdStartStopTrace)
        Me.tabTrace.Controls.Add(Me.gridTrace)
        Me.tabTrace.Location = New System.Drawing.Point(4, 22)
        Me.tabTrace.Name = "tabTrace"
        Me.tabTrace.Padding = New System.Windows.Forms.Padding(3)
        Me.tabTrace.Size = New System.Drawing.Size(699, 359)
        Me.tabTrace.TabIndex = 0
        Me.tabTrace.Text = "Trace"
        Me.tabTrace.UseVisualStyleBackColor = True
        '
        'cmdSaveTrace
        '
        Me.cmdSaveTrace.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveTrace.Location = New System.Drawing.Point(586, 14)
        Me.cmdSaveTrace.Name = "cmdSaveTrace"
        Me.cmdSaveTrace.Size = New System.Drawing.Size(106, 23)
        Me.cmdSaveTrace.TabIndex = 4
        Me.cmdSaveTrace.Text = "Save Trace Log"
        Me.cmdSaveTrace.UseVisualStyleBackColor = True
        '
        'cmdClearTrace
        '
        Me.cmdClearTrace.Location = New System.Drawing.Point(118, 14)
        Me.cmdClearTrace.Name = "cmdClearTrace"
        Me.cmdClearTrace.Size = New System.Drawing.Size(106, 23)
        Me.cmdClearTrace.TabIndex = 2
        Me.cmdClearTrace.Text = "Clear Trace"
        Me.cmdClearTrace.UseVisualStyleBackColor = True
        '
        'cmdStartStopTrace
        '
        Me.cmdStartStopTrace.Location = New System.Drawing.Point(6, 14)
        Me.cmdStartStopTrace.Name = "cmdStartStopTrace"
        Me.cmdStartStopTrace.Size = New System.Drawing.Size(106, 23)
        Me.cmdStartStopTrace.TabIndex = 1
        Me.cmdStartStopTrace.Text = "Start Trace"
        Me.cmdStartStopTrace.UseVisualStyleBackColor = True
        '
        'gridTrace
        '
        Me.gridTrace.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridTrace.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridTrace.Location = New System.Drawing.Point(6, 51)
        Me.gridTrace.Name = "gridTrace"
        Me.gridTrace.Size = New System.Drawing.Size(686, 302)
        Me.gridTrace.TabIndex = 0
        '
        'tabFTXButtons
        '
        Me.tabFTXButtons.Controls.Add(Me.cmdRefreshButtons)
        Me.tabFTXButtons.Controls.Add(Me.cmdSaveButtons)
        Me.tabFTXButtons.Controls.Add(Me.gridFTXButtons)
        Me.tabFTXButtons.Location = New System.Drawing.Point(4, 22)
        Me.tabFTXButtons.Name = "tabFTXButtons"
        Me.tabFTXButtons.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFTXButtons.Size = New System.Drawing.Size(699, 359)
        Me.tabFTXButtons.TabIndex = 1
        Me.tabFTXButtons.Text = "Buttons"
        Me.tabFTXButtons.UseVisualStyleBackColor = True
        '
        'cmdRefreshButtons
        '
        Me.cmdRefreshButtons.Location = New System.Drawing.Point(6, 14)
        Me.cmdRefreshButtons.Name = "cmdRefreshButtons"
        Me.cmdRefreshButtons.Size = New System.Drawing.Size(106, 23)
        Me.cmdRefreshButtons.TabIndex = 2
        Me.cmdRefreshButtons.Text = "Refresh"
        Me.cmdRefreshButtons.UseVisualStyleBackColor = True
        '
        'cmdSaveButtons
        '
        Me.cmdSaveButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveButtons.Location = New System.Drawing.Point(586, 14)
        Me.cmdSaveButtons.Name = "cmdSaveButtons"
        Me.cmdSaveButtons.Size = New System.Drawing.Size(106, 23)
        Me.cmdSaveButtons.TabIndex = 1
        Me.cmdSaveButtons.Text = "Save Button Info"
        Me.cmdSaveButtons.UseVisualStyleBackColor = True
        '
        'gridFTXButtons
        '
        Me.gridFTXButtons.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridFTXButtons.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridFTXButtons.Location = New System.Drawing.Point(6, 51)
        Me.gridFTXButtons.Name = "gridFTXButtons"
        Me.gridFTXButtons.Size = New System.Drawing.Size(686, 302)
        Me.gridFTXButtons.TabIndex = 0
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(592, 398)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(115, 26)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdShowFoxtrotOne
        '
        Me.cmdShowFoxtrotOne.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdShowFoxtrotOne.Location = New System.Drawing.Point(4, 398)
        Me.cmdShowFoxtrotOne.Name = "cmdShowFoxtrotOne"
        Me.cmdShowFoxtrotOne.Size = New System.Drawing.Size(115, 26)
        Me.cmdShowFoxtrotOne.TabIndex = 2
        Me.cmdShowFoxtrotOne.Text = "Show Foxtrot"
        Me.cmdShowFoxtrotOne.UseVisualStyleBackColor = True
        '
        'frmDiagnostics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(712, 430)
        Me.Controls.Add(Me.cmdShowFoxtrotOne)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.tabctlDiagnostics)
        Me.Name = "frmDiagnostics"
        Me.Text = "Diagnostics"
        Me.tabctlDiagnostics.ResumeLayout(False)
        Me.tabTrace.ResumeLayout(False)
        CType(Me.gridTrace, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabFTXButtons.ResumeLayout(False)
        CType(Me.gridFTXButtons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabctlDiagnostics As System.Windows.Forms.TabControl
    Friend WithEvents tabTrace As System.Windows.Forms.TabPage
    Friend WithEvents tabFTXButtons As System.Windows.Forms.TabPage
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents gridTrace As System.Windows.Forms.DataGridView
    Friend WithEvents gridFTXButtons As System.Windows.Forms.DataGridView
    Friend WithEvents cmdSaveButtons As System.Windows.Forms.Button
    Friend WithEvents cmdClearTrace As System.Windows.Forms.Button
    Friend WithEvents cmdStartStopTrace As System.Windows.Forms.Button
    Friend WithEvents cmdSaveTrace As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cmdRefreshButtons As System.Windows.Forms.Button
    Friend WithEvents cmdShowFoxtrotOne As Button
End Class
