' A password prompt built on CStartupMessages: the constructor adds a masked text box and Cancel
' and OK buttons, and the Confrim event reports the outcome. OK and the Enter key both go through
' Confirm, which asks Encryption_Engine to verify the typed text. With no engine set, every
' password counts as wrong.
Option Explicit On

Namespace Global.FOXControls

    ''' <summary>
    ''' Asks the signed-in user for their password before encrypted files are decrypted; reports
    ''' whether it was right (Cancel reports False).
    ''' </summary>
    Public Class ucPassword
        Inherits CStartupMessages

        ''' <summary>
        ''' Raised with True only from Confirm after a successful check, and with False from Cancel;
        ''' a wrong password raises nothing, so the prompt stays open.
        ''' </summary>
        Public Event Confrim(ByVal blnAuthenticated As Boolean)

        Private ReadOnly mtxtPassword As TextBox
        Private mobjEncryptionEngine As FOXEncryptionHelper.CEngine_Encryption

        Public Sub New()
            Message = "Enter your password to decrypt the files."
            mtxtPassword = New TextBox With {.Name = "txtPassword", .Dock = DockStyle.Bottom, .UseSystemPasswordChar = True}
            Me.Controls.Add(mtxtPassword)
            mtxtPassword.BringToFront()
            ' WinForms docks controls from the back of the z-order forward, so this order decides
            ' where the text box sits relative to the button panel.
            mpnlButtons.SendToBack()
            AddButton("btnCancel", "Cancel", Sub(s, e) RaiseEvent Confrim(False))
            Dim btnOk As Button = AddButton("btnOk", "OK", Sub(s, e) Confirm())
            ' Enter clicks OK in code, so it takes the same Confirm path as the button.
            AddHandler mtxtPassword.KeyDown, Sub(s, e) If e.KeyCode = Keys.Enter Then btnOk.PerformClick()
        End Sub

        Public Property Encryption_Engine As FOXEncryptionHelper.CEngine_Encryption
            Get
                Return mobjEncryptionEngine
            End Get
            Set(value As FOXEncryptionHelper.CEngine_Encryption)
                mobjEncryptionEngine = value
            End Set
        End Property

        Public ReadOnly Property Password As TextBox
            Get
                Return mtxtPassword
            End Get
        End Property

        ''' <summary>Checks the password entered; a wrong one is told and may be tried again.</summary>
        Public Sub Confirm()
            If mobjEncryptionEngine IsNot Nothing AndAlso mobjEncryptionEngine.VerifyUserPassword(mtxtPassword.Text) Then
                RaiseEvent Confrim(True)
            Else
                Message = "The password is not correct."
                ' The field is emptied and refocused so the next attempt starts fresh; retries are
                ' not limited.
                mtxtPassword.Text = String.Empty
                mtxtPassword.Focus()
            End If
        End Sub

    End Class

End Namespace
