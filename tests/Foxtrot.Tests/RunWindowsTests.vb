' Plays botflows on a window found by its title, an image, a PDF in Acrobat and a running Excel,
' and checks what each leaves behind. Play runs a botflow and asserts that it finished with no
' error, and DiagnosticsList opens a Diagnostics view and returns its item texts in sorted order.
' The window test first records a real mouse click through Tools > Record Mouse and then adds
' typing and screenshot actions after it. The PDF test reads the Diagnostics list from an
' ActionExecuting handler, so the PDF is still open when the list is read.
Option Explicit On
Option Strict Off

Imports System.IO
Imports System.Windows.Forms
Imports FTScriptProject
Imports GalvoTra
Imports UglyToad.PdfPig.Content
Imports UglyToad.PdfPig.Fonts.Standard14Fonts
Imports UglyToad.PdfPig.Writer
Imports Xunit

''' <summary>
''' Botflows on windows, images, PDF and Excel, built with the builder and the window's targeting
''' and run through the run bar's Play: a real window found by its title clicked into and typed
''' into, screenshots of it and of the screen; an image cropped, rotated, flipped and saved, and shown in
''' Tools > Image Editor; a word of a PDF's second page read into a variable; the running Excel's
''' workbooks detected; Diagnostics lists the PDF and the workbooks.
''' </summary>
Public Class RunWindowsTests

    ''' <summary>
    ''' These two Win32 calls move the real cursor and press the left button, so the mouse recorder
    ''' sees a real click.
    ''' </summary>
    Private Declare Function SetCursorPos Lib "user32.dll" (ByVal x As Integer, ByVal y As Integer) As Boolean
    Private Declare Sub mouse_event Lib "user32.dll" (ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal dwData As Integer, ByVal dwExtraInfo As IntPtr)

    ''' <summary>The run bar's Play; the botflow runs to its end.</summary>
    Private Shared Sub Play(ByVal objFixture As BuilderFixture)
        objFixture.Play()
        ' The pump handles pending window messages before the run's result is checked.
        FoxtrotHarness.Pump(200)
        Assert.Equal("", objFixture.Session.Run.LastError)
        Assert.Equal(genmRunState.genRunStateFinished, objFixture.Session.Run.RunState)
    End Sub

    ''' <summary>The items a Diagnostics > Technology view lists (Workbooks, PDFs).</summary>
    Private Shared Function DiagnosticsList(ByVal objFixture As BuilderFixture, ByVal strMenuKey As String, ByVal strForm As String) As String()
        objFixture.Harness.ClickDiag(strMenuKey)
        Using frmView As FOXControls.frmDiag_View = objFixture.Member(Of FOXControls.frmDiag_View)(strForm)
            ' Sorting the texts makes the comparison independent of the order in which the view
            ' lists its rows.
            Return frmView.Rows.Items.Cast(Of ListViewItem)().Select(Function(r) r.Text).OrderBy(Function(t) t).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub RecordedClickAndTypingGoIntoAWindowFoundByItsTitle_ScreenshotsOfItAndOfTheScreen()
        Dim strFolder As String = BuilderFixture.TempFolder()
        ' Eight hex characters of a new GUID make the title unique among open windows, so
        ' targeting by title can find only this form.
        Dim strTitle As String = "Notes " & Guid.NewGuid().ToString("N").Substring(0, 8)
        Using objFixture As New BuilderFixture, frmNotes As New Form With {.Text = strTitle, .StartPosition = FormStartPosition.Manual, .Bounds = New Rectangle(500, 300, 400, 300)}
            Dim txtNotes As New TextBox With {.Location = New Point(20, 20), .Width = 300}
            frmNotes.Controls.Add(New Button With {.Location = New Point(20, 100), .Text = "Other"})
            frmNotes.Controls.Add(txtNotes)
            frmNotes.Show()
            FoxtrotHarness.Pump(500)

            ' Tools > Record Mouse: a click into the note box becomes a click on the window of that title.
            Assert.Empty(objFixture.Harness.Click("mnuToolsRecordMouse"))
            Dim frmRecorder As FOXControls.frmMouseRecorder = Application.OpenForms.OfType(Of FOXControls.frmMouseRecorder)().Single()
            Dim pntBox As Point = txtNotes.PointToScreen(New Point(10, 5))
            SetCursorPos(pntBox.X, pntBox.Y)
            FoxtrotHarness.Pump(100)
            ' The flag 0x2 is the left-button down and 0x4 the left-button up, with pumps in
            ' between so that the recorder and the form handle each one.
            mouse_event(&H2, 0, 0, 0, IntPtr.Zero)
            FoxtrotHarness.Pump(200)
            mouse_event(&H4, 0, 0, 0, IntPtr.Zero)
            FoxtrotHarness.Pump(200)
            BuilderFixture.ClickButton(frmRecorder, "btnStop")
            ' The recorded click is action 1 of the main task and is tied to the window by its
            ' title.
            Dim objClick As CAction = objFixture.MainTask.Action(1)
            Assert.Equal(genmAction.actSuperClick, objClick.ActionType)
            Assert.Equal(strTitle, objClick.RootCaption)

            ' The focus goes elsewhere, so the botflow's own click has to bring it back.
            frmNotes.Controls(0).Focus()
            txtNotes.Text = ""
            With objFixture
                Dim strWindowShot As String = Path.Combine(strFolder, "window.png")
                Dim strScreenShot As String = Path.Combine(strFolder, "screen.png")
                Dim arySend() As CAction = BuilderFixture.NewActions(genmAction.actSendData, "DATA", "Hello from Foxtrot", "KEYBOARD", CInt(genmSendKeyboard.Fast))
                Dim aryWindowShot() As CAction = BuilderFixture.NewActions(genmAction.actScreenshot, "DESTINATIONFILE", strWindowShot,
                                                                          "IMAGETARGET", CInt(genmScreenShotImageTarget.ImageFile), "FILEFORMAT", CInt(genmScreenshotFileFormat.PNG))
                ' The typing and the first screenshot are tied to the window by its title; the
                ' second screenshot has no window, so it captures the whole screen.
                For Each objWindowAction As CAction In {arySend(0), aryWindowShot(0)}
                    objWindowAction.RootCaption = strTitle
                Next
                .Insert(1, arySend)
                .Insert(2, aryWindowShot)
                .Insert(3, BuilderFixture.NewActions(genmAction.actScreenshot, "DESTINATIONFILE", strScreenShot,
                                                     "IMAGETARGET", CInt(genmScreenShotImageTarget.ImageFile), "FILEFORMAT", CInt(genmScreenshotFileFormat.PNG)))

                Play(objFixture)

                Assert.Equal("Hello from Foxtrot", txtNotes.Text)
                Using bmpWindow As New Bitmap(strWindowShot), bmpScreen As New Bitmap(strScreenShot)
                    ' The window screenshot is compared with the client size, not the outer
                    ' bounds.
                    Assert.Equal(frmNotes.ClientSize, bmpWindow.Size)
                    Assert.Equal(Screen.PrimaryScreen.Bounds.Size, bmpScreen.Size)
                End Using
            End With
        End Using
    End Sub

    <Fact>
    Public Sub ImageIsCroppedRotatedFlippedAndSaved_TheImageEditorShowsIt()
        Dim strFolder As String = BuilderFixture.TempFolder()
        Dim strImage As String = Path.Combine(strFolder, "photo.png")
        Dim strSaved As String = Path.Combine(strFolder, "photo2.png")
        Using bmpPhoto As New Bitmap(200, 100), objGraphics As Graphics = Graphics.FromImage(bmpPhoto)
            ' A red corner: turned right it is at the top right, then mirrored both ways at the bottom left.
            objGraphics.FillRectangle(Brushes.Red, 0, 0, 60, 30)
            bmpPhoto.Save(strImage, Imaging.ImageFormat.Png)
        End Using
        Using objFixture As New BuilderFixture
            With objFixture
                .Insert(1, BuilderFixture.NewActions(genmAction.actOpenImage, "IMAGEFILEPATH", strImage))
                .Insert(1, BuilderFixture.NewActions(genmAction.actCropImage, "CROPPIXELSFROMALLSIDES", "10"))
                .Insert(2, BuilderFixture.NewActions(genmAction.actRotateImage, "ROTATEIMAGETYPE", CInt(genmRotateImageType.Right90Degrees)))
                .Insert(3, BuilderFixture.NewActions(genmAction.actFlipImage, "FLIPIMAGETYPE", CInt(genmFlipImageType.FlipHorizontally)))
                .Insert(4, BuilderFixture.NewActions(genmAction.actFlipImage, "FLIPIMAGETYPE", CInt(genmFlipImageType.FlipVertically)))
                .Insert(5, BuilderFixture.NewActions(genmAction.actSaveImage, "SAVETOFILEPATH", strSaved))

                Play(objFixture)

                Using bmpSaved As New Bitmap(strSaved)
                    ' Cropping 10 pixels from each side gives 180 by 80 with red at x 0 to 49 and
                    ' y 0 to 19. Turning right gives 80 by 180 with red at x 60 to 79 and y 0 to
                    ' 49. The horizontal flip moves it to x 0 to 19, and the vertical flip to y
                    ' 130 to 179, which contains the point (5, 175).
                    Assert.Equal(New Size(80, 180), bmpSaved.Size)
                    Assert.Equal(Color.Red.ToArgb, bmpSaved.GetPixel(5, 175).ToArgb)
                End Using
                Assert.Empty(.Harness.Click("mnuToolsImageEditor"))
                Dim frmEditor As FOXControls.frmImageEditor = Application.OpenForms.OfType(Of FOXControls.frmImageEditor)().Single()
                Assert.Equal(New Size(80, 180), frmEditor.MyPicturebox.Image.Size)
                frmEditor.Close()
            End With
        End Using
    End Sub

    ''' <summary>Writes a PDF of two pages of text.</summary>
    Private Shared Function MakePdf(ByVal strPath As String) As String
        ' Each page holds one line of 18-point Helvetica at (72, 720), so page 2 reads "Total
        ' amount due".
        Dim objBuilder As New PdfDocumentBuilder
        Dim objFont = objBuilder.AddStandard14Font(Standard14Font.Helvetica)
        For Each strText As String In {"Invoice summary", "Total amount due"}
            objBuilder.AddPage(PageSize.A4).AddText(strText, 18, New UglyToad.PdfPig.Core.PdfPoint(72, 720), objFont)
        Next
        File.WriteAllBytes(strPath, objBuilder.Build())
        Return strPath
    End Function

    <Fact>
    Public Sub PdfIsOpenedInAcrobat_AWordOfItsSecondPageIsReadIntoAVariable()
        Dim strPdf As String = MakePdf(Path.Combine(BuilderFixture.TempFolder(), "invoice.pdf"))
        ' The Acrobat object is made before the run so that, after the run, the test can check it
        ' has no open documents left.
        Dim objAcrobat As New Acrobat.AcroApp
        Using objFixture As New BuilderFixture
            With objFixture
                .AddVariable("Word")
                .Insert(1, BuilderFixture.NewActions(genmAction.actOpenPdf, "FILEPATH", strPdf, "LETTERTOASSIGN", "P", "PDFAPP", CInt(genmPdfApp.AdobeAcrobat)))
                .Insert(1, BuilderFixture.NewActions(genmAction.actDetectPdfs))
                ' The copy as the targeting makes it on the second word of page 2: the node's place
                ' under its text block, the block's under its page, the page's under the document.
                Dim aryCopy() As CAction = BuilderFixture.NewActions(genmAction.actCopyData, "PDF_LETTER", "P", "ITEMTOCOPY", "TEXT", "DESTINATION", "[%Word]",
                    "PDF_TARGETNODE_ANCESTORCOUNT", 3, "PDF_TARGETNODE_SIBLINGNUMBER", 2, "PDF_PARENTNODE1_SIBLINGNUMBER", 1, "PDF_PARENTNODE2_SIBLINGNUMBER", 2)
                aryCopy(0).TargetTechnology = genmTechnology.PDFDocument
                .Insert(2, aryCopy)
                .Insert(3, BuilderFixture.NewActions(genmAction.actClosePdf, "PDF_LETTER", "P"))
                Dim lstDetected As New List(Of String)
                AddHandler .Session.Run.ActionExecuting,
                    Sub(a, t, l)
                        ' Reading the list just before the close action runs catches the PDF while
                        ' it is still detected.
                        If a.ActionType = genmAction.actClosePdf Then lstDetected.AddRange(DiagnosticsList(objFixture, "mnuTechnology_PDF_ViewPDFs", "mobjViewPdfsForm"))
                    End Sub

                Play(objFixture)

                Assert.Equal("amount", .VariableValue("Word"))
                Assert.Equal({"invoice.pdf"}, lstDetected.ToArray())
                Assert.Equal(0, .Session.Target.Target_PDF.Count)
                FoxtrotHarness.Pump(300)
                Assert.Equal(0, objAcrobat.GetNumAVDocs())
            End With
        End Using
    End Sub

    <Fact>
    Public Sub DetectExcelListsTheWorkbooksOfTheRunningExcel()
        Dim objExcel As New Microsoft.Office.Interop.Excel.Application
        ' A new Excel gives its first two added workbooks the default names Book1 and Book2, which
        ' the Diagnostics list must show.
        Dim aryBooks() As Microsoft.Office.Interop.Excel.Workbook = {objExcel.Workbooks.Add(), objExcel.Workbooks.Add()}
        Try
            Using objFixture As New BuilderFixture
                objFixture.Insert(1, BuilderFixture.NewActions(genmAction.actDetectExcel))

                Play(objFixture)

                Assert.Equal({"Book1", "Book2"}, DiagnosticsList(objFixture, "mnuTechnology_Excel_ViewWorkbooks", "mobjViewWorkbooksForm"))
            End Using
        Finally
            ' The workbooks are closed in the Finally block even when an assertion fails.
            For Each objBook As Microsoft.Office.Interop.Excel.Workbook In aryBooks
                objBook.Close()
            Next
        End Try
    End Sub

End Class
