' Trims rows and columns of one uniform background colour from the edges of an image. The image is
' either loaded from a file into a temporary preview picture box or is the one already shown in
' the image viewer. TrimImage gets its picture box from CreatePicturebox in the file case, scans a
' private bitmap copy on each requested side, draws the remaining rectangle into a new bitmap and
' swaps it into the picture box. For files the result is then saved and the preview form is torn
' down, while the viewer's picture box keeps the trimmed image. CreatePicturebox builds the viewer
' form, menu and panel once and reuses them, builds a new preview form on every call, and shares
' its form, panel, picture box and menu fields with ApplyState and AutoSizeForm.
Option Strict On
Option Explicit On

Imports FTWin32

Partial Public Class CTarget_Images

#Region "API - Methods"

    ''' -----------------------------------------------------------------
    ''' <summary>
    ''' Trim image
    ''' </summary>
    ''' -----------------------------------------------------------------
    Public Function TrimImage(venmTargetImageType As GalvoTra.genmTargetImageType, venmImagePreviewSpeed As GalvoTra.genmImagePreviewSpeed, venmBasedOnType As GalvoTra.genmTrimImageBasedOnType, blnTrimTop As Boolean, blnTrimBottom As Boolean, blnTrimLeft As Boolean, blnTrimRight As Boolean, intTargetWait As Integer, Optional strSourceFile As String = "", Optional strDestinationFile As String = "", Optional ByRef strReturnErr As String = "") As Boolean
        ' Returns True only when the trimmed bitmap reached the picture box and, in the file case,
        ' SaveImage also reported success. Every failure path, including runtime errors, ends at
        ' Cleanup with blnTrimmed still False. The four side flags are independent, so any
        ' combination may be trimmed; with none set, the image is redrawn at full size and, for
        ' files, saved unchanged.
        Dim objPicturebox As PictureBox = Nothing
        Dim blnTrimmed As Boolean = False
        Dim objImage As Image = Nothing
        Dim objTempBitmap As Bitmap = Nothing
        ' Default comparison colour, kept when venmBasedOnType matches none of the cases below.
        Dim intBackgroundArgb As Integer = Color.White.ToArgb
        Dim lngY As Integer = 0
        Dim lngX As Integer = 0
        Dim blnContinue As Boolean = False
        ' The four counters hold how many whole rows or columns, counted inward from each edge,
        ' contain only the background colour; they become the crop offsets and the size
        ' reductions.
        Dim lngTopTrime As Integer = 0
        Dim lngBottomTrime As Integer = 0
        Dim lngLeftTrime As Integer = 0
        Dim lngRightTrime As Integer = 0
        Dim objTrimmedRect As New Rectangle
        Dim objTrimmedBitmap As Bitmap = Nothing
        Dim objReplacedImage As Image = Nothing
        Dim intErrNumber As Integer
        Dim strErrDescription As String

' Any runtime error jumps to ErrorHandler, which traces it and rejoins the same Cleanup as the
' normal path, so resources are released and False is returned.
On Error GoTo ErrorHandler

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.genmTraceLineColorBlack)
            End If
        End If

        ' File mode works on a freshly created preview picture box; every other target type works
        ' on the image already open in the viewer.
        If venmTargetImageType = GalvoTra.genmTargetImageType.genmTargetImageTypeFile Then
            ' FileIsAvailable is given intTargetWait and may fill strReturnErr itself; the generic
            ' message below is used only when it left the text empty.
            If Not FileIsAvailable(strSourceFile, intTargetWait, strReturnErr) Then

                If strReturnErr = "" Then
                    strReturnErr = "Unable to trim the image because no image is open."
                End If

                GoTo Cleanup

            End If

            ' The file type is not the viewer type, so CreatePicturebox builds a new preview form
            ' and picture box here, and Load then reads the file into that picture box's Image.
            objPicturebox = CreatePicturebox(venmTargetImageType, venmImagePreviewSpeed)
            objPicturebox.Load(strSourceFile)

            ' UpdatePreviewImage is called with True before the pixels change and again with False
            ' once the trimmed image is in place.
            Call UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, True)

        Else
            ' Viewer mode needs the shared picture box from an earlier CreatePicturebox call with
            ' an image already in it; when the picture box exists but is empty, CloseImage is
            ' called before the error is returned.
            If mobjImageViewerPicturebox Is Nothing Then
                strReturnErr = "Unable to trim the image because no image is open."
                GoTo Cleanup
            Else
                If Not (mobjImageViewerPicturebox.Image Is Nothing) Then
                    objPicturebox = mobjImageViewerPicturebox
                Else
                    Call CloseImage(True, False, "", True)
                    strReturnErr = "No available image."
                    GoTo Cleanup
                End If
            End If

        End If

        ' objImage keeps the displayed image as the source for the final DrawImage, while
        ' objTempBitmap is an independent copy used only for GetPixel scanning and disposed in
        ' Cleanup.
        objImage = objPicturebox.Image
        objTempBitmap = New Bitmap(objImage)

        ' The background is either sampled from one corner pixel or fixed to pure white or black.
        ' For example, TopRightCorner on a 200 by 100 bitmap reads pixel (199, 0).
        Select Case venmBasedOnType
            Case GalvoTra.genmTrimImageBasedOnType.genmTrimImageBasedOnTypeTopLeftCorner
                intBackgroundArgb = objTempBitmap.GetPixel(0, 0).ToArgb
            Case GalvoTra.genmTrimImageBasedOnType.genmTrimImageBasedOnTypeTopRightCorner
                intBackgroundArgb = objTempBitmap.GetPixel(objTempBitmap.Width - 1, 0).ToArgb
            Case GalvoTra.genmTrimImageBasedOnType.genmTrimImageBasedOnTypeBottomLeftCorner
                intBackgroundArgb = objTempBitmap.GetPixel(0, objTempBitmap.Height - 1).ToArgb
            Case GalvoTra.genmTrimImageBasedOnType.genmTrimImageBasedOnTypeBottomRightCorner
                intBackgroundArgb = objTempBitmap.GetPixel(objTempBitmap.Width - 1, objTempBitmap.Height - 1).ToArgb
            Case GalvoTra.genmTrimImageBasedOnType.genmTrimImageBasedOnTypeWhite
                intBackgroundArgb = Color.White.ToArgb
            Case GalvoTra.genmTrimImageBasedOnType.genmTrimImageBasedOnTypeBlack
                intBackgroundArgb = Color.Black.ToArgb
        End Select

        ' Scans rows from the top. A row counts toward the trim only if every pixel equals
        ' intBackgroundArgb exactly, alpha included, so a single off-colour pixel stops the scan.
        ' For example, if rows 0 to 2 are all background and row 3 has one dark pixel, lngTopTrime
        ' ends at 3.
        If blnTrimTop Then
            blnContinue = False
            ' The loops count from 1 and subtract 1 when reading, so GetPixel sees zero-based
            ' coordinates from 0 to Width-1 and 0 to Height-1.
            For lngY = 1 To objTempBitmap.Height
                For lngX = 1 To objTempBitmap.Width
                    If objTempBitmap.GetPixel(lngX - 1, lngY - 1).ToArgb <> intBackgroundArgb Then
                        blnContinue = True
                        Exit For
                    End If
                Next
                If blnContinue Then
                    Exit For
                End If
                lngTopTrime += 1
            Next
        End If

        ' Same test as the top scan, but walking upward from the last row. It is independent of
        ' the top count, so on an image that is entirely background both counts reach the full
        ' height.
        If blnTrimBottom Then
            blnContinue = False
            For lngY = objTempBitmap.Height To 1 Step -1
                For lngX = 1 To objTempBitmap.Width
                    If objTempBitmap.GetPixel(lngX - 1, lngY - 1).ToArgb <> intBackgroundArgb Then
                        blnContinue = True
                        Exit For
                    End If
                Next
                If blnContinue Then
                    Exit For
                End If
                lngBottomTrime += 1
            Next
        End If

        ' Columns are scanned over the full height, including rows the top and bottom scans
        ' remove; those rows are all background, so they never end a column scan early.
        If blnTrimLeft Then
            blnContinue = False
            For lngX = 1 To objTempBitmap.Width
                For lngY = 1 To objTempBitmap.Height
                    If objTempBitmap.GetPixel(lngX - 1, lngY - 1).ToArgb <> intBackgroundArgb Then
                        blnContinue = True
                        Exit For
                    End If
                Next
                If blnContinue Then
                    Exit For
                End If
                lngLeftTrime += 1
            Next
        End If

        ' Mirrors the left scan, walking leftward from the last column.
        If blnTrimRight Then
            blnContinue = False
            For lngX = objTempBitmap.Width To 1 Step -1
                For lngY = 1 To objTempBitmap.Height
                    If objTempBitmap.GetPixel(lngX - 1, lngY - 1).ToArgb <> intBackgroundArgb Then
                        blnContinue = True
                        Exit For
                    End If
                Next
                If blnContinue Then
                    Exit For
                End If
                lngRightTrime += 1
            Next
        End If

        ' The kept area starts after the left and top trims and shrinks by both counts on each
        ' axis. For example, a 100 by 50 image with left 4, right 6, top 3 and bottom 2 gives
        ' Rectangle(4, 3, 90, 45).
        objTrimmedRect = New Rectangle(lngLeftTrime, lngTopTrime, objTempBitmap.Width - lngLeftTrime - lngRightTrime, objTempBitmap.Height - lngTopTrime - lngBottomTrime)

        ' When the image is all background and opposite sides are both trimmed, or one side
        ' consumes the whole image, the width or height here is zero or negative. The Bitmap
        ' constructor then throws, and the error path returns False without touching the picture
        ' box.
        objTrimmedBitmap = New Bitmap(objTrimmedRect.Width, objTrimmedRect.Height)

        If objTrimmedBitmap Is Nothing Then
            strReturnErr = "The crop image failed."
        Else
            Using g As Graphics = Graphics.FromImage(objTrimmedBitmap)
                ' Copies only the objTrimmedRect area of the original image to the new bitmap's
                ' origin, in pixel units, so the result has exactly the trimmed size.
                g.DrawImage(objImage, New Rectangle(0, 0, objTrimmedRect.Width, objTrimmedRect.Height), objTrimmedRect, GraphicsUnit.Pixel)
                objImage = objTrimmedBitmap
            End Using

            ' Order matters here. The old image is drawn from before it is disposed, and it is
            ' detached from the picture box before disposal so the control never paints a disposed
            ' image. The new bitmap now belongs to the picture box, which is why Cleanup does not
            ' dispose it.
            objReplacedImage = objPicturebox.Image
            objPicturebox.Image = objImage
            objReplacedImage.Dispose()

            Call UpdatePreviewImage(venmTargetImageType, venmImagePreviewSpeed, False)

            ' Only the file case writes the result, through SaveImage with strSourceFile and
            ' strDestinationFile. Its success becomes the return value, and its message goes into
            ' strReturnErr.
            If venmTargetImageType = GalvoTra.genmTargetImageType.genmTargetImageTypeFile Then
                blnTrimmed = SaveImage(venmTargetImageType, strSourceFile, strDestinationFile, strReturnErr)
            Else
                blnTrimmed = True
            End If
        End If

Cleanup:
On Error Resume Next

        ' In file mode the preview form exists only for this call, so it is closed and both fields
        ' are cleared; the next call builds a fresh one through CreatePicturebox.
        If venmTargetImageType = GalvoTra.genmTargetImageType.genmTargetImageTypeFile Then
            If Not (mobjPreviewViewerForm Is Nothing) Then
                Call mobjPreviewViewerForm.Close()
                mobjPreviewViewerForm = Nothing
            End If
            mobjPreviewViewerPictureBox = Nothing
        End If

        ' Only the scan copy is disposed here. objImage and objPicturebox are merely references,
        ' so they are cleared rather than disposed.
        If Not (objTempBitmap Is Nothing) Then
            objTempBitmap.Dispose()
        End If

        objImage = Nothing
        objPicturebox = Nothing

        TrimImage = blnTrimmed

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.genmTraceLineColorBlack)
            End If
        End If

        Exit Function

' The error is recorded only in the trace and strReturnErr is not filled here, so a caller can
' receive False with an empty message.
ErrorHandler:

        intErrNumber = Err.Number
        strErrDescription = Err.Description

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.genmTraceLineColorRed)
            End If
        End If

        ' Control rejoins the normal exit path, so the preview form, scan bitmap and trace exit
        ' are handled the same way as after success.
        GoTo Cleanup

    End Function

#End Region

#Region "Support"

    ''' -----------------------------------------------------------------
    ''' <summary>
    ''' Apply state
    ''' </summary>
    ''' -----------------------------------------------------------------
    Private Sub ApplyState(blnImageOpen As Boolean)
        ' Sets the viewer menus and picture box to match whether an image is open. Save, Undo and
        ' Redo are switched off in both states, while Save As, Flip, Rotate and Trim follow
        ' blnImageOpen; Open, Close and Copy are left as they are.
        Dim intErrNumber As Integer
        Dim strErrDescription As String

