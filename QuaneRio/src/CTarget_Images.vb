Option Strict On
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports EvlaRo.CDiag
Imports GalvoTra
Imports FTWin32.CWin32Helper
Imports FTCollection
Imports JalriRel.CRunSettings
Imports FTGraphics.CIcons

<ComClass()>
Partial Public Class CTarget_Images
    Implements IDisposable
    Private Const mstrVIEWER_FORM_TEXT As String = "Image Viewer"
    Private Const mintMIN_FORM_WIDTH As Integer = 240
    Private Const mintMIN_FORM_HEIGHT As Integer = 240

    'Form objects
    Private WithEvents mobjImageViewerForm As Form = Nothing
    Private WithEvents mobjImageViewerPanel As Panel = Nothing
    Private WithEvents mobjImageViewerPicturebox As PictureBox = Nothing
    Private WithEvents mobjPreviewViewerForm As Form = Nothing
    Private WithEvents mobjPreviewViewerPanel As Panel = Nothing
    Private WithEvents mobjPreviewViewerPictureBox As PictureBox = Nothing

    'Class and form local variables:
    Private mobjCurrentImageInViewer As CImage
    Private mobjDiagnostics As EvlaRo.CDiag
    Private mobjFTWin32 As FTWin32.CWin32Helper
    Private mobjRedoImages As CImages
    Private mobjRunSettings As JalriRel.CRunSettings
    Private mobjUndoImages As CImages
    Private mobjIcons As FTGraphics.CIcons = Nothing
    Private mobjMenuStrip As MenuStrip = Nothing
    Private mobjMenu_File As ToolStripMenuItem = Nothing                'Main menu
    Private mobjMenu_FileOpen As ToolStripMenuItem = Nothing            'File -> Open
    Private mobjMenu_FileDiv1 As ToolStripSeparator = Nothing
    Private mobjMenu_FileSave As ToolStripMenuItem = Nothing            'File -> Save
    Private mobjMenu_FileSaveAs As ToolStripMenuItem = Nothing          'File -> Save As...
    Private mobjMenu_FileDiv2 As ToolStripSeparator = Nothing
    Private mobjMenu_FileClose As ToolStripMenuItem = Nothing           'File -> Close
    Private mobjMenu_Edit As ToolStripMenuItem = Nothing                'Main menu
    Private mobjMenu_EditCopy As ToolStripMenuItem = Nothing            'Edit -> Copy
    Private mobjMenu_EditUndo As ToolStripMenuItem = Nothing            'Edit -> Undo
    Private mobjMenu_EditRedo As ToolStripMenuItem = Nothing            'Edit -> Redo
    Private mobjMenu_EditDiv1 As ToolStripSeparator = Nothing
    Private mobjMenu_EditFlip As ToolStripMenuItem = Nothing
    Private mobjMenu_EditFlipHorizontally As ToolStripMenuItem = Nothing
    Private mobjMenu_EditFlipVertically As ToolStripMenuItem = Nothing
    Private mobjMenu_EditFlipHorizontallyAndVertically As ToolStripMenuItem = Nothing
    Private mobjMenu_EditRotate As ToolStripMenuItem = Nothing          'Edit -> Rotate
    Private mobjMenu_EditRotateRight90 As ToolStripMenuItem = Nothing
    Private mobjMenu_EditRotateRight180 As ToolStripMenuItem = Nothing
    Private mobjMenu_EditRotateRight270 As ToolStripMenuItem = Nothing
    Private mobjMenu_EditRotateDiv1 As ToolStripSeparator = Nothing
    Private mobjMenu_EditRotateLeft90 As ToolStripMenuItem = Nothing
    Private mobjMenu_EditRotateLeft180 As ToolStripMenuItem = Nothing
    Private mobjMenu_EditRotateLeft270 As ToolStripMenuItem = Nothing
    Private mobjMenu_EditTrim As ToolStripMenuItem = Nothing

    Private mstrImageFilePath As String
    Private mblnDirty As Boolean
    Private mblnStayOnTop As Boolean
    ''' <summary>
    ''' This is True only for the duration of CloseImage.
    ''' </summary>
    Private mblnCloseSavedHandled As Boolean

    Private mblnDisposedValue As Boolean        'To detect redundant calls

    '----------------------------------------------------------------
    Public Event ImageViewerFormHandleChanged As ImageViewerFormHandleChangedEventHandler
#Region "INITIALIZE AND TERMINATE CODE"
    '----------------------------------------------------------------
    Public Sub New()
        '----------------------------------------------------------------
        'Purpose:
        '----------------------------------------------------------------
        Try
            ' Any exception is swallowed, so construction always succeeds. A failure leaves this
            ' field and the ones after it Nothing.
            mobjFTWin32 = New FTWin32.CWin32Helper
            mobjIcons = New FTGraphics.CIcons
            mobjRedoImages = New CImages
            mobjUndoImages = New CImages
        Catch ex As Exception
        End Try
    End Sub

    '----------------------------------------------------------------
    Protected Overridable Sub Dispose(ByVal blnDisposing As Boolean)
        '----------------------------------------------------------------
        'Purposes: Handle destroying instances of anything created by 
        'this class
        '----------------------------------------------------------------
        On Error GoTo ErrorHandler
        ' This guard makes repeated Dispose calls do nothing after the first.
        If mblnDisposedValue = False Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod())
                    If blnDisposing Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "blnDisposing = True -> Explicitly called programmatically")
                    Else
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "blnDisposing = False -> Called by Garbage Collection via Finalize() method")
                    End If

                End If
            End If
            ' Handlers are detached before the fields are cleared, so controls that stay alive no
            ' longer call back into this instance.
            If mobjImageViewerForm IsNot Nothing Then
                RemoveHandler mobjImageViewerForm.FormClosed, AddressOf mobjImageViewerForm_FormClosed
                RemoveHandler mobjImageViewerForm.Resize, AddressOf mobjImageViewerForm_Resize
            End If
            If mobjImageViewerPicturebox IsNot Nothing Then
                RemoveHandler mobjImageViewerPicturebox.SizeChanged, AddressOf mobjImageViewerPicturebox_SizeChanged
            End If
            If mobjPreviewViewerForm IsNot Nothing Then
                RemoveHandler mobjPreviewViewerForm.Resize, AddressOf mobjPreviewViewerForm_Resize
            End If
            If mobjPreviewViewerPictureBox IsNot Nothing Then
                RemoveHandler mobjPreviewViewerPictureBox.SizeChanged, AddressOf mobjPreviewViewerPictureBox_SizeChanged
            End If
            If mobjMenu_FileClose IsNot Nothing Then
                RemoveHandler mobjMenu_FileClose.Click, AddressOf mnuFileClose_Click
            End If
            If mobjMenu_FileOpen IsNot Nothing Then
                RemoveHandler mobjMenu_FileOpen.Click, AddressOf mnuFileOpen_Click
            End If
            If mobjMenu_FileSave IsNot Nothing Then
                RemoveHandler mobjMenu_FileSave.Click, AddressOf mnuFileSave_Click
            End If
            If mobjMenu_FileSaveAs IsNot Nothing Then
                RemoveHandler mobjMenu_FileSaveAs.Click, AddressOf mnuFileSaveAs_Click
            End If
            If mobjMenu_EditCopy IsNot Nothing Then
                RemoveHandler mobjMenu_EditCopy.Click, AddressOf mnuEditCopy_Click
            End If
            If mobjMenu_EditFlipHorizontally IsNot Nothing Then
                RemoveHandler mobjMenu_EditFlipHorizontally.Click, AddressOf mnuEditFlipHorizontally_Click
            End If
            If mobjMenu_EditFlipVertically IsNot Nothing Then
                RemoveHandler mobjMenu_EditFlipVertically.Click, AddressOf mnuEditFlipVertically_Click
            End If
            If mobjMenu_EditFlipHorizontallyAndVertically IsNot Nothing Then
                RemoveHandler mobjMenu_EditFlipHorizontallyAndVertically.Click, AddressOf mnuEditFlipHorizontallyAndVertically_Click
            End If
            If mobjMenu_EditRedo IsNot Nothing Then
                RemoveHandler mobjMenu_EditRedo.Click, AddressOf mnuEditRedo_Click
            End If
            If mobjMenu_EditRotateRight90 IsNot Nothing Then
                RemoveHandler mobjMenu_EditRotateRight90.Click, AddressOf mnuEditRotateRight90_Click
            End If
            If mobjMenu_EditRotateRight270 IsNot Nothing Then
                RemoveHandler mobjMenu_EditRotateRight270.Click, AddressOf mnuEditRotateRight270_Click
            End If
            If mobjMenu_EditRotateLeft90 IsNot Nothing Then
                RemoveHandler mobjMenu_EditRotateLeft90.Click, AddressOf mnuEditRotateLeft90_Click
            End If
            If mobjMenu_EditRotateLeft180 IsNot Nothing Then
                RemoveHandler mobjMenu_EditRotateLeft180.Click, AddressOf mnuEditRotateLeft180_Click
            End If
            If mobjMenu_EditRotateLeft270 IsNot Nothing Then
                RemoveHandler mobjMenu_EditRotateLeft270.Click, AddressOf mnuEditRotateLeft270_Click
            End If
            If mobjMenu_EditTrim IsNot Nothing Then
                RemoveHandler mobjMenu_EditTrim.Click, AddressOf mnuEditTrim_Click
            End If
            If mobjMenu_EditUndo IsNot Nothing Then
                RemoveHandler mobjMenu_EditUndo.Click, AddressOf mnuEditUndo_Click
            End If

            mobjMenuStrip = Nothing
            mobjMenu_File = Nothing                'Main menu
            mobjMenu_FileOpen = Nothing            'File -> Open
            mobjMenu_FileDiv1 = Nothing
            mobjMenu_FileSave = Nothing            'File -> Save
            mobjMenu_FileSaveAs = Nothing          'File -> Save As...
            mobjMenu_FileDiv2 = Nothing
            mobjMenu_FileClose = Nothing           'File -> Close
            mobjMenu_Edit = Nothing                'Main menu
            mobjMenu_EditCopy = Nothing            'Edit -> Copy
            mobjMenu_EditUndo = Nothing            'Edit -> Undo
            mobjMenu_EditRedo = Nothing            'Edit -> Redo
            mobjMenu_EditDiv1 = Nothing
            mobjMenu_EditFlip = Nothing
            mobjMenu_EditFlipHorizontally = Nothing
            mobjMenu_EditFlipVertically = Nothing
            mobjMenu_EditFlipHorizontallyAndVertically = Nothing
            mobjMenu_EditRotate = Nothing          'Edit -> Rotate
            mobjMenu_EditRotateRight90 = Nothing
            mobjMenu_EditRotateRight180 = Nothing
            mobjMenu_EditRotateRight270 = Nothing
            mobjMenu_EditRotateDiv1 = Nothing
            mobjMenu_EditRotateLeft90 = Nothing
            mobjMenu_EditRotateLeft180 = Nothing
            mobjMenu_EditRotateLeft270 = Nothing
            mobjMenu_EditTrim = Nothing

            If blnDisposing Then
                If mobjPreviewViewerForm IsNot Nothing Then mobjPreviewViewerForm.Dispose()
                If mobjImageViewerForm IsNot Nothing Then mobjImageViewerForm.Dispose()
            End If

            mobjPreviewViewerPictureBox = Nothing
            mobjPreviewViewerPanel = Nothing
            mobjPreviewViewerForm = Nothing

            mobjImageViewerPicturebox = Nothing
            mobjImageViewerPanel = Nothing
            mobjImageViewerForm = Nothing

            mobjIcons = Nothing
            mobjFTWin32 = Nothing
            mobjRunSettings = Nothing
            mobjUndoImages = Nothing
            mobjRedoImages = Nothing
            mobjCurrentImageInViewer = Nothing
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod())

                End If
            End If
            mobjDiagnostics = Nothing
        End If
        ' This is set even when a release step failed, so a second Dispose does not retry.
        mblnDisposedValue = True
        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

            End If
        End If
        ' Execution resumes after the failing line, so one failure does not stop the remaining
        ' references from being released. The error is recorded only when tracing is on.
        Resume Next
    End Sub

    '----------------------------------------------------------------
    Public Sub Dispose() Implements IDisposable.Dispose
        '----------------------------------------------------------------
        'Purpose:
        '----------------------------------------------------------------
        Dispose(True)
        ' This is the standard IDisposable pattern. After explicit disposal the garbage collector
        ' does not need to finalize this object.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#Region "PUBLIC METHODS"
    '----------------------------------------------------------------
    Public Function BorderImage(ByVal venmTargetImageType As genmTargetImageType, ByVal venmImagePreviewSpeed As genmImagePreviewSpeed, ByVal intBorderSize As Integer, _
        ByVal intRgbRed As Integer, ByVal intRgbGreen As Integer, ByVal intRgbBlue As Integer, ByVal intTargetWait As Integer, Optional ByVal strSourceFile As String = "", _
        Optional ByVal strdestinationFilse As String = "", Optional ByRef strReturnErr As String = "") As Boolean
        '----------------------------------------------------------------
        'Either the image in the viewer or a file specified by the user
        'can be bordered. If the source file is this function 
        'automatically open it in the viewer. Then, once the image has 
        'been bordered save it to the destination file specified by the
        'user.
        '----------------------------------------------------------------
        On Error GoTo ErrorHandler
        Dim obmpCurrentImage As Image = Nothing
        Dim obmpNewImage As Image = Nothing
        Dim opctPicturebox As PictureBox = Nothing
        Dim orectDest As Rectangle
        Dim intNewHeight As Integer = 0
        Dim intNewWidth As Integer = 0
        Dim intLeft As Integer = 0
        Dim intTop As Integer = 0
        Dim objColor As Color = Color.Black
        On Error GoTo ErrorHandler
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod())

            End If
        End If
        ' Every early exit returns False unless a later line sets the result.
        BorderImage = False

        ' In file mode the source is loaded into a separate picture box, bordered and saved to the
        ' destination. The viewer image is not changed.
        If venmTargetImageType = genmTargetImageType.File Then
            If FileIsAvailable(strSourceFile, intTargetWait, strReturnErr) = False Then
                ' A default message is supplied only when the availability check failed without
                ' giving one.
                If strReturnErr = "" Then
                    strReturnErr = "Unable to border the image because no image is open."

                End If
                GoTo CleanExit
            End If
            'Place the image in a hidden picturebox:
            opctPicturebox = CreatePicturebox(venmTargetImageType, venmImagePreviewSpeed)
            opctPicturebox.Load(strSourceFile)

            'Update the preview picturebox in the viewer if necessary:
            UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, True)
        Else
            If mobjImageViewerPicturebox Is Nothing Then
                strReturnErr = "Unable to border the image because no image is open."
                GoTo CleanExit
            End If
            If mobjImageViewerPicturebox.Image IsNot Nothing Then
                opctPicturebox = mobjImageViewerPicturebox

            Else
                ' The viewer has a picture box but no image, so the viewer image is closed
                ' (prompting if dirty) and False is returned.
                Call CloseImage(True, False)
                strReturnErr = "No available image."
                GoTo CleanExit
            End If
        End If


        obmpCurrentImage = opctPicturebox.Image
        ' Alpha 255 makes the border opaque. Each RGB argument must be 0 to 255, otherwise
        ' FromArgb throws and the function returns False through the error handler.
        objColor = Color.FromArgb(255, intRgbRed, intRgbGreen, intRgbBlue)

        'Set the vars for a graphics object:
        intNewHeight = obmpCurrentImage.Height + (2 * intBorderSize)
        ' The border is added on every side, so each dimension grows by twice its size. For
        ' example, a 100 x 50 image with a 5 pixel border becomes 110 x 60, and the source is
        ' drawn at (5, 5).
        intNewWidth = obmpCurrentImage.Width + (2 * intBorderSize)
        intTop = intBorderSize 'Stating position of the y coordinate of the image to be placed in the new image.
        intLeft = intBorderSize 'Starting position of the x coordinate of the image to be placed in the new image.

        ' Bitmap(width, height) creates a 32bpp ARGB image whatever the source format was. It
        ' throws if either size is zero or negative, for example a border of -60 on a 100 pixel
        ' wide image, and the error handler then returns False.
        obmpNewImage = New Bitmap(intNewWidth, intNewHeight)
        orectDest = New Rectangle(intLeft, intTop, obmpCurrentImage.Width, obmpCurrentImage.Height)

        If obmpNewImage Is Nothing Then
            strReturnErr = "Border image failed."
            GoTo CleanExit
        End If


        Using g As Graphics = Graphics.FromImage(obmpNewImage)
            ' The whole canvas is filled with the border colour before the source is drawn over
            ' the interior, so only the margin keeps it. Where the source has transparent pixels
            ' the border colour shows through them, because DrawImage blends onto this fill.
            g.Clear(objColor)
            Using wrapMode As New System.Drawing.Imaging.ImageAttributes
            ' TileFlipXY mirrors the source at its edges during sampling, so high-quality
            ' interpolation does not blend edge pixels with transparent pixels from outside the
            ' source rectangle.
            wrapMode.SetWrapMode(Drawing2D.WrapMode.TileFlipXY)
            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            ' The source rectangle is the full source and the destination is the same size, so the
            ' image is copied 1:1 at the border offset without scaling.
            g.DrawImage(obmpCurrentImage, orectDest, 0, 0, obmpCurrentImage.Width, obmpCurrentImage.Height, GraphicsUnit.Pixel, wrapMode)
            End Using
        End Using


        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "A [" & intBorderSize & "] pixels border was successfully added.")
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The origanl image: width [" & obmpCurrentImage.Width & "] pixels, height [" & obmpCurrentImage.Height & "] pixels.")
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The New image: width [" & obmpNewImage.Width & "] pixels, height [" & obmpNewImage.Height & "] pixels.")

            End If
        End If

        opctPicturebox.Image = obmpNewImage
        obmpCurrentImage.Dispose()

        'Update the preview picturebox in the viewer if necessary:
        UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, False)

        If venmTargetImageType = genmTargetImageType.File Then
            ' In file mode the result is whatever SaveImage returns, so a failed save makes
            ' bordering fail.
            BorderImage = SaveImage(venmTargetImageType, strSourceFile, strdestinationFilse, strReturnErr)
        Else
            BorderImage = True
        End If
CleanExit:
        'We don't consider errors in the CleanExit code to be significant since we've already
        'bordered the image and will return a success or failure value regardless of issues in 
        'the CleanExit...so ignore errors.
        On Error Resume Next
        'If we had to open a file (i.e. we opened the source file in the image viewer) then close the file
        'in the image viewer using "silent" values (i.e. no saving, no prompts, etc.). Leave the image 
        'viewer itself open so the end user can see the bordered image:
        If venmTargetImageType = genmTargetImageType.File Then
            'Now close the image in the viewer completely:
            If mobjPreviewViewerForm IsNot Nothing Then
                ' In file mode the preview form is closed and released on every exit path,
                ' including early failures and errors.
                mobjPreviewViewerForm.Close()
                mobjPreviewViewerForm = Nothing

            End If
            mobjPreviewViewerPictureBox = Nothing
        End If

        obmpCurrentImage = Nothing
        opctPicturebox = Nothing
        obmpNewImage = Nothing
        orectDest = Nothing
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod())

            End If
        End If
        Exit Function
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

            End If
        End If
        ' Any runtime error goes to the cleanup. The result stays False unless it was already
        ' assigned.
        Resume CleanExit
    End Function

    '----------------------------------------------------------------
    Public Function CloseImage(Optional ByVal blnPromptForDirtySave As Boolean = True, Optional ByVal blnAutoSave As Boolean = False, Optional ByRef strReturnErr As String = "", Optional ByVal blnCloseImageViewer As Boolean = True) As Boolean
        '----------------------------------------------------------------
        'Purpose  : This function is responsible for determining if the 
        '           currently open and active image is dirty (changed) 
        '           and if it is it asks the user if they want to save it or not.
        '           If blnAutoSave argument is True then the file is saved to its 
        '           current location.  If the use chooses not to save the file or
        '           the file is not dirty then the file is closed.
        'Notes: By default, closes the current image and the image viewer, but the 
        'fourth optional parameter lets the caller close the current image but leave
        'the image viewer open.
        '----------------------------------------------------------------
        Dim msgResults As MsgBoxResult
        Dim blnCleaExitVar As Boolean = False

        On Error GoTo ErrorHandler
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod())

            End If
        End If
        ' This flag is True only while CloseImage runs. CleanExit clears it on every path,
        ' including Cancel.
        mblnCloseSavedHandled = True

        ' With no image open the result is True, but the clearing and viewer teardown below still
        ' run.
        If IsImageOpen() = False Then
            blnCleaExitVar = True

        Else
            'Check if the image has been modified since the last save and if it
            'it has ask the user if they want to save it:
            If mblnDirty = True Then
                If blnPromptForDirtySave = True Then
                    msgResults = MsgBox("Do you want to save changes to the open image?", MsgBoxStyle.OkCancel Or MsgBoxStyle.ApplicationModal Or MsgBoxStyle.Exclamation Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.Exclamation, "Foxtrot")
                    If msgResults = MsgBoxResult.Yes Then
                        If SaveImage(genmTargetImageType.Viewer, "", "", "") = False Then
                            GoTo CleanExit
                        End If
                    End If
                    ' Cancel leaves the image, the dirty flag and the viewer untouched and returns
                    ' False. No falls through and closes without saving.
                    If msgResults = MsgBoxResult.Cancel Then
                        GoTo CleanExit
                    End If
                Else
                    ' With prompting off, blnAutoSave alone decides between saving and silently
                    ' discarding changes.
                    If blnAutoSave = True Then
                        SaveImage(genmTargetImageType.Viewer, "", "", "")
                    End If
                End If
            End If

            If blnCloseImageViewer Then
                'Now close the image viewer form if it is currently open:
                If mobjImageViewerForm IsNot Nothing Then
                    mobjImageViewerForm.Close()
                    ' A zero handle tells subscribers that the viewer form is gone.
                    RaiseEvent ImageViewerFormHandleChanged(IntPtr.Zero)    'Pass 0 handle value to class user.
                End If
            End If

            blnCleaExitVar = True

        End If
        'Clear the image viewer picturebox so there is no memory bloat:
        If mobjImageViewerForm IsNot Nothing Then
            ' The undo and redo history belong to the image being closed, so they are cleared
            ' together with it.
            If mobjCurrentImageInViewer IsNot Nothing Then
                If mobjCurrentImageInViewer.Image IsNot Nothing Then
                    mobjCurrentImageInViewer.Image = Nothing
                    mobjUndoImages.Clear()
                    mobjRedoImages.Clear()
                    'Disable the undo and redo menu options as there is
                    'nothing to undo or redo:
                    mobjMenu_EditUndo.Enabled = False
                    mobjMenu_EditRedo.Enabled = False

                End If
            End If
        End If
        'Reset the dirty flag:
        mblnDirty = False

        If mobjImageViewerForm IsNot Nothing Then
            ' The title is restored to the plain viewer text once no image is shown.
            mobjImageViewerForm.Text = mstrVIEWER_FORM_TEXT

        End If

        ' When the viewer is closed, the form is closed here if it is still open and the
        ' references are dropped. Otherwise the panel and form stay for reuse, and a new picture box must be
        ' created before the next image is shown.
        If blnCloseImageViewer Then
            If mobjImageViewerForm IsNot Nothing AndAlso Not mobjImageViewerForm.IsDisposed Then
                mobjImageViewerForm.Close()
            End If
            mobjImageViewerPicturebox = Nothing
            mobjImageViewerPanel = Nothing
            mobjImageViewerForm = Nothing
            RaiseEvent ImageViewerFormHandleChanged(IntPtr.Zero)  'Pass 0 handle value to class user.
        Else
            If mobjImageViewerPanel IsNot Nothing Then
                ' The picture box is detached from the panel before it is disposed, so the panel
                ' holds no disposed control.
                mobjImageViewerPanel.Controls.Remove(mobjImageViewerPicturebox)
            End If
            If mobjImageViewerPicturebox IsNot Nothing Then
                mobjImageViewerPicturebox.Dispose()
                mobjImageViewerPicturebox = Nothing
            End If
        End If

CleanExit:
        'We really don't care of we have errors in the CleanExit code...we've already closed the image viewer
        'and will return a success or failure value regardless of issues in the CleanExit...so ignore errors.
        On Error Resume Next
        mblnCloseSavedHandled = False
        CloseImage = blnCleaExitVar
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod())

            End If
        End If
        Exit Function
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

            End If
        End If
        ' Errors do not stop the close. Execution continues with the statement after the one that
        ' failed, so the remaining close steps still run.
        Resume Next
    End Function
#End Region

End Class
