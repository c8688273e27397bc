Option Explicit On

Imports System.IO
Imports GalvoTra
Imports Xunit

''' <summary>New actions from the builder bar made by typing values only into the rows the action editor lists, then run through Play.</summary>
Public Class NewActionsTests

    <Fact>
    Public Sub NewActions_FilledInByValuesOnly_RunToTheirResults()
        Dim strLocal As String = BuilderFixture.TempFolder()
        Dim strFile As String = Path.Combine(strLocal, "one.txt")
        File.WriteAllText(strFile, "first")
        Using objServer As New FtpServerFixture, objFixture As New BuilderFixture
            Directory.CreateDirectory(Path.Combine(objServer.Root, "inbox"))
            With objFixture
                ' The FTP connection A, added from the FTP view's menu.
                .SelectView(genmViewCenterView.FTP)
                .ItemsView.Focus()
                Using objDriver As New DialogDriver(Of FOXControls.frmAskFields)(
                        Sub(f)
                            For Each aryField In {({"1", "A"}), ({"2", "127.0.0.1"}), ({"3", CStr(objServer.Port)}), ({"4", FtpServerFixture.USER}), ({"5", FtpServerFixture.PASSWORD})}
                                DialogDriver(Of FOXControls.frmAskFields).SetText(f, "txtField" & aryField(0), aryField(1))
                            Next
                            DialogDriver(Of FOXControls.frmAskFields).Click(f, "btnOK")
                        End Sub)
                    Assert.Empty(.Harness.Click("mnuPopupFTPAdd"))
                End Using

                .FillAction(genmAction.actCopyFile, "Copy", "FILENAME", strFile, "FILEDESTINATION", strLocal & "/copy.txt")
                .FillAction(genmAction.actFtpLogOn, "Log on", "FTP_LETTER", "A")
                .FillAction(genmAction.actFtpGoToFolder, "Go to inbox", "FTP_LETTER", "A", "NAVTYPE", CStr(CInt(genmFtpGoToFolderNavType.SpecificFolder)), "FOLDERPATH", "/inbox")
                .FillAction(genmAction.actFtpUploadFile, "Upload", "FTP_LETTER", "A", "FILETOUPLOAD", strFile)
                .Play()
                Assert.Equal("", .Session.Run.LastError)
                Assert.Equal(genmRunState.genRunStateFinished, .Session.Run.RunState)
                Assert.Equal("first", File.ReadAllText(Path.Combine(strLocal, "copy.txt")))
                Assert.Equal("first", File.ReadAllText(Path.Combine(objServer.Root, "inbox", "one.txt")))
            End With
        End Using
    End Sub

End Class
