' Captures a screen region or a window into a bitmap through mobjFTWin32.SaveScreenshot, or loads
' an image file, and shows the result in the image viewer's picture box. These methods share the
' class fields mobjImageViewerForm, mobjImageViewerPicturebox and mobjDiagnostics with the rest of
' the partial class. The two screenshot overloads create a bitmap sized to the capture area and
' pass it to SaveScreenshot with the viewer flag set. Only when that call succeeds and the bitmap
' is not Nothing do they rebuild the picture box and attach the bitmap. After a successful capture
' or load the steps run in a fixed order: optionally close the current image, CreatePicturebox,
' set or load the image, ResizeControls, Refresh, then ApplyState(True); tracing happens only when
' mobjDiagnostics exists and IsTraceOn is True.
Imports EvlaRo
Imports JalriRel
Imports GalvoTra
Imports FTWin32
Partial Public Class CTarget_Images
    Implements IDisposable

#Region "Variables"

#End Region

#Region "Events"

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Captures the rectangle at screen position intScreenX, intScreenY, sized intWidth by
    ''' intHeight, and shows it in the viewer. It returns True only when the capture succeeded, a
    ''' bitmap came back and a picture box was created. The file, format, note, resize, watermark,
    ''' grayscale and delay arguments pass unchanged to SaveScreenshot.
    ''' </summary>
    Public Overloads Function OpenBrowserScreenShotInImageVeiwer(intScreenX As Integer, intScreenY As Integer, intWidth As Integer, intHeight As Integer,
                       strFullFilePath As String, venmImageFormat As genmScreenshotFileFormat, blnAddNoteSection As Boolean, strNotes As String, intResizeScale As Integer,
                       blnAddWatermark As Boolean, strWatermarkText As String, venmWatermarkFontColor As genmScreenshotWatermarkFontColor, strWatermarkFontName As String, intWatermarkFontSize As Integer,
                       intWatermarkVisibility As Integer, intWatermarkRotation As Integer, blnConvertToGrayscale As Boolean, intDelayMilliseconds As Integer) As Boolean

        ' Fixed at True here; it is the viewer flag passed to SaveScreenshot together with the
        ' bitmap that this method later displays.
        Dim blnOpenInImageViewer As Boolean = True

        ' Created once the size is known; ProcExit disposes it unless it ended up shown in the
        ' picture box.
        Dim objImageViewerBitmap As System.Drawing.Bitmap = Nothing

        ' Any runtime error jumps to ProcErr, which traces it. The result stays False because it
        ' is set to True only at the end of the success path.
        On Error GoTo ProcErr

        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod())
            End If
        End If

        ' Set to False before any work, so each GoTo ProcExit taken before the success path
        ' reports failure.
        OpenBrowserScreenShotInImageVeiwer = False

        ' The bitmap matches the capture area, e.g. 800 by 600 pixels for intWidth 800 and
        ' intHeight 600. A zero or negative size makes the Bitmap constructor throw, which lands
        ' in ProcErr before anything is captured.
        objImageViewerBitmap = New System.Drawing.Bitmap(intWidth, intHeight)

        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Before Call to mobjFTWin32.SaveScreenShot")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "intScreenX -> [" & intScreenX & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "intScreenY -> [" & intScreenY & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "intWidth -> [" & intWidth & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "IntHeight -> [" & intHeight & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "strFullFilePath -> [" & strFullFilePath & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "venmImageFormat -> [" & venmImageFormat.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "blnAddNoteSection -> [" & blnAddNoteSection.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "strNotes -> [" & strNotes & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "strWatermarkText -> [" & strWatermarkText & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "venmWatermarkFontColor -> [" & venmWatermarkFontColor.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "strWatermarkFontName -> [" & strWatermarkFontName & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "intWatermarkFontsize -> [" & intWatermarkFontSize.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "intWatermarkVisibility -> [" & intWatermarkVisibility.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "intWatermarkRotation -> [" & intWatermarkRotation.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "blnConvertToGrayscale -> [" & blnConvertToGrayscale.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "intDelayMilliseconds -> [" & intDelayMilliseconds.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "blnOpenInImageViewer -> [" & blnOpenInImageViewer.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objImageViewerBitmap -> [" & objImageViewerBitmap.ToString() & "].")
            End If
        End If

        ' SaveScreenshot receives the bitmap as its last argument. A False result is only traced,
        ' leaving the method's result False, and ProcExit then disposes the bitmap if it is still
        ' set.
        If mobjFTWin32.SaveScreenshot(intScreenX, intScreenY, intWidth, intHeight, strFullFilePath, venmImageFormat, blnAddNoteSection, strNotes, intResizeScale, blnAddWatermark, strWatermarkText, venmWatermarkFontColor,
                       strWatermarkFontName, intWatermarkFontSize, intWatermarkVisibility, intWatermarkRotation, blnConvertToGrayscale, intDelayMilliseconds, blnOpenInImageViewer, objImageViewerBitmap) = False Then

            If mobjDiagnostics Is Nothing = False Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Call to mobjFTWin32.SaveScreenShot Failed!")
                End If
            End If

        Else

            ' The bitmap is tested again after a successful call because it is the object to be
            ' shown; if it is Nothing, no viewer state is touched.
            If objImageViewerBitmap Is Nothing = True Then

                If mobjDiagnostics Is Nothing = False Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "ObjImageViewerBitmap is NOTHING!")
                    End If
                End If

            Else

                ' When a viewer form is already open and visible, the current image is closed
                ' first; otherwise a picture box is created directly. AndAlso keeps Visible from
                ' being read on a form that is Nothing.
                If mobjImageViewerForm Is Nothing = False AndAlso mobjImageViewerForm.Visible = True Then

                    Call CloseImage(False, False, " ", False)

                    ' CreatePicturebox is expected to set mobjImageViewerPicturebox, so the field
                    ' is tested right after. If it stays Nothing, the method exits with False and
                    ' the bitmap is disposed.
                    Call CreatePicturebox(genmTargetImageType.img_TargetImageTypeDisplayOnlyImageViewer, genmImagePreviewSpeed.img_ImagePreviewSpeedFast)
                    If mobjImageViewerPicturebox Is Nothing = True Then
                        If mobjDiagnostics Is Nothing = False Then
                            If mobjDiagnostics.IsTraceOn = True Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjImageviewerPicturebox FAILED to be created!")
                            End If
                        End If
                        GoTo ProcExit
                    End If

                Else

                    ' Same creation and check as the visible-form branch, without closing an image
                    ' first.
                    Call CreatePicturebox(genmTargetImageType.img_TargetImageTypeDisplayOnlyImageViewer, genmImagePreviewSpeed.img_ImagePreviewSpeedFast)
                    If mobjImageViewerPicturebox Is Nothing = True Then
                        If mobjDiagnostics Is Nothing = False Then
                            If mobjDiagnostics.IsTraceOn = True Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjImageviewerPicturebox FAILED to be created!")
                            End If
                        End If
                        GoTo ProcExit
                    End If

                End If

                ' From here on the picture box holds the bitmap, which is why ProcExit disposes
                ' the bitmap only when the method failed.
                mobjImageViewerPicturebox.Image = objImageViewerBitmap

                ' Passes False for the freshly shown screenshot. OpenImage does not make this call
                ' and takes an undo restore point instead.
                MakeImageDirty(False)

                Call ResizeControls()

                With mobjImageViewerPicturebox
                    .Refresh()
                End With

                ' ApplyState(True) is the last viewer step and runs only after the image is
                ' assigned, laid out and refreshed.
                ApplyState(True)

                ' This is the only place the result becomes True. It must stay after every step
                ' that can fail, so that ProcExit never disposes a bitmap the picture box is
                ' showing.
                OpenBrowserScreenShotInImageVeiwer = True

            End If

        End If

ProcExit:

        ' Errors during cleanup are ignored here, so the trace exit below still runs.
        On Error Resume Next

        ' On success this only drops the local reference. The picture box still holds the bitmap
        ' as its image.
        If OpenBrowserScreenShotInImageVeiwer = False AndAlso objImageViewerBitmap Is Nothing = False Then objImageViewerBitmap.Dispose()
        objImageViewerBitmap = Nothing

        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod())
            End If
        End If

        Exit Function

ProcErr:

        ' Err.Number and Err.Description are copied to locals before tracing. Control then reaches
        ' End Function, so the function returns False.
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, , genmTraceLineColor.TraceErr)
            End If
        End If

    End Function
    ''' <summary>
    ''' Loads the image at strFilePath into a newly created picture box, after waiting for the file
    ''' through FileIsAvailable with intTargetWait. It returns True on success; otherwise it returns
    ''' False, with a message in strReturnErr when one was produced.
    ''' </summary>
    Public Function OpenImage(ByVal strFilePath As String, intTargetWait As Integer, Optional ByRef strReturnErr As String = "") As Boolean

        ' Holds the result until ProcExit copies it to OpenImage, so the failure cleanup there can
        ' read it.
        Dim blnReturn As Boolean = False

        ' Unlike in the screenshot methods, ProcErr here ends with GoTo ProcExit, so a runtime
        ' error also triggers the form and picture box cleanup.
        On Error GoTo ProcErr

        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod())
            End If
        End If

        ' CloseImage runs before the file check, so it happens even when the open then fails.
        Call CloseImage(False, False, "", False)

        ' FileIsAvailable may fill strReturnErr itself, and its message is kept when present.
        If FileIsAvailable(strFilePath, intTargetWait, strReturnErr) = False Then

            ' Only an empty message is replaced. For example, a caller who passes nothing and gets
            ' no message from FileIsAvailable receives this default text.
            If strReturnErr = "" Then

                strReturnErr = "Unable to open the image because no image is available."

            End If

        Else

            ' If no picture box results, the Load call below raises an error, which ProcErr routes
            ' to the cleanup at ProcExit.
            Call CreatePicturebox(genmTargetImageType.img_TargetImageTypeDisplayOnlyImageViewer, genmImagePreviewSpeed.img_ImagePreviewSpeedFast)

            ' PictureBox.Load reads the image from the path synchronously. A missing or unreadable
            ' file raises an error that ProcErr handles.
            mobjImageViewerPicturebox.Load(strFilePath)
            ResizeControls()

            With mobjImageViewerPicturebox
                .Refresh()
            End With

            ' The path is stored only after a successful load, so mstrImageFilePath keeps naming
            ' the image that is actually shown.
            mstrImageFilePath = strFilePath

            ApplyState(True)

            ' Unlike the screenshot methods, a loaded file gets an undo restore point, taken as
            ' the last step after the state is applied.
            CreateUndoRestorePoint()

            ' Set last, so no later step can fail and skip the cleanup while the result is True.
            blnReturn = True

        End If

ProcExit:
        On Error Resume Next

        ' The result is assigned inside the On Error Resume Next region, so it is returned even if
        ' the teardown below raises.
        OpenImage = blnReturn

        ' On failure the viewer is torn down: the form is closed and released, listeners are told
        ' the handle is gone, then the picture box is disposed.
        If blnReturn = False Then

            ' The form is closed only when a picture box is also present; with no picture box,
            ' mobjImageViewerForm is left as it is.
            If mobjImageViewerPicturebox Is Nothing = False Then
                If mobjImageViewerForm Is Nothing = False Then
                    Call mobjImageViewerForm.Close()
                    mobjImageViewerForm = Nothing
                    ' Raised after the field is cleared, with IntPtr.Zero as the new handle.
                    RaiseEvent ImageViewerFormHandleChanged(IntPtr.Zero)
                End If
                mobjImageViewerPicturebox.Dispose()
                mobjImageViewerPicturebox = Nothing
            End If

        End If

        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod())
            End If
        End If

        Exit Function

ProcErr:

        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, , genmTraceLineColor.TraceErr)
            End If
        End If

        ' Returns through the shared cleanup, where blnReturn is still False.
        GoTo ProcExit

    End Function
    ''' <summary>
    ''' Captures the screen area covered by the window hwndTarget and shows it using the same
    ''' display steps as the coordinate overload. The capture size comes from the window's screen
    ''' rectangle.
    ''' </summary>
    Public Overloads Function OpenWindowsScreenShotInImageVeiwer(hwndTarget As IntPtr, strFullFilePath As String,
                       venmImageFormat As genmScreenshotFileFormat, blnAddNoteSection As Boolean,
                       strNotes As String, intResizeScale As Integer, blnAddWatermark As Boolean,
                       strWatermarkText As String, venmWatermarkFontColor As genmScreenshotWatermarkFontColor,
                       strWatermarkFontName As String, intWatermarkFontSize As Integer, intWatermarkVisibility As Integer,
                       intWatermarkRotation As Integer, blnConvertToGrayscale As Boolean, intDelayMilliseconds As Integer) As Boolean

        Dim blnOpenInImageViewer As Boolean = True

        Dim objImageViewerBitmap As System.Drawing.Bitmap = Nothing

        ' Filled by GetWindowScreenRect; only its four edges are read here, to size the bitmap.
        Dim objRECT As modAPI_Windows.RECT

        On Error GoTo ProcErr

        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod())
            End If
        End If

        OpenWindowsScreenShotInImageVeiwer = False


        ' If the rectangle cannot be read, no bitmap is created and the method returns False.
        If mobjFTWin32.GetWindowScreenRect(hwndTarget, objRECT) = False Then

            If mobjDiagnostics Is Nothing = False Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Call to GetWindowScreenRect() FAILED!")
                End If
            End If

            GoTo ProcExit

        End If

        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Call to GetWindowScreenRect() successful.")
            End If
        End If

        Dim intWidth As Integer = 0
        Dim intHeight As Integer = 0

        ' Width and height are edge differences. For example, Left 100 and Right 900 give 800, and
        ' Top 50 and Bottom 650 give 600. A rectangle giving 0 makes the Bitmap constructor below
        ' throw.
        intWidth = objRECT.Right - objRECT.Left
        intHeight = objRECT.Bottom - objRECT.Top

        objImageViewerBitmap = New System.Drawing.Bitmap(intWidth, intHeight)

        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Before Call to mobjFTWin32.SaveScreenShot")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "hwndTarget -> [" & hwndTarget.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "strFullFilePath -> [" & strFullFilePath & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "venmImageFormat -> [" & venmImageFormat.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "blnAddNoteSection -> [" & blnAddNoteSection.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "strNotes -> [" & strNotes & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "intResizeScale -> [" & intResizeScale & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "strWatermarkText -> [" & strWatermarkText & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "venmWatermarkFontColor -> [" & venmWatermarkFontColor.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "strWatermarkFontName -> [" & strWatermarkFontName & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "intWatermarkFontsize -> [" & intWatermarkFontSize.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "intWatermarkVisibility -> [" & intWatermarkVisibility.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "intWatermarkRotation -> [" & intWatermarkRotation.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "blnConvertToGrayscale -> [" & blnConvertToGrayscale.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "intDelayMilliseconds -> [" & intDelayMilliseconds.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "blnOpenInImageViewer -> [" & blnOpenInImageViewer.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objImageViewerBitmap -> [" & objImageViewerBitmap.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objImageViewerBitmap.Width -> [" & objImageViewerBitmap.Width.ToString() & "].")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objImageViewerBitmap.Height -> [" & objImageViewerBitmap.Height.ToString() & "].")
            End If
        End If

        ' This overload passes the window handle instead of coordinates. The bitmap sized from the
        ' window rectangle goes in as the last argument.
        If mobjFTWin32.SaveScreenshot(hwndTarget, strFullFilePath, venmImageFormat, blnAddNoteSection, strNotes, intResizeScale, blnAddWatermark, strWatermarkText, venmWatermarkFontColor,
                       strWatermarkFontName, intWatermarkFontSize, intWatermarkVisibility, intWatermarkRotation, blnConvertToGrayscale, intDelayMilliseconds, blnOpenInImageViewer, objImageViewerBitmap) = False Then

            If mobjDiagnostics Is Nothing = False Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Call to mobjFTWin32.SaveScreenShot Failed!")
                End If
            End If

        Else

            If objImageViewerBitmap Is Nothing = True Then

                If mobjDiagnostics Is Nothing = False Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "ObjImageViewerBitmap is NOTHING!")
                    End If
                End If

            Else

                ' Same replacement logic as the coordinate overload: close the current image only
                ' when a visible form exists, then create the picture box and check it.
                If mobjImageViewerForm Is Nothing = False AndAlso mobjImageViewerForm.Visible = True Then

                    Call CloseImage(False, False, " ", False)

                    Call CreatePicturebox(genmTargetImageType.img_TargetImageTypeDisplayOnlyImageViewer, genmImagePreviewSpeed.img_ImagePreviewSpeedFast)
                    If mobjImageViewerPicturebox Is Nothing = True Then
                        If mobjDiagnostics Is Nothing = False Then
                            If mobjDiagnostics.IsTraceOn = True Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjImageviewerPicturebox FAILED to be created!")
                            End If
                        End If
                        GoTo ProcExit
                    End If

                Else

                    Call CreatePicturebox(genmTargetImageType.img_TargetImageTypeDisplayOnlyImageViewer, genmImagePreviewSpeed.img_ImagePreviewSpeedFast)
                    If mobjImageViewerPicturebox Is Nothing = True Then
                        If mobjDiagnostics Is Nothing = False Then
                            If mobjDiagnostics.IsTraceOn = True Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjImageviewerPicturebox FAILED to be created!")
                            End If
                        End If
                        GoTo ProcExit
                    End If

                End If

                ' From here on the picture box shows this bitmap, so ProcExit must not dispose it
                ' on success.
                mobjImageViewerPicturebox.Image = objImageViewerBitmap

                MakeImageDirty(False)

                Call ResizeControls()

                With mobjImageViewerPicturebox
                    .Refresh()
                End With

                ApplyState(True)

                OpenWindowsScreenShotInImageVeiwer = True

            End If

        End If

ProcExit:

        On Error Resume Next

        ' On success only the local reference is cleared. The picture box keeps the image.
        If OpenWindowsScreenShotInImageVeiwer = False AndAlso objImageViewerBitmap Is Nothing = False Then objImageViewerBitmap.Dispose()
        objImageViewerBitmap = Nothing

        ' Resets the structure to its default values; it holds no resources to release.
        objRECT = Nothing

        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod())
            End If
        End If

        Exit Function

ProcErr:

        ' Error details are captured and traced. As in the coordinate overload, control then falls
        ' to End Function and the result stays False.
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, , genmTraceLineColor.TraceErr)
            End If
        End If

    End Function

#End Region


End Class
