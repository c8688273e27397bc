''' <summary>
''' Asks for the current password (checked against OrigPassword) and a new one typed twice. OK
''' closes with DialogResult.OK only when all three check out; NewPassword then holds the new one.
''' </summary>
Public Class frmChangePassword

    Private mstrOrigPassword As String = ""
    Private mstrNewPassword As String = ""

    Public WriteOnly Property OrigPassword() As String
        Set(ByVal value As String)
            mstrOrigPassword = value
        End Set
    End Property

    Public ReadOnly Property NewPassword() As String
        Get
            Return mstrNewPassword
        End Get
    End Property

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If txtOldPassword.Text <> mstrOrigPassword Then
            MsgBox("The current password is incorrect.", MsgBoxStyle.Exclamation, "Change Password")
            txtOldPassword.Focus()
            Exit Sub
        End If

        If txtNewPassword.Text = "" Then
            MsgBox("Please enter a new password.", MsgBoxStyle.Exclamation, "Change Password")
            txtNewPassword.Focus()
            Exit Sub
        End If

        If txtNewPassword.Text <> txtConfirmPassword.Text Then
            MsgBox("The new password and its confirmation do not match.", MsgBoxStyle.Exclamation, "Change Password")
            txtConfirmPassword.Focus()
            Exit Sub
        End If

        mstrNewPassword = txtNewPassword.Text
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
