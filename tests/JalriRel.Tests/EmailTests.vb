' Sends mail to a local SMTP server that each test instance starts in its own temp folder, then
' reads the received files back. CEmailMessage is driven in the order InitializeEmail, AttachFile,
' SendEmail, while CEmail.SendEmail takes the same settings in one call. Each reports failure text
' through its ByRef strErr, which the asserts show as their message.
Imports System.IO
Imports GalvoTra
Imports JalriRel
Imports Xunit

''' <summary>
''' Email through CEmail/CEmailMessage to a real SMTP server: Debian's aiosmtpd (SmtpServer).
''' </summary>
Public Class EmailTests
    Implements IDisposable

    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "JalriRelMail_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mobjServer As SmtpServer

    Public Sub New()
        Directory.CreateDirectory(mstrFolder)
        ' The server stores mail under this folder, so it must exist first.
        mobjServer = New SmtpServer(mstrFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' The server process is stopped before its folder is deleted.
            mobjServer.Dispose()
            Directory.Delete(mstrFolder, True)
        Catch
        End Try
    End Sub

    <Fact>
    Public Sub EmailWithAttachment_ReachesTheServer()
        Dim strAttachment As String = Path.Combine(mstrFolder, "report.txt")
        File.WriteAllText(strAttachment, "quarterly numbers")

        Dim objMessage As New CEmailMessage
        Dim strErr As String = ""
        Assert.True(objMessage.InitializeEmail(mobjServer.Host, "", "", mobjServer.Port, False, "bot@example.test", "Bot", "", "ops@example.test", "", "", genmEmailActionPriority.ParEmailActionPriorityNormal, "Run finished", "See attached.", genmEmailActionFormat.genmEmailActionFormat_Text, strErr), strErr)
        Assert.True(objMessage.AttachFile(strAttachment, strErr), strErr)
        Assert.True(objMessage.SendEmail(strErr), strErr)

        ' Assert.Single fails unless exactly one mail arrived, and returns its text.
        Dim strMail As String = Assert.Single(mobjServer.Mails())
        Assert.Contains("Subject: Run finished", strMail)
        Assert.Contains("report.txt", strMail)
        Assert.Contains("ops@example.test", strMail)
    End Sub

    <Fact>
    Public Sub AttachedFile_IsReleased_OnceTheEmailIsSent()
        Dim strAttachment As String = Path.Combine(mstrFolder, "log.txt")
        File.WriteAllText(strAttachment, "first run")

        Dim objMessage As New CEmailMessage
        Dim strErr As String = ""
        Assert.True(objMessage.InitializeEmail(mobjServer.Host, "", "", mobjServer.Port, False, "bot@example.test", "Bot", "", "ops@example.test", "", "", genmEmailActionPriority.ParEmailActionPriorityNormal, "Log", "See attached.", genmEmailActionFormat.genmEmailActionFormat_Text, strErr), strErr)
        Assert.True(objMessage.AttachFile(strAttachment, strErr), strErr)
        Assert.True(objMessage.SendEmail(strErr), strErr)

        ' The next run writes the same file again.
        File.WriteAllText(strAttachment, "second run")
        ' The write above succeeds only if sending released the attachment's file.
        Assert.Equal("second run", File.ReadAllText(strAttachment))
        ' Keeps the message alive up to here, so a handle freed only when the object is collected
        ' cannot let the test pass.
        GC.KeepAlive(objMessage)
    End Sub

    <Fact>
    Public Sub Email_ToAnAddressThatIsNotOne_FailsWithAMessage()
        Dim objEmail As New CEmail
        Dim strErr As String = ""
        ' An invalid recipient must fail with error text and deliver no mail.
        Assert.False(objEmail.SendEmail(mobjServer.Host, "", "", mobjServer.Port, False, "bot@example.test", "Bot", "", "not an address", "", "", genmEmailActionPriority.ParEmailActionPriorityNormal, "x", "y", genmEmailActionFormat.genmEmailActionFormat_Text, strErr))
        Assert.NotEqual("", strErr)
        Assert.Empty(mobjServer.Mails())
    End Sub

End Class
