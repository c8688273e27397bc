' Reports facts about the open image file and changes the image shown in a picture box. The file
' queries all read the shared path mstrImageFilePath, and they return an empty string ("0" for
' sizes) when IsImageOpen reports no image or when an error occurs. The edit functions (clipboard
' copy, crop, flip, grayscale, invert) share one path. For a preview target they wait on the
' source file through FileIsAvailable, load it into a box from CreatePicturebox, and the crop,
' flip and filter edits write the result with SaveImage. For any other target they change
' mobjImageViewerPicturebox in place, calling CloseImage when that box holds no image. Each edit
' reports through its Boolean return and the ByRef strReturnErr, and traces through
' mobjDiagnostics only when tracing is on.
Imports System.IO
Imports GalvoTra

Partial Public Class CTarget_Images
    Implements System.IDisposable

#Region "Internal Variables"
    '**************************************************************************************************************************************************************

#End Region

#Region "Image File Data"
    '**************************************************************************************************************************************************************
    '''   <summary>Returns the name of the file specified by a Fileset.ImageFile property (without extension).</summary>
    Public Function GetImageName() As String

        '   Set the default return
        Dim strReturnImageDirectory As String = String.Empty

        ' Any runtime error in the lookup jumps to HandleErr, which returns through LeaveFunction,
        ' so the caller gets the empty default rather than an exception.
        On Error GoTo HandleErr

        '   Leave if no image is open
        If Not IsImageOpen() Then GoTo LeaveFunction

        '   Get the image name
        strReturnImageDirectory = IO.Path.GetFileNameWithoutExtension(mstrImageFilePath)

LeaveFunction:
        ' Errors are ignored from here on, so assigning the return can never re-enter HandleErr.
        On Error Resume Next
        ' For a path such as C:\pics\cat.photo.png the result is cat.photo, because only the last
        ' extension is removed.
        GetImageName = strReturnImageDirectory
        Exit Function

        '**************************************************************************************************************************************************************
HandleErr:
        ' The handler reads the error and goes back to LeaveFunction, so a failed lookup returns
        ' the same empty string as a closed image.
        Dim intErr As Integer
        Dim strErrString As String

        intErr = Err.Number
        strErrString = Err.Description

        GoTo LeaveFunction

    End Function

    '''   <summary>Returns the name of the file specified by a Fileset.ImageFile property.</summary>
    Public Function GetImageFile() As String

        '   Set the default return
        Dim strReturnImageDirectory As String = String.Empty

        ' Uses the same error path as GetImageName, so any failure gives an empty return.
        On Error GoTo HandleErr

        '   Leave if no image is open
        If Not IsImageOpen() Then GoTo LeaveFunction

        '   Get the image file
        strReturnImageDirectory = IO.Path.GetFileName(mstrImageFilePath)

LeaveFunction:
        On Error Resume Next
        ' For C:\pics\cat.photo.png the result is cat.photo.png, the file name with its extension
        ' and without its folder.
        GetImageFile = strReturnImageDirectory
        Exit Function

        '**************************************************************************************************************************************************************
HandleErr:
        Dim intErr As Integer
        Dim strErrString As String

        intErr = Err.Number
        strErrString = Err.Description

        GoTo LeaveFunction

    End Function

    '''   <summary>Returns the extension file specified by a Fileset.ImageFile property.</summary>
    Public Function GetImageFileExt() As String

        '   Set the default return
        Dim strReturnImageDirectory As String = String.Empty

        On Error GoTo HandleErr

        '   Leave if no image is open
        If Not IsImageOpen() Then GoTo LeaveFunction

        '   Get the image extension
        strReturnImageDirectory = IO.Path.GetExtension(mstrImageFilePath)

LeaveFunction:
        On Error Resume Next
        ' IO.Path.GetExtension keeps the leading dot, so C:\pics\cat.photo.png gives .png, and a
        ' name with no extension gives an empty string.
        GetImageFileExt = strReturnImageDirectory
        Exit Function

        '**************************************************************************************************************************************************************
HandleErr:
        Dim intErr As Integer
        Dim strErrString As String

        intErr = Err.Number
        strErrString = Err.Description

        GoTo LeaveFunction

    End Function

    '''   <summary>
    '''   Returns the file filter for the application's file dialog.
    '''   </summary>
    Public Function GetImageFileFilter() As String
        Dim strImageFilePath As String = ""

        On Error GoTo HandleErr

        ' Labels shown in the dialog alternate with their pattern lists, separated by "|", giving
        ' six label/pattern pairs. A dialog left at its default FilterIndex of 1 starts on the
        ' first pair, which covers all five image kinds.
        strImageFilePath = "All Images (*.bmp;*.jpeg;*.jpg;*.png;*.gif) |*.bmp;*.jpeg;*.jpg;*.png;*.gif|Bitmap (*.bmp) |*.bmp|JPEG (*.jpeg;*.jpg) |*.jpeg;*.jpg|PNG (*.png) |*.png|GIF (*.gif) |*.gif|All Files (*.*) |*.*"

        On Error Resume Next

        GetImageFileFilter = strImageFilePath
        Exit Function

        '**************************************************************************************************************************************************************
