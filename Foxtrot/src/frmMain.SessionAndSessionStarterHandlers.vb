' Handles events raised by the session object and the session starter, turning them into changes
' to this main form, its secondary forms and controls, and modal dialogs whose answers go back to
' the raiser through ByRef arguments. Starting selector targeting or a recording moves the form
' off screen, and stopping either hands over to ResetWindowAfterTargeting. SessionInit caches the
' run object in mobjRun, which the window-state handler reads later. The release-update handlers
' only record notification bar details in form fields. Every handler uses On Error GoTo: the error
' is logged through MyPrintErr, sometimes traced first, and then Resume Next continues with the
' statement after the one that failed, so a failing step does not stop the rest of the handler.
Imports FOXClientLicense
Imports FOXCommonControls
Imports FOXControls
Imports FOXCore
Imports FOXDiag
Imports FOXEnum
Imports FOXProject
Imports FOXSession
Imports FOXTarget
Imports FOXWin32
Imports FOXWin32API

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region 'Declarations

#Region "Private Event Handlers"

#Region "mobjSession Event Handlers"

    ''' <summary>
    ''' Acts only in web and remote run modes; in any other mode the request is ignored. In web mode
    ''' this form's own WindowState follows the request. In remote mode, minimizing goes to the
    ''' small remote form, while a maximize or normal request is saved in
    ''' RunSettings.MainFormWindowState and the small form is set to Normal, so this form is not
    ''' resized here.
    ''' </summary>
    Private Sub mobjSession_RequestMainFormStateChangeEvent(venmNewState As FormWindowState) Handles mobjSession.RequestMainFormStateChangeEvent

        On Error GoTo ErrHandler
        ' mobjRun is assigned in mobjSessionStarter_SessionInit, so this handler expects the
        ' session to have been started first.
        Select Case mobjRun.RunSettings.Mode
            Case genmMode.gintMODE_WEB
                Select Case venmNewState
                    Case FormWindowState.Minimized
                        WindowState = FormWindowState.Minimized
                    Case FormWindowState.Maximized
                        WindowState = FormWindowState.Maximized
                    Case FormWindowState.Normal
                        WindowState = FormWindowState.Normal
                End Select
            Case genmMode.gintMODE_REMOTE
                Select Case venmNewState
                    Case FormWindowState.Minimized
                        mobjRunRemoteTiny.WindowState = FormWindowState.Minimized
                    Case FormWindowState.Maximized
                        mobjRun.RunSettings.MainFormWindowState = FormWindowState.Maximized
                        mobjRunRemoteTiny.WindowState = FormWindowState.Normal
                    Case FormWindowState.Normal
                        mobjRun.RunSettings.MainFormWindowState = FormWindowState.Normal
                        mobjRunRemoteTiny.WindowState = FormWindowState.Normal
                End Select
        End Select

ExitProc:
        On Error Resume Next
        Exit Sub
' Resume Next returns to the statement after the failing one, so one failed assignment does not
' skip the rest of the Select; without it the handler would stop at the first error.
ErrHandler:
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub mobjSession_RequestOpenImagePreviewForm() Handles mobjSession.RequestOpenImagePreviewForm

        On Error GoTo ErrHandler

        DoCmd_ShowImagePreviewForm()

ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    Private Sub mobjSession_RequestOpenImageViewerForm() Handles mobjSession.RequestOpenImageViewerForm

        On Error GoTo ErrHandler

        DoCmd_ShowImageEditorForm()

ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub mobjSession_RequestResetFoxtrot() Handles mobjSession.RequestResetFoxtrot

        On Error GoTo ErrHandler

        ResetWindow()

ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Both the items view and the project bar get the same view value, which keeps the two panes
    ''' showing matching content.
    ''' </summary>
    Private Sub mobjSession_RequestViewChangeEvent(venmNewView As FOXEnum.genmViewCenterView) Handles mobjSession.RequestViewChangeEvent

        On Error GoTo ErrHandler

        ucItemsView1.SwitchView(venmNewView, True)

        ucProjectBar1.SwitchView(venmNewView, True)

ExitProc:
        On Error Resume Next
        Exit Sub
' The error number and text are copied before tracing, because calling into the tracer can reset
' Err before MyPrintErr reads it.
ErrHandler:
        Dim lngTempErrNumber As Integer = Err.Number
        Dim strTempErrDescription As String = Err.Description
        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
            End If
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
        Resume Next
    End Sub

    ''' <summary>
    ''' Keeps the diagnostics menu check mark in step with the target's UseBasicTargeting value,
    ''' read after the toggle has already happened.
    ''' </summary>
    Private Sub mobjSession_BasicTargetingToggled() Handles mobjSession.BasicTargetingToggled

        On Error GoTo ErrHandler

        tbrDiag.MenuItem(mstrDIAGMENUKEY_TECHNOLOGY_SAP_DISABLEONCE).Checked = mobjSession.Target.UseBasicTargeting

ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim lngTempErrNumber As Integer = Err.Number
        Dim strTempErrDescription As String = Err.Description
        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
            End If
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
        Resume Next

    End Sub

    ''' <summary>
    ''' Also runs when a recording starts, through mobjSession_StartRecordingEvent. It hides the
    ''' secondary forms, records the maximized state and the current bounds, and then moves this
    ''' form out of sight while the user picks a target on screen.
    ''' </summary>
    Private Sub mobjSession_SelectorTargetingStartedEvent() Handles mobjSession.SelectorTargetingStartedEvent

        On Error GoTo ErrHandler

        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod())
            End If
        End If

        ShowSecondaryForms(False)

        ' Gives the session this form's window handle, so the session knows which window belongs
        ' to the application while targeting.
        mobjSession.ScreenInfo.hwnd = Handle
        ' Kept in a form field rather than a local variable so the value is still there after this
        ' handler returns.
        mblnFormMaximizedBeforeTargeting = (WindowState = FormWindowState.Maximized)
        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mblnFormMaximizedBeforeTargeting=" & mblnFormMaximizedBeforeTargeting)
            End If
        End If
        ' A maximized form must be restored to Normal first; otherwise Left, Top, Width and Height
        ' would describe the maximized window, and a maximized window cannot be moved off screen
        ' by setting Left.
        If mblnFormMaximizedBeforeTargeting Then WindowState = FormWindowState.Normal
        Dim lrctTemp As CRect
        ' Fills the rectangle from MainFormPosBeforeTargeting with the form's current edges. For
        ' example, Left=100, Top=50, Width=800 and Height=600 give Right=900 and Bottom=650.
        lrctTemp = mobjSession.MainFormPosBeforeTargeting
        lrctTemp.Left = Left
        lrctTemp.Top = Top
        lrctTemp.Bottom = Top + Height
        lrctTemp.Right = Left + Width

        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEFORE moving frmMain off screen -> (.Left=" & CStr(Left) & ")")
            End If
        End If
        ' Moves the form fully past the left edge of the screen instead of hiding it. With
        ' Width=800, Left becomes -800-50000 = -50800, so no part of the form can still be visible
        ' on any monitor to the left.
        Left = -Width - 50000
        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER moving frmMain off screen -> (.Left=" & CStr(Left) & ")")
            End If
        End If
ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim lngTempErr As Integer = Err.Number
        Dim strTempErrDesc As String = Err.Description
        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErr, strTempErrDesc)
            End If
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErr, strTempErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Also runs when a recording stops, through mobjSession_StopRecordingEvent with animation
    ''' turned off.
    ''' </summary>
    Private Sub mobjSession_SelectorTargetingStoppedEvent(ByVal blnAnimateBuilderBar As Boolean) Handles mobjSession.SelectorTargetingStoppedEvent

        On Error GoTo ErrHandler

        ResetWindowAfterTargeting(blnAnimateBuilderBar)

ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim lngTempErr As Integer = Err.Number
        Dim strTempErrDesc As String = Err.Description
        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErr, strTempErrDesc)
            End If
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErr, strTempErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' The two flags are stored before Close is called so that any code that runs while the form
    ''' closes sees this request's values rather than older ones.
    ''' </summary>
    Private Sub mobjSession_SessionTerminate(blnPromptForDirtySave As Boolean, blnAutoSave As Boolean) Handles mobjSession.SessionTerminate

        On Error GoTo ErrHandler

        mblnPromptForDirtySave = blnPromptForDirtySave
        mblnAutoSave = blnAutoSave

        Me.Close()

ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim lngTempErr As Integer = Err.Number
        Dim strTempErrDesc As String = Err.Description
        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErr, strTempErrDesc)
            End If
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErr, strTempErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Maps the notice's DialogResult to the ByRef response: OK means view the readme, Retry means
    ''' convert again, and anything else means cancel.
    ''' </summary>
    Private Sub mobjSession_ShowConvertProjectAgainNotice(ByRef venmProjectAlreadyConvertedResponse As FOXEnum.genmProjectAlreadyConvertedNoticeResponse) Handles mobjSession.ShowConvertProjectAgainNotice
        ' Declared before On Error so the cleanup at ExitProc can always test the variable, even
        ' when creating the form fails.
        Dim objProjectConvAgainNotice As frmConvertProjectAgainNotice = Nothing

        On Error GoTo ErrHandler

        objProjectConvAgainNotice = New frmConvertProjectAgainNotice

        With objProjectConvAgainNotice
            .FOXImage128x128 = My.Resources.Resources.RPA_128x128
            .Session = mobjSession

            ' ShowDialog(Me) makes this form the owner, so the notice stays above it and blocks it
            ' until the notice closes.
            .ShowDialog(Me)

            Select Case .DialogResult
                Case DialogResult.OK
                    venmProjectAlreadyConvertedResponse = genmProjectAlreadyConvertedNoticeResponse.ViewReadme
                Case DialogResult.Retry
                    venmProjectAlreadyConvertedResponse = genmProjectAlreadyConvertedNoticeResponse.ConvertAgain
                Case Else
                    'This handles both a Cancel and the user clicking the "x" on the top right of the form.
                    venmProjectAlreadyConvertedResponse = genmProjectAlreadyConvertedNoticeResponse.CancelOperation
            End Select
        End With

