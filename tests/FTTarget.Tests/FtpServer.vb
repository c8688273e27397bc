Imports System.IO

''' <summary>
''' A real FTP server (pyftpdlib, started by ftpserver.py of the ZenviZa tests) on 127.0.0.1 on a free port, serving a
''' temp folder as the root of user "tester". Stopped when disposed.
''' </summary>
Friend Class FtpServer
    Implements IDisposable

    Public Const USER As String = "tester"
    Public Const PASSWORD As String = "secret"

    Public ReadOnly Root As String
    Public ReadOnly Port As Integer
    Private ReadOnly mobjServer As Process

    Public Sub New()
        Root = Path.Combine(Path.GetTempPath(), "FTTargetFtp_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Root)

        Dim strPython As String = If(File.Exists("/usr/bin/python3"), "/usr/bin/python3", "python3")
        Dim strScript As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ftpserver.py")
        Dim objStart As New ProcessStartInfo(strPython, """" & strScript & """ """ & Root & """ " & USER & " " & PASSWORD) With {
            .UseShellExecute = False,
            .RedirectStandardInput = True,
            .RedirectStandardOutput = True
        }
        mobjServer = Process.Start(objStart)
        ' The server prints its port once it listens.
        Port = CInt(mobjServer.StandardOutput.ReadLine())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Closing its stdin stops the server; kill it if it is still there.
            mobjServer.StandardInput.Close()
            If Not mobjServer.WaitForExit(5000) Then mobjServer.Kill()
        Catch
        End Try
        Try
            Directory.Delete(Root, True)
        Catch
        End Try
    End Sub
End Class
