' Keeps the image viewer's edit history and display state, and routes the Edit menu's copy, flip,
' rotate and redo commands to the class's image operations, always targeting the full-screen
' image. Three pieces of state work together. mobjCurrentImageInViewer holds the working copy,
' mobjImageViewerPicturebox shows the displayed bitmap, and mobjUndoImages and mobjRedoImages hold
' CImage snapshots. Undo and Redo move one snapshot between the stacks and switch the matching
' menu items on or off. MakeImageDirty marks the image unsaved and, unless called from Undo or
' Redo, calls CreateUndoRestorePoint, so code that calls it after an edit records history.
' FileIsAvailable, ResizeControls and UpdatePreviewImage handle waiting for a source file,
' centring the picture and pacing the preview.
Imports GalvoTra
Imports FTGraphics
Imports FTTimer
Imports FTWin32
Imports System.Reflection

Partial Public Class CTarget_Images
        Implements IDisposable

#Region "Private Methods"

        ''' <summary>
        ''' Records the state before the latest edit. The working image is cloned onto the undo
        ''' stack, then replaced by a clone of what the picture box now shows, so after each call
        ''' the working image matches the display. In both branches the picture box gets a freshly
        ''' drawn bitmap of the same size and its old bitmap is disposed. The displayed bitmap and
        ''' the stored clones are therefore separate objects, and disposing one never affects
        ''' another.
        ''' </summary>
        Private Sub CreateUndoRestorePoint()
            Dim objOriginalBitmap As Bitmap
            Dim objResizedOriginal As Bitmap
            Dim objUndoImage As CImage = Nothing

            On Error GoTo ErrorHandler

            If Not mobjDiagnostics Is Nothing Then

                If mobjDiagnostics.IsTraceOn Then _
                            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.enmTraceLineColor_Normal)
            End If

            '--------------------------------
            '   lets create an undo Point
            '--------------------------------

            If mobjCurrentImageInViewer Is Nothing Then
                ' With no working image there is nothing to snapshot, so the stacks and menus are
                ' left untouched.
                GoTo ExitProc
            ElseIf mobjCurrentImageInViewer.Image Is Nothing Then
                ' First call for this image: the working image is still Nothing, so it is only
                ' seeded from the picture box and no undo entry is pushed.
                objResizedOriginal = New Bitmap(mobjImageViewerPicturebox.Image.Width, mobjImageViewerPicturebox.Image.Height)
                Using objResizingDisposable As Graphics = Graphics.FromImage(objResizedOriginal)
                    objResizingDisposable.DrawImage(mobjImageViewerPicturebox.Image, New Rectangle(0, 0, objResizedOriginal.Width, objResizedOriginal.Height),
                    0, 0, mobjImageViewerPicturebox.Width, mobjImageViewerPicturebox.Height, GraphicsUnit.Pixel)
                    ' The clone must be taken before the source bitmap is disposed on the next
                    ' line; the picture box is then pointed at the redrawn copy so it never holds
                    ' the disposed bitmap.
                    mobjCurrentImageInViewer.Image = CType(mobjImageViewerPicturebox.Image.Clone(), Image)
                    mobjImageViewerPicturebox.Image.Dispose()
                End Using
                mobjImageViewerPicturebox.Image = objResizedOriginal
            Else
                ' Later calls: the current working image, which still holds the pre-edit state,
                ' becomes the new undo entry.
                objUndoImage = New CImage
                '---------------------
                '   Clone the Original
                '---------------------
                objOriginalBitmap = New Bitmap(mobjCurrentImageInViewer.Image.Width, mobjCurrentImageInViewer.Image.Height)
                Using objDisposableOriginalGraphic As Graphics = Graphics.FromImage(objOriginalBitmap)
                    objDisposableOriginalGraphic.DrawImage(mobjCurrentImageInViewer.Image,
                                                           New Rectangle(0, 0, objOriginalBitmap.Width,
                                                                         objOriginalBitmap.Height), 0, 0,
                                                           mobjCurrentImageInViewer.Image.Width,
                                                           mobjCurrentImageInViewer.Image.Height, GraphicsUnit.Pixel)
                    ' The undo entry keeps its own clone of the pre-edit image; the working image
                    ' is disposed and replaced by the redrawn copy, which has the same pixels.
                    objUndoImage.Image = CType(mobjCurrentImageInViewer.Image.Clone(), Image)
                    mobjCurrentImageInViewer.Image.Dispose()
                End Using
                mobjCurrentImageInViewer.Image = objOriginalBitmap
                ' The stacks are popped newest first, so Undo returns the most recent snapshot
                ' first.
                mobjUndoImages.Push(objUndoImage)
                '---------------------------
                '   Now clone the preview
                '---------------------------
                objResizedOriginal = New Bitmap(mobjImageViewerPicturebox.Image.Width, mobjImageViewerPicturebox.Image.Height)
                Using objDisposableImage As Graphics = Graphics.FromImage(objResizedOriginal)
                    objDisposableImage.DrawImage(mobjImageViewerPicturebox.Image, New Rectangle(0, 0, objResizedOriginal.Width, objResizedOriginal.Height),
                    0, 0, mobjImageViewerPicturebox.Image.Width, mobjImageViewerPicturebox.Image.Height, GraphicsUnit.Pixel)
                    ' This disposes the copy assigned just above; the working image then becomes a
                    ' clone of the edited, displayed bitmap, ready to be the next restore point.
                    mobjCurrentImageInViewer.Image.Dispose()
                    mobjCurrentImageInViewer.Image = CType(mobjImageViewerPicturebox.Image.Clone(), Image)
                    mobjImageViewerPicturebox.Image.Dispose()
                End Using
                mobjImageViewerPicturebox.Image = objResizedOriginal

                ' Each restore point enables Undo. If Redo was enabled, the redo history is
                ' cleared and Redo is disabled. Replaying redo entries after a
                ' new edit would skip that edit.
                If mobjMenu_EditUndo.Enabled = False Then
                    mobjMenu_EditUndo.Enabled = True
                End If
                If mobjMenu_EditRedo.Enabled = True Then
                    mobjRedoImages.Clear()
                    mobjMenu_EditRedo.Enabled = False
                End If
            End If