HandleErr:
        Dim intErr As Integer
        Dim strErrString As String

        intErr = Err.Number
        strErrString = Err.Description

        ' Resume Next continues at the line after the one that failed, so the function still
        ' reaches its return assignment.
        Resume Next

    End Function

    '''   <summary>
    '''   Returns the directory of the current image, if an image is open; or an empty string if no image is open.
    '''   </summary>
    '''   <remarks>The directory is terminated with "\".</remarks>
    Public Function GetImageDirectory() As String

        '   Set the default return
        Dim strReturnImageDirectory As String = String.Empty

        On Error GoTo HandleErr

        '   Leave if no image is open
        If Not IsImageOpen() Then GoTo LeaveFunction


        '   Get the image directory
        strReturnImageDirectory = FileIO.FileSystem.GetParentPath(mstrImageFilePath)

        '   Add path separator if needed.
        If Not strReturnImageDirectory.EndsWith("\") Then strReturnImageDirectory &= "\"

LeaveFunction:
        On Error Resume Next
        ' For C:\pics\cat.png, GetParentPath gives C:\pics and the separator check makes it
        ' C:\pics\, so callers can append a file name directly. The check also avoids a doubled
        ' separator when the parent already ends in one.
        GetImageDirectory = strReturnImageDirectory
        Exit Function

        '**************************************************************************************************************************************************************
HandleErr:
        Dim intErr As Integer
        Dim strErrString As String

        intErr = Err.Number
        strErrString = Err.Description

        GoTo LeaveFunction

    End Function

    '''   <summary>
    '''   Gets image file width.
    '''   </summary>
    Public Function GetImageWidth() As String
        Dim strImageFileWidth As String = "0"

        On Error GoTo HandleErr

        '   Leave if no image file is selected.
        If IsImageOpen() = False Then GoTo LeaveFunction
        ' The value is the width of the viewer picture box control as text. If the box field is
        ' Nothing while an image counts as open, the access raises an error and "0" is returned.
        strImageFileWidth = mobjImageViewerPicturebox.Width.ToString

        '   Leave the sub
LeaveFunction:
        On Error Resume Next

        GetImageWidth = strImageFileWidth
        Exit Function

        '**************************************************************************************************************************************************************
HandleErr:
        Dim intErr As Integer
        Dim strErrString As String

        intErr = Err.Number
        strErrString = Err.Description

        GoTo LeaveFunction

    End Function

    '''   <summary>
    '''   Gets image file height.
    '''   </summary>
    Public Function GetImageHeight() As String
        Dim strImageFileHeight As String = "0"

        On Error GoTo HandleErr

        '   Leave if no image file is selected.
        If IsImageOpen() = False Then GoTo LeaveFunction
        ' The value is the height of the viewer picture box control as text, with "0" kept when no
        ' image is open or the access fails.
        strImageFileHeight = mobjImageViewerPicturebox.Height.ToString

        '   Leave the sub
LeaveFunction:
        On Error Resume Next

        GetImageHeight = strImageFileHeight
        Exit Function

        '**************************************************************************************************************************************************************
HandleErr:
        Dim intErr As Integer
        Dim strErrString As String

        intErr = Err.Number
        strErrString = Err.Description

        GoTo LeaveFunction

    End Function

    '''   <summary>
    ''' Gets image file path.
    ''' </summary>
    Public Function GetImagePath() As String
        Dim strImagePath As String = String.Empty

        On Error GoTo HandleErr

        '   Leave if no image file is selected.
        If Not IsImageOpen() Then GoTo LeaveFunction
        ' GetFullPath resolves a relative stored path against the process's current directory, so
        ' the result is absolute. A path it cannot accept raises an error, and the empty default
        ' is returned.
        strImagePath = IO.Path.GetFullPath(mstrImageFilePath)

LeaveFunction:
        On Error Resume Next
        GetImagePath = strImagePath
        Exit Function

        '**************************************************************************************************************************************************************
HandleErr:
        Dim intErr As Integer
        Dim strErrString As String

        intErr = Err.Number
        strErrString = Err.Description

        GoTo LeaveFunction

    End Function

    '''   <summary>
    '''   Turns the top most value to true or false
    '''   </summary>
    Public Function FoxtrotOnTopChanged(ByVal blnOnTop As Boolean) As Boolean

        ' mblnStayOnTop is stored even when no viewer form exists, and the form's TopMost is set
        ' only when one does. The return becomes True only after both steps finish without error.
        On Error GoTo HandleErr

        '   Set the return
        FoxtrotOnTopChanged = False

        '   Set the new top 
        If blnOnTop = False Then

            '   Toggle off
            mblnStayOnTop = False
            If mobjImageViewerForm IsNot Nothing Then mobjImageViewerForm.TopMost = False

        Else

            '   Toggle on
            mblnStayOnTop = True
            If mobjImageViewerForm IsNot Nothing Then mobjImageViewerForm.TopMost = True

        End If

        '   Set success
        FoxtrotOnTopChanged = True

        '   Leave
LeaveFunction:
        On Error Resume Next
        Exit Function

        '**************************************************************************************************************************************************************
HandleErr:
        Dim intErr As Integer
        Dim strErrString As String

        intErr = Err.Number
        strErrString = Err.Description

        ' An error is traced only when a diagnostics object exists and tracing is on; in every
        ' case the return stays False.
        If mobjDiagnostics Is Nothing Then GoTo LeaveFunction
        If Not mobjDiagnostics.IsTraceOn Then GoTo LeaveFunction

        mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErrString, 0, genmTraceLineColor.Red)
        GoTo LeaveFunction

    End Function
