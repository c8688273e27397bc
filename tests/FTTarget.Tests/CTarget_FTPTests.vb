Option Strict Off
Option Explicit On

Imports System.IO
Imports FTScriptProject
Imports GalvoTra
Imports MiraRex.CConstants
Imports Xunit

''' <summary>
''' FTP actions executed through the session's target on the project's FTP connection, against a
''' real local FTP server.
''' </summary>
Public Class CTarget_FTPTests
    Implements IDisposable

    Private ReadOnly mobjTarget As FTTarget.CTarget = NewTarget()
    Private ReadOnly mobjServer As New FtpServerFixture
    ''' <summary>
    ''' The local side of the transfers: the source file and the download folder live here.
    ''' </summary>
    Private ReadOnly mstrLocal As String = Path.Combine(Path.GetTempPath(), "fttarget_ftp_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(mstrLocal)
        ' Asserting here makes a test fail at setup if connection A cannot be added, instead of
        ' failing later at log-on.
        Assert.True(mobjTarget.ScriptProject.FtpConnections.AddFtpConnection("A", "127.0.0.1", CStr(mobjServer.Port),
            genmFtpLoginType.UsernameAndPassword, FtpServerFixture.USER, FtpServerFixture.PASSWORD, ""))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjTarget.Dispose()
        mobjServer.Dispose()
        Directory.Delete(mstrLocal, True)
    End Sub

    ''' <summary>An FTP action of the project: its extended properties named by the constants the target reads.</summary>
    Private Function FtpAction(ByVal venmType As genmAction, ByVal ParamArray aryProps() As Object) As CAction
        Dim objAction As New CAction With {.ActionType = venmType}
        For intIndex As Integer = 0 To UBound(aryProps) Step 2
            ' The arguments alternate: a genm value, whose constant gives the property name, and
            ' then its value. AddProp types each value, so False becomes a Boolean property.
            AddProp(objAction, mobjTarget.Target_FTP.Constants.GetConst(CType(aryProps(intIndex), genm)).ToString, aryProps(intIndex + 1))
        Next
        Return objAction
    End Function

    <Fact>
    Public Sub LogsOnCreatesAFolderUploadsAndDownloadsAFile()
        Dim strErr As String = ""
        Dim strSource As String = Path.Combine(mstrLocal, "report.txt")
        File.WriteAllText(strSource, "quarterly figures")
        With mobjTarget.Target_FTP
            ' strErr is passed into each call and also used as the assertion message, so a failure
            ' shows the target's own error text.
            Assert.True(.Execute_FtpLogOn(FtpAction(genmAction.actFtpLogOn, genm.cprConnection_Letter, "A"), strErr), strErr)
            Assert.True(.Execute_FtpCreateFolder(FtpAction(genmAction.actFtpCreateFolder, genm.cprConnection_Letter, "A",
                                                           genm.cprCreate_Folder_Name, "inbox"), strErr), strErr)
            ' The new folder is checked on disk under the server's root, not through FTP.
            Assert.True(Directory.Exists(Path.Combine(mobjServer.Root, "inbox")))

            Assert.True(.Execute_FtpUpload(FtpAction(genmAction.actFtpUploadFile, genm.cprConnection_Letter, "A",
                                                     genm.cprFile_To_Upload, strSource, genm.cprUpload_Overwrite_File, False), strErr), strErr)
            Assert.Equal("quarterly figures", File.ReadAllText(Path.Combine(mobjServer.Root, "report.txt")))

            Dim strDown As String = Path.Combine(mstrLocal, "down")
            ' The file is downloaded into a down subfolder that the test itself never creates, and
            ' is read back from there.
            Assert.True(.Execute_FtpDownload(FtpAction(genmAction.actFtpDownloadFile, genm.cprConnection_Letter, "A",
                                                       genm.cprFile_To_Download, "report.txt", genm.cprDownload_To_Folder, strDown,
                                                       genm.cprDownload_Overwrite_File, False), strErr), strErr)
            Assert.Equal("quarterly figures", File.ReadAllText(Path.Combine(strDown, "report.txt")))

            Assert.True(.Execute_FtpLogOff(FtpAction(genmAction.actFtpLogOff, genm.cprConnection_Letter, "A"), strErr), strErr)
            ' After log-off, the same upload, now with overwrite True, must fail with the
            ' closed-connection message.
            Assert.False(.Execute_FtpUpload(FtpAction(genmAction.actFtpUploadFile, genm.cprConnection_Letter, "A",
                                                      genm.cprFile_To_Upload, strSource, genm.cprUpload_Overwrite_File, True), strErr))
            Assert.Equal("Unable to upload the file because the connection is closed.", strErr)
        End With
    End Sub

    <Fact>
    Public Sub DownloadFromTheWebThatBreaksOffFailsAndLeavesNoFile()
        ' A web server on 127.0.0.1 that announces 1000 bytes, sends the first 10 and closes the connection.
        Dim objListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        objListener.Start()
        ' The thread serves two requests and then ends; any socket error, including the one caused
        ' by stopping the listener, ends it without a report.
        Dim objServer As New Threading.Thread(
            Sub()
                Try
                    For intRequest As Integer = 1 To 2
                        Using objClient As Net.Sockets.TcpClient = objListener.AcceptTcpClient(), objStream As Net.Sockets.NetworkStream = objClient.GetStream()
                            Dim objReader As New StreamReader(objStream)
                            ' Only the method in the request line is used; the header lines are
                            ' read up to the blank line and dropped.
                            Dim strMethod As String = objReader.ReadLine().Split(" "c)(0)
                            Do While objReader.ReadLine() <> ""
                            Loop
                            ' A GET gets a chunked reply whose single chunk of hex a, that is 10
                            ' bytes, is never followed by the closing zero chunk. Any other method
                            ' gets headers that claim 1000 bytes and no body at all.
                            Dim aryReply() As Byte = Text.Encoding.ASCII.GetBytes(If(strMethod = "GET",
                                "HTTP/1.1 200 OK" & vbCrLf & "Transfer-Encoding: chunked" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & "a" & vbCrLf & New String("x"c, 10) & vbCrLf,
                                "HTTP/1.1 200 OK" & vbCrLf & "Content-Length: 1000" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf))
                            objStream.Write(aryReply, 0, aryReply.Length)
                        End Using
                    Next
                Catch
                End Try
            End Sub) With {.IsBackground = True}
        objServer.Start()

        ' No window's message loop runs here to hand on the transfer's callbacks: they run on the thread pool.
        Dim objContext As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
        ' The old context is saved first and restored in Finally, so later code on this thread
        ' gets its context back.
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        Try
            Dim strErr As String = "", strTo As String = Path.Combine(mstrLocal, "figures.txt")
            ' The listener was created with port 0, so the system picks the port, and the URL is
            ' built from the listener's local endpoint.
            Assert.False(mobjTarget.Target_FTP.Execute_DownloadFile(FtpAction(genmAction.actDownloadFile,
                genm.cprDownloadURL, "http://127.0.0.1:" & CType(objListener.LocalEndpoint, Net.IPEndPoint).Port & "/figures.txt",
                genm.cprDownloadTo, strTo, genm.cprOverwrite_File_Ex, False), strErr))
            Assert.Equal("The file could not be downloaded.", strErr)
            ' The broken transfer must leave no partial file at the destination path.
            Assert.False(File.Exists(strTo))
        Finally
            Threading.SynchronizationContext.SetSynchronizationContext(objContext)
            ' Stopping the listener also ends a server thread still blocked in AcceptTcpClient,
            ' whose exception its Catch absorbs.
            objListener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub LogOnToALetterWithoutAConnectionFails()
        Dim strErr As String = ""
        ' Only letter A was registered in the constructor, so B has no connection.
        Assert.False(mobjTarget.Target_FTP.Execute_FtpLogOn(FtpAction(genmAction.actFtpLogOn, genm.cprConnection_Letter, "B"), strErr))
        Assert.Equal("FTP Connection B does not exist.", strErr)
    End Sub

End Class