ExitProc:
            ' Cleanup runs on every exit, including after ErrorHandler; Resume Next makes an error
            ' in tracing here be ignored instead of re-entering the handler.
            On Error Resume Next

            ' Clearing the locals only drops references; the bitmaps now owned by the stack, the
            ' working image and the picture box stay alive.
            objUndoImage = Nothing
            objOriginalBitmap = Nothing
            objResizedOriginal = Nothing

            If mobjDiagnostics Is Nothing Then
                Exit Sub
            ElseIf mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.enmTraceLineColor_Normal)
            End If
            Exit Sub
ErrorHandler:
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description

            ' Errors are only traced, never raised, so a caller of this Sub cannot tell that a
            ' restore point failed.
            If Not mobjDiagnostics Is Nothing _
                        AndAlso mobjDiagnostics.IsTraceOn Then _
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, genmTraceLineColor.enmTraceLineColor_HotFix)
            GoTo ExitProc
        End Sub

        ''' <summary>
        ''' Returns True once strSourceFile exists, waiting according to intTargetWait. A value of 0
        ''' fails at once, a negative value waits until the file appears or the run is broken or
        ''' paused, and a positive value waits that many seconds. On a timeout or error strReturnErr
        ''' gets a message; a Break or Pause ends the wait with False and leaves strReturnErr as it
        ''' was. Status text goes to mobjRunSettings while waiting.
        ''' </summary>
        Private Function FileIsAvailable(ByVal strSourceFile As String, ByVal intTargetWait As Integer, ByRef strReturnErr As String) As Boolean

            Dim objExpireToWaitTimer As FTTimer.CHighPerformanceTimer = Nothing 'will count to clear the wait for allowing running clicked.
            Dim objPauseTimer As FTTimer.CHighPerformanceTimer = Nothing 'will enable the system to loop through quicker
            Dim strStatusMsg As String = String.Empty ' will be used to build the last status message
            Dim strSeconds As String = String.Empty ' used in handling if the intSeconds value is 1.
            Dim intSeconds As Integer = 0 ' will get the exipration times in whole seconds.
            Dim dblExpireWait As Double = 0 'in MS
            Dim dblTimeElapsed As Double = 0
            Dim blnWaitForever As Boolean = False ' used to determine if a message needs to be displayed on expiration.
            On Error GoTo ErrorHandler

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then _
                        mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.enmTraceLineColor_Normal)
            End If
            ' Defaults to False so every early jump to ExitProc, including the error path, reports
            ' failure; True is set only at the end of the normal path.
            FileIsAvailable = False
            If mobjFTWin32.FileExists(strSourceFile, True, False) = False Then ' There is not a source file, while we wait for is to appear, with out all of the settle issues.
                If intTargetWait = 0 Then
                    strReturnErr = "Unable to open the image because the file does not exist:" & vbCrLf & Chr(34) & strSourceFile & Chr(34)
                    GoTo ExitProc
                End If

                objExpireToWaitTimer = New FTTimer.CHighPerformanceTimer
                objPauseTimer = New FTTimer.CHighPerformanceTimer
                ' intSeconds is the displayed counter: it counts down from intTargetWait, or up
                ' from 1 when waiting forever; strSeconds holds the plural suffix.
                intSeconds = 1
                strSeconds = "s"
                If intTargetWait < 0 Then
                    ' The -1 never causes a timeout because the timeout test also requires
                    ' blnWaitForever to be False.
                    dblExpireWait = -1
                    blnWaitForever = True
                    strStatusMsg = "Waiting for File: " & intSeconds & " second"
                Else
                    intSeconds = intTargetWait
                    ' For example, intTargetWait = 3 gives 3000 and the first status "Waiting for
                    ' File: 3 seconds remaining".
                    dblExpireWait = intTargetWait * 1000 'length of time in ms.
                    strStatusMsg = "Waiting for File: " & intSeconds & " second" & strSeconds & " remaining"
                End If
                If Not mobjRunSettings Is Nothing Then mobjRunSettings.UpdateExecutionStatus(strStatusMsg) ' put a something in the status label
                objExpireToWaitTimer.StartTimer()

                ' Remembers the last whole second shown, so the status is rewritten only when the
                ' whole-second count changes, not on every poll.
                Dim intTimeElapsed = 0
                Const msctFileNotAvailPause As Integer = 200
                ' Checks the file after each Pause(200, 0); the loop is left only by finding the
                ' file, timing out, a Break or Pause, or an error.
                Do
                    objPauseTimer.Pause(msctFileNotAvailPause, 0) ' run every xxx

                    If Not mobjRunSettings Is Nothing Then
                        ' A Break click or the Paused run state ends the wait immediately with
                        ' False, without setting strReturnErr.
                        If mobjRunSettings.BreakButtonClicked _
                                            Or mobjRunSettings.RunState = genmRunState.enmRunState_Paused Then
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), ">>>>>>>>>There has been a change in the run state, and the wait has been stopped by a BREAK or a PAUSE.<<<<<<<<<<<<<", 0, 0, False, genmTraceLineColor.enmTraceLineColor_Normal, True, False)
                            GoTo ExitProc
                        End If
                    End If

                    If mobjFTWin32.FileExists(strSourceFile, True, False) = True Then
                        objExpireToWaitTimer.StopTimer()
                        strStatusMsg = "Loading..."
                        Exit Do
                    Else ' the folder still doesn't exist, need to wait.
                        dblTimeElapsed = objExpireToWaitTimer.CalculateElapsedTime(False, "")
                        ' The test is strictly greater than: with a 3000 wait, a reading of
                        ' exactly 3000 loops once more before failing.
                        If dblTimeElapsed > dblExpireWait And blnWaitForever = False Then
                            strReturnErr = "Failed to locate source file '" & strSourceFile & "'."
                            GoTo ExitProc
                        Else
                            If blnWaitForever = True Then
                                ' (t - t Mod 1000) / 1000 gives the whole seconds elapsed; for
                                ' example, 2350 gives (2350 - 350) / 1000 = 2. Each change adds
                                ' one to the count-up shown to the user.
                                If intTimeElapsed <> CInt(((dblTimeElapsed - dblTimeElapsed Mod 1000) / 1000)) Then
                                    intTimeElapsed = CInt(((dblTimeElapsed - dblTimeElapsed Mod 1000) / 1000))
                                    intSeconds = intSeconds + 1
                                    strStatusMsg = "Waiting for File: " & intSeconds & " seconds"
                                    If Not mobjRunSettings Is Nothing Then mobjRunSettings.UpdateExecutionStatus(strStatusMsg) ' put a something in the status label
                                    If Not mobjDiagnostics Is Nothing _
                                                        AndAlso mobjDiagnostics.IsTraceOn Then _
                                                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The intTimeElapsed is -> [" & intTimeElapsed & "], CInt(((dblTimeElapsed - dblTimeElapsed Mod(1000))/1000)) is -> [" & CInt(((dblTimeElapsed - dblTimeElapsed Mod 1000) / 1000)) & "]", 0, 0, False, genmTraceLineColor.enmTraceLineColor_Normal, True, False)
                                End If
                            Else
                                ' Counts down one per whole second. With intTargetWait = 3 the
                                ' status shows 2 seconds at 1000 and "1 second remaining" at 2000,
                                ' and the timeout test fails the wait once elapsed passes 3000.
                                If intTimeElapsed <> CInt(((dblTimeElapsed - dblTimeElapsed Mod 1000) / 1000)) Then
                                    intTimeElapsed = CInt(((dblTimeElapsed - dblTimeElapsed Mod 1000) / 1000))
                                    intSeconds = intSeconds - 1
                                    ' strSeconds is never set back to "s", which is enough because
                                    ' the countdown only moves downward.
                                    If intSeconds = 1 Then strSeconds = ""
                                    strStatusMsg = "Waiting for File: " & intSeconds & " second" & strSeconds & " remaining"
                                    If Not mobjRunSettings Is Nothing Then mobjRunSettings.UpdateExecutionStatus(strStatusMsg) ' put a something in the status label
                                    If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                                                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The intTimeElapsed is -> [" & intTimeElapsed & "], CInt(((dblTimeElapsed - dblTimeElapsed Mod(1000))/1000)) is -> [" & CInt(((dblTimeElapsed - dblTimeElapsed Mod 1000) / 1000)) & "]", 0, 0, False, genmTraceLineColor.enmTraceLineColor_Normal, True, False)

                                End If
                            End If
                        End If
                    End If
                Loop
            Else
                ' The file already exists, so no timers or waiting are needed.
                strStatusMsg = "Loading..."
            End If

            If Not mobjRunSettings Is Nothing Then mobjRunSettings.UpdateExecutionStatus(strStatusMsg) ' put a something in the status label

            FileIsAvailable = True
ExitProc:
            On Error Resume Next
            ' Clears the status on every exit, success included, so the "Loading..." written just
            ' above is replaced right away.
            If Not mobjRunSettings Is Nothing Then mobjRunSettings.UpdateExecutionStatus("") ' put a something in the status label
            objExpireToWaitTimer = Nothing
            objPauseTimer = Nothing
            If mobjDiagnostics Is Nothing Then
                Exit Function
            ElseIf mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.enmTraceLineColor_Normal)
            End If
            Exit Function

ErrorHandler:
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description

            If Not mobjDiagnostics Is Nothing _
                        AndAlso mobjDiagnostics.IsTraceOn Then _
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, genmTraceLineColor.enmTraceLineColor_Normal, True, False)
            ' Keeps any message already set; otherwise an error is reported as a missing source
            ' file, and the function returns False since True was not yet assigned.
            If strReturnErr = "" Then _
                strReturnErr = "Failed to locate source file '" & strSourceFile & "'."

            GoTo ExitProc
        End Function

        ''' <summary>
        ''' Marks the full-screen viewer's image as unsaved: sets mblnDirty, appends " *" to the
        ''' title and enables Save and Save As. It does nothing when the viewer form is absent, and
        ''' errors are swallowed without tracing.
        ''' </summary>
        Private Sub MakeImageDirty(Optional ByVal blnIsFromUndoRedo As Boolean = False)
            On Error GoTo ErrorHandler
            If mobjImageViewerForm Is Nothing Then
                Exit Sub
            End If
            mblnDirty = True
            mobjImageViewerForm.Text = "Image Viewer *"
            mobjMenu_FileSave.Enabled = True
            mobjMenu_FileSaveAs.Enabled = True

            ' Undo and Redo pass True. A restore point here would push their own result onto the
            ' undo stack, and because Undo enables Redo, CreateUndoRestorePoint would also clear
            ' the redo history.
            If blnIsFromUndoRedo = False Then
                Call CreateUndoRestorePoint()
            End If