' The dialog is closed and disposed here only if it still exists and has not been disposed yet,
' and this also runs after an error, so the form is not left behind.
ExitProc:
        On Error Resume Next
        If Not (objProjectConvAgainNotice Is Nothing) Then
            If Not objProjectConvAgainNotice.IsDisposed Then
                objProjectConvAgainNotice.Close()
                objProjectConvAgainNotice.Dispose()
            End If
            objProjectConvAgainNotice = Nothing
        End If
        Exit Sub
ErrHandler:
        Dim lngTempErrNumber As Integer = Err.Number
        Dim strTempErrDescription As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
        Resume Next
    End Sub

    ''' <summary>
    ''' Sets blnOkayToProceed to True only when the notice returns OK; Cancel or closing the window
    ''' gives False.
    ''' </summary>
    Private Sub mobjSession_ShowConvertProjectNotice(ByRef blnOkayToProceed As Boolean, ByVal venmProjectType As genmProjectReadType) Handles mobjSession.ShowConvertProjectNotice

        On Error GoTo ErrHandler

        Dim objNewProjectConvNnotice As frmConvertProjectNotice = Nothing

        objNewProjectConvNnotice = New frmConvertProjectNotice
        With objNewProjectConvNnotice

            ' The source-format image shown depends on the project type being converted: FSP
            ' projects get the FSP image, and every other type gets the FOX image.
            If venmProjectType = genmProjectReadType.gintFSP Then
                .FSPImage128x128 = My.Resources.Resources.FSP_128x128
            Else
                .FSPImage128x128 = My.Resources.Resources.FOX_128x128
            End If
            .FOXImage128x128 = My.Resources.Resources.RPA_128x128
            .ArrowImage = My.Resources.Resources.FILECONVERSIONARROW_LIGHT
            .Session = mobjSession

            .ShowDialog(Me)

            If .DialogResult = DialogResult.OK Then
                blnOkayToProceed = True
            Else
                blnOkayToProceed = False
            End If
        End With

