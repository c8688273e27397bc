' Resizes, rotates and saves images that come either from a file on disk or from the image open in
' the viewer window, and controls that viewer window. ResizeImage and RotateImage follow the same
' path: choose a picture box (a new preview box loaded from the source file, or the viewer's own
' box), transform its Image, give the result back to the box and refresh the preview, then call
' SaveImage for file targets. SaveImage works out the destination path and the encoding from the
' file extension, then writes the picture box that matches the target type. Each routine uses On
' Error GoTo with one CleanUp block, so every exit, whether it failed or not, goes through the
' same teardown and trace exit.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports GalvoTra

Partial Public Class CTarget_Images
    Implements IDisposable

#Region "Private Constant Data"

#End Region

#Region "Private Data"

    Private disposedValue As Boolean

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Works out new dimensions from venmImageResizeType, redraws the source with bicubic sampling
    ''' into a new bitmap, and replaces the picture box image with it. intResizeWidth and
    ''' intResizeHeight are percentages for the percent types and pixels for the others. The three
    ''' RGB arguments only colour the bands that FitToSize adds. The function returns True only when
    ''' the image was replaced and, for file targets, also saved; otherwise strReturnErr usually
    ''' holds the reason.
    ''' </summary>
    Public Function ResizeImage(ByVal venmTargetImageType As genmTargetImageType, ByVal venmImagePreviewSpeed As genmImagePreviewSpeed, ByVal venmImageResizeType As genmResizeImageType, ByVal intRgbRed As Integer, ByVal intRgbGreen As Integer, ByVal intRgbBlue As Integer, ByVal intResizeWidth As Integer, ByVal intResizeHeight As Integer, ByVal intTargetWait As Integer, Optional ByVal strSourceFile As String = "", Optional ByVal strDestinationFile As String = "", Optional ByRef strReturnErr As String = "") As Boolean
        Dim blnResult As Boolean = False
        Dim objImage As Image = Nothing
        Dim objNewImage As Image = Nothing
        Dim objPictureBox As PictureBox = Nothing
        Dim rectDestination As Rectangle = Nothing
        Dim intNewWidth As Integer = 0
        Dim intNewHeight As Integer = 0
        Dim objBackColor As Color = Color.White
        Dim intSourceWidth As Integer = 0
        Dim intSourceHeight As Integer = 0
        Dim intDestWidth As Integer = 0
        Dim intDestHeight As Integer = 0
        Dim intDestX As Integer = 0
        Dim intDestY As Integer = 0
        Dim dblWidthRatio As Double = 0
        Dim dblHeightRatio As Double = 0
        Dim objImageAttributes As ImageAttributes
        Dim intErrNum As Integer
        Dim strErrDesc As String

        ' Any runtime error jumps to ErrorHandler, which traces it and then goes to CleanUp.
        ' blnResult is still False at that point, so the function returns False.
        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)
        End If

        If venmTargetImageType = genmTargetImageType.ImageFile Then
            ' A file target must first pass FileIsAvailable, which receives intTargetWait. If that
            ' check fails without filling strReturnErr, a generic message is supplied instead.
            If Not FileIsAvailable(strSourceFile, intTargetWait, strReturnErr) Then
                If strReturnErr = "" Then
                    strReturnErr = "Unable to resize the image because no image is open."
                End If
                GoTo CleanUp
            End If

            ' The source file is loaded into a box from CreatePicturebox. The preview is updated
            ' once before the resize (flag True) and again after the new image is assigned (flag
            ' False).
            objPictureBox = CreatePicturebox(venmTargetImageType, venmImagePreviewSpeed)
            objPictureBox.Load(strSourceFile)
            UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, True)
        Else
            ' A viewer target needs an existing viewer picture box that holds an image. A box with
            ' no image is closed through CloseImage before the error is reported.
            If mobjImageViewerPicturebox Is Nothing Then
                strReturnErr = "Unable to resize the image because no image is open."
                GoTo CleanUp
            End If

            If mobjImageViewerPicturebox.Image IsNot Nothing Then
                objPictureBox = mobjImageViewerPicturebox
            Else
                CloseImage(True, False, "", True)
                strReturnErr = "No available image."
                GoTo CleanUp
            End If
        End If

        ' The source size is captured before the Select, and the FitToSize drawing and every
        ' DrawImage source rectangle read these stored values.
        objImage = objPictureBox.Image
        intSourceWidth = objImage.Width
        intSourceHeight = objImage.Height

        Select Case venmImageResizeType
            ' Both axes are scaled by the single percentage in intResizeWidth, so the aspect ratio
            ' is kept. Example: 50 becomes 0.5, and 801×601 becomes floor(400.5)=400 by
            ' floor(300.5)=300.
            Case genmResizeImageType.PercentSize
                If intResizeWidth > 0 Then
                    Dim dblPercent As Double = intResizeWidth / 100
                    intNewWidth = CInt(Math.Floor(objImage.Width * dblPercent))
                    intNewHeight = CInt(Math.Floor(objImage.Height * dblPercent))
                Else
                    strReturnErr = "The change precentage '" & intResizeWidth & "%' is not greater than 0."
                    GoTo CleanUp
                End If

            ' The height is derived from the width so the aspect ratio is kept, and
            ' intResizeHeight is ignored. Example: 800×600 with width 200 gives a height of
            ' 600×200/800 = 150, so the result is 200×150.
            Case genmResizeImageType.WidthPixels
                If intResizeWidth > 0 Then
                    Dim dblNewHeight As Double = 0
                    Dim dblWidth As Double = intResizeWidth
                    dblNewHeight = objImage.Height * dblWidth / objImage.Width
                    intNewWidth = intResizeWidth
                    intNewHeight = CInt(Math.Floor(dblNewHeight))
                Else
                    strReturnErr = "The new width in pixels '" & intResizeWidth & "' is not greater than 0"
                    GoTo CleanUp
                End If

            ' This case mirrors WidthPixels, and intResizeWidth is ignored. Example: 800×600 with
            ' height 300 gives a width of 800×300/600 = 400.
            Case genmResizeImageType.HeightPixels
                If intResizeHeight > 0 Then
                    Dim dblNewWidth As Double = 0
                    Dim dblHeight As Double = intResizeHeight
                    dblNewWidth = objImage.Width * dblHeight / objImage.Height
                    intNewHeight = intResizeHeight
                    intNewWidth = CInt(Math.Floor(dblNewWidth))
                Else
                    strReturnErr = "The new height in pixels '" & intResizeHeight & "' is not greater than 0."
                    GoTo CleanUp
                End If

            ' Each axis gets its own percentage, so the aspect ratio can change. Example: width 50
            ' and height 200 on 800×600 give 400×1200. When both values are invalid, the height
            ' message is the one reported.
            Case genmResizeImageType.PercentWidthHeight
                If intResizeHeight > 0 AndAlso intResizeWidth > 0 Then
                    intNewWidth = CInt(Math.Floor(intResizeWidth / 100 * objImage.Width))
                    intNewHeight = CInt(Math.Floor(intResizeHeight / 100 * objImage.Height))
                Else
                    If intResizeHeight <= 0 Then
                        strReturnErr = "The change height percentage '" & intResizeHeight & "%' is not greater than 0"
                        GoTo CleanUp
                    End If
                    strReturnErr = "The change width percentage '" & intResizeWidth & "%' is not greater than 0"
                    GoTo CleanUp
                End If

            ' The result has exactly the requested size and the aspect ratio is not preserved, so
            ' the source is stretched to fill it.
            Case genmResizeImageType.ExactSize
                If intResizeHeight > 0 AndAlso intResizeWidth > 0 Then
                    intNewWidth = intResizeWidth
                    intNewHeight = intResizeHeight
                Else
                    If intResizeHeight <= 0 Then
                        strReturnErr = "The new height '" & intResizeHeight
                        GoTo CleanUp
                    End If
                    strReturnErr = "The new width '" & intResizeWidth
                    GoTo CleanUp
                End If

            ' The smaller of the two scale ratios decides which axis fills the target, and the
            ' other axis is centred. Example: fitting 800×600 into 400×400 gives a width ratio of
            ' 0.5, which is below the height ratio of 0.667. The image is drawn at
            ' 400×floor(600×400/800)=300 with y = floor((400−300)/2)=50, which leaves 50-pixel
            ' bands at the top and bottom. Equal ratios take the Else branch.
            Case genmResizeImageType.FitToSize
                dblWidthRatio = intResizeWidth / intSourceWidth
                dblHeightRatio = intResizeHeight / intSourceHeight

                If dblWidthRatio < dblHeightRatio Then
                    intDestWidth = intResizeWidth
                    intDestHeight = CInt(Math.Floor(intSourceHeight * intResizeWidth / intSourceWidth))
                    intDestX = 0
                    intDestY = CInt(Math.Floor((intResizeHeight - intDestHeight) / 2))
                Else
                    intDestWidth = CInt(Math.Floor(intSourceWidth * intResizeHeight / intSourceHeight))
                    intDestHeight = intResizeHeight
                    intDestX = CInt(Math.Floor((intResizeWidth - intDestWidth) / 2))
                    intDestY = 0
                End If

                ' The band colour comes from the three RGB arguments. Color.FromArgb throws for a
                ' component outside 0–255, and that exception lands in ErrorHandler.
                objBackColor = Color.FromArgb(intRgbRed, intRgbGreen, intRgbBlue)
                rectDestination = New Rectangle(intDestX, intDestY, intDestWidth, intDestHeight)

                ' The canvas has the full requested size and uses 24-bit RGB with no alpha
                ' channel, so the bands are always opaque.
                objNewImage = New Bitmap(intResizeWidth, intResizeHeight, PixelFormat.Format24bppRgb)
                If objNewImage Is Nothing Then
                    strReturnErr = "Resize image failed."
                    GoTo CleanUp
                End If

                Using objGraphics As Graphics = Graphics.FromImage(objNewImage)
                    ' Clear paints the whole canvas in the band colour first, and the scaled image
                    ' is then drawn only inside rectDestination.
                    objGraphics.Clear(objBackColor)
                    objGraphics.InterpolationMode = InterpolationMode.HighQualityBicubic
                    objImageAttributes = New ImageAttributes()
                    ' TileFlipXY mirrors pixels beyond the source edge when the bicubic filter
                    ' samples there, which prevents a faint dark or transparent fringe along the
                    ' borders of the scaled image.
                    objImageAttributes.SetWrapMode(WrapMode.TileFlipXY)
                    objGraphics.PixelOffsetMode = PixelOffsetMode.HighQuality
                    objGraphics.DrawImage(objImage, rectDestination, 0, 0, intSourceWidth, intSourceHeight, GraphicsUnit.Pixel, objImageAttributes)
                    objImageAttributes.Dispose()
                End Using

            ' An unknown resize type reaches CleanUp without setting a message, so the function
            ' returns False and strReturnErr is left as it was.
            Case Else
                GoTo CleanUp
        End Select

        ' Every type except FitToSize draws the whole source into a new bitmap of the computed
        ' size. FitToSize already built its canvas above and skips this block.
        If venmImageResizeType <> genmResizeImageType.FitToSize Then
            ' This Bitmap constructor uses 32-bit ARGB and throws when a size is zero. Example: 1%
            ' of a 50-pixel-wide image floors to 0, which raises an error and makes the function
            ' return False.
            objNewImage = New Bitmap(intNewWidth, intNewHeight)
            rectDestination = New Rectangle(0, 0, intNewWidth, intNewHeight)
            If objNewImage Is Nothing Then
                strReturnErr = "Resize image failed."
                GoTo CleanUp
            End If

            Using objGraphics As Graphics = Graphics.FromImage(objNewImage)
                objGraphics.InterpolationMode = InterpolationMode.HighQualityBicubic
                objImageAttributes = New ImageAttributes()
                objImageAttributes.SetWrapMode(WrapMode.TileFlipXY)
                objGraphics.PixelOffsetMode = PixelOffsetMode.HighQuality
                objGraphics.DrawImage(objImage, rectDestination, 0, 0, intSourceWidth, intSourceHeight, GraphicsUnit.Pixel, objImageAttributes)
                objImageAttributes.Dispose()
            End Using
        End If

        ' The box takes the new bitmap before the old one is disposed, so it never shows a
        ' disposed image. The identity check stops the new image from being disposed by mistake.
        objPictureBox.Image = objNewImage
        UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, False)
        If objImage IsNot Nothing AndAlso objImage IsNot objNewImage Then
            objImage.Dispose()
        End If

        ' Only file targets are written to disk. SaveImage with this target type writes
        ' mobjPreviewViewerPictureBox.Image, so that field must stay set until the save returns.
        ' Viewer edits stay in memory and count as success.
        If venmTargetImageType = genmTargetImageType.ImageFile Then
            blnResult = SaveImage(venmTargetImageType, strSourceFile, strDestinationFile, strReturnErr)
        Else
            blnResult = True
        End If