#End Region

#Region "Image Filters"
    '''   <summary>
    '''   Copies the current image to the clipboard.
    ''' </summary>
    Public Function CopyImageToClipboard(
            ByVal venmTargetImageType As genmTargetImageType,
            ByVal venmImagePreviewSpeed As genmImagePreviewSpeed,
            ByVal intTargetWait As Integer,
            Optional ByVal strSourceFile As String = "",
            Optional ByVal strDestinationFile As String = "",
            Optional ByRef strReturnErr As String = "") As Boolean

        '   Initialize vars
        Dim enmTraceLineColor As genmTraceLineColor = genmTraceLineColor.Black
        ' These references are set to Nothing at LeaveFunction. The clone handed to the clipboard
        ' is not disposed here.
        Dim objImage As System.Drawing.Image = Nothing
        Dim objClipboardImage As System.Drawing.Image = Nothing
        Dim objPictureBox As PictureBox = Nothing

        On Error GoTo HandleErr

        '   Trace the entry
        If mobjDiagnostics IsNot Nothing Then
            ' Entry and exit are traced only when mobjDiagnostics exists and its tracing is on.
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, enmTraceLineColor)
        End If

        '   Set the return
        CopyImageToClipboard = False

        ' A preview target works on a box filled from strSourceFile, and every other target uses
        ' the image already in the viewer picture box.
        If venmTargetImageType = genmTargetImageType.PreviewImage Then
            ' FileIsAvailable receives intTargetWait and may fill strReturnErr itself. A generic
            ' message is supplied only when the check leaves strReturnErr empty, so a reason from
            ' the check is kept.
            If FileIsAvailable(strSourceFile, intTargetWait, strReturnErr) = False Then
                If strReturnErr = "" Then
                    strReturnErr = "Unable to border the image because no image is open."
                    GoTo LeaveFunction
                Else
                    GoTo LeaveFunction
                End If
            End If

            objPictureBox = CreatePicturebox(venmTargetImageType, venmImagePreviewSpeed)
            ' PictureBox.Load reads the file synchronously; a missing or unreadable file raises an
            ' error, and the call returns False through HandleErr.
            objPictureBox.Load(strSourceFile)
            ' UpdatePreviewImage is called here with True before any change, and the edit
            ' functions call it again with False after changing the image.
            UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, True)

        Else
            '   Exit if no image exists in the image target
            If mobjImageViewerPicturebox Is Nothing Then
                strReturnErr = "Unable to Copy the image because no image is open."
                GoTo LeaveFunction
            End If

            ' A viewer box that exists but holds no image causes a forced CloseImage, and the call
            ' fails with "No available image."
            If mobjImageViewerPicturebox.Image IsNot Nothing Then
                objPictureBox = mobjImageViewerPicturebox
            Else
                '   Force a close
                CloseImage(True, False, "", True)

                strReturnErr = "No available image."
                GoTo LeaveFunction
            End If
        End If

        '   Copy the image to the clipboard
        objImage = objPictureBox.Image
        ' The clone gives the clipboard its own copy of the image. Later in-place edits to the
        ' picture box image, such as RotateFlip in RotateImage, therefore do not change what was
        ' copied. Clipboard calls need the caller on an STA thread; on any other thread they raise
        ' an error, which HandleErr traces.
        objClipboardImage = CType(objImage.Clone(), System.Drawing.Image)
        ' Clear empties the clipboard before SetImage places the clone on it. A failure in either
        ' call raises an error that HandleErr traces, and the return stays False.
        Clipboard.Clear()
        Clipboard.SetImage(objClipboardImage)

        '   Set success
        CopyImageToClipboard = True

LeaveFunction:
        On Error Resume Next
        ' Cleanup runs on every exit, including early GoTo exits and errors. For a preview target
        ' the preview form is closed and both preview fields are set to Nothing; the viewer box is
        ' never closed here.
        If venmTargetImageType = genmTargetImageType.PreviewImage Then
            If mobjPreviewViewerForm IsNot Nothing Then
                mobjPreviewViewerForm.Close()
                mobjPreviewViewerForm = Nothing
            End If
            mobjPreviewViewerPictureBox = Nothing
        End If

        objImage = Nothing
        objPictureBox = Nothing
        objClipboardImage = Nothing

        If mobjDiagnostics Is Nothing Then Exit Function
        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, enmTraceLineColor)
        Exit Function

        '**************************************************************************************************************************************************************
HandleErr:
        Dim intErr As Integer
        Dim strErrString As String

        intErr = Err.Number
        strErrString = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErrString, 0, genmTraceLineColor.Red)
        End If

        ' Any error jumps to LeaveFunction with the return still False, so the call reports
        ' failure.
        GoTo LeaveFunction

    End Function

    '''   <summary>
    '''   Crops the current image by the given amounts from each side.
    ''' </summary>
    Public Function CropImage(
            ByVal venmTargetImageType As genmTargetImageType,
            ByVal venmImagePreviewSpeed As genmImagePreviewSpeed,
            ByVal intCropRight As Integer,
            ByVal intCropLeft As Integer,
            ByVal intCropTop As Integer,
            ByVal intCropBottom As Integer,
            ByVal intTargetWait As Integer,
            Optional ByVal strSourceFile As String = "",
            Optional ByVal strdestinationFilse As String = "",
            Optional ByRef strReturnErr As String = "") As Boolean

        '   Initialize vars
        Dim objImage As System.Drawing.Image = Nothing
        ' The source image is read through objImage and the result is built in objCroppedImage.
        ' The source is disposed only after the box has taken the cropped image.
        Dim objCroppedImage As System.Drawing.Image = Nothing
        Dim objPictureBox As PictureBox = Nothing
        Dim intImageWidth As Integer = 0
        Dim intImageHeight As Integer = 0
        Dim intSourceX As Integer = 0
        Dim intSourceY As Integer = 0
        Dim intCropWidth As Integer = 0
        Dim intCropHeight As Integer = 0

        On Error GoTo HandleErr

        '   Trace the entry
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)
        End If

        '   Set the return
        CropImage = False

        Dim objDestinationRectangle As System.Drawing.Rectangle

        If venmTargetImageType = genmTargetImageType.PreviewImage Then
            If FileIsAvailable(strSourceFile, intTargetWait, strReturnErr) = False Then
                If strReturnErr = "" Then
                    strReturnErr = "Unable to pad the image because no image is open."
                    GoTo LeaveFunction
                Else
                    GoTo LeaveFunction
                End If
            End If

            ' The preview box is created and loaded from strSourceFile before the crop amounts are
            ' checked, so a bad amount still leaves a loaded preview to be closed at
            ' LeaveFunction.
            objPictureBox = CreatePicturebox(venmTargetImageType, venmImagePreviewSpeed)
            objPictureBox.Load(strSourceFile)
            UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, True)

        Else
            '   Exit if no image exists in the image target
            If mobjImageViewerPicturebox Is Nothing Then
                strReturnErr = "Unable to trim the image because no image is open."
                GoTo LeaveFunction
            End If

            If mobjImageViewerPicturebox.Image IsNot Nothing Then
                objPictureBox = mobjImageViewerPicturebox
            Else
                '   Force a close
                CloseImage(True, False, "", True)

                strReturnErr = "No available image."
                GoTo LeaveFunction
            End If
        End If

        '   Get the image in the box
        objImage = objPictureBox.Image

        '   Validate the crop amounts
        If intCropBottom < 0 Then
            ' Bottom, left, right and top are checked in that order, and only the first negative
            ' amount is reported; zero is accepted. A failed check sets strReturnErr and falls
            ' through to LeaveFunction with the return still False.
            strReturnErr = "The amount to crop from the bottom of the image '" & intCropBottom & "' is not greater than 0."
        ElseIf intCropLeft < 0 Then
            strReturnErr = "The amount to crop from the left of the image '" & intCropLeft & "' is not greater than 0."
        ElseIf intCropRight < 0 Then
            strReturnErr = "The amount to crop from the right of the image '" & intCropRight & "' is not greater than 0."
        ElseIf intCropTop < 0 Then
            strReturnErr = "The amount to crop from the top of the image '" & intCropTop & "' is not greater than 0."
        Else
            intImageWidth = objImage.Width
            intImageHeight = objImage.Height

            ' Each dimension must keep at least 2 pixels. A 100x80 image with top 5 and bottom 15
            ' keeps 80 - 20 = 60 rows. With top 40 and bottom 39 it would keep 1 row, so the crop
            ' is refused.
            If intImageHeight - (intCropBottom + intCropTop) < 2 Then
                strReturnErr = "The amount that is being cropped from the top and bottom will result in an image of 1 pixel thick or less."
            ElseIf intImageWidth - (intCropLeft + intCropRight) < 2 Then
                strReturnErr = "The amount that is being cropped from the left and right will result in an image of 1 pixel wide or less."
            Else
                '   Calculate the cropped area
                intCropHeight = intImageHeight - (intCropBottom + intCropTop)
                ' For a 100x80 image with left 10, right 20, top 5 and bottom 15, the result is
                ' 70x60, copied from the source starting at (10, 5).
                intCropWidth = intImageWidth - (intCropRight + intCropLeft)
                intSourceX = intCropLeft
                intSourceY = intCropTop

                ' The new bitmap is 24-bit RGB, so any transparency in the source is lost in the
                ' cropped image.
                objCroppedImage = New System.Drawing.Bitmap(intCropWidth, intCropHeight, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                ' The destination covers the whole new bitmap and matches the source rectangle's
                ' size, so the copy is drawn at a 1:1 scale.
                objDestinationRectangle = New System.Drawing.Rectangle(0, 0, objCroppedImage.Width, objCroppedImage.Height)

                If objCroppedImage Is Nothing Then
                    strReturnErr = "Crop image failed."
                Else
                    '   Draw the cropped area
                    Using objGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(objCroppedImage), objImageAttributes As New System.Drawing.Imaging.ImageAttributes
                        ' TileFlipXY mirrors the source at its edges, so the bicubic filter
                        ' samples mirrored pixels at the rim instead of blending in empty pixels.
                        objImageAttributes.SetWrapMode(System.Drawing.Drawing2D.WrapMode.TileFlipXY)
                        objGraphics.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.HighQuality
                        objGraphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                        ' The source rectangle is given as x, y, width and height in pixels,
                        ' starting at the crop's top-left corner.
                        objGraphics.DrawImage(objImage, objDestinationRectangle, intSourceX, intSourceY, intCropWidth, intCropHeight, System.Drawing.GraphicsUnit.Pixel, objImageAttributes)
                    End Using

                    '   Save the image in the boxes
                    objPictureBox.Image = objCroppedImage
                    ' The old image is disposed only after the box points to the new one, so the
                    ' box never holds a disposed image.
                    objImage.Dispose()

                    '   Update the UI
                    UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, False)

                    ' Only a preview target is written to disk, and SaveImage's result becomes the
                    ' return, so a failed save reports failure even though the crop succeeded in
                    ' memory. A viewer target returns True once the box is updated.
                    If venmTargetImageType = genmTargetImageType.PreviewImage Then
                        CropImage = SaveImage(venmTargetImageType, strSourceFile, strdestinationFilse, strReturnErr)
                    Else
                        CropImage = True
                    End If
                End If
            End If
        End If