ExitProc:
        On Error Resume Next
        If Not (objNewProjectConvNnotice Is Nothing) Then
            If Not objNewProjectConvNnotice.IsDisposed Then
                objNewProjectConvNnotice.Close()
                objNewProjectConvNnotice.Dispose()
            End If
            objNewProjectConvNnotice = Nothing
        End If

        Exit Sub
ErrHandler:
        Dim lngTempErrNumber As Integer = Err.Number
        Dim strTempErrDescription As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the expression builder modally on the caller's CExpBldrArgs. blnResult is True only
    ''' when the builder returns OK.
    ''' </summary>
    Private Sub mobjSession_ShowExpressionBuilderEvent(ByRef objExpBldrArgs As CExpBldrArgs, ByRef blnResult As Boolean) Handles mobjSession.ShowExpressionBuilderEvent
        Dim objExpBldr As frmExpressionBuilder = Nothing

        On Error GoTo ErrHandler

        objExpBldr = New frmExpressionBuilder

        With objExpBldr
            ' The builder's context-menu and context requests are routed to this form's handlers
            ' only while the dialog is open; they are removed after ShowDialog returns so the
            ' closed builder keeps no link to this form.
            AddHandler .ShowContextMenu, AddressOf HandleExpressionBuilder_ShowContextMenu
            AddHandler .SetContext, AddressOf HandleExpressionBuilder_SetContext

            .Session = mobjSession
            .ExpBldrArgs = objExpBldrArgs
            .Icon = mobjSession.FoxtrotAppIcon

            ' This is the only dialog in this file shown without an owner; its icon is set from
            ' the session so it still looks like part of the application.
            .ShowDialog()

            If .DialogResult = DialogResult.OK Then
                blnResult = True
            Else
                blnResult = False
            End If

            RemoveHandler .ShowContextMenu, AddressOf HandleExpressionBuilder_ShowContextMenu
            RemoveHandler .SetContext, AddressOf HandleExpressionBuilder_SetContext
        End With

