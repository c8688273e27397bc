Option Explicit On

Imports System.IO
Imports System.Windows.Forms
Imports GalvoTra
Imports Xunit

''' <summary>
''' New actions from the builder bar, made by typing only values into the rows the action editor
''' lists, run through the run bar's Play to their results.
''' </summary>
Public Class NewActionsTests

    <Fact>
    Public Sub NewActions_FilledInByValuesOnly_RunToTheirResults()
        Dim strFolder As String = BuilderFixture.TempFolder()
        Dim strImage As String = Path.Combine(strFolder, "photo.png")
        Dim strFlipped As String = Path.Combine(strFolder, "flipped.png")
        Using bmpPhoto As New Bitmap(20, 10), objGraphics As Graphics = Graphics.FromImage(bmpPhoto)
            ' A red left side: flipped horizontally it is on the right.
            objGraphics.FillRectangle(Brushes.Red, 0, 0, 5, 10)
            bmpPhoto.Save(strImage, Imaging.ImageFormat.Png)
        End Using
        Using objFtpServer As New FtpServerFixture, objServer As New SmtpServer(strFolder), objFixture As New BuilderFixture
            Directory.CreateDirectory(Path.Combine(objFtpServer.Root, "inbox"))
            With objFixture
                ' The FTP connection A, added from the FTP view's menu.
                .SelectView(genmViewCenterView.FTP)
                .ItemsView.Focus()
                Using objDriver As New DialogDriver(Of FOXControls.frmAskFields)(
                        Sub(f)
                            For Each aryField In {({"1", "A"}), ({"2", "127.0.0.1"}), ({"3", CStr(objFtpServer.Port)}), ({"4", FtpServerFixture.USER}), ({"5", FtpServerFixture.PASSWORD})}
                                DialogDriver(Of FOXControls.frmAskFields).SetText(f, "txtField" & aryField(0), aryField(1))
                            Next
                            DialogDriver(Of FOXControls.frmAskFields).Click(f, "btnOK")
                        End Sub)
                    Assert.Empty(.Harness.Click("mnuPopupFTPAdd"))
                End Using
                ' The botflow's email settings, as the user's preferences give a new botflow.
                .Session.Project.ProjectProperties.SetValue("EMAILSMTPSERVERNAME", objServer.Host)
                .Session.Project.ProjectProperties.SetValue("EMAILPORT", CStr(objServer.Port))
                .Session.Project.ProjectProperties.SetValue("EMAILUSERNAME", "bot@example.test")
                .FillAction(genmAction.actFilePrompt, "Pick a file", "FILEFOLDERPROMPT_SAVEPATHTO", "File")
                .FillAction(genmAction.actFolderPrompt, "Pick a folder", "FILEFOLDERPROMPT_SAVEPATHTO", "Folder")
                .FillAction(genmAction.actQuestion, "Ask", "QUESTION", "{\rtf1 Which city?}", "ANSWERS", "Oslo, Paris", "DEFAULTANSWER", "Oslo", "CANCELANSWER", "Oslo", "SAVEANSWERTO", "City")
                .FillAction(genmAction.actOpenImage, "Open", "IMAGEFILEPATH", strImage)
                .FillAction(genmAction.actFlipImage, "Flip", "FLIPIMAGETYPE", CStr(CInt(genmFlipImageType.FlipHorizontally)))
                .FillAction(genmAction.actSaveImage, "Save", "SAVETOFILEPATH", strFlipped)
                .FillAction(genmAction.actEmail, "Mail", "FROM", "bot@example.test", "TO", "ops@example.test", "SUBJECT", "City [%City]", "MESSAGE", "Flipped.")
                .FillAction(genmAction.actCopyFile, "Copy", "FILENAME", strImage, "FILEDESTINATION", strFolder & "/copy.png")
                .FillAction(genmAction.actFtpLogOn, "Log on", "FTP_LETTER", "A")
                .FillAction(genmAction.actFtpGoToFolder, "Go to inbox", "FTP_LETTER", "A", "FOLDERPATH", "/inbox")
                .FillAction(genmAction.actFtpUploadFile, "Upload", "FTP_LETTER", "A", "FILETOUPLOAD", strFlipped)
                Dim objPick As Action(Of FOXControls.frmFileFolderPromptDialog) =
                    Sub(f)
                        DialogDriver(Of FOXControls.frmFileFolderPromptDialog).SetText(f, "txtPath", If(f.Text = "Choose a folder", strFolder, strImage))
                        DialogDriver(Of FOXControls.frmFileFolderPromptDialog).Click(f, "btnOK")
                    End Sub
                Using objDriver As New DialogDriver(Of FOXControls.frmFileFolderPromptDialog)(objPick, objPick),
                      tmrQuestion As Timer = FoxtrotHarness.WhenShown(Of FTTarget.frmPrompt_QuestionAction)(Sub(f) f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Paris").PerformClick())
                    .Play()
                End Using

                Assert.Equal("", .Session.Run.LastError)
                Assert.Equal(genmRunState.genRunStateFinished, .Session.Run.RunState)
                Assert.Equal(strImage, .VariableValue("File"))
                Assert.Equal(strFolder, .VariableValue("Folder"))
                Assert.Equal("Paris", .VariableValue("City"))
                Using bmpSaved As New Bitmap(strFlipped)
                    Assert.Equal(Color.Red.ToArgb, bmpSaved.GetPixel(17, 5).ToArgb)
                    Assert.NotEqual(Color.Red.ToArgb, bmpSaved.GetPixel(2, 5).ToArgb)
                End Using
                Assert.Contains("Subject: City Paris", objServer.Mails().Single())
                Assert.Equal(File.ReadAllBytes(strImage), File.ReadAllBytes(Path.Combine(strFolder, "copy.png")))
                Assert.Equal(File.ReadAllBytes(strFlipped), File.ReadAllBytes(Path.Combine(objFtpServer.Root, "inbox", "flipped.png")))
            End With
        End Using
    End Sub

End Class
