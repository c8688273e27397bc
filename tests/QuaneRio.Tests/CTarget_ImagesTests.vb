' Tests one CTarget_Images per test, because xUnit builds a new class instance for each test,
' against PNG files written into a temp folder of that instance. Edits on the open image are
' checked through GetImageWidth and IsImageDirty. Undo and Redo are reached by finding the viewer
' form in Application.OpenForms and clicking items of its Edit menu. File edits take a source path
' and a target path instead of the open image. Dispose closes the viewer, disposes the target and
' then deletes the folder.
Imports System.IO
Imports GalvoTra
Imports QuaneRio
Imports Xunit

''' <summary>
''' The image viewer: an image opened in it is edited (crop, rotate, resize), an edit is undone from
''' the viewer's Edit menu, and the image is saved.
''' </summary>
Public Class CTarget_ImagesTests
    Implements IDisposable

    ''' <summary>
    ''' The "N" format gives the GUID as 32 hex digits without hyphens, so each test instance writes
    ''' into a folder of its own.
    ''' </summary>
    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "QuaneRio_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mobjImages As New CTarget_Images

    Public Sub New()
        Directory.CreateDirectory(mstrFolder)
        ' Set in the constructor so every call a test makes already has a RunSettings object.
        mobjImages.RunSettings = New JalriRel.CRunSettings
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Called even when the test opened nothing or already closed the image. It runs before the
        ' folder is deleted, so the viewer closes while its files still exist.
        mobjImages.CloseImage(False, False, "", True)
        mobjImages.Dispose()
        Directory.Delete(mstrFolder, True)
    End Sub

    Private Shared Function ViewerForm() As Form
        ' First throws InvalidOperationException when no open form's title starts with "Image
        ' Viewer", so callers need an image opened in the viewer.
        Return Application.OpenForms.Cast(Of Form)().First(Function(f) f.Text.StartsWith("Image Viewer"))
    End Function

    <Fact>
    Public Sub OpenedImageIsCroppedRotatedResizedUndoneAndSaved()
        Dim strSource As String = Path.Combine(mstrFolder, "source.png")
        Using objBitmap As New Bitmap(200, 100)
            objBitmap.Save(strSource, Imaging.ImageFormat.Png)
        End Using
        Dim strErr As String = ""

        ' strErr is passed as the assertion message, so a failed open shows the reason it
        ' reported.
        Assert.True(mobjImages.OpenImage(strSource, 0, strErr), strErr)
        Assert.Equal("200", mobjImages.GetImageWidth())

        ' 10 off left and right, 20 off the bottom: 180 x 80; turned right: 80 x 180; half: 40 x 90.
        Assert.True(mobjImages.CropImage(genmTargetImageType.OpenImage, genmImagePreviewSpeed.Instant, 10, 10, 0, 20, 0, "", "", strErr), strErr)
        ' Turning right swaps the sides: 180 x 80 becomes 80 x 180.
        Assert.True(mobjImages.RotateImage(genmTargetImageType.OpenImage, genmImagePreviewSpeed.Instant, genmRotateImageType.Right90Degrees, 0, 0, "", "", strErr), strErr)
        Assert.True(mobjImages.ResizeImage(genmTargetImageType.OpenImage, genmImagePreviewSpeed.Instant, genmResizeImageType.PercentSize, 0, 0, 0, 50, 0, 0, "", "", strErr), strErr)
        Assert.Equal("40", mobjImages.GetImageWidth())
        ' The three edits are not saved yet. The assertion after the save checks that saving
        ' clears this flag.
        Assert.True(mobjImages.IsImageDirty())

        ' Edit -> Undo in the viewer brings back the image before the resize.
        Dim objEdit = CType(ViewerForm().Controls.OfType(Of MenuStrip)().First().Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "&Edit"), ToolStripMenuItem)
        ' The item is matched by Contains, so its text only has to include the word.
        objEdit.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text.Contains("Undo")).PerformClick()
        ' Width 80 is the rotated 80 x 180 image, so exactly one step, the resize, was undone.
        Assert.Equal("80", mobjImages.GetImageWidth())

        Dim strSaved As String = Path.Combine(mstrFolder, "saved.png")
        ' With the ImageViewer target and an empty source, the image in the viewer is what gets
        ' written to strSaved.
        Assert.True(mobjImages.SaveImage(genmTargetImageType.ImageViewer, "", strSaved, strErr), strErr)
        Assert.False(mobjImages.IsImageDirty())
        Using objSaved As Image = Image.FromFile(strSaved)
            ' 80 x 180 rather than 40 x 90 shows that the saved file holds the undone state.
            Assert.Equal(New Size(80, 180), objSaved.Size)
        End Using
    End Sub

    ''' <summary>
    ''' Writes a 40 x 20 image whose columns 0 to 19 are red. The known layout lets tests check
    ''' turns by a pixel's colour and sizes by halving 40 to 20.
    ''' </summary>
    Private Function NewSource(ByVal strName As String) As String
        ' White with a red left half.
        Dim strSource As String = Path.Combine(mstrFolder, strName)
        Using objBitmap As New Bitmap(40, 20)
            Using g As Graphics = Graphics.FromImage(objBitmap)
                g.Clear(Color.White)
                g.FillRectangle(Brushes.Red, 0, 0, 20, 20)
            End Using
            ' The save runs after the inner Using has disposed the Graphics, so the drawing is
            ' finished.
            objBitmap.Save(strSource, Imaging.ImageFormat.Png)
        End Using
        Return strSource
    End Function

    ''' <summary>
    ''' Uses the same menu lookup as the first test. First throws if no Edit item contains strItem.
    ''' </summary>
    Private Sub ClickEdit(ByVal strItem As String)
        Dim objEdit = CType(ViewerForm().Controls.OfType(Of MenuStrip)().First().Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "&Edit"), ToolStripMenuItem)
        objEdit.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text.Contains(strItem)).PerformClick()
    End Sub

    <Fact>
    Public Sub CustomRightTurnsClockwiseLikeRight90()
        Dim strErr As String = ""
        Dim strSaved As String = Path.Combine(mstrFolder, "turned.png")
        ' RightCustom with 90 degrees works on files only: source and target are paths, and no
        ' viewer is opened.
        Assert.True(mobjImages.RotateImage(genmTargetImageType.ImageFile, genmImagePreviewSpeed.Instant, genmRotateImageType.RightCustom, 0, 90, NewSource("half.png"), strSaved, strErr), strErr)
        ' Turned clockwise, the red left half is on top.
        Using objSaved As New Bitmap(strSaved)
            ' Turned clockwise, 40 x 20 becomes 20 x 40 and the red columns become rows 0 to 19.
            ' Pixel (20 \ 2 = 10, 5) lies there. Colours are compared by ToArgb because Color
            ' equality also compares the named-colour state, which GetPixel does not give.
            Assert.Equal(Color.Red.ToArgb(), objSaved.GetPixel(objSaved.Width \ 2, 5).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub NewEditAfterUndoLeavesNothingToRedo()
        Dim strErr As String = ""
        Assert.True(mobjImages.OpenImage(NewSource("redo.png"), 0, strErr), strErr)
        ' Going by the argument order in the first test, this crops 2 off the right: 40 becomes
        ' 38, and Undo brings back 40.
        Assert.True(mobjImages.CropImage(genmTargetImageType.OpenImage, genmImagePreviewSpeed.Instant, 0, 2, 0, 0, 0, "", "", strErr), strErr)
        ClickEdit("Undo")
        Assert.Equal("40", mobjImages.GetImageWidth())

        ' The crop undone is no longer there to redo once the image is edited again.
        Assert.True(mobjImages.ResizeImage(genmTargetImageType.OpenImage, genmImagePreviewSpeed.Instant, genmResizeImageType.PercentSize, 0, 0, 0, 50, 0, 0, "", "", strErr), strErr)
        ClickEdit("Redo")
        ' 20 is half of 40, so the Redo click changed nothing.
        Assert.Equal("20", mobjImages.GetImageWidth())
    End Sub

    <Fact>
    Public Sub ViewerLeftByAFailedOpenClosesWithCloseImage()
        Dim strErr As String = ""
        Assert.True(mobjImages.OpenImage(NewSource("first.png"), 0, strErr), strErr)
        ' No message argument, because only the failure itself is expected here.
        Assert.False(mobjImages.OpenImage(Path.Combine(mstrFolder, "missing.png"), 0, strErr))
        ' The viewer the first open left behind must still close through CloseImage.
        Assert.True(mobjImages.CloseImage(False, False, strErr, True))
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) f.Text.StartsWith("Image Viewer"))
    End Sub

    <Fact>
    Public Sub FileEditsThatFailSayWhy()
        Dim strSource As String = NewSource("edit.png")
        ' .txt is no image format, so each save fails and its reason comes back.
        Dim strBad As String = Path.Combine(mstrFolder, "out.txt")
        Dim strErr As String = ""
        Dim enmFile As genmTargetImageType = genmTargetImageType.ImageFile
        Dim enmSpeed As genmImagePreviewSpeed = genmImagePreviewSpeed.Instant
        ' Each edit is wrapped in a Func so the loop runs them in turn under the same checks. Each
        ' lambda captures strErr, so the ByRef writes land in the variable that the loop's
        ' assertions read.
        For Each objEdit As Func(Of Boolean) In {
                Function() mobjImages.PadImage(enmFile, enmSpeed, genmPadImageType.PadBottom, 0, 0, 0, 0, 0, 0, 5, 0, strSource, strBad, strErr),
                Function() mobjImages.JoinImages(enmFile, enmSpeed, genmJoinImagesType.JoinToBottom, 0, 0, 0, 0, 0, strSource, strSource, strBad, strErr),
                Function() mobjImages.CropImage(enmFile, enmSpeed, 1, 1, 1, 1, 0, strSource, strBad, strErr),
                Function() mobjImages.ResizeImage(enmFile, enmSpeed, genmResizeImageType.PercentSize, 0, 0, 0, 50, 0, 0, strSource, strBad, strErr),
                Function() mobjImages.TrimImage(enmFile, enmSpeed, genmTrimImageBasedOnType.TopLeftPixelColor, True, True, True, True, 0, strSource, strBad, strErr),
                Function() mobjImages.BorderImage(enmFile, enmSpeed, 2, 0, 0, 0, 0, strSource, strBad, strErr)}
            ' Reset so that each check sees only the message of the edit just run.
            strErr = ""
            Assert.False(objEdit())
            ' The reason has to name the bad extension, not just report a failure.
            Assert.Contains(".txt", strErr)
        Next

        ' A colour beyond 255 fails the edit instead of padding or joining with another colour.
        Dim strSaved As String = Path.Combine(mstrFolder, "out.png")
        ' 300 is given where a colour component goes, above the 255 a colour channel holds.
        Assert.False(mobjImages.PadImage(enmFile, enmSpeed, genmPadImageType.PadBottom, 300, 0, 0, 0, 0, 0, 5, 0, strSource, strSaved, strErr))
        Assert.False(mobjImages.JoinImages(enmFile, enmSpeed, genmJoinImagesType.JoinToBottom, 2, 300, 0, 0, 0, strSource, strSource, strSaved, strErr))

        ' A blank label draws nothing, so the label fails and the edit says so instead of saving
        ' the image unlabelled.
        strErr = ""
        Assert.False(mobjImages.LabelImage(enmFile, enmSpeed, 0, " ", strSource, strSaved, strErr))
        ' Only a non-empty reason is required, not any particular text.
        Assert.NotEqual("", strErr)
    End Sub

End Class