ExitProc:
            On Error Resume Next
            Exit Sub
ErrorHandler:
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            GoTo ExitProc
        End Sub

        ''' <summary>
        ''' Steps forward one edit. The displayed bitmap is cloned onto the undo stack and Undo is
        ''' enabled. Then the newest redo entry is popped and shown, and a clone of it becomes the
        ''' working image. Returns False when the redo stack is empty or a step fails.
        ''' </summary>
        Private Function Redo() As Boolean
            Dim objRedoImage As CImage = Nothing
            Dim objRedoOriginal As Bitmap
            Dim objUndoImage As CImage = Nothing
            Dim objUndoPreview As Bitmap
            On Error GoTo ErrorHandler

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then _
                         mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.enmTraceLineColor_Normal)
            End If

            Redo = False

            objUndoImage = New CImage
            '---------------------
            '   Clone the Original
            '---------------------
            objUndoPreview = New Bitmap(mobjImageViewerPicturebox.Image.Width, mobjImageViewerPicturebox.Image.Height)
            ' The clone for the undo entry is taken before the displayed bitmap is disposed; the
            ' picture box then gets the redrawn copy.
            Using objDisposableImage As Graphics = Graphics.FromImage(objUndoPreview)

                objDisposableImage.DrawImage(mobjImageViewerPicturebox.Image, New Rectangle(0, 0, objUndoPreview.Width, objUndoPreview.Height),
                                             0, 0, mobjImageViewerPicturebox.Image.Width, mobjImageViewerPicturebox.Image.Height, GraphicsUnit.Pixel)
                objUndoImage.Image = CType(mobjImageViewerPicturebox.Image.Clone(), Image)
                mobjImageViewerPicturebox.Image.Dispose()
            End Using
            mobjImageViewerPicturebox.Image = objUndoPreview
            mobjUndoImages.Push(objUndoImage)
            If mobjMenu_EditUndo.Enabled = False Then
                mobjMenu_EditUndo.Enabled = True
            End If

            '---------------------------
            '   Now clone the preview
            '---------------------------
            If mobjRedoImages.Count > 0 Then
                objRedoImage = mobjRedoImages.Pop()
            Else
                ' An empty redo stack disables Redo and returns False without changing the
                ' displayed image.
                mobjMenu_EditRedo.Enabled = False
                GoTo ExitProc
            End If

            objRedoOriginal = New Bitmap(objRedoImage.Image.Width, objRedoImage.Image.Height)
            Using objDisposableOriginalGraphic As Graphics = Graphics.FromImage(objRedoOriginal)
                objDisposableOriginalGraphic.DrawImage(objRedoImage.Image,
                                                       New Rectangle(0, 0, objRedoOriginal.Width, objRedoOriginal.Height), 0, 0,
                                                       objRedoImage.Image.Width, objRedoImage.Image.Height,
                                                       GraphicsUnit.Pixel)
                ' The working image gets its own clone before the popped entry's bitmap is
                ' disposed; the entry then carries the redrawn copy, which the picture box
                ' displays.
                mobjCurrentImageInViewer.Image = CType(objRedoImage.Image.Clone(), Image)
                objRedoImage.Image.Dispose()
            End Using
            objRedoImage.Image = objRedoOriginal
            mobjImageViewerPicturebox.Image = objRedoImage.Image
            ' Redo stays enabled while entries remain, so repeated Redo replays undone edits in
            ' the reverse order of undoing.
            If mobjRedoImages.Count = 0 Then
                mobjMenu_EditRedo.Enabled = False
            End If

            ' Refresh repaints with the new bitmap before the image is marked unsaved.
            mobjImageViewerPicturebox.Refresh()
            MakeImageDirty(True)

            Redo = True

ExitProc:
            On Error Resume Next
            objUndoImage = Nothing
            objRedoImage = Nothing
            objUndoPreview = Nothing
            objRedoOriginal = Nothing
            If mobjDiagnostics Is Nothing Then
                Exit Function
            ElseIf mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.enmTraceLineColor_Normal)
            End If
            Exit Function
ErrorHandler:
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            If Not mobjDiagnostics Is Nothing _
                        AndAlso mobjDiagnostics.IsTraceOn Then _
                                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, genmTraceLineColor.enmTraceLineColor_HotFix)
            GoTo ExitProc
        End Function

        ''' <summary>
        ''' Lays out whichever viewer is open, with the full-screen viewer form taking priority over
        ''' the preview form. The panel fills the client area below its own Top. The picture box is
        ''' centred in the panel, or pinned to its left or top edge when it is larger.
        ''' </summary>
        Private Sub ResizeControls()
            Dim intLeft As Integer = 0
            Dim intTop As Integer = 0

            On Error GoTo ErrorHandlers

            If Not mobjImageViewerForm Is Nothing Then
                If Not mobjImageViewerForm Is Nothing AndAlso Not mobjMenuStrip Is Nothing Then
                    mobjMenuStrip.Width = mobjImageViewerForm.Width
                End If

                With mobjImageViewerPanel
                    .Width = mobjImageViewerForm.ClientSize.Width
                    .Height = mobjImageViewerForm.ClientSize.Height - .Top
                End With
                ' Half the spare width. Assigning the Double quotient to an Integer rounds half to
                ' even, so (801 - 600) / 2 = 100.5 gives 100. A picture wider than the panel gives
                ' a negative value, which is clamped to 0.
                intLeft = (mobjImageViewerPanel.Width - mobjImageViewerPicturebox.Width) / 2
                intLeft = Math.Max(intLeft, 0)

                ' Same centring vertically: a 500-high panel and a 300-high picture give a top of
                ' 100.
                intTop = (mobjImageViewerPanel.Height - mobjImageViewerPicturebox.Height) / 2
                intTop = Math.Max(intTop, 0)

                With mobjImageViewerPicturebox
                    .Left = intLeft
                    .Top = intTop
                End With
            ElseIf Not mobjPreviewViewerForm Is Nothing Then

                With mobjPreviewViewerPanel
                    .Width = mobjPreviewViewerForm.ClientSize.Width
                    .Height = mobjPreviewViewerForm.ClientSize.Height - .Top
                End With
                intLeft = (mobjPreviewViewerPanel.Width - mobjPreviewViewerPictureBox.Width) / 2
                intLeft = Math.Max(intLeft, 0)

                intTop = (mobjPreviewViewerPanel.Height - mobjPreviewViewerPictureBox.Height) / 2
                intTop = Math.Max(intTop, 0)

                With mobjPreviewViewerPictureBox
                    .Left = intLeft
                    .Top = intTop
                End With

            End If

