' Builds in code a fixed, always-on-top dialog that names the credential wanted and collects a
' user name and a masked password. A caller sets Credential (and Session) before showing it, then
' reads InputUsername and InputPassword after it closes. OK and Cancel end the dialog through
' their DialogResult, and Enter and Escape press them.
Option Explicit On

Imports FOXSession

Namespace Global.FOXControls

    ''' <summary>Asks for the user name and password of a credential while a botflow runs.</summary>
    Public Class frmPromptCredential
        Inherits Form

        Private ReadOnly lblCredential As New Label
        Private ReadOnly txtUsername As New TextBox
        Private ReadOnly txtPassword As New TextBox
        ''' <summary>
        ''' Never Nothing: the Credential setter stores an empty string in place of Nothing, so the
        ''' getter never returns Nothing.
        ''' </summary>
        Private mstrCredential As String = String.Empty

        Public Sub New()
            Dim lblUser As New Label With {.Text = "User name"}
            Dim lblPassword As New Label With {.Text = "Password"}
            Dim btnOK As New Button With {.Name = "btnOK", .Text = "OK", .DialogResult = DialogResult.OK}
            Dim btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Me.Text = "Credential"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            ' Keeps the prompt above other top-level windows that are not themselves topmost.
            Me.TopMost = True
            Me.ClientSize = New Size(320, 130)
            lblCredential.SetBounds(10, 10, 300, 20)
            lblUser.SetBounds(10, 40, 80, 20)
            txtUsername.Name = "txtUsername"
            txtUsername.SetBounds(94, 38, 216, 22)
            lblPassword.SetBounds(10, 68, 80, 20)
            txtPassword.Name = "txtPassword"
            ' Only the display is masked; InputPassword still returns the plain text as typed.
            txtPassword.UseSystemPasswordChar = True
            txtPassword.SetBounds(94, 66, 216, 22)
            btnOK.SetBounds(154, 98, 75, 25)
            btnCancel.SetBounds(235, 98, 75, 25)
            Me.Controls.AddRange(New Control() {lblCredential, lblUser, txtUsername, lblPassword, txtPassword, btnOK, btnCancel})
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        Public Property Session As CSession

        ''' <summary>The name of the credential asked for.</summary>
        Public Property Credential As String
            Get
                Return mstrCredential
            End Get
            Set(value As String)
                ' Nothing is stored as an empty string. The label is rebuilt on every set, so the
                ' credential "Mail" shows as Sign-in for "Mail":.
                mstrCredential = If(value, String.Empty)
                lblCredential.Text = "Sign-in for """ & mstrCredential & """:"
            End Set
        End Property

        Public ReadOnly Property InputUsername As String
            Get
                ' Returned exactly as typed, without trimming.
                Return txtUsername.Text
            End Get
        End Property

        Public ReadOnly Property InputPassword As String
            Get
                Return txtPassword.Text
            End Get
        End Property

    End Class

End Namespace