' On Error Resume Next lets every cleanup step run even if one fails, such as closing an already
' closed form.
LeaveFunction:
        On Error Resume Next
        If venmTargetImageType = genmTargetImageType.PreviewImage Then
            If mobjPreviewViewerForm IsNot Nothing Then
                mobjPreviewViewerForm.Close()
                mobjPreviewViewerForm = Nothing
            End If
            mobjPreviewViewerPictureBox = Nothing
        End If

        objImage = Nothing
        objPictureBox = Nothing
        objCroppedImage = Nothing
        objDestinationRectangle = Nothing

        If mobjDiagnostics Is Nothing Then Exit Function
        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)
        Exit Function

        '**************************************************************************************************************************************************************
HandleErr:
        ' Tracing here does not change the outcome, because the return was set to False at the
        ' start and is only made True on success.
        Dim intErr As Integer
        Dim strErrString As String

        intErr = Err.Number
        strErrString = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErrString, 0, genmTraceLineColor.Red)
        End If

        ' Any error jumps to LeaveFunction with the return still False, so the call reports
        ' failure.
        GoTo LeaveFunction

    End Function

    '''   <summary>
    '''   Flips the current image.
    ''' </summary>
    Public Function FlipImage(
            ByVal venmTargetImageType As genmTargetImageType,
            ByVal venmImagePreviewSpeed As genmImagePreviewSpeed,
            ByVal venmFlipImageType As genmFlipImageType,
            ByVal intTargetWait As Integer,
            Optional ByVal strSourceFile As String = "",
            Optional ByVal strDestinationFile As String = "",
            Optional ByRef strReturnErr As String = "") As Boolean

        '   Initialize vars
        Dim blnReturn As Boolean = False
        ' blnReturn carries the result to LeaveFunction, where it is assigned once, so any error
        ' or early exit leaves it False.
        Dim objImage As System.Drawing.Image = Nothing
        Dim objPictureBox As PictureBox = Nothing

        On Error GoTo HandleErr

        '   Trace the entry
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)
        End If

        ' Like the other edits, a preview target is loaded from strSourceFile and written back
        ' with SaveImage, while the viewer target is changed in place.
        If venmTargetImageType = genmTargetImageType.PreviewImage Then
            If FileIsAvailable(strSourceFile, intTargetWait, strReturnErr) = False Then
                If strReturnErr = "" Then
                    strReturnErr = "Unable to flip the image because no image is open."
                    GoTo LeaveFunction
                Else
                    GoTo LeaveFunction
                End If
            End If

            objPictureBox = CreatePicturebox(venmTargetImageType, venmImagePreviewSpeed)
            objPictureBox.Load(strSourceFile)
            UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, True)

        Else
            '   Exit if no image exists in the image target
            If mobjImageViewerPicturebox Is Nothing Then
                strReturnErr = "Unable to trim the image because no image is open."
                GoTo LeaveFunction
            End If

            If mobjImageViewerPicturebox.Image IsNot Nothing Then
                objPictureBox = mobjImageViewerPicturebox
            Else
                '   Force a close
                CloseImage(True, False, "", True)

                strReturnErr = "No available image."
                GoTo LeaveFunction
            End If
        End If

        '   Get a copy of the image in the box (a flip in place is lost once the box has painted it)
        objImage = CType(objPictureBox.Image.Clone(), System.Drawing.Image)

        '   Flip the image
        Select Case venmFlipImageType
            Case genmFlipImageType.HorizontalFlip
                ' RotateNoneFlipX mirrors the image left to right.
                objImage.RotateFlip(RotateFlipType.RotateNoneFlipX)
            Case genmFlipImageType.VerticalFlip
                ' Rotate180FlipX turns the image half a turn and then mirrors it left to right,
                ' which together mirrors it top to bottom.
                objImage.RotateFlip(RotateFlipType.Rotate180FlipX)
            Case genmFlipImageType.RotateImage
                ' Rotate180FlipNone turns the image half a turn with no mirroring. A value outside
                ' these three cases leaves the clone unchanged, but it still replaces the image in
                ' the box.
                objImage.RotateFlip(RotateFlipType.Rotate180FlipNone)
        End Select

        '   Save the image in the boxes
        Dim objFlippedFrom As System.Drawing.Image = objPictureBox.Image
        ' The box takes the flipped clone before the old image is disposed, so it never displays a
        ' disposed image.
        objPictureBox.Image = objImage
        objFlippedFrom.Dispose()

        '   Update the UI
        UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, False)


        ' SaveImage's result decides the return for a preview target, so a write failure reports
        ' False after a successful flip.
        If venmTargetImageType = genmTargetImageType.PreviewImage Then
            '   Save the image in the boxes
            blnReturn = SaveImage(venmTargetImageType, strSourceFile, strDestinationFile, strReturnErr)
        Else
            blnReturn = True
        End If

LeaveFunction:
        On Error Resume Next
        If venmTargetImageType = genmTargetImageType.PreviewImage Then
            If mobjPreviewViewerForm IsNot Nothing Then
                mobjPreviewViewerForm.Close()
                mobjPreviewViewerForm = Nothing
            End If
            mobjPreviewViewerPictureBox = Nothing
        End If

        objImage = Nothing
        objPictureBox = Nothing

        ' The result is assigned after the cleanup steps, so it reflects only blnReturn, whatever
        ' the cleanup does.
        FlipImage = blnReturn

        If mobjDiagnostics Is Nothing Then Exit Function
        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)
        Exit Function

        '**************************************************************************************************************************************************************
HandleErr:
        Dim intErr As Integer
        Dim strErrString As String

        intErr = Err.Number
        strErrString = Err.Description

        If mobjDiagnostics Is Nothing Then GoTo LeaveFunction
        If Not mobjDiagnostics.IsTraceOn Then GoTo LeaveFunction

        mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErrString, 0, genmTraceLineColor.Red)
        GoTo LeaveFunction

    End Function

    '''   <summary>
    ''' Filters the current image with the desired grayscale value.
    ''' </summary>
    Public Function FilterGrayscale(ByVal venmTargetImageType As genmTargetImageType,
            ByVal intTargetWait As Integer,
            Optional ByVal venmImagePreviewSpeed As genmImagePreviewSpeed = genmImagePreviewSpeed.Instant,
            Optional ByVal strSourceFile As String = "",
            Optional ByVal strDestinationFile As String = "",
            Optional ByRef strReturnErr As String = "") As Boolean

        '   Initialize vars
        Dim blnReturn As Boolean = False
        Dim objImage As System.Drawing.Image = Nothing
        Dim objPictureBox As PictureBox = Nothing

        On Error GoTo HandleErr

        '   Trace the entry
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)
        End If

        ' After the cast, objBitmap and objImage refer to the same object, so the loop changes the
        ' image in the box directly. An image that is not a Bitmap makes the cast raise an error,
        ' and the function returns False.
        Dim objBitmap As Bitmap

        If venmTargetImageType = genmTargetImageType.PreviewImage Then
            If FileIsAvailable(strSourceFile, intTargetWait, strReturnErr) = False Then
                If strReturnErr = "" Then
                    strReturnErr = "Unable to filter grayscale the image because no image is open."
                    GoTo LeaveFunction
                Else
                    GoTo LeaveFunction
                End If
            End If

            ' The preview box is filled from the file, so the filter works on what is on disk
            ' rather than on what the viewer shows.
            objPictureBox = CreatePicturebox(venmTargetImageType, venmImagePreviewSpeed)
            objPictureBox.Load(strSourceFile)
            UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, True)

        Else
            '   Exit if no image exists in the image target
            If mobjImageViewerPicturebox Is Nothing Then
                strReturnErr = "Unable to trim the image because no image is open."
                GoTo LeaveFunction
            End If

            If mobjImageViewerPicturebox.Image IsNot Nothing Then
                objPictureBox = mobjImageViewerPicturebox
            Else
                '   Force a close
                CloseImage(True, False, "", True)

                strReturnErr = "No available image."
                GoTo LeaveFunction
            End If
        End If

        '   Get the image in the box
        objImage = objPictureBox.Image


        '   Work on the image as a bitmap
        objBitmap = CType(objImage, Bitmap)

        '   Declare loop values
        Dim intPixelColor As Integer
        Dim intLoopX As Integer
        Dim intLoopY As Integer

        ' Each pixel becomes the integer average of its red, green and blue values. For example, R
        ' 200, G 100, B 30 gives 330 \ 3 = 110, so the pixel becomes (110, 110, 110).
        ' Color.FromArgb with three values sets alpha to 255, so transparent pixels become opaque.
        For intLoopX = 0 To objBitmap.Width - 1

            ' The loop walks column by column and calls GetPixel three times per pixel, so a W x H
            ' image costs 3 x W x H reads and W x H writes.
            For intLoopY = 0 To objBitmap.Height - 1

                '   Get pixel color in Gray 
                intPixelColor = (CInt(objBitmap.GetPixel(intLoopX, intLoopY).R) + objBitmap.GetPixel(intLoopX, intLoopY).G + objBitmap.GetPixel(intLoopX, intLoopY).B) \ 3

                '   Update bitmap
                objBitmap.SetPixel(intLoopX, intLoopY, Color.FromArgb(intPixelColor, intPixelColor, intPixelColor))

            Next
        Next


        '   Save the image in the boxes
        objPictureBox.Image = objImage

        '   Update the UI
        UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, False)


        ' For a preview target, the grayscale image is written with SaveImage, whose result
        ' becomes the return; the viewer target returns True at once.
        If venmTargetImageType = genmTargetImageType.PreviewImage Then
            '   Save the image in the boxes
            blnReturn = SaveImage(venmTargetImageType, strSourceFile, strDestinationFile, strReturnErr)
        Else
            blnReturn = True
        End If

        '   Leave