ExitProc:
        On Error Resume Next
        ' Close is followed by Dispose only if the form is not already disposed. On Error Resume
        ' Next above means a failed Close does not stop the disposal.
        If Not (objExpBldr Is Nothing) Then
            objExpBldr.Close()
            If Not (objExpBldr Is Nothing) Then
                If Not objExpBldr.IsDisposed Then
                    objExpBldr.Dispose()
                End If
            End If
            objExpBldr = Nothing
        End If

        Exit Sub
ErrHandler:
        Dim lngTempErrNumber As Integer = Err.Number
        Dim strTempErrDescription As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
        Resume Next
    End Sub

    ''' <summary>
    ''' Shows the file or folder prompt for the given action. strUserSelection and blnSuccess are
    ''' written only when the dialog returns OK; otherwise the caller's values stay as they were.
    ''' </summary>
    Private Sub mobjSession_ShowFileFolderPromptDialog(ByRef objAction As CAction, ByRef strUserSelection As String, ByRef blnSuccess As Boolean) Handles mobjSession.ShowFileFolderPromptDialog

        Dim objFileFolderPromptDialog As frmFileFolderPromptDialog
        Dim blnEnableCancelButton As Boolean = True

        On Error GoTo ErrHandler

        objFileFolderPromptDialog = New frmFileFolderPromptDialog()
        ' The FILEFOLDERPROMPT_HIDECANCEL extended property controls the window's close button.
        ' When it is True, the close button is disabled; a prompt that never set it keeps the button.
        blnEnableCancelButton = Not (objAction.ExtProp.PropertyExists("FILEFOLDERPROMPT_HIDECANCEL") AndAlso CBool(objAction.ExtProp.Value("FILEFOLDERPROMPT_HIDECANCEL")))


        With objFileFolderPromptDialog
            .Session = mobjSession
            .Action = objAction

            ' Reading Handle creates the dialog's window before ShowDialog, so the close button
            ' state is applied to the real window that the user will see.
            mobjSession.FTWin32Helper.EnableCloseButton(objFileFolderPromptDialog.Handle, blnEnableCancelButton)

            .ShowDialog()

            If objFileFolderPromptDialog.DialogResult = DialogResult.OK Then
                strUserSelection = .UserSelection
                blnSuccess = True
            End If
        End With

