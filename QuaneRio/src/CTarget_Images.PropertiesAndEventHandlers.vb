' Wires the image viewer and preview windows of CTarget_Images to the rest of the class.
' Properties hold run settings, the stay-on-top flag and a diagnostics object that is passed down
' to the undo and redo stores and the Win32 helper. Menu click handlers forward to the class's
' rotate, trim, undo, open, save and save-as routines, and rotate, trim and save name the image
' viewer as their target. Closing the viewer form goes through CloseImage. If CloseImage succeeds,
' the current image and both undo and redo histories are cleared, and listeners get IntPtr.Zero
' through ImageViewerFormHandleChanged. Resize and size-change events on both forms lay out the
' controls again.
Imports FTCollection
Imports JalriRel
Imports EvlaRo
Imports GalvoTra
Imports FTGraphics
Imports FTTimer
Imports FTWin32
Imports System.Reflection


Partial Public Class CTarget_Images

    ''' <summary>
    ''' Set to True only while FormClosing is running CloseImage. A second closing request that
    ''' arrives in that window with mblnCloseSavedHandled set is cancelled.
    ''' </summary>
    Private mblnPopUpClose As Boolean

#Region "Environment Properties"
    ''' <summary>
    ''' Dveloper can turn on this while debuggng my intercept your calls to 
    ''' turn on TopMost to be false.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property StayOntop() As Boolean
        Get
            Return mblnStayOnTop
        End Get
        Set(ByVal Value As Boolean)
            mblnStayOnTop = Value
        End Set
    End Property

    'Diagnostices object for tracing
    ''' <summary>
    ''' Pass in a CDiag object to allow this class to log logic steps and trace its own internal code.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Diagnostics() As CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(ByVal Value As CDiag)
            ' Assigning Nothing only clears this field, so the sub objects keep whatever
            ' diagnostics they were given before.
            mobjDiagnostics = Value
            If mobjDiagnostics IsNot Nothing Then
                'Since this object does not instanciate any sub objects, 
                ' pass in the diagnostices object to other sub objects.
                mobjUndoImages.Diagnostics = mobjDiagnostics
                mobjRedoImages.Diagnostics = mobjDiagnostics
                ' An existing diagnostics object on the Win32 helper is kept. It is only filled in
                ' when the helper has none.
                If mobjFTWin32.Diagnostics Is Nothing Then
                    mobjFTWin32.Diagnostics = Diagnostics
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Signature for handle-change notifications. The handlers below only ever pass IntPtr.Zero,
    ''' and they send it when the viewer form closes.
    ''' </summary>
    Public Delegate Sub ImageViewerFormHandleChangedEventHandler(ByVal hwndImageViewerForm As IntPtr)

    Public Property RunSettings() As CRunSettings
        Get
            Return mobjRunSettings
        End Get
        Set(ByVal Value As CRunSettings)
            mobjRunSettings = Value
        End Set
    End Property


#End Region

#Region "Private Event Code"
    Private Sub mnuEditRotateLeft90_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error GoTo ErrorHandler
        Dim strReturnErr As String = ""

        ' strReturnErr is filled by the call but is not read afterwards.
        RotateImage(genmTargetImageType.enmImageViewer,
                    genmImagePreviewSpeed.enmImagePreviewSpeedNormal,
                    genmRotateImageType.enmCustomAngle, 0, 0, "", "", strReturnErr)

        ' Turning off the GoTo handler here means a failure while exiting cannot jump into
        ' ErrorHandler.
        On Error Resume Next
        Exit Sub
' The error number and text are only copied into locals. Resume Next then carries on at the
' statement after the one that failed, so the failure is never reported to the user.
ErrorHandler:
        Dim lngErrNumber As Int32 = Err.Number
        Dim strErrorDescription As String = Err.Description
        Resume Next
    End Sub
    Private Sub mnuEditTrim_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error GoTo ErrorHandler
        Dim strReturnErr As String = ""

        ' As with rotate, any error text returned in strReturnErr is ignored.
        TrimImage(genmTargetImageType.enmImageViewer,
                    genmImagePreviewSpeed.enmImagePreviewSpeedNormal,
                    genmTrimImageBasedOnType.enmTrimBasedOnPercentual,
                    True,
                    True,
                    True,
                    True, 0, "", "", strReturnErr)

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim lngErrNumber As Int32 = Err.Number
        Dim strErrorDescription As String = Err.Description
        Resume Next
    End Sub
    Private Sub mnuEditUndo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error GoTo ErrorHandler

        ' A failed undo is silent unless a diagnostics object is attached and tracing is on. In
        ' that case a trace line is written.
        If Undo() = False Then
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), ">>>> Undo Failed!!", 0, 0, False, genmTraceLineColor.enmTraceLineColorBlack, True, False)
            End If
        End If

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim lngErrNumber As Int32 = Err.Number
        Dim strErrorDescription As String = Err.Description
        Resume Next
    End Sub
    Private Sub mnuFileClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error GoTo ErrorHandler

        If mobjImageViewerForm IsNot Nothing Then
            ' Close raises FormClosing, which can cancel the close, and then FormClosed. Both run
            ' before the event below is raised.
            mobjImageViewerForm.Close()
            RaiseEvent ImageViewerFormHandleChanged(IntPtr.Zero)
        End If

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim lngErrNumber As Int32 = Err.Number
        Dim strErrorDescription As String = Err.Description
        Resume Next
    End Sub
    Private Sub mnuFileOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error GoTo ErrorHandler

        PromptToOpenImage()

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim lngErrNumber As Int32 = Err.Number
        Dim strErrorDescription As String = Err.Description
        Resume Next
    End Sub
    Private Sub mnuFileSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error GoTo ErrorHandler
        Dim strReturnErr As String = ""

        ' Blank path arguments are passed, and any error text is shown as a warning.
        SaveImage(genmTargetImageType.enmImageViewer, "", "", strReturnErr)
        ' Len returns 0 for both an empty string and Nothing, so in either case no warning is
        ' shown.
        If Len(strReturnErr) > 0 Then
            MsgBox(strReturnErr, MsgBoxStyle.Exclamation, "Warning")
        End If

        On Error Resume Next
        Exit Sub
' Unlike the other handlers here, a runtime error in this one is shown to the user and the method
' stops instead of resuming.
ErrorHandler:
        Dim lngErrNumber As Int32 = Err.Number
        Dim strErrorDescription As String = Err.Description
        MsgBox(strErrorDescription, MsgBoxStyle.Exclamation, "Warning")
        Exit Sub
    End Sub
    Private Sub mnuFileSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error GoTo ErrorHandler

        Dim strReturnErr As String = String.Empty
        If PromptToSaveImageAs(strReturnErr) = False Then
            ' PromptToSaveImageAs can return False without error text, so a generic message is
            ' supplied.
            If Len(strReturnErr) = 0 Then
                strReturnErr = "Failed to save the image."
            End If
            MsgBox(strReturnErr, MsgBoxStyle.Exclamation, "Warning")
        End If

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim lngErrNumber As Int32 = Err.Number
        Dim strErrorDescription As String = Err.Description
        Resume Next
    End Sub
    Private Sub mobjImageViewerForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles mobjImageViewerForm.FormClosed
        On Error GoTo ErrorHandler

        ' The picture box field is declared WithEvents, so assigning Nothing also detaches its
        ' SizeChanged handler below.
        mobjImageViewerPicturebox = Nothing
        RaiseEvent ImageViewerFormHandleChanged(IntPtr.Zero)

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim lngErrNumber As Int32 = Err.Number
        Dim strErrorDescription As String = Err.Description
        Resume Next
    End Sub
    Private Sub mobjImageViewerForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles mobjImageViewerForm.FormClosing
        On Error GoTo ErrorHandler

        'if the event was raised by the sub below, forget about it.
        If mblnCloseSavedHandled = False Then
            mblnPopUpClose = True
            Dim strReturnErr As String = ""
            If CloseImage(True, False, strReturnErr, True) = False Then
                e.Cancel = True
            Else
                'must clear out this info from the object so that if it is reused, the image 
                ' will be reset in the new size.
                mobjCurrentImageInViewer = Nothing
                mobjUndoImages.Clear()
                mobjRedoImages.Clear()
            End If
            ' The flag is reset whether or not CloseImage succeeded, so later closes are not
            ' cancelled by the branch below.
            mblnPopUpClose = False
        Else
            ' The close was already handled, but it still arrives while the block above is inside
            ' CloseImage. Cancelling it keeps the outer close in control of the form.
            If mblnPopUpClose Then
                e.Cancel = True
            End If
        End If

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim lngErrNumber As Int32 = Err.Number
        Dim strErrorDescription As String = Err.Description
        Resume Next
    End Sub
    Private Sub mobjImageViewerForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles mobjImageViewerForm.Resize
        On Error GoTo ErrorHandler

        ' The viewer's controls are laid out again for the new form size.
        ResizeControls()

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim lngErrNumber As Int32 = Err.Number
        Dim strErrorDescription As String = Err.Description
        Resume Next
    End Sub
    Private Sub mobjImageViewerPicturebox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mobjImageViewerPicturebox.SizeChanged
        On Error GoTo ErrorHandler

        ' The controls are laid out first, and then the form is sized to fit the picture box.
        ResizeControls()
        AutoSizeForm()

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim lngErrNumber As Int32 = Err.Number
        Dim strErrorDescription As String = Err.Description
        Resume Next
    End Sub
    Private Sub mobjPreviewViewerForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles mobjPreviewViewerForm.Resize
        On Error GoTo ErrorHandler

        ' The preview form gets the same layout pass as the viewer form.
        ResizeControls()

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim lngErrNumber As Int32 = Err.Number
        Dim strErrorDescription As String = Err.Description
        Resume Next
    End Sub
    Private Sub mobjPreviewViewerPictureBox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mobjPreviewViewerPictureBox.SizeChanged
        On Error GoTo ErrorHandler

        ' This uses the same layout-then-autosize order as the viewer picture box.
        ResizeControls()
        AutoSizeForm()

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim lngErrNumber As Int32 = Err.Number
        Dim strErrorDescription As String = Err.Description
        Resume Next
    End Sub

#End Region

End Class