LeaveFunction:
        On Error Resume Next
        If venmTargetImageType = genmTargetImageType.PreviewImage Then
            ' Closing the preview form ends the temporary preview this call opened, on success and
            ' on failure alike.
            If mobjPreviewViewerForm IsNot Nothing Then
                mobjPreviewViewerForm.Close()
                mobjPreviewViewerForm = Nothing
            End If
            mobjPreviewViewerPictureBox = Nothing
        End If

        objBitmap = Nothing
        objPictureBox = Nothing

        FilterGrayscale = blnReturn

        If mobjDiagnostics Is Nothing Then Exit Function
        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)
        Exit Function

        '**************************************************************************************************************************************************************
HandleErr:
        Dim intErr As Integer
        Dim strErrString As String

        intErr = Err.Number
        strErrString = Err.Description

        If mobjDiagnostics Is Nothing Then GoTo LeaveFunction
        If Not mobjDiagnostics.IsTraceOn Then GoTo LeaveFunction

        mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErrString, 0, genmTraceLineColor.Red)
        GoTo LeaveFunction

    End Function

    '''   <summary>
    ''' Takes the inverse of the pixel colors of the current image.
    ''' </summary>
    Public Function FilterInvert(
        ByVal venmTargetImageType As genmTargetImageType,
            ByVal intTargetWait As Integer,
            Optional ByVal venmImagePreviewSpeed As genmImagePreviewSpeed = genmImagePreviewSpeed.Instant,
            Optional ByVal strSourceFile As String = "",
            Optional ByVal strDestinationFile As String = "",
            Optional ByRef strReturnErr As String = "") As Boolean

        '   Initialize vars
        Dim blnReturn As Boolean = False
        Dim objImage As System.Drawing.Image = Nothing
        Dim objPictureBox As PictureBox = Nothing

        On Error GoTo HandleErr

        '   Trace the entry
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)
        End If

        ' As in FilterGrayscale, the cast gives a second reference to the same image, and a
        ' non-Bitmap image sends control to HandleErr.
        Dim objBitmap As Bitmap

        If venmTargetImageType = genmTargetImageType.PreviewImage Then
            If FileIsAvailable(strSourceFile, intTargetWait, strReturnErr) = False Then
                If strReturnErr = "" Then
                    strReturnErr = "Unable to filter invert the image because no image is open."
                    GoTo LeaveFunction
                Else
                    GoTo LeaveFunction
                End If
            End If

            ' The box is loaded from strSourceFile only after FileIsAvailable has confirmed the
            ' file within intTargetWait.
            objPictureBox = CreatePicturebox(venmTargetImageType, venmImagePreviewSpeed)
            objPictureBox.Load(strSourceFile)
            UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, True)

        Else
            '   Exit if no image exists in the image target
            If mobjImageViewerPicturebox Is Nothing Then
                strReturnErr = "Unable to trim the image because no image is open."
                GoTo LeaveFunction
            End If

            If mobjImageViewerPicturebox.Image IsNot Nothing Then
                objPictureBox = mobjImageViewerPicturebox
            Else
                '   Force a close
                CloseImage(True, False, "", True)

                strReturnErr = "No available image."
                GoTo LeaveFunction
            End If
        End If

        '   Get the image in the box
        objImage = objPictureBox.Image


        '   Work on the image as a bitmap
        objBitmap = CType(objImage, Bitmap)

        '   Declare loop values
        Dim objPixelColor As System.Drawing.Color
        Dim intLoopY As Integer
        Dim intLoopX As Integer

        ' Rows are walked top to bottom, and each channel is replaced by 255 minus its value. For
        ' example, (10, 200, 255) becomes (245, 55, 0). Alpha is forced to 255, so transparency is
        ' dropped. Applying the filter twice restores the colours of opaque pixels.
        For intLoopY = 0 To objBitmap.Height - 1
            For intLoopX = 0 To objBitmap.Width - 1

                '   Get original pixel color
                objPixelColor = objBitmap.GetPixel(intLoopX, intLoopY)

                '   Update pixel color with the inverse 
                objPixelColor = System.Drawing.Color.FromArgb(255, 255 - objPixelColor.R, 255 - objPixelColor.G, 255 - objPixelColor.B)

                '   Update bitmap
                objBitmap.SetPixel(intLoopX, intLoopY, objPixelColor)
            Next
        Next


        '   Save the image in the boxes
        objPictureBox.Image = objImage

        '   Update the UI
        UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, False)

        ' Only a preview target is saved, and the save result decides the return.
        If venmTargetImageType = genmTargetImageType.PreviewImage Then
            '   Save the image in the boxes
            blnReturn = SaveImage(venmTargetImageType, strSourceFile, strDestinationFile, strReturnErr)
        Else
            blnReturn = True
        End If

' Cleanup runs on every path, so a preview form opened above is closed even when the filter fails
' part way.
LeaveFunction:
        On Error Resume Next
        If venmTargetImageType = genmTargetImageType.PreviewImage Then
            If mobjPreviewViewerForm IsNot Nothing Then
                mobjPreviewViewerForm.Close()
                mobjPreviewViewerForm = Nothing
            End If
            mobjPreviewViewerPictureBox = Nothing
        End If

        objBitmap = Nothing
        objPictureBox = Nothing

        '   Set the return
        FilterInvert = blnReturn

        If mobjDiagnostics Is Nothing Then Exit Function
        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)
        Exit Function


        '**************************************************************************************************************************************************************
HandleErr:
        ' A partly inverted image can remain in the box after an error, because pixels are changed
        ' in place and nothing is rolled back.
        Dim intErr As Integer
        Dim strErrString As String

        intErr = Err.Number
        strErrString = Err.Description

        If mobjDiagnostics Is Nothing Then GoTo LeaveFunction
        If Not mobjDiagnostics.IsTraceOn Then GoTo LeaveFunction

        mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErrString, 0, genmTraceLineColor.Red)
        GoTo LeaveFunction

    End Function
#End Region

End Class