ExitProc:
        On Error Resume Next
        ' The dialog is disposed on every exit path, including after an error, because ExitProc is
        ' reached both by falling through and by Exit Sub paths.
        If Not (objFileFolderPromptDialog Is Nothing) Then objFileFolderPromptDialog.Dispose()
        objFileFolderPromptDialog = Nothing

        Exit Sub
ErrHandler:
        Dim lngTempErrNumber As Integer = Err.Number
        Dim strTempErrDescription As String = Err.Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
            End If
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
        Resume Next
    End Sub

    ''' <summary>
    ''' Passes all ByRef arguments straight through to DisplayFormPrompt, so the value, response and
    ''' success flag it sets flow back to the session's caller.
    ''' </summary>
    Private Sub mobjSession_ShowPrompt(ByRef objAction As CAction, ByRef strValue As String, ByRef Response As genmMsgBoxResult, ByRef blnSuccess As Boolean) Handles mobjSession.ShowPrompt

        On Error GoTo ErrHandler
        Call DisplayFormPrompt(objAction, strValue, Response, blnSuccess)
ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim lngTempErrNumber As Integer = Err.Number
        Dim strTempErrDescription As String = Err.Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
            End If
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
        Resume Next
    End Sub

    ''' <summary>
    ''' Credential prompt version of the handler above. The credential name, user name, password,
    ''' response and success flag are all returned by reference from DisplayFormPromptCredential.
    ''' </summary>
    Private Sub mobjSession_ShowPromptCredential(ByRef objAction As CAction, ByRef strCredential As String, ByRef strUsername As String, ByRef strPassword As String, ByRef Response As genmMsgBoxResult, ByRef blnSuccess As Boolean) Handles mobjSession.ShowPromptCredential

        On Error GoTo ErrHandler
        Call DisplayFormPromptCredential(objAction, strCredential, strUsername, strPassword, Response, blnSuccess)
ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim lngTempErrNumber As Integer = Err.Number
        Dim strTempErrDescription As String = Err.Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
            End If
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
        Resume Next
    End Sub

    ''' <summary>
    ''' A recording start uses the same off-screen steps as selector targeting, so both paths leave
    ''' the form in the same state.
    ''' </summary>
    Private Sub mobjSession_StartRecordingEvent() Handles mobjSession.StartRecordingEvent
        On Error GoTo ErrHandler
        mobjSession_SelectorTargetingStartedEvent()
ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' TopMost and the View menu's check mark are set together so the menu always shows the form's
    ''' actual stay-on-top setting.
    ''' </summary>
    Private Sub mobjSession_StayOnTopChanged(ByVal blnNewStayOnTopValue As Boolean) Handles mobjSession.StayOnTopChanged
        On Error GoTo ErrHandler

        TopMost = blnNewStayOnTopValue
        tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked = blnNewStayOnTopValue

ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' A recording stop is handled like the end of targeting, with the builder bar animation always
    ''' off, and whether the recording was cancelled does not change this path.
    ''' </summary>
    Private Sub mobjSession_StopRecordingEvent(ByVal blnCancelRecording As Boolean) Handles mobjSession.StopRecordingEvent
        On Error GoTo ErrHandler
        mobjSession_SelectorTargetingStoppedEvent(False)
ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Sends the botflow index and product key id on to UpdatePublishedBotfowSignature without
    ''' changing them.
    ''' </summary>
    Private Sub mobjSession_UpdatePublisheBotflow(ByVal intBotflowIndex As Integer, ByVal intProductKeyId As Integer) Handles mobjSession.UpdatePublisheBotflow
        On Error GoTo ErrHandler
        UpdatePublishedBotfowSignature(intBotflowIndex, intProductKeyId)

ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next
    End Sub

