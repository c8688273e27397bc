' Carries out image edits for CTarget_Images: grayscale conversion, joining with a second image
' file, and drawing a text label, plus simple queries on the open viewer image. Each edit works on
' one of two targets, chosen by venmTargetImageType. In file mode the source is loaded into a
' picture box from CreatePicturebox, previewed, and written out through SaveImage. Otherwise it
' edits the image already held in mobjImageViewerPicturebox. The edits follow one shape: trace
' entry, pick the picture box, build the new pixels, put them in the box, call UpdatePreviewImage,
' save only in file mode, and always leave through ExitMethod, which closes the file-mode preview
' and releases locals. The Is* queries read mobjImageViewerPicturebox and mblnDirty and return
' False if anything fails.
Imports System.Runtime.InteropServices

Imports JalriRel
Imports EvlaRo
Imports GalvoTra
Imports FTCollection
Imports FTGraphics
Imports FTTimer
Imports FTWin32
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms

Partial Public Class CTarget_Images
    Implements IDisposable


    ''' <summary>
    ''' Converts the chosen image to grayscale. It returns True in viewer mode, SaveImage's result
    ''' in file mode, and False on every failure path, because the function value is never set on
    ''' those paths. strReturnErr gets this method's own message when no file or open image is
    ''' found, or whatever FileIsAvailable, ConvertToGrayscale or SaveImage wrote into it.
    ''' </summary>
    Public Function GrayscaleImage(venmTargetImageType As genmTargetImageType,
                                   venmImagePreviewSpeed As genmImagePreviewSpeed,
                                   ByVal intTargetWait As integer,
                          Optional ByVal strSourceFile As String = "",
                          Optional ByVal strDestinationFile As String = "",
                          Optional ByRef strReturnErr As String = "") As Boolean

        Dim objPictureBox As PictureBox = Nothing
        Dim objImageToGrayscale As Image = Nothing
        Dim objFTImage As Bitmap

        Dim intWidth As Integer
        Dim intHeight As Integer
        Dim recDrawTo As Rectangle
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorHandler
        If (Not mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 0, genmTraceLineColor.Default)

        If venmTargetImageType = genmTargetImageType.FileNameProvided Then
            ' FileIsAvailable gets intTargetWait and may fill strReturnErr itself. The generic
            ' message is written only when the string is still empty, so a more specific reason is
            ' never overwritten.
            If Not FileIsAvailable(strSourceFile, intTargetWait, strReturnErr) Then
                If strReturnErr = "" Then
                    strReturnErr = "The greyscale image action could not be executed because no file was found."
                    GoTo ExitMethod
                Else
                    GoTo ExitMethod
                End If
            Else
                objPictureBox = CreatePicturebox(venmTargetImageType, venmImagePreviewSpeed)
                ' A Nothing picture box ends the edit with False, and no message is added here.
                If objPictureBox Is Nothing Then GoTo ExitMethod
                objPictureBox.Load(strSourceFile)
                UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, True)
            End If
        Else
            ' Viewer mode needs both the viewer PictureBox and an image inside it. A box with no
            ' image is closed through CloseImage before the error is reported.
            If mobjImageViewerPicturebox Is Nothing Then
                strReturnErr = "Unable to greyscale the image becuase no image is open."
                GoTo ExitMethod
            End If
            If Not mobjImageViewerPicturebox.Image Is Nothing Then
                objPictureBox = mobjImageViewerPicturebox
            Else : CloseImage(True, False, "", True)
                strReturnErr = "Unable to greyscale the image becuse there is no available image."
                GoTo ExitMethod
            End If
        End If
        objImageToGrayscale = objPictureBox.Image
        If objImageToGrayscale Is Nothing Then
            If (Not mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "The call to create the source image object failed.", 0, 0, False, genmTraceLineColor.Default, True, False)
            GoTo ExitMethod
        End If
        If (Not mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "The call to create the source image object was successful.", 0, 0, False, genmTraceLineColor.Default, True, False)
        ' The conversion runs on a Bitmap copy, so ConvertToGrayscale always receives a Bitmap.
        ' The original image object is kept so it can be redrawn in place below.
        objFTImage = New Bitmap(objImageToGrayscale)
        If Not mobjFTWin32.ConvertToGrayscale(objFTImage, strReturnErr) Then GoTo ExitMethod
        intWidth = objImageToGrayscale.Width
        intHeight = objImageToGrayscale.Height
        recDrawTo = New Rectangle(0, 0, intWidth, intHeight)
        ' The Graphics draws straight onto the image the PictureBox already holds. GDI+ cannot
        ' create a Graphics for an indexed-pixel-format image; that raises an error, and the
        ' method ends with False through ErrorHandler.
        Using g = Graphics.FromImage(objImageToGrayscale)
            ' Clearing to white first matters because DrawImage blends by alpha. Without it, the
            ' original colours would show through any transparent or semi-transparent pixels of
            ' the grayscale copy; with it, those pixels blend against white.
            g.Clear(Color.White)
            g.InterpolationMode = InterpolationMode.HighQualityBicubic
            g.PixelOffsetMode = PixelOffsetMode.HighQuality
            Dim ia As Imaging.ImageAttributes = New ImageAttributes
            ' TileFlipXY makes the sampler mirror the edge pixels instead of blending them with
            ' empty space outside the source. This keeps a faint border from appearing under
            ' high-quality interpolation.
            ia.SetWrapMode(WrapMode.TileFlipXY)
            g.DrawImage(objFTImage, recDrawTo, 0, 0, intWidth, intHeight, GraphicsUnit.Pixel, ia)
            ia.Dispose()

        End Using
        objPictureBox.Image = objImageToGrayscale
        ' UpdatePreviewImage is called with True right after loading and with False once the
        ' edited pixels are in place.
        UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, False)
        ' Only file mode writes anything to disk. Viewer-mode edits stay in memory, and the method
        ' reports True.
        If venmTargetImageType = genmTargetImageType.FileNameProvided Then
            GrayscaleImage = SaveImage(venmTargetImageType, strSourceFile, strDestinationFile, strReturnErr)
        Else
            GrayscaleImage = True
        End If

