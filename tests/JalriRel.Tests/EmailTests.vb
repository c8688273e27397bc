Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports GalvoTra
Imports JalriRel
Imports Xunit

''' <summary>
''' Email through CEmail/CEmailMessage to a real SMTP server: Debian's aiosmtpd, started here on
''' the host from JALRIREL_SMTP_HOST (default 127.0.0.1), storing what it receives in a maildir.
''' </summary>
Public Class EmailTests
    Implements IDisposable

    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "JalriRelMail_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mstrHost As String = If(Environment.GetEnvironmentVariable("JALRIREL_SMTP_HOST"), "127.0.0.1")
    Private ReadOnly mintPort As Integer
    Private ReadOnly mobjServer As Process

    Public Sub New()
        Directory.CreateDirectory(mstrFolder)
        Dim objProbe As New TcpListener(IPAddress.Parse(mstrHost), 0)
        objProbe.Start()
        mintPort = DirectCast(objProbe.LocalEndpoint, IPEndPoint).Port
        objProbe.Stop()

        mobjServer = Process.Start(New ProcessStartInfo("/usr/bin/python3", String.Format("-m aiosmtpd -n -l {0}:{1} -c aiosmtpd.handlers.Mailbox ""{2}""", mstrHost, mintPort, Path.Combine(mstrFolder, "maildir"))) With {.UseShellExecute = False})

        ' Wait until the server answers.
        For intTry As Integer = 1 To 50
            Try
                Using objClient As New TcpClient(mstrHost, mintPort)
                    Exit For
                End Using
            Catch
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If Not mobjServer.HasExited Then mobjServer.Kill()
            mobjServer.WaitForExit(5000)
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
        Assert.True(objMessage.InitializeEmail(mstrHost, "", "", mintPort, False, "bot@example.test", "Bot", "", "ops@example.test", "", "", genmEmailActionPriority.ParEmailActionPriorityNormal, "Run finished", "See attached.", genmEmailActionFormat.genmEmailActionFormat_Text, strErr), strErr)
        Assert.True(objMessage.AttachFile(strAttachment, strErr), strErr)
        Assert.True(objMessage.SendEmail(strErr), strErr)

        Dim strMails As String() = Directory.GetFiles(Path.Combine(mstrFolder, "maildir", "new"))
        Assert.Single(strMails)
        Dim strMail As String = File.ReadAllText(strMails(0))
        Assert.Contains("Subject: Run finished", strMail)
        Assert.Contains("report.txt", strMail)
        Assert.Contains("ops@example.test", strMail)
    End Sub

    <Fact>
    Public Sub Email_ToAnAddressThatIsNotOne_FailsWithAMessage()
        Dim objEmail As New CEmail
        Dim strErr As String = ""
        Assert.False(objEmail.SendEmail(mstrHost, "", "", mintPort, False, "bot@example.test", "Bot", "", "not an address", "", "", genmEmailActionPriority.ParEmailActionPriorityNormal, "x", "y", genmEmailActionFormat.genmEmailActionFormat_Text, strErr))
        Assert.NotEqual("", strErr)
        Assert.Empty(Directory.GetFiles(Path.Combine(mstrFolder, "maildir", "new")))
    End Sub

End Class