' The handler resumes at the next statement, so a missing menu item or picture box skips only that
' assignment and the remaining ones still run.
On Error GoTo ErrorHandler

        mobjMenu_FileSave.Enabled = False
        mobjMenu_FileSaveAs.Enabled = blnImageOpen

        mobjMenu_EditUndo.Enabled = False
        mobjMenu_EditRedo.Enabled = False
        mobjMenu_EditFlip.Enabled = blnImageOpen
        mobjMenu_EditFlipHorizontally.Enabled = blnImageOpen
        mobjMenu_EditFlipVertically.Enabled = blnImageOpen
        mobjMenu_EditFlipHorizontallyAndVertically.Enabled = blnImageOpen
        mobjMenu_EditRotate.Enabled = blnImageOpen
        mobjMenu_EditRotateRight90.Enabled = blnImageOpen
        mobjMenu_EditRotateRight180.Enabled = blnImageOpen
        mobjMenu_EditRotateRight270.Enabled = blnImageOpen
        mobjMenu_EditRotateLeft90.Enabled = blnImageOpen
        mobjMenu_EditRotateLeft180.Enabled = blnImageOpen
        mobjMenu_EditRotateLeft270.Enabled = blnImageOpen

        mobjMenu_EditTrim.Enabled = blnImageOpen

        With mobjImageViewerPicturebox
            .Visible = blnImageOpen
            .Enabled = blnImageOpen
        End With