ExitMethod:
        'ensure preview image window is not open
        On Error Resume Next

        ' The On Error Resume Next above makes each cleanup step best-effort, so a failing step is
        ' skipped instead of jumping back into ErrorHandler. In file mode the preview form is
        ' closed and the preview references are cleared on every path, errors included.
        If venmTargetImageType = genmTargetImageType.FileNameProvided Then
            If Not mobjPreviewViewerForm Is Nothing Then
                mobjPreviewViewerForm.Close()
                mobjPreviewViewerForm = Nothing
            End If
            mobjPreviewViewerPanel = Nothing
            mobjPreviewViewerPictureBox = Nothing
        End If

        recDrawTo = Nothing
        ' objFTImage is the one bitmap made here that the PictureBox does not keep, so it is
        ' disposed. objImageToGrayscale lives on inside the box and is only dereferenced.
        If Not objFTImage Is Nothing Then objFTImage.Dispose()
        objFTImage = Nothing
        objPictureBox = Nothing
        objImageToGrayscale = Nothing
        If (mobjDiagnostics Is Nothing) Then Exit Function
        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 0, genmTraceLineColor.Default)
        Exit Function

' ErrorHandler records the error number and text in the trace and takes the normal exit.
' GrayscaleImage is not assigned on this path, so the caller gets False.
ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If (Not mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Exceptional)
        GoTo ExitMethod

    End Function

    ''' <summary>
    ''' Returns mblnDirty. Nothing runs before ExitMethod, so control drops straight to the label,
    ''' and the handler only guards the read.
    ''' </summary>
    Public Function IsImageDirty() As Boolean


        On Error GoTo ErrorHandler

