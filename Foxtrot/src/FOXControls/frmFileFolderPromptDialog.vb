' Asks the user, on behalf of a running action, for a path to an existing file or folder, and will
' not close with OK until that path exists. Session should be set before Action, because the
' Action setter uses the session's core to translate the instructions as it fills in the title and
' label. Browse opens the system file or folder dialog starting from the typed text. UserSelection
' gives the trimmed path once the dialog has closed with OK.
Option Explicit On

Imports FTScriptProject
Imports FOXSession

Namespace Global.FOXControls

    ''' <summary>
    ''' The dialog a "prompt for file" or "prompt for folder" action shows while a botflow runs: the
    ''' action's instructions and a path the user types or browses to. OK hands the path back in
    ''' UserSelection.
    ''' </summary>
    Public Class frmFileFolderPromptDialog
        Inherits Form

        Private ReadOnly lblInstructions As New Label
        Private ReadOnly txtPath As New TextBox
        Private WithEvents btnBrowse As New Button
        Private WithEvents btnOK As New Button
        Private mobjAction As CAction

        Public Sub New()
            Dim btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            ' Keeps the prompt in front of other windows while the botflow runs.
            Me.TopMost = True
            Me.ClientSize = New Size(440, 130)
            lblInstructions.SetBounds(10, 10, 420, 40)
            txtPath.Name = "txtPath"
            txtPath.SetBounds(10, 56, 334, 22)
            btnBrowse.Name = "btnBrowse"
            btnBrowse.Text = "Browse..."
            btnBrowse.SetBounds(350, 55, 80, 24)
            btnOK.Name = "btnOK"
            btnOK.Text = "OK"
            btnOK.SetBounds(274, 96, 75, 25)
            btnCancel.SetBounds(355, 96, 75, 25)
            Me.Controls.AddRange(New Control() {lblInstructions, txtPath, btnBrowse, btnOK, btnCancel})
            ' Enter runs btnOK_Click just like a click. Because btnOK has no DialogResult, the
            ' dialog closes only when that check passes.
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        ''' <summary>
        ''' Used only to translate the instructions, and only while the Action setter runs, so it
        ''' must already be set by then.
        ''' </summary>
        Public Property Session As CSession

        ''' <summary>The action asking (its kind says file or folder; its instructions are shown).</summary>
        Public Property Action As CAction
            Get
                Return mobjAction
            End Get
            Set(value As CAction)
                mobjAction = value
                ' Nothing just clears the field, and the title and label keep whatever they showed
                ' before.
                If value Is Nothing Then Exit Property
                ' IsFolderPrompt reads mobjAction, so the field must be assigned before this line.
                Me.Text = If(IsFolderPrompt, "Choose a folder", "Choose a file")
                Dim strInstructions As String = String.Empty
                ' Instructions are used only when the show flag exists and is true and the
                ' instructions property also exists. In every other case strInstructions stays
                ' empty.
                If value.ExtProp.PropertyExists("FILEFOLDERPROMPT_SHOWINSTRUCTIONS") AndAlso CBool(value.ExtProp.Value("FILEFOLDERPROMPT_SHOWINSTRUCTIONS")) AndAlso
                   value.ExtProp.PropertyExists("FILEFOLDERPROMPT_INSTRUCTIONS") Then
                    strInstructions = CStr(value.ExtProp.Value("FILEFOLDERPROMPT_INSTRUCTIONS"))
                    If Session IsNot Nothing AndAlso Session.Core IsNot Nothing Then strInstructions = Session.Core.TranslateEntireString(strInstructions)
                End If
                ' Empty instructions fall back to the title followed by a colon, for example
                ' "Choose a folder:".
                lblInstructions.Text = If(strInstructions = "", Me.Text & ":", strInstructions)
            End Set
        End Property

        Private ReadOnly Property IsFolderPrompt As Boolean
            Get
                Return mobjAction IsNot Nothing AndAlso mobjAction.ActionType = FOXEnum.genmAction.actFolderPrompt
            End Get
        End Property

        ''' <summary>The path chosen (after OK).</summary>
        Public ReadOnly Property UserSelection As String
            Get
                ' Trimmed so that spaces typed around the path do not make an existing path fail
                ' the check in btnOK_Click.
                Return txtPath.Text.Trim
            End Get
        End Property

        Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
            If IsFolderPrompt Then
                Using dlgFolder As New FolderBrowserDialog
                    ' The browser starts from what the user has typed so far, and the text box
                    ' changes only if the user confirms a choice.
                    dlgFolder.SelectedPath = txtPath.Text
                    If dlgFolder.ShowDialog(Me) = DialogResult.OK Then txtPath.Text = dlgFolder.SelectedPath
                End Using
            Else
                Using dlgFile As New OpenFileDialog
                    dlgFile.FileName = txtPath.Text
                    If dlgFile.ShowDialog(Me) = DialogResult.OK Then txtPath.Text = dlgFile.FileName
                End Using
            End If
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            Dim strPath As String = UserSelection
            Dim blnExists As Boolean = If(IsFolderPrompt, System.IO.Directory.Exists(strPath), System.IO.File.Exists(strPath))
            ' An empty or missing path keeps the dialog open with a warning. For a folder prompt
            ' only an existing directory passes, and for a file prompt only an existing file.
            If strPath = "" OrElse Not blnExists Then
                MsgBox(If(IsFolderPrompt, "Please choose a folder that exists.", "Please choose a file that exists."), MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
