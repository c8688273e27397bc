Option Explicit On

Imports System.Windows.Forms
Imports GalvoTra

''' <summary>
''' What the main window (Foxtrot) hands the image target: the picture boxes of its image editor,
''' image preview and photo editor forms. The forms live in the Foxtrot project, above this part, so their
''' helpers are held As Object; the photo editor's picture box is a plain PictureBox.
''' </summary>
Partial Public Class CTarget_Images

    Private mobjImageViewerPictureBoxHelper As Object
    Private mobjImagePreviewPictureBoxHelper As Object
    Private mobjPhotoEditorPictureBox As PictureBox

    ''' <summary>
    ''' The image editor form's picture box helper (frmImageEditor.EditorHelper), Nothing when the
    ''' form is closed. The form handed in shows the image the botflow has open (ShowImage).
    ''' </summary>
    Public Property ImageViewerPictureBoxHelper As Object
        Get
            Return mobjImageViewerPictureBoxHelper
        End Get
        Set(value As Object)
            mobjImageViewerPictureBoxHelper = value
            Call ShowOpenImageIn(value)
        End Set
    End Property

    ''' <summary>The image preview form's picture box helper, Nothing when the form is closed; it shows the open image too.</summary>
    Public Property ImagePreviewPictureBoxHelper As Object
        Get
            Return mobjImagePreviewPictureBoxHelper
        End Get
        Set(value As Object)
            mobjImagePreviewPictureBoxHelper = value
            Call ShowOpenImageIn(value)
        End Set
    End Property

    Private Sub ShowOpenImageIn(ByVal objHelper As Object)
        If objHelper Is Nothing Then Exit Sub
        objHelper.ShowImage(If(mobjImageViewerPicturebox Is Nothing, Nothing, mobjImageViewerPicturebox.Image))
    End Sub

    ''' <summary>The photo editor form's picture box, Nothing when the form is closed.</summary>
    Public Property PhotoEditorPictureBox As PictureBox
        Get
            Return mobjPhotoEditorPictureBox
        End Get
        Set(value As PictureBox)
            mobjPhotoEditorPictureBox = value
        End Set
    End Property

    ''' <summary>
    ''' OpenImage with the wait given as a timing choice (the main window's drop of a file):
    ''' NoWait waits 0 ms, the custom/millisecond choices wait intWait ms, StandardWait waits
    ''' intWaitDefault ms, WaitIndefinitely waits as long as an Integer allows. Then as OpenImage.
    ''' </summary>
    Public Function OpenImage(ByVal strFilePath As String, ByVal venmTiming As genmTiming, ByVal intWait As Integer,
                              ByVal intWaitDefault As Integer, ByRef strReturnErr As String) As Boolean
        Dim intTargetWait As Integer
        Select Case venmTiming
            Case genmTiming.NoWait : intTargetWait = 0
            Case genmTiming.StandardWait : intTargetWait = intWaitDefault
            Case genmTiming.WaitIndefinitely : intTargetWait = Integer.MaxValue
            Case Else : intTargetWait = intWait
        End Select
        If intTargetWait < 0 Then intTargetWait = 0
        Return OpenImage(strFilePath, intTargetWait, strReturnErr)
    End Function

End Class
