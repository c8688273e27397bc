Option Explicit On
Option Strict Off

Imports Xunit

''' <summary>
''' The login step of the start, through the main window's own login panel, against a user made
''' in the configuration database. After a login the start goes on to the licence check, which
''' refuses (the licence stays in force).
''' </summary>
Public Class LoginTests

    <Fact>
    Public Sub LoginWithTheRightPasswordPassesThenTheLicenceIsChecked()
        Using h As New FoxtrotHarness
            h.AddUser("tester", "Secret#1")
            Dim objLogin As FOXControls.ucStartupMsg_Login = h.ShowLogin()
            Assert.NotNull(objLogin)
            Assert.Null(h.Starter.Users.CurrentUser)

            FoxtrotHarness.LogIn(objLogin, "tester", "Secret#1")

            Assert.True(h.Starter.Users.CurrentUser IsNot Nothing, "No user signed in; the login panel says: " & objLogin.Message)
            Assert.Equal("tester", h.Starter.Users.CurrentUser.UserName.ToLower())
            ' Next step: the session's licence, refused: no session, the refusal with its Close button.
            Assert.Null(h.Session)
            Dim strShown As String = String.Join(vbLf, h.ActivationMessages().Select(Function(c) FoxtrotHarness.AllText(c)))
            Assert.Contains("licence", strShown.ToLower())
            Assert.Contains(h.ActivationMessages(), Function(c) TypeOf c Is FOXControls.ucStartupMsg_MsgWithClose)
        End Using
    End Sub

    <Fact>
    Public Sub LoginWithAWrongPasswordIsRefused()
        Using h As New FoxtrotHarness
            h.AddUser("tester", "Secret#1")
            Dim objLogin As FOXControls.ucStartupMsg_Login = h.ShowLogin()

            FoxtrotHarness.LogIn(objLogin, "tester", "wrong")
            Assert.Null(h.Starter.Users.CurrentUser)
            Assert.False(String.IsNullOrEmpty(objLogin.Message))
            Assert.Same(objLogin, h.Field(Of FOXControls.ucStartupMsg_Login)("mobjStartupMsg_Login"))

            ' The third refusal ends the login: "Login Failed." and the start goes no further.
            FoxtrotHarness.LogIn(objLogin, "tester", "wrong again")
            FoxtrotHarness.LogIn(objLogin, "tester", "still wrong")
            Assert.Null(h.Starter.Users.CurrentUser)
            Assert.Equal(GalvoTra.menmStartupStep.menmStartupStep_Exit, h.StartupStep)
            Dim strShown As String = String.Join(vbLf, h.ActivationMessages().Select(Function(c) FoxtrotHarness.AllText(c)))
            Assert.Contains("Login Failed.", strShown)
        End Using
    End Sub

End Class
