Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' A real IMAP server for the email tests: Debian's dovecot, started unprivileged (as nobody when
''' the test runs as root) on 127.0.0.1 and a free port, with its own configuration in a folder.
''' Its one user's inbox is the maildir of that folder, where an SmtpServer of the same folder
''' delivers.
''' </summary>
Public NotInheritable Class ImapServer
    Implements IDisposable

    Public Const User As String = "bot@example.test"
    Public Const Password As String = "secret"
    Public ReadOnly Host As String = "127.0.0.1"
    Public ReadOnly Port As Integer
    Public ReadOnly Maildir As String
    Private ReadOnly mobjProcess As Process

    Public Sub New(ByVal strFolder As String)
        Dim objProbe As New TcpListener(IPAddress.Parse(Host), 0)
        objProbe.Start()
        Port = DirectCast(objProbe.LocalEndpoint, IPEndPoint).Port
        objProbe.Stop()
        Maildir = Path.Combine(strFolder, "maildir")
        For Each strSub As String In {"new", "cur", "tmp"}
            Directory.CreateDirectory(Path.Combine(Maildir, strSub))
        Next
        Directory.CreateDirectory(Path.Combine(strFolder, "run"))

        Dim blnRoot As Boolean = Environment.UserName = "root"
        Dim strUser As String = If(blnRoot, "nobody", Environment.UserName)
        Dim strGroup As String = Run("id", "-gn " & strUser).Trim
        File.WriteAllText(Path.Combine(strFolder, "users"), User & ":{PLAIN}" & Password & vbLf)
        Dim strConfig As String = Path.Combine(strFolder, "dovecot.conf")
        File.WriteAllText(strConfig, String.Join(vbLf, {
            "base_dir = " & Path.Combine(strFolder, "run"), "state_dir = " & Path.Combine(strFolder, "run"),
            "log_path = " & Path.Combine(strFolder, "dovecot.log"), "protocols = imap", "listen = " & Host, "ssl = no",
            "disable_plaintext_auth = no", "default_internal_user = " & strUser, "default_internal_group = " & strGroup,
            "default_login_user = " & strUser, "mail_location = maildir:" & Maildir,
            "passdb {", "  driver = passwd-file", "  args = scheme=PLAIN " & Path.Combine(strFolder, "users"), "}",
            "userdb {", "  driver = static", "  args = uid=" & strUser & " gid=" & strGroup & " home=" & strFolder, "}",
            "service imap-login {", "  inet_listener imap {", "    port = " & CStr(Port), "  }", "  chroot =", "}",
            "service anvil {", "  chroot =", "}", ""}))
        ' The server's user keeps the folder (the SMTP server of the test delivers into it too).
        If blnRoot Then Run("chmod", "-R a+rwX " & strFolder)

        Dim strArguments As String = "-F -c " & strConfig
        mobjProcess = Process.Start(New ProcessStartInfo(If(blnRoot, "setpriv", "/usr/sbin/dovecot"),
                                                         If(blnRoot, "--reuid=nobody --regid=" & strGroup & " --clear-groups /usr/sbin/dovecot ", "") & strArguments) With {.UseShellExecute = False})
        For intTry As Integer = 1 To 50
            Try
                Using objClient As New TcpClient(Host, Port)
                    Exit For
                End Using
            Catch
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Private Shared Function Run(ByVal strProgram As String, ByVal strArguments As String) As String
        Using objProcess As Process = Process.Start(New ProcessStartInfo(strProgram, strArguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim strOutput As String = objProcess.StandardOutput.ReadToEnd()
            objProcess.WaitForExit()
            Return strOutput
        End Using
    End Function

    ''' <summary>Puts a message in the inbox as a delivery does (a file in the maildir's new folder).</summary>
    Public Sub Deliver(ByVal strFrom As String, ByVal strSubject As String, ByVal strBody As String)
        Dim strName As String = Guid.NewGuid().ToString("N") & ".eml"
        File.WriteAllText(Path.Combine(Maildir, "tmp", strName), "From: " & strFrom & vbCrLf & "To: " & User & vbCrLf & "Subject: " & strSubject & vbCrLf &
                                                                 "Date: " & Date.UtcNow.ToString("r") & vbCrLf & vbCrLf & strBody & vbCrLf)
        File.Move(Path.Combine(Maildir, "tmp", strName), Path.Combine(Maildir, "new", strName))
    End Sub

    ''' <summary>The flags (maildir letters: S read, T deleted) the server keeps for each message, by the file's subject.</summary>
    Public Function Flags() As Dictionary(Of String, String)
        Dim objFlags As New Dictionary(Of String, String)
        For Each strFile As String In Directory.GetFiles(Path.Combine(Maildir, "cur")).Concat(Directory.GetFiles(Path.Combine(Maildir, "new")))
            Dim strSubject As String = File.ReadAllLines(strFile).First(Function(s) s.StartsWith("Subject: ")).Substring(9)
            Dim intInfo As Integer = strFile.LastIndexOf(":2,")
            objFlags(strSubject) = If(intInfo < 0, "", strFile.Substring(intInfo + 3))
        Next
        Return objFlags
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mobjProcess.HasExited Then mobjProcess.Kill()
        mobjProcess.WaitForExit(5000)
    End Sub
End Class