ExitProc:
            On Error Resume Next
            Exit Sub
ErrorHandlers:
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            ' Resume Next continues at the statement after the one that failed, so one failing
            ' assignment does not stop the rest of the layout.
            Resume Next
        End Sub

        ''' <summary>
        ''' Steps back one edit, mirroring Redo. The displayed bitmap is cloned onto the redo stack
        ''' and Redo is enabled. Then the newest undo entry is popped and shown, and a clone of it
        ''' becomes the working image. Returns False when the undo stack is empty or a step fails.
        ''' </summary>
        Private Function Undo() As Boolean
            Dim objOriginal As Bitmap
            Dim objRedoImage As CImage = Nothing
            Dim objUndoImage As CImage = Nothing
            Dim objUndoPreview As Bitmap

            On Error GoTo ErrorHandler

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then _
                        mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.enmTraceLineColor_Normal)
            End If

            Undo = False

            objRedoImage = New CImage
            '------------------------------------
            '   Clone the undo Original --> Redo
            '------------------------------------
            objUndoPreview = New Bitmap(mobjImageViewerPicturebox.Image.Width, mobjImageViewerPicturebox.Image.Height)
            Using objDisposableImage As Graphics = Graphics.FromImage(objUndoPreview)

                objDisposableImage.DrawImage(mobjImageViewerPicturebox.Image, New Rectangle(0, 0, objUndoPreview.Width, objUndoPreview.Height),
             0, 0, mobjImageViewerPicturebox.Image.Width, mobjImageViewerPicturebox.Image.Height, GraphicsUnit.Pixel)
                objRedoImage.Image = CType(mobjImageViewerPicturebox.Image.Clone(), Image)
                mobjImageViewerPicturebox.Image.Dispose()
            End Using
            mobjImageViewerPicturebox.Image = objUndoPreview
            mobjRedoImages.Push(objRedoImage)
            If mobjMenu_EditRedo.Enabled = False Then
                mobjMenu_EditRedo.Enabled = True
            End If

            '--------------------------

            '   Now clone the Undo Preview to the Preview
            If mobjUndoImages.Count > 0 Then
                objUndoImage = mobjUndoImages.Pop()
            Else
                ' An empty undo stack disables Undo and returns False without changing the
                ' displayed image.
                mobjMenu_EditUndo.Enabled = False
                GoTo ExitProc
            End If


            objOriginal = New Bitmap(objUndoImage.Image.Width, objUndoImage.Image.Height)


            Using objDisposableOriginalGraphic As Graphics = Graphics.FromImage(objOriginal)
                objDisposableOriginalGraphic.DrawImage(objUndoImage.Image,
                                                       New Rectangle(0, 0, objOriginal.Width, objOriginal.Height),
                                                       0, 0,
                                                       objUndoImage.Image.Width, objUndoImage.Image.Height,
                                                       GraphicsUnit.Pixel)
                ' The working image becomes a clone of the restored snapshot, so the next edit's
                ' restore point starts from this state.
                mobjCurrentImageInViewer.Image = CType(objUndoImage.Image.Clone(), Image)
                mobjImageViewerPicturebox.Image.Dispose()
            End Using
            mobjImageViewerPicturebox.Image = objOriginal

            mobjImageViewerPicturebox.Image = objUndoImage.Image
            objOriginal.Dispose()
            ' Undo is disabled once the last snapshot is used, keeping the menu in step with the
            ' stack count.
            If mobjUndoImages.Count = 0 Then
                mobjMenu_EditUndo.Enabled = False
            End If

            mobjImageViewerPicturebox.Refresh()
            ' Passing True marks the image unsaved without making a restore point, so the redo
            ' entries pushed above survive.
            MakeImageDirty(True)

            Undo = True

ExitProc:
            On Error Resume Next
            objRedoImage = Nothing
            objUndoImage = Nothing
            objUndoPreview = Nothing
            If mobjDiagnostics Is Nothing Then
                Exit Function
            ElseIf mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.enmTraceLineColor_Normal)
            End If
            Exit Function
ErrorHandler:
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            If Not mobjDiagnostics Is Nothing _
                        AndAlso mobjDiagnostics.IsTraceOn Then _
                            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, genmTraceLineColor.enmTraceLineColor_HotFix)
            GoTo ExitProc
        End Function

        ''' <summary>
        ''' Shows the result of an image operation. A preview box with NoImagePreview does nothing.
        ''' FullScreen refreshes the viewer and, when its form exists, calls MakeImageDirty(False),
        ''' which records an undo restore point and enables saving. Other targets refresh the
        ''' preview box and then pause, for longer after a modified image than after the original at
        ''' the slower speeds.
        ''' </summary>
        Private Sub UpdatePreviewImage(ByVal venmTargetImageType As genmTargetImageType, ByVal venmImagePreviewSpeed As genmImagePreviewSpeed, ByVal blnOriginalImage As Boolean)
            Dim objDisposablePauseTimer As FTTimer.CHighPerformanceTimer = Nothing 'used to slow down the flipping


            On Error GoTo ErrorHandler
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then _
                        mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.enmTraceLineColor_Normal)
            End If
            If venmTargetImageType = genmTargetImageType.enmTargetImageType_PreviewBox And venmImagePreviewSpeed = genmImagePreviewSpeed.enmImagePreviewSpeed_NoImagePreview Then
                GoTo ExitProc
            ElseIf venmTargetImageType = genmTargetImageType.enmTargetImageType_FullScreen Then
                If Not mobjImageViewerPicturebox Is Nothing Then mobjImageViewerPicturebox.Refresh()
                If Not mobjImageViewerForm Is Nothing Then
                    Call Me.MakeImageDirty(False)

                    If Not mobjMenuStrip Is Nothing Then
                        mobjMenuStrip.Width = mobjImageViewerForm.Width
                    End If

                End If
            Else
                If Not mobjPreviewViewerPictureBox Is Nothing Then mobjPreviewViewerPictureBox.Refresh()
                objDisposablePauseTimer = New CHighPerformanceTimer
                ' Pauses by speed, original/modified: Fast 100/100, Slower 300/400, Slow 300/1000
                ' and Slowest 500/2000. Any other speed, such as Fastest, adds no pause.
                Select Case venmImagePreviewSpeed
                    Case genmImagePreviewSpeed.enmImagePreviewSpeed_Fast
                        If blnOriginalImage = True Then
                            objDisposablePauseTimer.Pause(100, 0)
                        Else
                            objDisposablePauseTimer.Pause(100, 0)
                        End If
                    Case genmImagePreviewSpeed.enmImagePreviewSpeed_Slower
                        If blnOriginalImage = True Then
                            objDisposablePauseTimer.Pause(300, 0)
                        Else
                            objDisposablePauseTimer.Pause(400, 0)
                        End If

                    Case genmImagePreviewSpeed.enmImagePreviewSpeed_Slow
                        If blnOriginalImage = True Then
                            objDisposablePauseTimer.Pause(300, 0)
                        Else
                            objDisposablePauseTimer.Pause(1000, 0)
                        End If
                    Case genmImagePreviewSpeed.enmImagePreviewSpeed_Slowest
                        If blnOriginalImage = True Then
                            objDisposablePauseTimer.Pause(500, 0)
                        Else
                            objDisposablePauseTimer.Pause(2000, 0)
                        End If
                End Select
            End If

