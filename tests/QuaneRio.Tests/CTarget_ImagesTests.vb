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

    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "QuaneRio_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mobjImages As New CTarget_Images

    Public Sub New()
        Directory.CreateDirectory(mstrFolder)
        mobjImages.RunSettings = New JalriRel.CRunSettings
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjImages.CloseImage(False, False, "", True)
        mobjImages.Dispose()
        Directory.Delete(mstrFolder, True)
    End Sub

    Private Shared Function ViewerForm() As Form
        Return Application.OpenForms.Cast(Of Form)().First(Function(f) f.Text.StartsWith("Image Viewer"))
    End Function

    <Fact>
    Public Sub OpenedImageIsCroppedRotatedResizedUndoneAndSaved()
        Dim strSource As String = Path.Combine(mstrFolder, "source.png")
        Using objBitmap As New Bitmap(200, 100)
            objBitmap.Save(strSource, Imaging.ImageFormat.Png)
        End Using
        Dim strErr As String = ""

        Assert.True(mobjImages.OpenImage(strSource, 0, strErr), strErr)
        Assert.Equal("200", mobjImages.GetImageWidth())

        ' 10 off left and right, 20 off the bottom: 180 x 80; turned right: 80 x 180; half: 40 x 90.
        Assert.True(mobjImages.CropImage(genmTargetImageType.OpenImage, genmImagePreviewSpeed.Instant, 10, 10, 0, 20, 0, "", "", strErr), strErr)
        Assert.True(mobjImages.RotateImage(genmTargetImageType.OpenImage, genmImagePreviewSpeed.Instant, genmRotateImageType.Right90Degrees, 0, 0, "", "", strErr), strErr)
        Assert.True(mobjImages.ResizeImage(genmTargetImageType.OpenImage, genmImagePreviewSpeed.Instant, genmResizeImageType.PercentSize, 0, 0, 0, 50, 0, 0, "", "", strErr), strErr)
        Assert.Equal("40", mobjImages.GetImageWidth())
        Assert.True(mobjImages.IsImageDirty())

        ' Edit -> Undo in the viewer brings back the image before the resize.
        Dim objEdit = CType(ViewerForm().Controls.OfType(Of MenuStrip)().First().Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "&Edit"), ToolStripMenuItem)
        objEdit.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text.Contains("Undo")).PerformClick()
        Assert.Equal("80", mobjImages.GetImageWidth())

        Dim strSaved As String = Path.Combine(mstrFolder, "saved.png")
        Assert.True(mobjImages.SaveImage(genmTargetImageType.ImageViewer, "", strSaved, strErr), strErr)
        Assert.False(mobjImages.IsImageDirty())
        Using objSaved As Image = Image.FromFile(strSaved)
            Assert.Equal(New Size(80, 180), objSaved.Size)
        End Using
    End Sub

End Class