' Every path reaches CleanUp, whether it succeeded, failed validation or raised an error. On Error
' Resume Next keeps a failure in the teardown from re-entering ErrorHandler.
CleanUp:
        On Error Resume Next

        ' For file targets the preview form is closed and the reference to its picture box is
        ' dropped, after any save has already read from it.
        If venmTargetImageType = genmTargetImageType.ImageFile Then
            If mobjPreviewViewerForm IsNot Nothing Then
                mobjPreviewViewerForm.Close()
                mobjPreviewViewerForm = Nothing
            End If
            mobjPreviewViewerPictureBox = Nothing
        End If

        objImage = Nothing
        objPictureBox = Nothing
        objNewImage = Nothing
        objBackColor = Nothing
        rectDestination = Nothing
        objImageAttributes = Nothing

        ResizeImage = blnResult

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)
        End If

        Exit Function

ErrorHandler:
        ' The error number and description are only recorded in the trace. Control then continues
        ' to CleanUp with blnResult still False.
        intErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.Red)
        End If

        GoTo CleanUp
    End Function

    ''' <summary>
    ''' Turns the image by fixed quarter turns in place with RotateFlip, or by intCustomAngle
    ''' degrees onto a new bitmap large enough to hold the whole rotated image. Each left/right pair
    ''' maps to the same clockwise turn; for example, 90 right equals 270 left. Target selection,
    ''' the preview and the save work the same way as in ResizeImage.
    ''' </summary>
    Public Function RotateImage(ByVal venmTargetImageType As genmTargetImageType, ByVal venmImagePreviewSpeed As genmImagePreviewSpeed, ByVal venmRotateImageType As genmRotateImageType, ByVal intTargetWait As Integer, Optional ByVal intCustomAngle As Integer = 0, Optional ByVal strSourceFile As String = "", Optional ByVal strDestinationFile As String = "", Optional ByRef strReturnErr As String = "") As Boolean
        Dim intAngle As Integer
        Dim blnResult As Boolean = False
        Dim objImage As Image = Nothing
        Dim objPictureBox As PictureBox = Nothing
        Dim strFileExt As String = String.Empty
        Dim strDirectory As String = String.Empty
        Dim strFileName As String = String.Empty
        Dim objBackColor As Color = Color.White
        Dim intErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)
        End If

        If venmTargetImageType = genmTargetImageType.ImageFile Then
            If Not FileIsAvailable(strSourceFile, intTargetWait, strReturnErr) Then
                If strReturnErr = "" Then
                    strReturnErr = "Unable to rotate the image because no image is open."
                End If
                GoTo CleanUp
            End If

            objPictureBox = CreatePicturebox(venmTargetImageType, venmImagePreviewSpeed)
            objPictureBox.Load(strSourceFile)
            UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, True)
            ' The extension is extracted only to pick the background colour for custom angles. For
            ' viewer targets it comes from mstrImageFilePath instead.
            mobjFTWin32.GetPathElements(strSourceFile, strDirectory, strFileName, strFileExt, "", False)
        Else
            If mobjImageViewerPicturebox Is Nothing Then
                strReturnErr = "Unable to rotate the image because no image is open."
                GoTo CleanUp
            End If

            If mobjImageViewerPicturebox.Image IsNot Nothing Then
                objPictureBox = mobjImageViewerPicturebox
                mobjFTWin32.GetPathElements(mstrImageFilePath, strDirectory, strFileName, strFileExt, "", False)
            Else
                CloseImage(True, False, "", True)
                strReturnErr = "No available image."
                GoTo CleanUp
            End If
        End If

        ' The extension test ignores case. PNG sources get a transparent background in the corners
        ' that a custom rotation exposes, and every other format gets white. Fixed turns expose no
        ' corners, so the colour is unused for them.
        Select Case UCase(strFileExt)
            Case ".PNG"
                objBackColor = Color.Transparent
        End Select

        objImage = objPictureBox.Image

        Select Case venmRotateImageType
            Case genmRotateImageType.Rotate90Right, genmRotateImageType.Rotate270Left
                ' RotateFlip changes the image object in place, so fixed turns need no new bitmap
                ' and no dispose.
                objImage.RotateFlip(RotateFlipType.Rotate90FlipNone)

            Case genmRotateImageType.Rotate180Right, genmRotateImageType.Rotate180Left
                objImage.RotateFlip(RotateFlipType.Rotate180FlipNone)

            Case genmRotateImageType.Rotate270Right, genmRotateImageType.Rotate90Left
                objImage.RotateFlip(RotateFlipType.Rotate270FlipNone)

            ' CustomLeft negates the angle. Because y points down on screen, a positive angle
            ' turns the image clockwise.
            Case genmRotateImageType.CustomLeft, genmRotateImageType.CustomRight
                If venmRotateImageType = genmRotateImageType.CustomLeft Then
                    intAngle = 0 - intCustomAngle
                ElseIf venmRotateImageType = genmRotateImageType.CustomRight Then
                    intAngle = intCustomAngle
                End If

                Dim sngWidth As Single = objImage.Width
                Dim sngHeight As Single = objImage.Height
                ' The corners are listed as upper-left, upper-right, lower-left and lower-right.
                ' The first three are later passed to DrawImage, so this order matters.
                Dim arrPoints As Point() = {New Point(0, 0), New Point(CInt(sngWidth), 0), New Point(0, CInt(sngHeight)), New Point(CInt(sngWidth), CInt(sngHeight))}
                Dim sngCenterX As Single = sngWidth / 2
                Dim sngCenterY As Single = sngHeight / 2
                Dim intIndex As Integer

                ' Shifting the corners so the image centre sits at the origin makes the rotation
                ' turn around the centre.
                For intIndex = 0 To 3
                    arrPoints(intIndex).X = CInt(arrPoints(intIndex).X - sngCenterX)
                    arrPoints(intIndex).Y = CInt(arrPoints(intIndex).Y - sngCenterY)
                Next

                Dim sngRadians As Single = CSng(intAngle * Math.PI / 180)
                Dim sngSin As Single = CSng(Math.Sin(sngRadians))
                Dim sngCos As Single = CSng(Math.Cos(sngRadians))
                Dim sngX As Single
                Dim sngY As Single

                ' This is the standard 2D rotation, with each result rounded by CInt. Example: a
                ' 100×50 image at 90° has sin 1 and cos ≈ 0. Its centred corners (−50,−25),
                ' (50,−25), (−50,25) and (50,25) become (25,−50), (25,50), (−25,−50) and (−25,50).
                For intIndex = 0 To 3
                    sngX = arrPoints(intIndex).X
                    sngY = arrPoints(intIndex).Y
                    arrPoints(intIndex).X = CInt(sngX * sngCos - sngY * sngSin)
                    arrPoints(intIndex).Y = CInt(sngX * sngSin + sngY * sngCos)
                Next

                ' These are the smallest x and y among the rotated corners. The corners are
                ' symmetric about the origin, so the bounding box runs from the minimum to its
                ' negative on each axis.
                Dim sngMinX As Single = arrPoints(0).X
                Dim sngMinY As Single = arrPoints(0).Y

                For intIndex = 1 To 3
                    If sngMinX > arrPoints(intIndex).X Then
                        sngMinX = arrPoints(intIndex).X
                    End If
                    If sngMinY > arrPoints(intIndex).Y Then
                        sngMinY = arrPoints(intIndex).Y
                    End If
                Next

                ' Subtracting the minimums moves the box into positive coordinates. In the 90°
                ' example the corners become (50,0), (50,100), (0,0) and (0,100).
                For intIndex = 0 To 3
                    arrPoints(intIndex).X = CInt(arrPoints(intIndex).X - sngMinX)
                    arrPoints(intIndex).Y = CInt(arrPoints(intIndex).Y - sngMinY)
                Next

                ' Each side of the new bitmap is twice the negated minimum on that axis. In the
                ' example that gives 50×100, which is exactly the rotated 100×50 image, and an
                ' angle of 0 gives the original size.
                Dim objRotatedBitmap As Bitmap = New Bitmap(CInt(-2 * sngMinX), CInt(-2 * sngMinY))
                Dim objGraphics As Graphics = Graphics.FromImage(objRotatedBitmap)
                ' Clear fills the area outside the rotated image with objBackColor, which is
                ' transparent for PNG sources.
                objGraphics.Clear(objBackColor)

                ' DrawImage with a Point array takes exactly three points, the destinations of the
                ' source's upper-left, upper-right and lower-left corners, and works out the
                ' fourth. ReDim Preserve keeps the first three. In the example the source's
                ' upper-left corner lands at (50,0) and its top edge runs down the right side,
                ' which is a clockwise quarter turn.
                ReDim Preserve arrPoints(2)
                objGraphics.DrawImage(objImage, arrPoints)
                objGraphics.Dispose()
                ' The box switches to the new bitmap before the old image is disposed. objImage is
                ' then pointed at the new bitmap so that the assignment after the Select uses the
                ' rotated result.
                objPictureBox.Image = objRotatedBitmap
                objImage.Dispose()
                objImage = objRotatedBitmap
        End Select

        ' The result goes back into the box before the preview refresh, whether it is the original
        ' rotated in place or the new bitmap.
        objPictureBox.Image = objImage
        UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, False)

        ' Only file targets are saved, and the save reads the preview picture box before CleanUp
        ' drops it. Viewer rotations stay in memory and count as success.
        If venmTargetImageType = genmTargetImageType.ImageFile Then
            blnResult = SaveImage(venmTargetImageType, strSourceFile, strDestinationFile, strReturnErr)
        Else
            blnResult = True
        End If