#End Region 'mobjSession Event Handlers

#Region "mobjSessionStarter Event Handlers"

    ''' <summary>
    ''' Only saves the notification details in form fields and sets the display flag; no control is
    ''' changed in this handler.
    ''' </summary>
    Private Sub mobjSessionStarter_DisplayReleaseUpdateNotificationBar(ByVal venmProductVersionUpdate As FOXEnum.genmProductVersionUpdate, ByVal strIconKey As String, ByVal strNotificationBarText As String, strLinkText As String) Handles mobjSessionStarter.DisplayReleaseUpdateNotificationBar

        On Error GoTo ErrHandler

        mblnDisplayNotificationBar = True
        mvenmProductVersionUpdate = venmProductVersionUpdate
        mstrNotificationBarIconKey = strIconKey
        mstrNotificationBarText = strNotificationBarText
        mstrNotificationBarLinkText = strLinkText

ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim lngTempErrNumber As Integer = Err.Number
        Dim strTempErrDescription As String = Err.Description
        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
            End If
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
        Resume Next

    End Sub

    ''' <summary>
    ''' Clears the display flag and the text and resets the update kind to
    ''' gintOpenNewerOfficialVersion. The icon key and link text keep their last values, so they are
    ''' replaced only by the next display request.
    ''' </summary>
    Private Sub mobjSessionStarter_HideReleaseUpdateNotificationBar() Handles mobjSessionStarter.HideReleaseUpdateNotificationBar

        On Error GoTo ErrHandler

        mblnDisplayNotificationBar = False
        mvenmProductVersionUpdate = genmProductVersionUpdate.gintOpenNewerOfficialVersion
        mstrNotificationBarText = String.Empty

ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim lngTempErrNumber As Integer = Err.Number
        Dim strTempErrDescription As String = Err.Description
        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
            End If
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
        Resume Next

    End Sub

    ''' <summary>
    ''' Links the new session to this form. mobjRun is cached first, then the builder bar, task
    ''' editor, items view, info panel and run bar all receive the same session, and only after that
    ''' is the run state set to InitialSessionStart.
    ''' </summary>
    Private Sub mobjSessionStarter_SessionInit() Handles mobjSessionStarter.SessionInit

        Dim lngTempErrNumber As Integer
        Dim strTempErrDescription As String

        On Error GoTo ErrHandler

        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod())
        End If

        ' Nothing is wired when mobjSession is still Nothing, and the handler then only writes its
        ' trace entries.
        If Not (mobjSession Is Nothing) Then

            With mobjSessionStarter
                mobjRun = .Session.Run

                ucBuilderBar1.Session = .Session
                ucTaskEditor1.Session = .Session
                ucItemsView1.Session = .Session
                ccInfoPanel1.Session = .Session
                ucRunBar1.Session = .Session

                ' Set after every control has its session, so anything that reacts to the new run
                ' state finds the controls already connected.
                mobjSessionStarter.Session.Run.RunState = genmRunState.InitialSessionStart
            End With

        End If

