Option Explicit On

Imports System.IO
Imports FTScriptProject
Imports GalvoTra
Imports Xunit

''' <summary>
''' Botflows of browser, FTP and terminal emulator actions, made as the builder bar makes them and
''' run through the run bar's Play: each action runs on its technology's target.
''' </summary>
Public Class RunTargetsTests

    ''' <summary>The main task holds these actions only (the task editor deletes the others and inserts them in order).</summary>
    Private Shared Sub Botflow(ByVal objFixture As BuilderFixture, ByVal ParamArray aryActions()() As CAction)
        With objFixture
            Do While .MainTask.ActionCount > 1
                .TaskEditor.DoCmd_Delete(1)
            Loop
            For intIndex As Integer = 0 To aryActions.Length - 1
                .Insert(Math.Max(intIndex, 1), aryActions(intIndex))
            Next
        End With
    End Sub

    ''' <summary>Clicks the run bar's Play (the run ends before the click returns).</summary>
    Private Shared Sub Play(ByVal objFixture As BuilderFixture)
        objFixture.RunBar.ExecuteScript() ' TODO: btnPlay once i16 lands
        FoxtrotHarness.Pump(200)
    End Sub

    ''' <summary>An FTP connection added through the items view's Add FTP Connection dialog.</summary>
    Private Shared Sub AddFtpConnection(ByVal objFixture As BuilderFixture, ByVal ParamArray aryFields() As String)
        Using objDriver As New DialogDriver(Of FOXControls.frmAskFields)(
                Sub(f)
                    For intIndex As Integer = 0 To aryFields.Length - 1
                        DialogDriver(Of FOXControls.frmAskFields).SetText(f, "txtField" & CStr(intIndex + 1), aryFields(intIndex))
                    Next
                    DialogDriver(Of FOXControls.frmAskFields).Click(f, "btnOK")
                End Sub)
            objFixture.ItemsView.DoCmd_AddFTPConnection()
        End Using
    End Sub

    Private Shared Function Ftp(ByVal venmType As genmAction, ByVal ParamArray aryProperties() As Object) As CAction()
        Return BuilderFixture.NewActions(venmType, New Object() {"FTP_LETTER", "A"}.Concat(aryProperties).ToArray())
    End Function

    <Fact>
    Public Sub FtpBotflow_LogsOnWorksInAFolderAndLogsOff_WrongPasswordMissingFileAndLateCommandEndWithTheirMessages()
        Dim strLocal As String = BuilderFixture.TempFolder()
        File.WriteAllText(Path.Combine(strLocal, "one.txt"), "first")
        File.WriteAllText(Path.Combine(strLocal, "two.txt"), "second")
        Dim strDown As String = Path.Combine(strLocal, "down")
        Using objServer As New FtpServerFixture, objFixture As New BuilderFixture
            With objFixture
                AddFtpConnection(objFixture, "A", "127.0.0.1", CStr(objServer.Port), FtpServerFixture.USER, FtpServerFixture.PASSWORD, "")
                AddFtpConnection(objFixture, "B", "127.0.0.1", CStr(objServer.Port), FtpServerFixture.USER, "wrong", "")

                Botflow(objFixture, BuilderFixture.NewActions(genmAction.actFtpLogOn, "FTP_LETTER", "B"))
                Play(objFixture)
                Assert.Equal(genmRunState.GenError, .Session.Run.RunState)
                Assert.Equal("Unable to log on to the FTP server:" & vbNewLine & "127.0.0.1", .Session.Run.LastError)

                Botflow(objFixture, Ftp(genmAction.actFtpLogOn), Ftp(genmAction.actFtpCreateFolder, "NEWFOLDERNAME", "inbox"),
                        Ftp(genmAction.actFtpGoToFolder, "NAVTYPE", CInt(genmFtpGoToFolderNavType.SpecificFolder), "FOLDERPATH", "/inbox"),
                        Ftp(genmAction.actFtpUploadFile, "FILETOUPLOAD", Path.Combine(strLocal, "one.txt"), "OVERWRITEFILE", False),
                        Ftp(genmAction.actFtpUploadFile, "FILETOUPLOAD", Path.Combine(strLocal, "two.txt"), "OVERWRITEFILE", False),
                        Ftp(genmAction.actFtpRenameFile, "FILETORENAME", "one.txt", "NEWFILENAME", "uno.txt"),
                        Ftp(genmAction.actFtpDownloadFile, "FILETODOWNLOAD", "uno.txt", "TARGETFOLDER", strDown, "OVERWRITEFILE", False),
                        Ftp(genmAction.actFtpDeleteFile, "FILETODELETE", "two.txt"),
                        Ftp(genmAction.actFtpLogOff))
                Play(objFixture)
                Assert.Equal(genmRunState.genRunStateFinished, .Session.Run.RunState)
                Assert.Equal({"uno.txt"}, Directory.GetFiles(Path.Combine(objServer.Root, "inbox")).Select(Function(s) Path.GetFileName(s)).ToArray())
                Assert.Equal("first", File.ReadAllText(Path.Combine(strDown, "uno.txt")))

                Botflow(objFixture, Ftp(genmAction.actFtpLogOn), Ftp(genmAction.actFtpDeleteFile, "FILETODELETE", "two.txt"))
                Play(objFixture)
                Assert.Equal(genmRunState.GenError, .Session.Run.RunState)
                Assert.Equal("Unable to delete the file.", .Session.Run.LastError)

                Botflow(objFixture, Ftp(genmAction.actFtpLogOn), Ftp(genmAction.actFtpLogOff), Ftp(genmAction.actFtpDeleteFile, "FILETODELETE", "/inbox/uno.txt"))
                Play(objFixture)
                Assert.Equal("Unable to delete the file because the connection is closed.", .Session.Run.LastError)
                Assert.True(File.Exists(Path.Combine(objServer.Root, "inbox", "uno.txt")))
            End With
        End Using
    End Sub

End Class