On Error Resume Next

        Exit Sub

ErrorHandler:

        intErrNumber = Err.Number
        strErrDescription = Err.Description

        Resume Next

    End Sub

    ''' -----------------------------------------------------------------
    ''' <summary>
    ''' Size form
    ''' </summary>
    ''' -----------------------------------------------------------------
    Private Sub AutoSizeForm()
        ' Fits the active viewer or preview form around its picture box. The viewer form is
        ' preferred when both exist, and nothing changes when neither exists.
        Dim intNewFormWidth As Integer = 0
        Dim intNewFormHeight As Integer = 0
        Dim intErrNumber As Integer
        Dim strErrDescription As String
On Error GoTo ErrorHandler

        If Not (mobjImageViewerForm Is Nothing) Then
            ' Form size minus client size gives the border and title bar allowance, and the height
            ' also adds the panel's Top, which is the menu strip height for the viewer and 0 for
            ' the preview. For example, a 1000 by 300 picture box with a 16 by 39 frame and a 24
            ' pixel menu gives 1016 by 363.
            intNewFormWidth = CInt(mobjImageViewerPicturebox.Width + (mobjImageViewerForm.Width - mobjImageViewerForm.ClientSize.Width))
            intNewFormHeight = CInt(mobjImageViewerPanel.Top + mobjImageViewerPicturebox.Height + (mobjImageViewerForm.Height - mobjImageViewerForm.ClientSize.Height))
        ElseIf Not (mobjPreviewViewerForm Is Nothing) Then
            intNewFormWidth = CInt(mobjPreviewViewerPictureBox.Width + (mobjPreviewViewerForm.Width - mobjPreviewViewerForm.ClientSize.Width))
            intNewFormHeight = CInt(mobjPreviewViewerPanel.Top + mobjPreviewViewerPictureBox.Height + (mobjPreviewViewerForm.Height - mobjPreviewViewerForm.ClientSize.Height))
        Else
            GoTo Cleanup
        End If

        ' Clamps each dimension to the range 240 through 800, so the example above becomes 800 by
        ' 363. The lower limit matches the forms' MinimumSize.
        intNewFormWidth = Math.Min(intNewFormWidth, 800)
        intNewFormHeight = Math.Min(intNewFormHeight, 800)
        intNewFormWidth = Math.Max(intNewFormWidth, 240)
        intNewFormHeight = Math.Max(intNewFormHeight, 240)

        ' Applies the size to the same form that was measured, using the same viewer-first order.
        If Not (mobjImageViewerForm Is Nothing) Then
            mobjImageViewerForm.Size = New Size(intNewFormWidth, intNewFormHeight)
        ElseIf Not (mobjPreviewViewerForm Is Nothing) Then
            mobjPreviewViewerForm.Size = New Size(intNewFormWidth, intNewFormHeight)
        End If

Cleanup:
On Error Resume Next

        Exit Sub

ErrorHandler:

        intErrNumber = Err.Number
        strErrDescription = Err.Description

        ' Execution continues after any error, so a value left at 0 by a failed measurement is
        ' still raised to 240 by the clamp before the size is applied.
        Resume Next

    End Sub

    ''' -----------------------------------------------------------------
    ''' <summary>
    ''' Create preview or image viewer picturebox
    ''' </summary>
    ''' <returns>PictureBox</returns>
    ''' -----------------------------------------------------------------
    Private Function CreatePicturebox(venmTargetImageType As GalvoTra.genmTargetImageType, venmImagePreviewSpeed As GalvoTra.genmImagePreviewSpeed) As PictureBox
        ' Returns the picture box an image should be loaded into. For the viewer type this is the
        ' shared viewer picture box, created with its panel, form and menu on first use and shown;
        ' for every other type it is a new preview picture box on a new preview form. Errors are
        ' traced and execution resumes at the next statement, so a failing step does not stop the
        ' rest of the setup.
        Dim objPicturebox As PictureBox = Nothing
        Dim intErrNumber As Integer
        Dim strErrDescription As String

On Error GoTo ErrorHandler

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.genmTraceLineColorBlack)
            End If
        End If

        ' The result starts as Nothing and is overwritten at the end with the chosen picture box.
        CreatePicturebox = objPicturebox

        ' Viewer objects persist across calls. Each one is created only while its field is
        ' Nothing, so repeated calls reuse the same picture box, panel and form.
        If venmTargetImageType = GalvoTra.genmTargetImageType.genmTargetImageTypeImageViewer Then
            If mobjImageViewerPicturebox Is Nothing Then
                mobjImageViewerPicturebox = New PictureBox

                With mobjImageViewerPicturebox
                    .BackColor = Color.Transparent
                    .SizeMode = PictureBoxSizeMode.AutoSize
                End With

            End If

            If mobjImageViewerPanel Is Nothing Then
                mobjImageViewerPanel = New Panel
                With mobjImageViewerPanel
                    .AutoScroll = True
                    .BackColor = Color.Transparent
                End With

            End If

            ' Records whether the form was made in this call, so the start position is set only
            ' once and a form the user has moved is not moved back.
            Dim blnFormCreated As Boolean = False

            If mobjImageViewerForm Is Nothing Then
                blnFormCreated = True
                mobjImageViewerForm = New Form
                ' A new viewer form also gets a new CImage holder for the current viewer image,
                ' starting with no image.
                mobjCurrentImageInViewer = New CImage
                mobjCurrentImageInViewer.Image = Nothing

                With mobjImageViewerForm
                    .Text = mstrVIEWER_FORM_TEXT
                    .FormBorderStyle = FormBorderStyle.Sizable
                    .MaximizeBox = False
                    .MinimizeBox = True
                    ' This 240 by 240 minimum is the same floor that AutoSizeForm applies.
                    .MinimumSize = New Size(240, 240)
                    .ShowInTaskbar = True
                    .Icon = mobjIcons.GetIcon("IMAGE_VIEWER")
                    .BackColor = Color.DimGray
                    ' mblnStayOnTop is read only when the viewer form is created.
                    If mblnStayOnTop Then
                        .TopMost = True
                    Else
                        .TopMost = False
                    End If

                    'Create menu
                    mobjMenuStrip = New MenuStrip
                    ' The menu strip and all its items, icons and Click handlers are built only
                    ' together with a new form, so each handler is attached once per form.
                    .Controls.Add(mobjMenuStrip)

                    'File
                    mobjMenu_File = New ToolStripMenuItem

                    With mobjMenu_File
                        .Text = "&File"
                        .Name = "mnuFile"
                        .ShowShortcutKeys = True
                    End With
                    mobjMenuStrip.Items.Add(CType(mobjMenu_File, System.Windows.Forms.ToolStripItem))

                    mobjMenu_FileOpen = New ToolStripMenuItem

                    With mobjMenu_FileOpen
                        .Text = "&Open..."
                        .Name = "mnuFileOpen"
                        .ShortcutKeys = CType(System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O, System.Windows.Forms.Keys)
                        .Image = mobjIcons.GetIcon("GENERIC_OPEN").ToBitmap
                        AddHandler .Click, AddressOf mnuFileOpen_Click
                    End With
                    mobjMenu_File.DropDownItems.Add(CType(mobjMenu_FileOpen, System.Windows.Forms.ToolStripItem))

                    mobjMenu_FileDiv1 = New ToolStripSeparator

                    With mobjMenu_FileDiv1
                        .Text = "-"
                        .Name = "mnuFileDiv1"
                    End With
                    mobjMenu_File.DropDownItems.Add(CType(mobjMenu_FileDiv1, System.Windows.Forms.ToolStripItem))

                    mobjMenu_FileSave = New ToolStripMenuItem

                    With mobjMenu_FileSave
                        .Text = "&Save"
                        .Name = "mnuFileSave"
                        .ShortcutKeys = CType(System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S, System.Windows.Forms.Keys)
                        ' Save and Save As start disabled; ApplyState later enables only Save As
                        ' when an image is open.
                        .Enabled = False
                        .Image = mobjIcons.GetIcon("GENERIC_SAVE").ToBitmap
                        AddHandler .Click, AddressOf mnuFileSave_Click
                    End With
                    mobjMenu_File.DropDownItems.Add(CType(mobjMenu_FileSave, System.Windows.Forms.ToolStripItem))

                    mobjMenu_FileSaveAs = New ToolStripMenuItem

                    With mobjMenu_FileSaveAs
                        .Text = "Save &As..."
                        .Name = "mnuFileSaveAs"
                        .Enabled = False
                        .Image = mobjIcons.GetIcon("GENERIC_SAVEAS").ToBitmap
                        AddHandler .Click, AddressOf mnuFileSaveAs_Click
                    End With
                    mobjMenu_File.DropDownItems.Add(CType(mobjMenu_FileSaveAs, System.Windows.Forms.ToolStripItem))

                    mobjMenu_FileDiv2 = New ToolStripSeparator

                    With mobjMenu_FileDiv2
                        .Text = "-"
                        .Name = "mnuFileDiv2"
                    End With
                    mobjMenu_File.DropDownItems.Add(CType(mobjMenu_FileDiv2, System.Windows.Forms.ToolStripItem))

                    mobjMenu_FileClose = New ToolStripMenuItem

                    With mobjMenu_FileClose
                        .Text = "&Close"
                        .Name = "mnuFileClose"
                        AddHandler .Click, AddressOf mnuFileClose_Click
                    End With
                    mobjMenu_File.DropDownItems.Add(CType(mobjMenu_FileClose, System.Windows.Forms.ToolStripItem))

                    'Edit
                    mobjMenu_Edit = New ToolStripMenuItem

                    With mobjMenu_Edit
                        .Text = "&Edit"
                        .Name = "mnuEdit"
                        .ShowShortcutKeys = True
                    End With
                    mobjMenuStrip.Items.Add(CType(mobjMenu_Edit, System.Windows.Forms.ToolStripItem))

                    mobjMenu_EditCopy = New ToolStripMenuItem

                    With mobjMenu_EditCopy
                        .Text = "&Copy"
                        .Name = "mnuEditCopy"
                        .ShortcutKeys = CType(System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C, System.Windows.Forms.Keys)
                        .Image = mobjIcons.GetIcon("GENERIC_COPY").ToBitmap
                        AddHandler .Click, AddressOf mnuEditCopy_Click
                    End With
                    mobjMenu_Edit.DropDownItems.Add(CType(mobjMenu_EditCopy, System.Windows.Forms.ToolStripItem))

                    mobjMenu_EditUndo = New ToolStripMenuItem

                    With mobjMenu_EditUndo
                        .Text = "&Undo"
                        .Name = "mnuEditUndo"
                        .ShortcutKeys = CType(System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z, System.Windows.Forms.Keys)
                        .Image = mobjIcons.GetIcon("GENERIC_UNDO").ToBitmap
                        AddHandler .Click, AddressOf mnuEditUndo_Click
                    End With
                    mobjMenu_Edit.DropDownItems.Add(CType(mobjMenu_EditUndo, System.Windows.Forms.ToolStripItem))

                    mobjMenu_EditRedo = New ToolStripMenuItem

                    With mobjMenu_EditRedo
                        .Text = "&Redo"
                        .Name = "mnuEditRedo"
                        .ShortcutKeys = CType(System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y, System.Windows.Forms.Keys)
                        .Image = mobjIcons.GetIcon("GENERIC_REDO").ToBitmap
                        AddHandler .Click, AddressOf mnuEditRedo_Click
                    End With
                    mobjMenu_Edit.DropDownItems.Add(CType(mobjMenu_EditRedo, System.Windows.Forms.ToolStripItem))

                    mobjMenu_EditDiv1 = New ToolStripSeparator

                    With mobjMenu_EditDiv1
                        .Text = "-"
                        .Name = "mnuEditDiv1"
                    End With
                    mobjMenu_Edit.DropDownItems.Add(CType(mobjMenu_EditDiv1, System.Windows.Forms.ToolStripItem))

                    mobjMenu_EditFlip = New ToolStripMenuItem

                    With mobjMenu_EditFlip
                        .Text = "Flip"
                        .Name = "mnuEditFlip"
                        .Image = mobjIcons.GetIcon("ACTION_FLIPIMAGE").ToBitmap
                    End With
                    mobjMenu_Edit.DropDownItems.Add(CType(mobjMenu_EditFlip, System.Windows.Forms.ToolStripItem))

                    mobjMenu_EditFlipHorizontally = New ToolStripMenuItem

                    With mobjMenu_EditFlipHorizontally
                        .Text = "Horizontally"
                        .Name = "mnuEditFlipHorizontally"
                        AddHandler .Click, AddressOf mnuEditFlipHorizontally_Click
                    End With
                    mobjMenu_EditFlip.DropDownItems.Add(CType(mobjMenu_EditFlipHorizontally, System.Windows.Forms.ToolStripItem))

                    mobjMenu_EditFlipVertically = New ToolStripMenuItem

                    With mobjMenu_EditFlipVertically
                        .Text = "Vertically"
                        .Name = "mnuEditFlipVertically"
                        AddHandler .Click, AddressOf mnuEditFlipVertically_Click
                    End With
                    mobjMenu_EditFlip.DropDownItems.Add(CType(mobjMenu_EditFlipVertically, System.Windows.Forms.ToolStripItem))

                    mobjMenu_EditFlipHorizontallyAndVertically = New ToolStripMenuItem

                    With mobjMenu_EditFlipHorizontallyAndVertically
                        ' The doubled ampersand shows one literal & in the menu text, because a
                        ' single & marks the access key.
                        .Text = "Horizontally && Vertically"
                        .Name = "mnuEditFlipHorizontallyAndVertically"
                        AddHandler .Click, AddressOf mnuEditFlipHorizontallyAndVertically_Click
                    End With
                    mobjMenu_EditFlip.DropDownItems.Add(CType(mobjMenu_EditFlipHorizontallyAndVertically, System.Windows.Forms.ToolStripItem))

                    mobjMenu_EditRotate = New ToolStripMenuItem

                    With mobjMenu_EditRotate
                        .Text = "Rotate"
                        .Name = "mnuEditRotate"
                        .Image = mobjIcons.GetIcon("ACTION_ROTATEIMAGE").ToBitmap
                    End With
                    mobjMenu_Edit.DropDownItems.Add(CType(mobjMenu_EditRotate, System.Windows.Forms.ToolStripItem))

                    mobjMenu_EditRotateRight90 = New ToolStripMenuItem

                    With mobjMenu_EditRotateRight90
                        .Text = "Right 90°"
                        .Name = "mnuEditRotateRight90"
                        AddHandler .Click, AddressOf mnuEditRotateRight90_Click
                    End With
                    mobjMenu_EditRotate.DropDownItems.Add(CType(mobjMenu_EditRotateRight90, System.Windows.Forms.ToolStripItem))

                    mobjMenu_EditRotateRight180 = New ToolStripMenuItem

                    With mobjMenu_EditRotateRight180
                        .Text = "Right 180°"
                        .Name = "mnuEditRotateRight180"
                        AddHandler .Click, AddressOf mnuEditRotateRight180_Click
                    End With
                    mobjMenu_EditRotate.DropDownItems.Add(CType(mobjMenu_EditRotateRight180, System.Windows.Forms.ToolStripItem))

                    mobjMenu_EditRotateRight270 = New ToolStripMenuItem

                    With mobjMenu_EditRotateRight270
                        .Text = "Right 270°"
                        .Name = "mnuEditRotateRight270"
                        AddHandler .Click, AddressOf mnuEditRotateRight270_Click
                    End With
                    mobjMenu_EditRotate.DropDownItems.Add(CType(mobjMenu_EditRotateRight270, System.Windows.Forms.ToolStripItem))

                    mobjMenu_EditRotateDiv1 = New ToolStripSeparator

                    With mobjMenu_EditRotateDiv1
                        .Text = "-"
                        .Name = "mnuEditRotateDiv1"
                    End With
                    mobjMenu_EditRotate.DropDownItems.Add(CType(mobjMenu_EditRotateDiv1, System.Windows.Forms.ToolStripItem))

                    mobjMenu_EditRotateLeft90 = New ToolStripMenuItem

                    With mobjMenu_EditRotateLeft90
                        .Text = "Left 90°"
                        .Name = "mnuEditRotateLeft90"
                        AddHandler .Click, AddressOf mnuEditRotateLeft90_Click
                    End With
                    mobjMenu_EditRotate.DropDownItems.Add(CType(mobjMenu_EditRotateLeft90, System.Windows.Forms.ToolStripItem))

                    mobjMenu_EditRotateLeft180 = New ToolStripMenuItem

                    With mobjMenu_EditRotateLeft180
                        .Text = "Left 180°"
                        .Name = "mnuEditRotateLeft180"
                        AddHandler .Click, AddressOf mnuEditRotateLeft180_Click
                    End With
                    mobjMenu_EditRotate.DropDownItems.Add(CType(mobjMenu_EditRotateLeft180, System.Windows.Forms.ToolStripItem))

                    mobjMenu_EditRotateLeft270 = New ToolStripMenuItem

                    With mobjMenu_EditRotateLeft270
                        .Text = "Left 270°"
                        .Name = "mnuEditRotateLeft270"
                        AddHandler .Click, AddressOf mnuEditRotateLeft270_Click
                    End With
                    mobjMenu_EditRotate.DropDownItems.Add(CType(mobjMenu_EditRotateLeft270, System.Windows.Forms.ToolStripItem))

                    mobjMenu_EditTrim = New ToolStripMenuItem

                    With mobjMenu_EditTrim
                        .Text = "Trim"
                        .Name = "mnuEditTrim"
                        .Image = mobjIcons.GetIcon("ACTION_TRIMIMAGE").ToBitmap
                        AddHandler .Click, AddressOf mnuEditTrim_Click
                    End With
                    mobjMenu_Edit.DropDownItems.Add(CType(mobjMenu_EditTrim, System.Windows.Forms.ToolStripItem))

                    ' The panel's Top is set to the menu strip height so the strip does not cover
                    ' it, and AutoSizeForm adds that offset back when sizing the form.
                    .Controls.Add(CType(mobjImageViewerPanel, System.Windows.Forms.Control))

                    With mobjImageViewerPanel
                        .Top = mobjMenuStrip.Height
                        .Left = 0
                    End With
                End With

            End If

            ' Runs on every viewer call, placing the picture box inside the scrolling panel even
            ' when the form already existed.
            With mobjImageViewerPanel
                .Controls.Add(CType(mobjImageViewerPicturebox, System.Windows.Forms.Control))
            End With

            With mobjImageViewerForm
                If blnFormCreated Then
                    .StartPosition = FormStartPosition.Manual
                    .Location = New Drawing.Point(8, 8)
                End If

                .Show()

            End With

            ' While the run state is step, the whole menu strip is disabled so none of its
            ' commands can be used; any other state enables it.
            If mobjRunSettings.RunState = GalvoTra.genmRunState.genmRunStateStep Then
                mobjMenuStrip.Enabled = False
            Else
                mobjMenuStrip.Enabled = True
            End If

            mobjMenuStrip.Refresh()

            ' ResizeControls runs after the form is shown and the menu state is set; the preview
            ' branch also calls it.
            Call ResizeControls()

            objPicturebox = mobjImageViewerPicturebox

            ' The form's window handle is raised on every viewer call, not only when the form is
            ' new.
            RaiseEvent ImageViewerFormHandleChanged(mobjImageViewerForm.Handle)
        Else
            ' Preview objects are never reused: a new picture box, panel and form are made on each
            ' call and the fields are overwritten. TrimImage closes and clears the preview form in
            ' its Cleanup after each use.
            mobjPreviewViewerPictureBox = New PictureBox

            With mobjPreviewViewerPictureBox
                .BackColor = Color.Transparent
                .SizeMode = PictureBoxSizeMode.AutoSize
            End With

            mobjPreviewViewerPanel = New Panel
            With mobjPreviewViewerPanel
                .AutoScroll = True
                .BackColor = Color.Transparent
            End With

            mobjPreviewViewerForm = Nothing
            mobjPreviewViewerForm = New Form

            With mobjPreviewViewerForm
                .Text = mstrVIEWER_FORM_TEXT
                .FormBorderStyle = FormBorderStyle.Sizable
                .MaximizeBox = False
                .MinimizeBox = False
                .MinimumSize = New Size(240, 240)
                .ShowInTaskbar = True
                .Icon = mobjIcons.GetIcon("IMAGE_VIEWER")
                .BackColor = Color.DimGray
                ' The preview has no menu, so its panel and picture box sit at the client origin
                ' and AutoSizeForm adds nothing above the picture box.
                .Controls.Add(CType(mobjPreviewViewerPanel, System.Windows.Forms.Control))

                mobjPreviewViewerPanel.Controls.Add(CType(mobjPreviewViewerPictureBox, System.Windows.Forms.Control))

                With mobjPreviewViewerPanel
                    .Top = 0
                    .Left = 0
                End With

                With mobjPreviewViewerPictureBox
                    .Top = 0
                    .Left = 0
                End With

                .StartPosition = FormStartPosition.Manual
                .Location = New Drawing.Point(8, 8)

                ' At the fastest preview speed the form is built but never shown, so the image is
                ' loaded and edited without appearing on screen. At any other speed the preview is
                ' shown topmost with its close button disabled.
                If venmImagePreviewSpeed <> GalvoTra.genmImagePreviewSpeed.genmImagePreviewSpeedFastest Then

                    .TopMost = True

                    ' A failure to disable the close button is only traced; the preview is still
                    ' shown.
                    If Not mobjFTWin32.EnableCloseButton(mobjPreviewViewerForm.Handle, False) Then
                        If Not (mobjDiagnostics Is Nothing) Then
                            If mobjDiagnostics.IsTraceOn Then
                                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjFTWin32.EnableCloseButton(" & mobjPreviewViewerForm.Handle.ToString & ", False) -> Failed.", 0, 0, False, GalvoTra.genmTraceLineColor.genmTraceLineColorBlack, True, False)
                            End If
                        End If
                    End If

                    .Show()

                End If

                Call ResizeControls()

            End With

            objPicturebox = mobjPreviewViewerPictureBox

        End If

        ' Because errors resume at the next statement, this runs even after a failed step. It
        ' returns whichever picture box was assigned, or Nothing if none was.
        CreatePicturebox = objPicturebox

On Error Resume Next

        objPicturebox = Nothing

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.genmTraceLineColorBlack)
            End If
        End If

        Exit Function

ErrorHandler:

        intErrNumber = Err.Number
        strErrDescription = Err.Description

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.genmTraceLineColorRed)
            End If
        End If

        Resume Next

    End Function

#End Region

End Class