' The exit trace is written after an error too, because Resume Next always ends up here, so trace
' enter and exit entries stay paired.
ExitProc:
        On Error Resume Next
        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod())
            End If
        End If
        Exit Sub
ErrHandler:
        lngTempErrNumber = Err.Number
        strTempErrDescription = Err.Description
        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
        Resume Next
    End Sub

    ''' <summary>
    ''' Turns the Boolean result of ShowLoginForm into the ByRef blnLoginSuccessful. intProfileID
    ''' and strUsername are passed by reference so the values set by the login form reach the
    ''' session starter.
    ''' </summary>
    Private Sub mobjSessionStarter_ShowLoginForm(ByVal strUserDatabasePath As String, ByVal intParentWindowHandle As Integer, ByVal objEdition As CEdition, ByVal blnUseLDAPAuth As Boolean, ByVal strTitlebarCaption As String, ByRef intProfileID As Integer, ByRef strUsername As String, blnRequireAdminPrivileges As Boolean, ByRef blnLoginSuccessful As Boolean) Handles mobjSessionStarter.ShowLoginForm

        On Error GoTo ErrHandler

        If Not ShowLoginForm(strUserDatabasePath, intParentWindowHandle, objEdition, blnUseLDAPAuth, strTitlebarCaption, intProfileID, strUsername, blnRequireAdminPrivileges) Then
            blnLoginSuccessful = False
        Else
            blnLoginSuccessful = True
        End If

ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim lngTempErrNumber As Integer = Err.Number
        Dim strTempErrDescription As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
        Resume Next

    End Sub

    Private Sub mobjSessionStarter_ShowUnauthorizedVersionMsg(ByRef objCurrentVersionInfo As CVersionInfo, ByRef objLastAllowedOfficialVersionInfo As CVersionInfo) Handles mobjSessionStarter.ShowUnauthorizedVersionMsg

        Dim lngTempErrNumber As Integer
        Dim strTempErrDescription As String


        On Error GoTo ErrHandler

        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod())
        End If


        ' Both version objects are handed over unchanged; the message is shown by the form's own
        ' ShowUnauthorizedVersionMsg.
        ShowUnauthorizedVersionMsg(objCurrentVersionInfo, objLastAllowedOfficialVersionInfo)

ExitProc:
        On Error Resume Next
        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod())
        End If
        Exit Sub
ErrHandler:
        lngTempErrNumber = Err.Number
        strTempErrDescription = Err.Description
        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
        Resume Next
    End Sub

    Private Sub mobjSessionStarter_UserChangeCompleted() Handles mobjSessionStarter.UserChangeCompleted

        On Error GoTo ErrHandler

        ' The main toolbars are enabled only while a current user is set, so logging out or a
        ' failed user change leaves them disabled.
        If mobjSessionStarter.Users.CurrentUser Is Nothing Then
            EnableMainToolbars(False)
        Else
            EnableMainToolbars(True)
        End If

ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim lngTempErrNumber As Integer = Err.Number
        Dim strTempErrDescription As String = Err.Description
        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
            End If
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
        Resume Next
    End Sub

    Private Sub mobjSession_BringTinyFormToFront() Handles mobjSession.BringTinyFormToFront

        On Error GoTo ErrHandler


        ' The small remote form may not exist, for example outside remote mode, so it is brought
        ' to the front only when it is set.
        If Not mobjRunRemoteTiny Is Nothing Then
            mobjRunRemoteTiny.BringToFront()
        End If

ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim lngTempErrNumber As Integer = Err.Number
        Dim strTempErrDescription As String = Err.Description
        If Not (mobjDiag Is Nothing) Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
            End If
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngTempErrNumber, strTempErrDescription)
        Resume Next
    End Sub

#End Region 'mobjSessionStarter Event Handlers

#End Region 'Private Event Handlers

End Class 'frmMain