ExitProc:
            On Error Resume Next
            objDisposablePauseTimer = Nothing
            If mobjDiagnostics Is Nothing Then
                Exit Sub
            ElseIf mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.enmTraceLineColor_Normal)
            End If
            Exit Sub
ErrorHandler:
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            If Not mobjDiagnostics Is Nothing _
                        AndAlso mobjDiagnostics.IsTraceOn Then _
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, genmTraceLineColor.enmTraceLineColor_Normal, True, False)
            ' The error is traced and execution resumes at the next statement, so a failed refresh
            ' still lets the pause run.
            Resume Next
        End Sub

        ''' <summary>
        ''' Copies the full-screen image to the clipboard with no preview pause; a failure is only
        ''' traced, with strReturnErr giving the reason.
        ''' </summary>
        Private Sub mnuEditCopy_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim enmLineColor As genmTraceLineColor = genmTraceLineColor.enmTraceLineColor_HotFix
            Dim strReturnErr As String = String.Empty
            On Error GoTo ErrorHandler

            If CopyImageToClipboard(genmTargetImageType.enmTargetImageType_FullScreen, genmImagePreviewSpeed.enmImagePreviewSpeed_NoImagePreview, 0, "", "", strReturnErr) = False Then
                If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), ">>>> Cooy Failed! Error message [" & strReturnErr & "].", 0, 0, True, enmLineColor, True, False)
            End If