ExitMethod:
        On Error Resume Next
        IsImageDirty = mblnDirty
        Exit Function

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        GoTo ExitMethod

    End Function

    ''' <summary>
    ''' Returns True only when an image is open and the viewer PictureBox is wider than it is tall.
    ''' It compares the control's Width and Height, not the bitmap's pixel size. For example, a box
    ''' 800 wide and 600 tall gives True here and False from IsImagePortrait and IsImageSquare.
    ''' </summary>
    Public Function IsImageLandscape() As Boolean

        Dim blnReturn As Boolean = False

        On Error GoTo ErrorHandler

        If Not IsImageOpen() Then GoTo ExitMethod

        If mobjImageViewerPicturebox Is Nothing Then GoTo ExitMethod

        blnReturn = (mobjImageViewerPicturebox.Width > mobjImageViewerPicturebox.Height)

ExitMethod:
        On Error Resume Next
        IsImageLandscape = blnReturn
        Exit Function

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        GoTo ExitMethod

    End Function

    ''' <summary>
    ''' Here "open" means only that the viewer PictureBox exists; its Image may still be Nothing.
    ''' The orientation checks and IsImageSaved rely on this test.
    ''' </summary>
    Public Function IsImageOpen() As Boolean

        Dim blnReturn As Boolean = False

        On Error GoTo ErrorHandler


        If Not mobjImageViewerPicturebox Is Nothing Then
            blnReturn = True
        End If

ExitMethod:
        On Error Resume Next
        IsImageOpen = blnReturn
        Exit Function

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        GoTo ExitMethod

    End Function

    ''' <summary>
    ''' The test is strictly greater. Together with IsImageLandscape and IsImageSquare, exactly one
    ''' of the three is True when an image is open, and all three are False when none is.
    ''' </summary>
    Public Function IsImagePortrait() As Boolean

        Dim blnReturn As Boolean = False

        On Error GoTo ErrorHandler

        If Not IsImageOpen() Then GoTo ExitMethod

        If mobjImageViewerPicturebox Is Nothing Then GoTo ExitMethod

        blnReturn = (mobjImageViewerPicturebox.Height > mobjImageViewerPicturebox.Width)

ExitMethod:
        On Error Resume Next
        IsImagePortrait = blnReturn
        Exit Function

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        GoTo ExitMethod

    End Function

    ''' <summary>
    ''' Returns True only when an image is open and mblnDirty is False, so with no open image the
    ''' answer is False even though nothing is unsaved. And evaluates both operands, but both are
    ''' plain reads.
    ''' </summary>
    Public Function IsImageSaved() As Boolean

        Dim blnReturn As Boolean = False

        On Error GoTo ErrorHandler

        If IsImageOpen() And mblnDirty = False Then
            blnReturn = True
        End If

ExitMethod:
        On Error Resume Next
        IsImageSaved = blnReturn
        Exit Function

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        GoTo ExitMethod

    End Function

    ''' <summary>
    ''' Returns True only for equal sides, such as a box 500 by 500. As in the other orientation
    ''' checks, these are the PictureBox control's sizes.
    ''' </summary>
    Public Function IsImageSquare() As Boolean

        Dim blnReturn As Boolean = False


        On Error GoTo ErrorHandler


        If Not IsImageOpen() Then GoTo ExitMethod

        If mobjImageViewerPicturebox Is Nothing Then GoTo ExitMethod

        blnReturn = (mobjImageViewerPicturebox.Height = mobjImageViewerPicturebox.Width)

