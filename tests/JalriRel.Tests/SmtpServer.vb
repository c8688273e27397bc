Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' A real SMTP server for the email tests: Debian's aiosmtpd, started on the host from
''' JALRIREL_SMTP_HOST (default 127.0.0.1) and a free port, storing what it receives in the maildir
''' of a folder (one file a mail in Mailbox).
''' </summary>
Public NotInheritable Class SmtpServer
    Implements IDisposable

    Public ReadOnly Host As String = If(Environment.GetEnvironmentVariable("JALRIREL_SMTP_HOST"), "127.0.0.1")
    Public ReadOnly Port As Integer
    Public ReadOnly Mailbox As String
    Private ReadOnly mobjProcess As Process

    Public Sub New(ByVal strFolder As String)
        Dim objProbe As New TcpListener(IPAddress.Parse(Host), 0)
        objProbe.Start()
        Port = DirectCast(objProbe.LocalEndpoint, IPEndPoint).Port
        objProbe.Stop()
        Mailbox = Path.Combine(strFolder, "maildir", "new")

        mobjProcess = Process.Start(New ProcessStartInfo("/usr/bin/python3", String.Format("-m aiosmtpd -n -l {0}:{1} -c aiosmtpd.handlers.Mailbox ""{2}""", Host, Port, Path.Combine(strFolder, "maildir"))) With {.UseShellExecute = False})

        ' Wait until the server answers.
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

    ''' <summary>The mails received so far, as their files read.</summary>
    Public Function Mails() As String()
        Return Directory.GetFiles(Mailbox).Select(Function(strFile) File.ReadAllText(strFile)).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mobjProcess.HasExited Then mobjProcess.Kill()
        mobjProcess.WaitForExit(5000)
    End Sub
End Class