ExitProc:
            On Error Resume Next
            Exit Sub
ErrorHandler:
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            Resume Next
        End Sub

        ''' <summary>
        ''' Flips the full-screen image horizontally at Fastest speed; the result of FlipImage is
        ''' ignored and errors are swallowed.
        ''' </summary>
        Private Sub mnuEditFlipHorizontally_Click(ByVal sender As Object, ByVal e As EventArgs)
            On Error GoTo ErrorHandler

            FlipImage(genmTargetImageType.enmTargetImageType_FullScreen, genmImagePreviewSpeed.enmImagePreviewSpeed_Fastest, genmFlipImageType.enmFlipImageType_Horizontally, 0, "", "", "")
ExitProc:
            On Error Resume Next
            Exit Sub
ErrorHandler:
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            Resume Next
        End Sub

        ''' <summary>
        ''' Flips the full-screen image both ways at once, with the same speed and error handling as
        ''' the other flip handlers.
        ''' </summary>
        Private Sub mnuEditFlipHorizontallyAndVertically_Click(ByVal sender As Object, ByVal e As EventArgs)
            On Error GoTo ErrorHandler
            FlipImage(genmTargetImageType.enmTargetImageType_FullScreen, genmImagePreviewSpeed.enmImagePreviewSpeed_Fastest, genmFlipImageType.enmFlipImageType_HorizontallyAndVertically, 0, "", "", "")