ExitMethod:
        On Error Resume Next
        IsImageSquare = blnReturn
        Exit Function

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        GoTo ExitMethod

    End Function

    ''' <summary>
    ''' Joins the current image with the image in strJoinToImageFile into one new bitmap. The file
    ''' image goes on the side selected by venmJoinImagesType, with an optional band of intSpaceSize
    ''' pixels in the given RGB colour between the two. The result replaces the picture box image
    ''' and is saved in file mode.
    ''' </summary>
    Public Function JoinImages(venmTargetImageType As genmTargetImageType,
                               venmImagePreviewSpeed As genmImagePreviewSpeed,
                               venmJoinImagesType As genmJoinImagesType,
                               intSpaceSize As Integer,
                               intRgbRed As Integer, intRgbGreen As Integer, intRgbBlue As Integer,
                               ByVal intTargetWait As integer,
                               strJoinToImageFile As String,
                      Optional ByVal strSourceFile As String = "",
                      Optional ByVal strdestinationFilse As String = "",
                      Optional ByRef strReturnErr As String = "") As Boolean


        Dim objImage1 As Image = Nothing
        Dim objImage2 As Image = Nothing
        Dim objPictureBox As PictureBox = Nothing


        Dim objImage2Resized As Bitmap = Nothing
        Dim objImage3 As Bitmap = Nothing
        Dim objSpaceColor As Color = Color.White
        Dim objImage1Draw As Rectangle = New Rectangle
        Dim objImage2ResizedDraw As Rectangle = New Rectangle
        Dim objImage3DrawTo As Rectangle = New Rectangle
        Dim intImage1Width As Integer = 0
        Dim intImage1Height As Integer = 0
        Dim intImage2Width As Integer = 0
        Dim intImage2Height As Integer = 0
        Dim intImage3Width As Integer = 0
        Dim intImage3Height As Integer = 0
        Dim objImage2To As Bitmap = Nothing
        Dim objImage2ResizedTo As Bitmap = Nothing

        On Error GoTo ErrorHandler
        If (Not mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 0, genmTraceLineColor.Default)

        ' The result is set to False up front, so every early GoTo ExitMethod and the error path
        ' report failure.
        JoinImages = False


        If venmTargetImageType = genmTargetImageType.FileNameProvided Then
            If Not FileIsAvailable(strSourceFile, intTargetWait, strReturnErr) Then
                If strReturnErr = "" Then
                    strReturnErr = "Unable to join the images because no image is open."
                    GoTo ExitMethod
                Else
                    GoTo ExitMethod
                End If
            End If
            'Get picturebox
            objPictureBox = CreatePicturebox(venmTargetImageType, venmImagePreviewSpeed)
            ' If CreatePicturebox returns Nothing, Load raises an error, and the method ends with
            ' False through ErrorHandler.
            objPictureBox.Load(strSourceFile)
            UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, True)

        Else
            If mobjImageViewerPicturebox Is Nothing Then
                strReturnErr = "Unable to trim the image because no image is open."
                GoTo ExitMethod
            End If
            If Not mobjImageViewerPicturebox.Image Is Nothing Then
                objPictureBox = mobjImageViewerPicturebox
            Else : CloseImage(True, False, "", True)
                strReturnErr = "No available image."
                GoTo ExitMethod
            End If

        End If
        objImage1 = objPictureBox.Image
        If objImage1 Is Nothing Then
            If (Not mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "The call to create the source image object failed.", 0, 0, False, genmTraceLineColor.Default, True, False)
            GoTo ExitMethod
        End If
        If (Not mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "The call to create the source image object was successful.", 0, 0, False, genmTraceLineColor.Default, True, False)

        ' The join file is checked before loading, so a missing file produces a message naming the
        ' path instead of a load error.
        If Not mobjFTWin32.FileExists(strJoinToImageFile, True, False) Then
            strReturnErr = "The image file " & strJoinToImageFile & " could not be located."
            If (Not mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "the image file ('" & strJoinToImageFile & "') could not be located.", 0, 0, False, genmTraceLineColor.Default, True, False)
            GoTo ExitMethod
        End If

        'Start by drawing the second image to ensure it is a bitmap
        Dim objTempImage As Image = Image.FromFile(strJoinToImageFile)
        ' Image.FromFile keeps the file locked while that Image lives. Copying it into
        ' objImage2To, redrawing it into a fresh Bitmap of the same size, then disposing
        ' objTempImage and objImage2To leaves objImage2 with no tie to the file.
        objImage2To = New Bitmap(objTempImage)
        objImage2ResizedTo = New Bitmap(objTempImage.Width, objTempImage.Height)
        Using g = Graphics.FromImage(objImage2ResizedTo)
            g.DrawImage(objImage2To, New Point(0, 0))
            g.Dispose()
        End Using
        objImage2 = objImage2ResizedTo
        ' free resources
        objImage2To.Dispose()
        objImage2To = Nothing
        objTempImage.Dispose()
        objTempImage = Nothing

        If objImage2 Is Nothing Then
            If (Not mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "The call to create the image object from " & strJoinToImageFile & " failed.", 0, 0, False, genmTraceLineColor.Default, True, False)
            GoTo ExitMethod
        End If
        If (Not mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "The call to create the image object from " & strJoinToImageFile & " was successful.", 0, 0, False, genmTraceLineColor.Default, True, False)

        ' The names cross here. intImage2Width and intImage2Height hold the current image's size
        ' (objImage1), while intImage1Width and intImage1Height hold the join file's size
        ' (objImage2). Every case below depends on this pairing, so rename them only together.
        intImage2Height = objImage1.Height
        intImage2Width = objImage1.Width
        intImage1Height = objImage2.Height
        intImage1Width = objImage2.Width

        objSpaceColor = New Color
        ' Alpha is fixed at 255, so the band and any uncovered canvas are opaque. A component
        ' outside 0 to 255 makes FromArgb raise an error, and the join fails with False.
        objSpaceColor = Color.FromArgb(255, intRgbRed, intRgbGreen, intRgbBlue)
        ' Each case first builds objImage2Resized: the join image, padded with intSpaceSize pixels
        ' of space colour on the side facing the current image. It then sizes the canvas objImage3
        ' and sets objImage1Draw for the current image and objImage3DrawTo for the padded block. A
        ' zero or negative intSpaceSize uses a plain copy with no band. A value matched by no Case
        ' leaves objImage3 as Nothing, and Graphics.FromImage then raises an error.
        Select Case venmJoinImagesType
            Case genmJoinImagesType.Append
                'objImage2 is on the bottom
                If intSpaceSize > 0 Then
                    objImage2Resized = New Bitmap(intImage1Width, intImage1Height + intSpaceSize)
                    objImage2ResizedDraw = New Rectangle(0, intSpaceSize, intImage1Width, intImage1Height)
                    'We have an image placeholder for the image with colors.
                    Using g = Graphics.FromImage(objImage2Resized)
                        g.Clear(objSpaceColor)
                        g.InterpolationMode = InterpolationMode.HighQualityBicubic
                        g.PixelOffsetMode = PixelOffsetMode.HighQuality
                        Dim ia As Imaging.ImageAttributes = New ImageAttributes
                        ia.SetWrapMode(WrapMode.TileFlipXY)
                        g.DrawImage(objImage2, objImage2ResizedDraw, 0, 0, intImage1Width, intImage1Height, GraphicsUnit.Pixel, ia)
                        ia.Dispose()

                    End Using
                Else
                    objImage2Resized = New Bitmap(objImage2)
                End If
                ' The canvas takes the wider of the two widths, and the heights add up because the
                ' images stack.
                If intImage2Width > intImage1Width Then
                    intImage3Width = intImage2Width
                Else
                    intImage3Width = intImage1Width
                End If
                intImage3Height = intImage2Height + objImage2Resized.Height

                objImage3 = New Bitmap(intImage3Width, intImage3Height)
                objImage1Draw = New Rectangle(0, 0, intImage2Width, intImage2Height)
                objImage3DrawTo = New Rectangle(0, intImage2Height, objImage2Resized.Width, objImage2Resized.Height)

            Case genmJoinImagesType.PrependHorizontal
                'objImage2 is on the left
                If intSpaceSize > 0 Then
                    objImage2Resized = New Bitmap(intImage1Width + intSpaceSize, intImage1Height)
                    objImage2ResizedDraw = New Rectangle(0, 0, intImage1Width, intImage1Height)
                    'We have an image placeholder for the image with colors.
                    Using g = Graphics.FromImage(objImage2Resized)
                        g.Clear(objSpaceColor)
                        g.InterpolationMode = InterpolationMode.HighQualityBicubic
                        g.PixelOffsetMode = PixelOffsetMode.HighQuality
                        Dim ia As Imaging.ImageAttributes = New ImageAttributes
                        ia.SetWrapMode(WrapMode.TileFlipXY)
                        g.DrawImage(objImage2, objImage2ResizedDraw, 0, 0, intImage1Width, intImage1Height, GraphicsUnit.Pixel, ia)
                        ia.Dispose()

                    End Using
                Else
                    objImage2Resized = New Bitmap(objImage2)
                End If
                intImage3Width = intImage2Width + objImage2Resized.Width
                If intImage2Height > intImage1Height Then
                    intImage3Height = intImage2Height
                Else
                    intImage3Height = intImage1Height
                End If
                objImage3 = New Bitmap(intImage3Width, intImage3Height)

                objImage1Draw = New Rectangle(objImage2Resized.Width, 0, intImage2Width, intImage2Height)
                objImage3DrawTo = New Rectangle(0, 0, objImage2Resized.Width, objImage2Resized.Height)
            Case genmJoinImagesType.PrependVertical
                ' objImage2 is on the right
                If intSpaceSize > 0 Then
                    objImage2Resized = New Bitmap(intImage1Width + intSpaceSize, intImage1Height)
                    objImage2ResizedDraw = New Rectangle(intSpaceSize, 0, intImage1Width, intImage1Height)
                    'We have an image placeholder for the image with colors.
                    Using g = Graphics.FromImage(objImage2Resized)
                        g.Clear(objSpaceColor)
                        g.InterpolationMode = InterpolationMode.HighQualityBicubic
                        g.PixelOffsetMode = PixelOffsetMode.HighQuality
                        Dim ia As Imaging.ImageAttributes = New ImageAttributes
                        ia.SetWrapMode(WrapMode.TileFlipXY)
                        g.DrawImage(objImage2, objImage2ResizedDraw, 0, 0, intImage1Width, intImage1Height, GraphicsUnit.Pixel, ia)
                        ia.Dispose()

                    End Using
                Else
                    objImage2Resized = New Bitmap(objImage2)
                End If
                intImage3Width = intImage2Width + objImage2Resized.Width
                If intImage2Height > intImage1Height Then
                    intImage3Height = intImage2Height
                Else
                    intImage3Height = intImage1Height
                End If
                objImage3 = New Bitmap(intImage3Width, intImage3Height)

                objImage1Draw = New Rectangle(0, 0, intImage2Width, intImage2Height)
                objImage3DrawTo = New Rectangle(intImage2Width, 0, objImage2Resized.Width, objImage2Resized.Height)
            Case genmJoinImagesType.Prepend
                ' objImage2 is on top
                If intSpaceSize > 0 Then
                    objImage2Resized = New Bitmap(intImage1Width, intImage1Height + intSpaceSize)
                    objImage2ResizedDraw = New Rectangle(0, 0, intImage1Width, intImage1Height)
                    'We have an image placeholder for the image with colors.
                    Using g = Graphics.FromImage(objImage2Resized)
                        g.Clear(objSpaceColor)
                        g.InterpolationMode = InterpolationMode.HighQualityBicubic
                        g.PixelOffsetMode = PixelOffsetMode.HighQuality
                        Dim ia As Imaging.ImageAttributes = New ImageAttributes
                        ia.SetWrapMode(WrapMode.TileFlipXY)
                        g.DrawImage(objImage2, objImage2ResizedDraw, 0, 0, intImage1Width, intImage1Height, GraphicsUnit.Pixel, ia)
                        ia.Dispose()

                    End Using
                Else
                    objImage2Resized = New Bitmap(objImage2)
                End If
                If intImage2Width > intImage1Width Then
                    intImage3Width = intImage2Width
                Else
                    intImage3Width = intImage1Width
                End If
                intImage3Height = intImage2Height + objImage2Resized.Height
                objImage3 = New Bitmap(intImage3Width, intImage3Height)

                objImage1Draw = New Rectangle(0, objImage2Resized.Height, intImage2Width, intImage2Height)
                objImage3DrawTo = New Rectangle(0, 0, objImage2Resized.Width, objImage2Resized.Height)
        End Select

        'We have an image placeholder for the merged image with colors.
        Using g = Graphics.FromImage(objImage3)
            ' Clearing the canvas to the space colour fills whatever area the smaller image leaves
            ' uncovered. Both draws copy the full source rectangles at 1:1, so nothing is scaled.
            g.Clear(objSpaceColor)
            g.InterpolationMode = InterpolationMode.HighQualityBicubic
            g.PixelOffsetMode = PixelOffsetMode.HighQuality
            Dim ia As Imaging.ImageAttributes = New ImageAttributes
            ia.SetWrapMode(WrapMode.TileFlipXY)
            g.DrawImage(objImage1, objImage1Draw, 0, 0, intImage2Width, intImage2Height, GraphicsUnit.Pixel, ia)
            g.DrawImage(objImage2Resized, objImage3DrawTo, 0, 0, objImage2Resized.Width, objImage2Resized.Height, GraphicsUnit.Pixel, ia)
            ia.Dispose()
        End Using
        ' The PictureBox now owns objImage3, which is why cleanup only drops that reference. The
        ' old image is disposed after the swap, so the box never holds a disposed image.
        objPictureBox.Image = objImage3
        objImage1.Dispose()
        UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, False)
        ' Only file mode saves. Viewer-mode joins stay in memory and report True.
        If venmTargetImageType = genmTargetImageType.FileNameProvided Then
            JoinImages = SaveImage(venmTargetImageType, strSourceFile, strdestinationFilse, strReturnErr)
        Else
            JoinImages = True
        End If