' This teardown mirrors ResizeImage. objImage is only released here, not disposed, because the
' picture box still shows it.
CleanUp:
        On Error Resume Next

        If venmTargetImageType = genmTargetImageType.ImageFile Then
            If mobjPreviewViewerForm IsNot Nothing Then
                mobjPreviewViewerForm.Close()
                mobjPreviewViewerForm = Nothing
            End If
            mobjPreviewViewerPictureBox = Nothing
        End If

        objImage = Nothing
        objPictureBox = Nothing

        RotateImage = blnResult

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)
        End If

        Exit Function

ErrorHandler:
        intErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.Red)
        End If

        GoTo CleanUp
    End Function

    ''' <summary>
    ''' While the run state is Running the viewer's menu strip is disabled, and any other state
    ''' enables it again. Nothing changes when no viewer form exists, and the function returns True
    ''' whenever it completes.
    ''' </summary>
    Public Function RunStateChanged(ByVal venmRunstate As genmRunState) As Boolean
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)
        End If

        Dim blnResult As Boolean = False
        Dim intErrNum As Integer
        Dim strErrDesc As String

        If mobjImageViewerForm IsNot Nothing Then
            Select Case venmRunstate
                Case genmRunState.Running
                    mobjMenuStrip.Enabled = False
                Case Else
                    mobjMenuStrip.Enabled = True
            End Select
        End If

        blnResult = True

        On Error Resume Next

        RunStateChanged = blnResult

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)
        End If

        Exit Function

ErrorHandler:
        intErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.Red)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' The destination path is chosen in this order: strSaveToFilePath, then strFilePath, then, for
    ''' the viewer target only, the open image's mstrImageFilePath. The encoding follows the
    ''' extension, and a missing folder is created first. A viewer save writes the viewer box image
    ''' and marks the viewer clean; any other target writes the preview box image.
    ''' </summary>
    Public Function SaveImage(ByVal venmTargetImageType As genmTargetImageType, Optional ByVal strFilePath As String = "", Optional ByVal strSaveToFilePath As String = "", Optional ByRef strReturnErr As String = "") As Boolean
        Dim blnResult As Boolean = False
        Dim strDestinationFile As String = String.Empty
        Dim strDirectory As String = String.Empty
        Dim strFileName As String = String.Empty
        Dim strFileExt As String = String.Empty
        ' PNG is the default format, and it stays in place because the .PNG case below is empty.
        Dim objImageFormat As ImageFormat = ImageFormat.Png
        Dim intErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)
        End If

        If strSaveToFilePath <> "" Then
            strDestinationFile = strSaveToFilePath
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "strDestinationfile for strSaveToFilePath '" & strSaveToFilePath & "'.", 0, 0, False, genmTraceLineColor.Black, True, False)
            End If
        ElseIf strFilePath <> "" Then
            strDestinationFile = strFilePath
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "strDestinationfile for strfilePath is '" & strFilePath & "'.", 0, 0, False, genmTraceLineColor.Black, True, False)
            End If
        Else
            ' Only the viewer can fall back to the path of its open image. Any other target needs
            ' an explicit path or the save is refused.
            If venmTargetImageType = genmTargetImageType.ImageViewer Then
                If mobjImageViewerForm IsNot Nothing AndAlso mobjImageViewerPicturebox IsNot Nothing Then
                    strDestinationFile = mstrImageFilePath
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "strDestinationfile for the open Image is '" & mstrImageFilePath & "'.", 0, 0, False, genmTraceLineColor.Black, True, False)
                    End If
                Else
                    strReturnErr = "No open image to save."
                    GoTo CleanUp
                End If
            Else
                strReturnErr = "No file path was supplied to save the Image to."
                GoTo CleanUp
            End If
        End If

        ' The directory, name and extension are split out so the folder check and the format
        ' choice below can use them.
        mobjFTWin32.GetPathElements(strDestinationFile, strDirectory, strFileName, strFileExt, "", False)

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "strDirectory is '" & strDirectory & "' strFileName is '" & strFileName & "' strFileExt is '" & strFileExt & "'.", 0, 0, False, genmTraceLineColor.Black, True, False)
        End If

        ' If the folder is missing, CreateFolderPath is tried, and if that fails the save stops
        ' before anything is written.
        If Not mobjFTWin32.DirectoryExists(strDirectory) Then
            If Not mobjFTWin32.CreateFolderPath(strDirectory, "") Then
                strReturnErr = "The save image fialed,  cannot access folder '" & strDirectory & "'."
                GoTo CleanUp
            End If
        End If

        ' The extension match ignores case, so "photo.Jpeg" is saved as JPEG. Any extension other
        ' than GIF, JPG, JPEG, BMP or PNG stops the save without writing, and so does a missing
        ' extension.
        Select Case UCase(strFileExt)
            Case ".GIF"
                objImageFormat = ImageFormat.Gif
            Case ".JPG", ".JPEG"
                objImageFormat = ImageFormat.Jpeg
            Case ".BMP"
                objImageFormat = ImageFormat.Bmp
            Case ".PNG"
            Case Else
                strReturnErr = "Save image failed, the file extension '" & strFileExt & "' is not a valid image file format."
                GoTo CleanUp
        End Select

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "The file format that will be saved is [" & objImageFormat.ToString() & "].", 0, 0, False, genmTraceLineColor.Black, True, False)
        End If

        If venmTargetImageType = genmTargetImageType.ImageViewer Then
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "------> Before the call to Save the open image.", 0, 0, False, genmTraceLineColor.Black, True, False)
            End If

            ' The explicit format argument, not the extension, decides which encoding is written.
            mobjImageViewerPicturebox.Image.Save(strDestinationFile, objImageFormat)

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "<------ After the call to save the open image.", 0, 0, False, genmTraceLineColor.Black, True, False)
            End If

            ' The window caption goes back to the base text and mblnDirty is cleared, which marks
            ' the viewer image as saved.
            If mobjImageViewerForm IsNot Nothing Then
                mobjImageViewerForm.Text = mstrVIEWER_FORM_TEXT
            End If

            mblnDirty = False
        Else
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "------> Before the call to save the image file.", 0, 0, False, genmTraceLineColor.Black, True, False)
            End If

            ' Any target other than the viewer writes the preview picture box's image. ResizeImage
            ' and RotateImage call this before their CleanUp drops that reference.
            mobjPreviewViewerPictureBox.Image.Save(strDestinationFile, objImageFormat)

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "<------ After the call to save the image file.", 0, 0, False, genmTraceLineColor.Black, True, False)
            End If
        End If

        blnResult = True

' The result and its trace line are produced on every path, including validation failures and
' errors.
CleanUp:
        On Error Resume Next

        SaveImage = blnResult

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "blnResult is '" & blnResult & "'.", 0, 0, False, genmTraceLineColor.Black, True, False)
            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)
        End If

        Exit Function

ErrorHandler:
        intErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.Red)
        End If

        GoTo CleanUp
    End Function

    Public Sub ShowImageViewer()
        Dim intErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo ErrorHandler

        ' A viewer that is already visible is restored from minimized and brought to the front, so
        ' no second viewer is built.
        If mobjImageViewerForm IsNot Nothing AndAlso mobjImageViewerForm.Visible Then
            If mobjImageViewerForm.WindowState = FormWindowState.Minimized Then
                mobjImageViewerForm.WindowState = FormWindowState.Normal
            End If
            mobjImageViewerForm.Activate()
        Else
            ' Otherwise the viewer is built through CreatePicturebox with the viewer target at
            ' normal preview speed, and ApplyState(False) is run afterwards.
            CreatePicturebox(genmTargetImageType.ImageViewer, genmImagePreviewSpeed.Normal)
            ApplyState(False)
        End If

CleanUp:
        On Error Resume Next

        Exit Sub

' Errors here are recorded as a trace entry when tracing is on.
ErrorHandler:
        intErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.Red)
        End If

        GoTo CleanUp
    End Sub

#End Region

End Class