ExitProc:
            On Error Resume Next
            Exit Sub
ErrorHandler:
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            Resume Next
        End Sub

        ''' <summary>
        ''' Flips the full-screen image vertically; the result is ignored.
        ''' </summary>
        Private Sub mnuEditFlipVertically_Click(ByVal sender As Object, ByVal e As EventArgs)
            On Error GoTo ErrorHandler
            FlipImage(genmTargetImageType.enmTargetImageType_FullScreen, genmImagePreviewSpeed.enmImagePreviewSpeed_Fastest, genmFlipImageType.enmFlipImageType_Vertically, 0, "", "", "")
ExitProc:
            On Error Resume Next
            Exit Sub
ErrorHandler:
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            Resume Next
        End Sub

        ''' <summary>
        ''' Runs Redo from the Edit menu; a False result, including an empty redo stack, is only
        ''' traced.
        ''' </summary>
        Private Sub mnuEditRedo_Click(ByVal sender As Object, ByVal e As EventArgs)
            On Error GoTo ErrorHandler
            If Redo() = False Then
                If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), ">>>> Redo Failed!", 0, 0, False, genmTraceLineColor.enmTraceLineColor_HotFix, True, False)
            End If
ExitProc:
            On Error Resume Next
            Exit Sub
ErrorHandler:
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            Resume Next
        End Sub

        ''' <summary>
        ''' Rotate right 180 passes Rotate180, while the left 180 handler passes RotateCcw180; both
        ''' target the full-screen image at Fastest speed and ignore the result.
        ''' </summary>
        Private Sub mnuEditRotateRight180_Click(ByVal sender As Object, ByVal e As EventArgs)
            On Error GoTo ErrorHandler
            RotateImage(genmTargetImageType.enmTargetImageType_FullScreen, genmImagePreviewSpeed.enmImagePreviewSpeed_Fastest, genmRotateImageType.enmRotateImageType_Rotate180, 0, 0, "", "", "")
ExitProc:
            On Error Resume Next
            Exit Sub
ErrorHandler:
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            Resume Next
        End Sub

        ''' <summary>
        ''' Rotate right 270 passes the clockwise type Rotate270Cw.
        ''' </summary>
        Private Sub mnuEditRotateRight270_Click(ByVal sender As Object, ByVal e As EventArgs)
            On Error GoTo ErrorHandler
            RotateImage(genmTargetImageType.enmTargetImageType_FullScreen, genmImagePreviewSpeed.enmImagePreviewSpeed_Fastest, genmRotateImageType.enmRotateImageType_Rotate270Cw, 0, 0, "", "", "")
