Imports System.Drawing.Imaging

Imports EvlaRo
Imports GalvoTra
Imports FTWin32

Partial Public Class CTarget_Images

#Region "Public Methods"

	''' <summary>
	''' Pad an open image.
	''' </summary>
	Public Function PadImage(ByVal venmTargetImageType As genmTargetImageType,
							 ByVal venmImagePreviewSpeed As genmImagePreviewSpeed,
							 ByVal venmPadImageType As genmPadImageType,
							 ByVal intRgbRed As Integer,
							 ByVal intRgbGreen As Integer,
							 ByVal intRgbBlue As Integer,
							 ByVal intPadRight As Integer,
							 ByVal intPadLeft As Integer,
							 ByVal intPadTop As Integer,
							 ByVal intPadBottom As Integer,
							 ByVal intTargetWait As Integer,
							 Optional ByVal strSourceFile As String = "",
							 Optional ByVal strdestinationFilse As String = "",
							 Optional ByRef strReturnErr As String = "") As Boolean

		Dim imgOriginal As Image
		Dim imgTarget As Image
		Dim pctTarget As PictureBox
		Dim colPadColor As Color
		Dim intImageOriginalWidth As Integer
		Dim intImageOriginalHeight As Integer
		Dim intImageTargetLeft As Integer
		Dim intImageTargetTop As Integer
		Dim intImageTargetWidth As Integer
		Dim intImageTargetHeight As Integer

		imgOriginal = Nothing
		imgTarget = Nothing
		pctTarget = Nothing
		intImageOriginalWidth = 0
		intImageOriginalHeight = 0
		intImageTargetLeft = 0
		intImageTargetTop = 0
		intImageTargetWidth = 0
		intImageTargetHeight = 0

		On Error GoTo ErrorHandler

		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.Black)
		End If

		' Initialize return code.
		PadImage = False

		' A preview pads a file on disk, so the file is checked and loaded into a picture box
		' first. The viewer instead pads whatever image is already open. Where the availability
		' check already set strReturnErr, that more specific reason is kept rather than replaced.
		If venmTargetImageType = genmTargetImageType.PreviewImage Then

			' First, be sure we have an available image.
			If Not FileIsAvailable(strSourceFile, intTargetWait, strReturnErr) Then

				' Nope, no image is open.
				If strReturnErr = vbNullString Then strReturnErr = "Unable to pad the image because no image is open."

				GoTo ExitHandler

			End If

			' Now, create the picture box that will be used to display the image.
			pctTarget = CreatePicturebox(venmTargetImageType, venmImagePreviewSpeed)
			pctTarget.Load(strSourceFile)

			UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, True)

		Else

			If mobjImageViewerPicturebox Is Nothing Then
				' The viewer can only be padded when its picture box exists and holds an image.
				strReturnErr = "Unable to trim the image because no image is open."
				GoTo ExitHandler
			End If

			' At this point in the code, we know the picture box is available, 
			'  but we can't be sure there is an image.
			If mobjImageViewerPicturebox.Image Is Nothing Then

				' No image.
				CloseImage(True, False, "", True)

				' An empty viewer is closed before returning, and the call returns False with this
				' message.
				strReturnErr = "No available image."
				GoTo ExitHandler

			End If

			' We have an image, assign the picture box.
			pctTarget = mobjImageViewerPicturebox

		End If

		' The current picture box image is the source for drawing. The picture box image is not
		' replaced until the padded copy is finished.
		imgOriginal = pctTarget.Image
		' Alpha is fixed at 255, so the pad is always opaque. Each component must be 0 to 255, or
		' FromArgb raises an error.
		colPadColor = Color.FromArgb(255, intRgbRed, intRgbGreen, intRgbBlue)

		' Each case rejects zero or negative padding for the sides it uses, before any size is
		' computed. Pad values for sides a case does not use are ignored, even when they are
		' invalid. For example, TopLeft with top 5 and left 10 turns 800x600 into 810x605, with
		' the original drawn at (10,5).
		Select Case venmPadImageType
			Case genmPadImageType.Bottom

				If intPadBottom <= 0 Then
					strReturnErr = "The amount of padding for the bottom of the image '" & CStr(intPadBottom) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				intImageOriginalWidth = imgOriginal.Width
				intImageOriginalHeight = imgOriginal.Height

				' Set the size of the target image.
				intImageTargetHeight = intImageOriginalHeight + intPadBottom
				intImageTargetWidth = intImageOriginalWidth

				' Set the location of the original image.
				' Offset the target image position in the x.
				intImageTargetLeft = 0

				' Offset the target image position in the Y.
				intImageTargetTop = 0

			Case genmPadImageType.Left

				If intPadLeft <= 0 Then
					strReturnErr = "The amount of padding for the left of the image '" & CStr(intPadLeft) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				intImageOriginalWidth = imgOriginal.Width
				intImageOriginalHeight = imgOriginal.Height

				' Set the size of the target image.
				intImageTargetHeight = intImageOriginalHeight
				intImageTargetWidth = intImageOriginalWidth + intPadLeft

				' Set the location of the original image.
				' Offset the target image position in the x.
				intImageTargetLeft = intPadLeft

				' Offset the target image position in the Y.
				intImageTargetTop = 0

			Case genmPadImageType.Right

				If intPadRight <= 0 Then
					strReturnErr = "The amount of padding to the right of the image '" & CStr(intPadRight) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				intImageOriginalWidth = imgOriginal.Width
				intImageOriginalHeight = imgOriginal.Height

				' Set the size of the target image.
				intImageTargetHeight = intImageOriginalHeight
				intImageTargetWidth = intImageOriginalWidth + intPadRight

				' Set the location of the original image.
				' Offset the target image position in the x.
				intImageTargetLeft = 0

				' Offset the target image position in the Y.
				intImageTargetTop = 0

			Case genmPadImageType.Top

				If intPadTop <= 0 Then
					strReturnErr = "The amount of padding to the top of the image '" & CStr(intPadTop) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				intImageOriginalWidth = imgOriginal.Width
				intImageOriginalHeight = imgOriginal.Height

				' Set the size of the target image.
				intImageTargetHeight = intImageOriginalHeight + intPadTop
				intImageTargetWidth = intImageOriginalWidth

				' Set the location of the original image.
				' Offset the target image position in the x.
				intImageTargetLeft = 0

				' Offset the target image position in the Y.
				intImageTargetTop = intPadTop

			Case genmPadImageType.TopBottom

				If intPadBottom <= 0 Then
					strReturnErr = "The amount of padding for the bottom of the image '" & CStr(intPadBottom) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				If intPadLeft <= 0 Then
					strReturnErr = "The amount of padding for the left of the image '" & CStr(intPadLeft) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				intImageOriginalWidth = imgOriginal.Width
				intImageOriginalHeight = imgOriginal.Height

				' Set the size of the target image.
				intImageTargetHeight = intImageOriginalHeight + intPadBottom
				intImageTargetWidth = intImageOriginalWidth + intPadLeft

				' Set the location of the original image.
				' Offset the target image position in the x.
				intImageTargetLeft = intPadLeft

				' Offset the target image position in the Y.
				intImageTargetTop = 0

			Case genmPadImageType.TopRight

				If intPadBottom <= 0 Then
					strReturnErr = "The amount of padding for the bottom of the image '" & CStr(intPadBottom) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				If intPadRight <= 0 Then
					strReturnErr = "The amount of padding for the Right of the image '" & CStr(intPadRight) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				intImageOriginalWidth = imgOriginal.Width
				intImageOriginalHeight = imgOriginal.Height

				' Set the size of the target image.
				intImageTargetHeight = intImageOriginalHeight + intPadBottom
				intImageTargetWidth = intImageOriginalWidth + intPadRight

				' Set the location of the original image.

				' Offset the target image position in the x.
				intImageTargetLeft = 0

				' Offset the target image position in the Y.
				intImageTargetTop = 0

			Case genmPadImageType.TopLeft

				If intPadTop <= 0 Then
					strReturnErr = "The amount of padding to the top of the image '" & CStr(intPadTop) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				If intPadLeft <= 0 Then
					strReturnErr = "The amount of padding for the left of the image '" & CStr(intPadLeft) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				intImageOriginalWidth = imgOriginal.Width
				intImageOriginalHeight = imgOriginal.Height

				' Set the size of the target image.
				intImageTargetHeight = intImageOriginalHeight + intPadTop
				intImageTargetWidth = intImageOriginalWidth + intPadLeft

				' Set the location of the original image.

				' Offset the target image position in the x.
				intImageTargetLeft = intPadLeft

				' Offset the target image position in the Y.
				intImageTargetTop = intPadTop

			Case genmPadImageType.TopTop

				If intPadTop <= 0 Then
					strReturnErr = "The amount of padding to the top of the image '" & CStr(intPadTop) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				If intPadRight <= 0 Then
					strReturnErr = "The amount of padding to the right of the image '" & CStr(intPadRight) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				intImageOriginalWidth = imgOriginal.Width
				intImageOriginalHeight = imgOriginal.Height

				' Set the size of the target image.
				intImageTargetHeight = intImageOriginalHeight + intPadTop
				intImageTargetWidth = intImageOriginalWidth + intPadRight

				' Set the location of the original image.

				' Offset the target image position in the x.
				intImageTargetLeft = 0

				' Offset the target image position in the Y.
				intImageTargetTop = intPadTop

			Case genmPadImageType.Width

				If intPadLeft <= 0 Then
					strReturnErr = "The amount of padding for the left of the image '" & CStr(intPadLeft) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				If intPadRight <= 0 Then
					strReturnErr = "The amount of padding to the right of the image '" & CStr(intPadRight) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				intImageOriginalWidth = imgOriginal.Width
				intImageOriginalHeight = imgOriginal.Height

				' Set the size of the target image.
				intImageTargetHeight = intImageOriginalHeight
				intImageTargetWidth = intImageOriginalWidth + intPadLeft + intPadRight

				' Set the location of the original image.

				' Offset the target image position in the x.
				intImageTargetLeft = intPadLeft

				' Offset the target image position in the Y.
				intImageTargetTop = 0

			Case genmPadImageType.Height

				If intPadTop <= 0 Then
					strReturnErr = "The amount of padding to the top of the image '" & CStr(intPadTop) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				If intPadBottom <= 0 Then
					strReturnErr = "The amount of padding for the bottom of the image '" & CStr(intPadBottom) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				intImageOriginalWidth = imgOriginal.Width
				intImageOriginalHeight = imgOriginal.Height

				' Set the size of the target image.
				intImageTargetHeight = intImageOriginalHeight + intPadBottom + intPadTop
				intImageTargetWidth = intImageOriginalWidth

				' Set the location of the original image.

				' Offset the target image position in the x.
				intImageTargetLeft = 0

				' Offset the target image position in the Y.
				intImageTargetTop = intPadTop

			Case genmPadImageType.WidthLeft

				If intPadTop <= 0 Then
					strReturnErr = "The amount of padding to the top of the image '" & CStr(intPadTop) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				If intPadBottom <= 0 Then
					strReturnErr = "The amount of padding for the bottom of the image '" & CStr(intPadBottom) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				If intPadLeft <= 0 Then
					strReturnErr = "The amount of padding for the left of the image '" & CStr(intPadLeft) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				intImageOriginalWidth = imgOriginal.Width
				intImageOriginalHeight = imgOriginal.Height

				' Set the size of the target image.
				intImageTargetHeight = intImageOriginalHeight + intPadBottom + intPadTop
				intImageTargetWidth = intImageOriginalWidth + intPadLeft

				' Set the location of the original image.

				' Offset the target image position in the x.
				intImageTargetLeft = intPadLeft

				' Offset the target image position in the Y.
				intImageTargetTop = intPadTop

			Case genmPadImageType.WidthRight

				If intPadLeft <= 0 Then
					strReturnErr = "The amount of padding for the left of the image '" & CStr(intPadLeft) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				If intPadBottom <= 0 Then
					strReturnErr = "The amount of padding for the bottom of the image '" & CStr(intPadBottom) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				If intPadRight <= 0 Then
					strReturnErr = "The amount of padding for the right of the image '" & CStr(intPadRight) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				intImageOriginalWidth = imgOriginal.Width
				intImageOriginalHeight = imgOriginal.Height

				' Set the size of the target image.
				intImageTargetHeight = intImageOriginalHeight + intPadBottom
				intImageTargetWidth = intImageOriginalWidth + intPadRight + intPadLeft

				' Set the location of the original image.

				' Offset the target image position in the x.
				intImageTargetLeft = intPadLeft

				' Offset the target image position in the Y.
				intImageTargetTop = 0

			Case genmPadImageType.HeightLeft

				If intPadLeft <= 0 Then
					strReturnErr = "The amount of padding for the left of the image '" & CStr(intPadLeft) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				If intPadTop <= 0 Then
					strReturnErr = "The amount of padding for the top of the image '" & CStr(intPadTop) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				If intPadRight <= 0 Then
					strReturnErr = "The amount of padding for the right of the image '" & CStr(intPadRight) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				intImageOriginalWidth = imgOriginal.Width
				intImageOriginalHeight = imgOriginal.Height

				' Set the size of the target image.
				intImageTargetHeight = intImageOriginalHeight + intPadTop
				intImageTargetWidth = intImageOriginalWidth + intPadRight + intPadLeft

				' Set the location of the original image.

				' Offset the target image position in the x.
				intImageTargetLeft = intPadLeft

				' Offset the target image position in the Y.
				intImageTargetTop = intPadTop

			Case genmPadImageType.HeightTop

				If intPadTop <= 0 Then
					strReturnErr = "The amount of padding to the top of the image '" & CStr(intPadTop) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				If intPadBottom <= 0 Then
					strReturnErr = "The amount of padding for the bottom of the image '" & CStr(intPadBottom) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				If intPadRight <= 0 Then
					strReturnErr = "The amount of padding for the right of the image '" & CStr(intPadRight) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				intImageOriginalWidth = imgOriginal.Width
				intImageOriginalHeight = imgOriginal.Height

				' Set the size of the target image.
				intImageTargetHeight = intImageOriginalHeight + intPadBottom + intPadTop
				intImageTargetWidth = intImageOriginalWidth + intPadRight

				' Set the location of the original image.

				' Offset the target image position in the x.
				intImageTargetLeft = 0

				' Offset the target image position in the Y.
				intImageTargetTop = intPadTop

			Case genmPadImageType.HeightWidthAspect,
			   genmPadImageType.HeightWidthAnamorphic

				If intPadTop <= 0 Then
					strReturnErr = "The amount of padding to the top of the image '" & CStr(intPadTop) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				If intPadBottom <= 0 Then
					strReturnErr = "The amount of padding for the bottom of the image '" & CStr(intPadBottom) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				If intPadRight <= 0 Then
					strReturnErr = "The amount of padding for the right of the image '" & CStr(intPadRight) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				If intPadLeft <= 0 Then
					strReturnErr = "The amount of padding for the left of the image '" & CStr(intPadLeft) & "' is not greater than 0."
					GoTo ExitHandler
				End If

				intImageOriginalWidth = imgOriginal.Width
				intImageOriginalHeight = imgOriginal.Height

				' Set the size of the target image.
				intImageTargetHeight = intImageOriginalHeight + intPadBottom + intPadTop
				intImageTargetWidth = intImageOriginalWidth + intPadRight + intPadLeft

				' Set the location of the original image.

				' Offset the target image position in the x.
				intImageTargetLeft = intPadLeft

				' Offset the target image position in the Y.
				intImageTargetTop = intPadTop

			Case genmPadImageType.None

			Case Else

		End Select ' Select Case venmPadImageType

		' Create the target image.

		imgTarget = New Bitmap(intImageTargetWidth, intImageTargetHeight, PixelFormat.Format24bppRgb)

		' The rectangle keeps the original width and height, so the source is copied at 1:1 scale
		' and only shifted by the pad offsets. For example, an 800x600 image with left 10 and
		' right 20 becomes 830x600, with the original drawn at x=10.
		Dim targetRec As Rectangle = New Rectangle(intImageTargetLeft, intImageTargetTop, imgOriginal.Width, imgOriginal.Height)

		If imgTarget Is Nothing Then

			strReturnErr = "Pad image failed."

		Else

			Using g As Graphics = Graphics.FromImage(imgTarget)

				' Clearing the whole bitmap to the pad colour fills the border. The original is
				' then drawn over the inner rectangle.
				g.Clear(colPadColor)

				Dim wrapMode As ImageAttributes = New ImageAttributes
				' With high-quality bicubic sampling, pixels on the image edge are blended with
				' samples from just outside the source. TileFlipXY mirrors the edge pixels back
				' in, so no faint dark or transparent line appears between the image and the pad
				' colour.
				wrapMode.SetWrapMode(Drawing2D.WrapMode.TileFlipXY)

				' setting interpolation mode to bi-cubic for max stretching and duplicates image and inserts duplicate pixels
				g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
				g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

				g.DrawImage(imgOriginal, targetRec, 0, 0, imgOriginal.Width, imgOriginal.Height, GraphicsUnit.Pixel, wrapMode)
				wrapMode.Dispose()
			End Using

			' The padded bitmap replaces the picture box image before the update and the preview
			' save that follow.
			pctTarget.Image = imgTarget
			If Not imgOriginal Is Nothing Then imgOriginal.Dispose()

			UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, False)

			If venmTargetImageType = genmTargetImageType.PreviewImage Then

				' For a preview, success depends on the padded image being saved to the
				' destination file. The viewer path returns True without saving and leaves the
				' padded image in the open viewer.
				PadImage = SaveImage(venmTargetImageType, strSourceFile,
									 strdestinationFilse, strReturnErr)

			Else

				PadImage = True

			End If

		End If

ExitHandler:

		On Error Resume Next

		' Only preview runs close and release the preview form and picture box. The viewer form
		' stays open with its padded image.
		If venmTargetImageType = GalvoTra.genmTargetImageType.PreviewImage Then

			If Not (mobjPreviewViewerForm Is Nothing) Then

				mobjPreviewViewerForm.Close()
				mobjPreviewViewerForm = Nothing

			End If

			mobjPreviewViewerPictureBox = Nothing

		End If

		imgOriginal = Nothing
		pctTarget = Nothing
		imgTarget = Nothing
		colPadColor = Nothing
		targetRec = Nothing

		' When no diagnostics object exists, the function returns here with no exit trace.
		If mobjDiagnostics Is Nothing Then Exit Function

		If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.Black)

		Exit Function

ErrorHandler:
		Dim lngErrNumber As Integer = Err.Number
		Dim strErrMessage As String = Err.Description

		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrMessage, 0, genmTraceLineColor.Red)
		End If

		' Resume ExitHandler skips the rest of the function and runs the ExitHandler cleanup. The
		' return value stays False unless it was already set.
		Resume ExitHandler

	End Function

	Public Function PromptToOpenImage() As Boolean
		' This function will prompt the user for an image file
		' and open it.

		' Return code.
		Dim blnPromptToOpenImage As Boolean

		Dim strReturnErr As String
		Dim strImageFilePath As String

		Dim objOpenFileDialog As OpenFileDialog

		blnPromptToOpenImage = False

		strReturnErr = String.Empty
		strImageFilePath = String.Empty

		objOpenFileDialog = Nothing

		' Unsaved changes are handled before the open dialog is shown. If the user cancels or the
		' save fails, no file is opened.
		On Error GoTo ErrorHandler

		' If the image has changed,
		' then ask the user if they want to save any unsaved changes.
		If Not PromptToSaveImage() Then GoTo ExitHandler

		' Initialize
		objOpenFileDialog = New OpenFileDialog

		With objOpenFileDialog
			.Filter = GetImageFileFilter()

			' If the user selects a file, then open the file
			If .ShowDialog() = DialogResult.OK Then

				' Get the image file path.
				strImageFilePath = .FileName

			Else

				' Cancelling the file dialog returns False without changing the open image.
				GoTo ExitHandler

			End If

		End With

		' A failed open is shown to the user and returns False. The wait of 0 is passed to
		' OpenImage unchanged.
		If Not OpenImage(strImageFilePath, 0, strReturnErr) Then

			MsgBox(strReturnErr, MsgBoxStyle.Critical, "Error")

			GoTo ExitHandler

		End If

		' If we made it here, things worked OK,
		' and we have an image loaded into the Image viewing window.
		blnPromptToOpenImage = True

ExitHandler:

		On Error Resume Next
		objOpenFileDialog = Nothing
		Return blnPromptToOpenImage

ErrorHandler:

		Dim lngErrNumber As Integer = Err.Number
		Dim strErrMessage As String = Err.Description

		' Errors end the call with False and no message or trace.
		Resume ExitHandler

	End Function

	Public Function PromptToSaveImage() As Boolean

		' Return code.
		Dim blnPromptToSaveImage As Boolean

		' Response code.
		Dim intAnswer As MsgBoxResult

		' Error description.
		Dim strReturnErr As String

		' Initialize return code.
		blnPromptToSaveImage = False

		' Initialize Error description.
		strReturnErr = ""

		' True means the caller may go on. That covers three cases: there were no unsaved changes,
		' the changes were saved, or the user chose not to save.
		On Error GoTo Proc_Err

		' If the image has not changed,
		' then don't display the question,
		' just leave.
		If Not mblnDirty Then

			blnPromptToSaveImage = True

			GoTo Proc_Exit

		End If

		' Ask the user a question.
		intAnswer = MsgBox("Would you like to save the changes to the open image?",
						   MsgBoxStyle.ApplicationModal +
						   MsgBoxStyle.OkCancel +
						   MsgBoxStyle.AbortRetryIgnore +
						   MsgBoxStyle.Critical +
						   MsgBoxStyle.Question, "Warning")

		Select Case intAnswer

			Case MsgBoxResult.Yes

				' Yes saves over the current image path, not a new location. A failed save shows
				' its error and returns False, so the caller stops.
				blnPromptToSaveImage = SaveImage(genmTargetImageType.ViewerImage, mstrImageFilePath,
												 "", strReturnErr)

				If Not blnPromptToSaveImage Then

					MsgBox(strReturnErr, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Warning")

				End If

			Case MsgBoxResult.No

				blnPromptToSaveImage = True

			Case MsgBoxResult.Cancel

				blnPromptToSaveImage = False

			' Any answer other than Yes, No or Cancel leaves the result False.
			Case Else

		End Select

Proc_Exit:

		On Error Resume Next
		Return blnPromptToSaveImage

Proc_Err:

		Dim lngErrNumber As Integer = Err.Number
		Dim strErrMessage As String = Err.Description

		' An error leaves the result False, so the caller treats it like a cancel.
		Resume Proc_Exit

	End Function

	Public Function PromptToSaveImageAs(Optional ByRef strReturnErr As String = "") As Boolean
		' This function will prompt the user for a target file path
		' and save the current image to it.

		Dim lngErrNumber As Integer = 0
		Dim strErrMessage As String
		Dim strDialogTitle As String
		Dim strDefaultFolder As String
		Dim strDialogFilter As String
		Dim strTargetPath As String
		Dim intHwndOwner As Integer
		Dim strImageFileDirectory As String
		Dim strImageFileName As String
		Dim strImageFilePathExtension As String

		strDialogTitle = "Save as"
		strDefaultFolder = String.Empty
		strDialogFilter = String.Empty
		strTargetPath = String.Empty
		strImageFileDirectory = String.Empty
		strImageFileName = String.Empty
		strImageFilePathExtension = String.Empty

		On Error GoTo ErrorHandler

		' Initialize return code.
		PromptToSaveImageAs = False

		strDialogFilter = GetImageFileFilter()

		' The viewer form must exist to supply the owner handle. If it is Nothing, the error
		' handler ends the call with False.
		intHwndOwner = mobjImageViewerForm.Handle

		' A cancelled dialog is reported as success, so a True result does not by itself mean the
		' file was written.
		If Not mobjFTWin32.PromptForSaveFileName(intHwndOwner, strDialogTitle, strDefaultFolder,
												 strDialogFilter, strTargetPath,
												 strImageFileDirectory, False, False, "") Then

			' User cancel.
			PromptToSaveImageAs = True

			Exit Function

		End If

		If Len(strTargetPath) <= 0 Then

			strReturnErr = "No Destination file path provided."

			Exit Function

		End If

		mobjFTWin32.GetPathElements(strTargetPath, strImageFileDirectory, strImageFileName, strImageFilePathExtension, "", False)

		' Determine if the file to save to is a known image file type.
		Select Case UCase(strImageFilePathExtension)
			' UCase makes the extension check case-insensitive. Only these five extensions are
			' accepted, and anything else stops the save with a message.
			Case ".BMP", ".JPEG", ".JPG", ".PNG", ".GIF"
				' Do nothing

			Case Else

				strReturnErr = "The save image failed '" & strImageFilePathExtension & "' is not a valid image file extension."

				Exit Function

		End Select

		' Does the image file name have a file name?
		If Len(strImageFileName) <= 0 Then

			strReturnErr = "The save image failed, no file name in path '" & strTargetPath & "'."

			Exit Function

		End If

		' Can the directory that the image is in be accessed?
		If Not mobjFTWin32.DirectoryExists(strImageFileDirectory) Then

			' A missing directory is created. If creation fails, any message it returned is passed
			' back unchanged, and a generic one is used only when it gave none.
			If Not mobjFTWin32.CreateFolderPath(strImageFileDirectory, strReturnErr) Then

				If strReturnErr = vbNullString Then

					strReturnErr = "The save image failed, could not access the directory '" & strImageFileDirectory & "'."

					Exit Function

				Else

					Exit Function

				End If

			End If

		End If

		' The open viewer image is saved to the chosen path. An empty error text from the save is
		' replaced with a generic message.
		If Not SaveImage(genmTargetImageType.ViewerImage, " ",
						 strTargetPath, strReturnErr) Then

			If strReturnErr = vbNullString Then

				' Set the error description.
				strReturnErr = "The save image failed."

				Exit Function

			Else

				Exit Function

			End If

		End If

		' True is reached only after the extension, file name, directory and save have all
		' succeeded.
		PromptToSaveImageAs = True

ExitHandler:

		On Error Resume Next
		Exit Function

ErrorHandler:
		lngErrNumber = Err.Number
		strErrMessage = Err.Description

		If Not (mobjDiagnostics Is Nothing) Then

			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrMessage, 0, genmTraceLineColor.Red)

		End If

		Resume ExitHandler

	End Function

#End Region

End Class