ExitMethod:
        'ensure preview image window is not open
        On Error Resume Next

        ' As in the other edits, the preview form and its references are cleared in file mode on
        ' every path, and each cleanup step is best-effort.
        If venmTargetImageType = genmTargetImageType.FileNameProvided Then
            If Not mobjPreviewViewerForm Is Nothing Then
                mobjPreviewViewerForm.Close()
                mobjPreviewViewerForm = Nothing
            End If
            mobjPreviewViewerPictureBox = Nothing
        End If

        objImage1 = Nothing
        objPictureBox = Nothing
        objImage2 = Nothing
        ' objImage2Resized and objImage2ResizedTo, the bitmap behind objImage2, were only inputs
        ' to the final draw, so they are disposed here. objImage2To and objTempImage are normally
        ' Nothing by now and are disposed here only when an error struck before their earlier
        ' release.
        If Not objImage2Resized Is Nothing Then objImage2Resized.Dispose()
        objImage2Resized = Nothing
        objImage3 = Nothing
        objImage2ResizedDraw = Nothing
        objImage3DrawTo = Nothing
        objImage1Draw = Nothing

        'release resources 
        If Not objImage2ResizedTo Is Nothing Then
            objImage2ResizedTo.Dispose()
            objImage2ResizedTo = Nothing
        End If
        If Not objImage2To Is Nothing Then
            objImage2To.Dispose()
            objImage2To = Nothing
        End If
        If Not objTempImage Is Nothing Then
            objTempImage.Dispose()
            objTempImage = Nothing
        End If

        If (mobjDiagnostics Is Nothing) Then Exit Function
        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 0, genmTraceLineColor.Default)


        Exit Function
ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If (Not mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Exceptional)
        ' Errors are traced and then take the normal exit path, so the result stays False.
        GoTo ExitMethod
    End Function

    ''' <summary>
    ''' Draws strLabel onto the chosen image through mobjFTWin32.DrawLabel, with the fixed arguments
    ''' 8 and "Verdana" and four False flags. It returns True only when the label was drawn and, in
    ''' file mode, SaveImage also succeeded.
    ''' </summary>
    Public Function LabelImage(venmTargetImageType As genmTargetImageType,
                               venmImagePreviewSpeed As genmImagePreviewSpeed,
                               ByVal intTargetWait As integer,
                               strLabel As String,
                     Optional ByVal strSourceFile As String = "",
                     Optional ByVal strDestinationFile As String = "",
                     Optional ByRef strReturnErr As String = "") As Boolean


        ' blnReturn is copied into LabelImage only at ExitMethod, so every path, including the
        ' error path, returns it.
        Dim blnReturn As Boolean = False
        Dim objPictureBox As PictureBox = Nothing

        On Error GoTo ErrorHandler
        If (Not mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 0, genmTraceLineColor.Default)

        If venmTargetImageType = genmTargetImageType.FileNameProvided Then
            If Not FileIsAvailable(strSourceFile, intTargetWait, strReturnErr) Then
                If strReturnErr = "" Then
                    strReturnErr = "Unable to notate the image because no image is open."
                    GoTo ExitMethod
                Else
                    GoTo ExitMethod
                End If
            Else
                ' If CreatePicturebox returns Nothing, Load raises an error, and the method ends
                ' with False through ErrorHandler.
                objPictureBox = CreatePicturebox(venmTargetImageType, venmImagePreviewSpeed)
                objPictureBox.Load(strSourceFile)
                UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, True)
            End If
        Else
            If mobjImageViewerPicturebox Is Nothing Then
                strReturnErr = "Unable to trim the image because no image is open."
                GoTo ExitMethod
            End If
            If Not mobjImageViewerPicturebox.Image Is Nothing Then
                objPictureBox = mobjImageViewerPicturebox
            Else : CloseImage(True, False, "", True)
                strReturnErr = "No available image."
                GoTo ExitMethod
            End If
        End If

        ' The label is drawn on a copy, and the PictureBox takes the copy only when DrawLabel
        ' succeeds. A failed label is traced and ends the edit with a False result and DrawLabel's
        ' reason in strReturnErr; nothing is saved.
        Dim objImage As New Bitmap(objPictureBox.Image)
        If Not mobjFTWin32.DrawLabel(objImage, strLabel, strReturnErr, 8, "Verdana", False, False, False, False) Then
            If (Not mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "The label [" & strLabel & "] failed to be written to the image.  Return Err ->(" & strReturnErr & ").", 0, 0, False, genmTraceLineColor.Exceptional, True, False)
            GoTo ExitMethod
        Else
            ' The labelled copy is assigned before the unlabelled image is disposed, so the box
            ' never shows a disposed image.
            Dim objUnlabelled As Image = objPictureBox.Image
            objPictureBox.Image = objImage
            objUnlabelled.Dispose()
        End If
        UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, False)
        ' Only file mode saves. A viewer-mode label stays in memory, and the method reports True.
        If venmTargetImageType = genmTargetImageType.FileNameProvided Then
            blnReturn = SaveImage(venmTargetImageType, strSourceFile, strDestinationFile, strReturnErr)
        Else
            blnReturn = True
        End If

ExitMethod:

        'ensure preview image window is not open
        On Error Resume Next

        ' Every path reaches this cleanup. In file mode the preview form is closed and its picture
        ' box reference is cleared, with errors skipped by the On Error Resume Next above.
        If venmTargetImageType = genmTargetImageType.FileNameProvided Then
            If Not mobjPreviewViewerForm Is Nothing Then
                mobjPreviewViewerForm.Close()
                mobjPreviewViewerForm = Nothing
            End If
            mobjPreviewViewerPictureBox = Nothing
        End If

        objPictureBox = Nothing
        LabelImage = blnReturn
        If (mobjDiagnostics Is Nothing) Then Exit Function
        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 0, genmTraceLineColor.Default)


        Exit Function

' ErrorHandler traces the error and takes the normal exit. blnReturn is still False there, because
' it is set only by the last statement before ExitMethod.
ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If (Not mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Exceptional)
        GoTo ExitMethod

    End Function

End Class