ExitProc:
            On Error Resume Next
            Exit Sub
ErrorHandler:
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            Resume Next
        End Sub

        ''' <summary>
        ''' Rotate right 90 passes the clockwise type Rotate90Cw.
        ''' </summary>
        Private Sub mnuEditRotateRight90_Click(ByVal sender As Object, ByVal e As EventArgs)
            On Error GoTo ErrorHandler
            RotateImage(genmTargetImageType.enmTargetImageType_FullScreen, genmImagePreviewSpeed.enmImagePreviewSpeed_Fastest, genmRotateImageType.enmRotateImageType_Rotate90Cw, 0, 0, "", "", "")
ExitProc:
            On Error Resume Next
            Exit Sub
ErrorHandler:
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            Resume Next
        End Sub

        ''' <summary>
        ''' Rotate left 180 passes the counter-clockwise type RotateCcw180.
        ''' </summary>
        Private Sub mnuEditRotateLeft180_Click(ByVal sender As Object, ByVal e As EventArgs)
            On Error GoTo ErrorHandler
            RotateImage(genmTargetImageType.enmTargetImageType_FullScreen, genmImagePreviewSpeed.enmImagePreviewSpeed_Fastest, genmRotateImageType.enmRotateImageType_RotateCcw180, 0, 0, "", "", "")
ExitProc:
            On Error Resume Next
            Exit Sub
ErrorHandler:
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            Resume Next
        End Sub

        ''' <summary>
        ''' Rotate left 270 passes the counter-clockwise type RotateCcw270; as in the other
        ''' handlers, errors resume at the next statement and are not traced.
        ''' </summary>
        Private Sub mnuEditRotateLeft270_Click(ByVal sender As Object, ByVal e As EventArgs)
            On Error GoTo ErrorHandler
            RotateImage(genmTargetImageType.enmTargetImageType_FullScreen, genmImagePreviewSpeed.enmImagePreviewSpeed_Fastest, genmRotateImageType.enmRotateImageType_RotateCcw270, 0, 0, "", "", "")
ExitProc:
            On Error Resume Next
            Exit Sub
ErrorHandler:
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            Resume Next
        End Sub

#End Region

    End Class
