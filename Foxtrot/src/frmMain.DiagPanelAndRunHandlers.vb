' Event handlers on the main form keep its toolbars, panels and status display in step with events
' from the diagnostics object, the run manager, the session, the login prompt and several pop-up
' panels. Most handlers share one shape: On Error GoTo an ErrorHandler label that reports through
' MyPrintErr, often also through AddTraceErr when tracing is on, and then Resume Next, so a
' failing statement is skipped rather than ending the handler. The diag tools mode decides which
' diagnostic toolbar items and detail menu entries show. The run state decides whether the main
' toolbars and builder bar are enabled. Run statistics arrive as ready-made strings that are
' stored on ccInfoPanel1 and repainted.
Option Explicit On

Imports FOXEnum
Imports FOXDiag.modDiag
Imports FOXLanguage.modLanguage
Imports FOXTechImages.modImages
Imports FOXSession
Imports FOXTechRPABot.RPABotFlow

Imports FOXControls
Imports FOXTechImages.CImageObject
Imports FOXDiag.CDiag
Imports FOXTechRPABot.CRPABots
Imports FOXCommonControls.CTextEditor
Imports FOXCommonControls.modCommonControls

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Decrypt Login Data and Other"

    ''' <summary>
    ''' Both outcomes of the decrypt login close the startup message and switch-user panel and lift
    ''' the blackout. Only an authenticated result goes on to convert encrypted data. A failed or
    ''' cancelled login is just traced and nothing is converted.
    ''' </summary>
    Private Sub mobjDecryptPassword_confirm(blnAuthenticated As Boolean) Handles mobjDecryptPassword_Login.Confrim

        On Error GoTo ErrorHandler

        If blnAuthenticated Then

            ' Each field is cleared after Dispose, so the IsNot Nothing guard skips it on a later
            ' call instead of disposing the same object twice.
            If mobjStartupMsg_Login IsNot Nothing Then
                mobjStartupMsg_Login.Dispose()
                mobjStartupMsg_Login = Nothing
            End If

            If Not mobjSwitchUserLoginPanel Is Nothing Then

                Call mobjSwitchUserLoginPanel.Dispose()

                mobjSwitchUserLoginPanel = Nothing

            End If

            ' The blackout is lifted before conversion starts. The meaning of the three True flags
            ' is decided inside SetBlackout.
            Call SetBlackout(False, True, True, True)

            ' mblnDecryptAllFilesInFolder chooses between converting one file and converting every
            ' file in a folder.
            If Not mblnDecryptAllFilesInFolder Then
                Call DoCmd_ConvertEncryptedFile()
            Else
                Call DoCmd_ConvertEncryptedFilesInFolder()
            End If

        Else
            ' The failure is written to the trace only when a diagnostics object exists and
            ' tracing is on.
            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "User FAILED to log in OR CANCELLED OUT of the 'Login Form'! -> DO NOT SWITCH USER!!", 0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False, -1)

            If mobjStartupMsg_Login IsNot Nothing Then
                mobjStartupMsg_Login.Dispose()
                mobjStartupMsg_Login = Nothing
            End If

            If Not mobjSwitchUserLoginPanel Is Nothing Then

                Call mobjSwitchUserLoginPanel.Dispose()

                mobjSwitchUserLoginPanel = Nothing

            End If

            Call SetBlackout(False, True, True, True)

        End If

        ' Errors from the closing trace call are ignored. Without a diagnostics object there is
        ' nothing to trace, so the handler leaves early.
        On Error Resume Next

        If mobjDiag Is Nothing Then Exit Sub

        If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColorBlack, -1)

        Exit Sub

' Resume Next continues at the statement after the one that failed, so the remaining disposal and
' blackout steps still run.
ErrorHandler:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

#End Region

#Region "Diagnostic Events"

    ''' <summary>
    ''' The diagnostics object raises this when its tools mode changes. Advanced shows only the
    ''' START and CLOSE items, AdminAdvanced shows every item, and any other mode hides and disables
    ''' the whole diag toolbar. The form is laid out again, and the detail menu entries show only in
    ''' AdminAdvanced. Basic also closes every diagnostic form.
    ''' </summary>
    Private Sub mobjDiag_DiagToolsModeChanged(ByVal venmDiagToolsMode As FOXEnum.genmDiagToolsMode) Handles mobjDiag.DiagToolsModeChanged

        Dim blnEnabled As Boolean

        On Error GoTo ErrorHandler

        ' The toolbar is switched on before its items are edited. Its final state is set again
        ' from blnEnabled after the Select.
        With tbrDiag
            .Enabled = True
            .Visible = True
        End With

        Select Case venmDiagToolsMode
            Case genmDiagToolsMode.genmDiagToolsModeAdvanced

                For Each tbrMenuItem In tbrDiag.MenuItems

                    With tbrMenuItem

                        ' For example, in Advanced mode an item keyed "START" or "CLOSE" stays
                        ' visible and an item with any other key is hidden.
                        Select Case .Key
                            Case "START",
                                    "CLOSE"
                                .Visible = True
                            Case Else
                                .Visible = False
                        End Select

                    End With

                Next

                Call AdjustDiagTools()

                blnEnabled = True

            Case genmDiagToolsMode.genmDiagToolsModeAdminAdvanced

                For Each tbrMenuItem In tbrDiag.MenuItems

                    With tbrMenuItem
                        .Visible = True
                    End With

                Next

                ' The argument is False while startup has not reached its end step, and True once
                ' mvenmStartupStep is menmStartupStepEnd.
                If mvenmStartupStep <> FOXEnum.menmStartupStep.menmStartupStepEnd Then
                    Call LockSessionDependentDiagTools(False)
                Else
                    Call LockSessionDependentDiagTools(True)
                End If

                blnEnabled = True

            ' Basic and any other unlisted mode leave blnEnabled False, so the toolbar is hidden
            ' and disabled below.
            Case Else

                blnEnabled = False
        End Select

        With tbrDiag
            .Enabled = blnEnabled
            .Visible = blnEnabled
        End With

        ' The resize handler is called directly so the layout accounts for the toolbar having just
        ' been shown or hidden.
        Call Me.frmMain_Resize(Me, Nothing)

        ' The AdminAdvanced test is repeated for each of three menu groups. Each divider and
        ' details pair is touched only when its key exists in tbrMain, so a missing item is
        ' skipped instead of raising an error.
        If venmDiagToolsMode = genmDiagToolsMode.genmDiagToolsModeAdminAdvanced Then
            blnEnabled = True
        Else
            blnEnabled = False
        End If

        With tbrMain
            If Not .MenuItem(mstrMENUKEY_EDIT_DETAILSDIV) Is Nothing Then
                With .MenuItem(mstrMENUKEY_EDIT_DETAILSDIV)
                    .Enabled = blnEnabled
                    .Visible = blnEnabled
                End With
            End If

            If Not .MenuItem(mstrMENUKEY_EDIT_DETAILS) Is Nothing Then
                With .MenuItem(mstrMENUKEY_EDIT_DETAILS)
                    .Enabled = blnEnabled
                    .Visible = blnEnabled
                End With
            End If
        End With


        If venmDiagToolsMode = genmDiagToolsMode.genmDiagToolsModeAdminAdvanced Then
            blnEnabled = True
        Else
            blnEnabled = False
        End If

        With tbrMain
            If Not .MenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_DETAILSDIV) Is Nothing Then
                With .MenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_DETAILSDIV)
                    .Enabled = blnEnabled
                    .Visible = blnEnabled
                End With
            End If

            If Not .MenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_DETAILS) Is Nothing Then
                With .MenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_DETAILS)
                    .Enabled = blnEnabled
                    .Visible = blnEnabled
                End With
            End If
        End With

        If venmDiagToolsMode = genmDiagToolsMode.genmDiagToolsModeAdminAdvanced Then
            blnEnabled = True
        Else
            blnEnabled = False
        End If

        With tbrMain
            If Not .MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_DETAILSDIV) Is Nothing Then
                With .MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_DETAILSDIV)
                    .Enabled = blnEnabled
                    .Visible = blnEnabled
                End With
            End If

            If Not .MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_DETAILS) Is Nothing Then
                With .MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_DETAILS)
                    .Enabled = blnEnabled
                    .Visible = blnEnabled
                End With
            End If
        End With

        ' Leaving diagnostics for Basic mode closes and disposes all open diagnostic forms.
        If venmDiagToolsMode = genmDiagToolsMode.genmDiagToolsModeBasic Then
            Call CloseAndDisposeAllDiagForms()
        End If

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' The log viewer opens as a modal dialog only when the trace holds at least one item. The
    ''' count comes from the mobjDiag field, not from the objDiagnostics argument.
    ''' </summary>
    Private Sub mobjDiag_DisplayTraceLog(ByRef objDiagnostics As FOXDiag.CDiag) Handles mobjDiag.DisplayTraceLog

        Dim frmLogViewer As frmDiag_LogViewer = Nothing

        On Error GoTo ErrorHandler

        If mobjDiag.TraceItems.Count = 0 Then
            'No items in the trace log. So do not display anything.

        Else
            frmLogViewer = New frmDiag_LogViewer
            With frmLogViewer
                .Session = mobjSession
                Call .ShowDialog()
            End With

        End If

        ' ShowDialog has returned by this point, so the viewer can be closed and disposed. With an
        ' empty trace frmLogViewer is still Nothing and this cleanup is skipped.
        On Error Resume Next            'Since we are closing out diagnostics and diag forms, there is no way to trace this

        If Not frmLogViewer Is Nothing Then
            Call frmLogViewer.Close()
            Call frmLogViewer.Dispose()
            frmLogViewer = Nothing
        End If

        Exit Sub

ErrorHandler:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Header insertion is delegated to InsertDiagHeader when the diagnostics object asks for it.
    ''' </summary>
    Private Sub mobjDiag_InsertDiagHeaderInfo() Handles mobjDiag.InsertDiagHeaderInfo

        On Error GoTo ErrorHandler

        Call InsertDiagHeader()

        On Error Resume Next

        Exit Sub

ErrorHandler:
        ' Err is copied into locals first, so the trace call and MyPrintErr report the same error
        ' even if the trace call changes Err.
        Dim lngErr As Int32
        Dim strDesc As String

        lngErr = Err.Number
        strDesc = Err.Description

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn = True Then
            Call mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        End If

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Nothing is adjusted here when a session starter exists and diagnostic mode is on. In every
    ''' other case the diag tools are adjusted at once.
    ''' </summary>
    Private Sub mobjDiag_StartDiagnosticTrace() Handles mobjDiag.StartDiagnosticTrace

        On Error GoTo ErrorHandler

        If mobjSessionStarter IsNot Nothing AndAlso mblnDiagMode = True Then
            'Don't do anything here, as we will start tracing when we start diagnostic mode
        Else
            Call AdjustDiagTools()
        End If

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' When tracing stops the diag tools are adjusted, and Advanced mode is then switched back to
    ''' Basic through ShowDiagTools.
    ''' </summary>
    Private Sub mobjDiag_StopDiagnosticTrace() Handles mobjDiag.StopDiagnosticTrace

        On Error GoTo ErrorHandler

        Call AdjustDiagTools()

        If mobjDiag.DiagToolsMode = genmDiagToolsMode.genmDiagToolsModeAdvanced Then
            Call ShowDiagTools(genmDiagToolsMode.genmDiagToolsModeBasic)
        End If

        On Error Resume Next        'the error could be thrown after a session is ended, so resume next

        Exit Sub

ErrorHandler:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

#End Region

#Region "Help Window Popup"

    Private Sub mobjDragDropSignPanel_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles mobjDragDropSignPanel.Paint

    End Sub

#End Region

#Region "Experience Level Panel"

    ''' <summary>
    ''' Runs when the user picks a new experience level. ApplyExperienceLevel runs before the
    ''' account panel is given the session's current user and refreshed. When no account panel
    ''' exists, only the level is applied.
    ''' </summary>
    Private Sub mobjExperienceLevelPanel_ExperienceLevelChanged(ByVal venmNewExperienceLevel As genmExperienceLevel) Handles mobjExperienceLevelPanel.ExperienceLevelChanged

        'Notes: Sends User Experience Level Setting to the Account Panel

        On Error GoTo ErrorHandler

        'Send User Experience Level Setting to the Account Panel
        Call ApplyExperienceLevel(venmNewExperienceLevel)

        If mobjAccountPanel IsNot Nothing Then
            mobjAccountPanel.CurrentUser = mobjSession.CurrentUser
            mobjAccountPanel.Refresh()
        End If

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Closing the experience panel also decides the account panel's fate. The cursor's screen
    ''' position is converted into account-panel client coordinates. For example, a cursor at screen
    ''' (500,300) over a panel whose corner is at (450,250) becomes (50,50). That point lies inside
    ''' a 200 by 100 client rectangle, so the account panel takes focus; a point outside it hides
    ''' the account panel.
    ''' </summary>
    Private Sub mobjExperienceLevelPanel_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mobjExperienceLevelPanel.LostFocus

        On Error GoTo ErrorHandler

        Call HideExperienceLevelPanel()

        Dim loc As Point = Cursor.Position
        loc = mobjAccountPanel.PointToClient(loc)

        If mobjAccountPanel.ClientRectangle.Contains(loc) Then
            Call mobjAccountPanel.Focus()
        Else
            Call HideAccountPanel()
        End If

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

#End Region

#Region "Image Editor Events"

    ''' <summary>
    ''' When the image editor closes, the session's target images drop their viewer picture-box
    ''' helper so they no longer refer to a control on the closed form.
    ''' </summary>
    Private Sub mobjImageEditorForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles mobjImageEditorForm.FormClosed

        On Error GoTo ErrorHandler

        mobjSession.Target.Target_Images.ImageViewerPictureBoxHelper = Nothing

        On Error Resume Next            'abandon everything.

        Exit Sub

ErrorHandler:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Same as the editor close: the preview picture-box helper is released when the preview form
    ''' closes.
    ''' </summary>
    Private Sub mobjImagePreviewForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles mobjImagePreviewForm.FormClosed

        On Error GoTo ErrorHandler

        mobjSession.Target.Target_Images.ImagePreviewPictureBoxHelper = Nothing

        On Error Resume Next            'Abandon everything.

        Exit Sub

ErrorHandler:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' The photo editor picture box reference is cleared on the session's target images when the
    ''' photo editor form closes.
    ''' </summary>
    Private Sub mobjPhotoEditorForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles mobjPhotoEditorForm.FormClosed

        On Error GoTo ErrorHandler

        mobjSession.Target.Target_Images.PhotoEditorPictureBox = Nothing

        On Error Resume Next            'Abandon everything.

        Exit Sub

ErrorHandler:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

#End Region

#Region "Language Panel Events"
    ''' <summary>
    ''' Uses the same rule as the experience panel. The language panel is hidden, and the account
    ''' panel keeps focus only when the cursor is inside its client area; otherwise it is hidden
    ''' too.
    ''' </summary>
    Private Sub mobjLanguagePanel_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mobjLanguagePanel.LostFocus

        On Error GoTo ErrorHandler

        Call HideLanguagePanel()

        Dim loc As Point = Cursor.Position
        loc = mobjAccountPanel.PointToClient(loc)

        If mobjAccountPanel.ClientRectangle.Contains(loc) Then
            Call mobjAccountPanel.Focus()
        Else
            Call HideAccountPanel()
        End If

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub
#End Region

#Region "License Offline Events"

    ''' <summary>
    ''' The session starter raises this event. The offline message is shown between a trace enter
    ''' and a trace exit entry, both written only while tracing is on.
    ''' </summary>
    Private Sub mobjLicActivationHelper_ShowOfflineMsg() Handles mobjSessionStarter.ShowOfflineMsg

        On Error GoTo ErrorHandler

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn = True Then
            Call mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColorBlack, -1)
        End If

        Call ShowOfflineMessage()

        On Error Resume Next

        If mobjDiag Is Nothing Then Exit Sub

        If mobjDiag.IsTraceOn = True Then Call mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColorBlack, -1)

        Exit Sub

ErrorHandler:
        Dim lngErrorNum As Int32
        Dim strErrorDescription As String

        lngErrorNum = Err.Number
        strErrorDescription = Err.Description

        ' Trace and print both use the copied error values.
        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn = True Then Call mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNum, strErrorDescription, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNum, strErrorDescription)
        Resume Next

    End Sub

#End Region

#Region "Run/Build Managers"

    ''' <summary>
    ''' The lock is stored in mblnFullSpeedLock and passed to the task editor and project bar. Only
    ''' releasing the lock (False) refreshes the project bar; setting it to True leaves the bar
    ''' unrefreshed.
    ''' </summary>
    Private Sub mobjRun_FullSpeedLock(ByVal blnFullSpeedLock As Boolean) Handles mobjRun.FullSpeedLock

        On Error GoTo ErrorHandler

        mblnFullSpeedLock = blnFullSpeedLock

        ucTaskEditor1.FullSpeedLock = blnFullSpeedLock
        ucProjectBar1.FullSpeedLock = blnFullSpeedLock

        If blnFullSpeedLock = False Then
            Call ucProjectBar1.Refresh()
        End If

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Dim lngErr As Int32
        Dim strDesc As String

        lngErr = Err.Number
        strDesc = Err.Description

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn = True Then
            Call mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        End If

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' The current IgnoreBreakpoints value is read from mobjSession.Run, not from the mobjRun
    ''' argument source, and saved into the "PROJECTIGNOREBREAKPOINTS" project property. The task
    ''' editor and items view are then repainted so they match the new setting.
    ''' </summary>
    Private Sub mobjRun_IgnoreBreakpointsToggled() Handles mobjRun.IgnoreBreakpointsToggled

        On Error GoTo ErrorHandler

        mobjSession.Project.ProjectProperties.SetValue("PROJECTIGNOREBREAKPOINTS", mobjSession.Run.RunSettings.IgnoreBreakpoints, True)

        ucTaskEditor1.Invalidate()
        ucItemsView1.RefreshView()

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Dim lngErr As Int32
        Dim strDesc As String

        lngErr = Err.Number
        strDesc = Err.Description

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn = True Then
            Call mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        End If

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' At the start of a single action (True) the builder bar and main toolbars are disabled. At
    ''' its end (False) the main toolbars are enabled again and SessionRunStateChanged is given the
    ''' run manager's current state. The run bar is enabled on both paths.
    ''' </summary>
    Private Sub mobjRun_ProcessSingleAction(ByVal blnBeginProcessing As Boolean) Handles mobjRun.ProcessSingleAction

        Dim blnToolbarState As Boolean

        On Error GoTo ErrorHandler

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColorBlack, -1)

        If blnBeginProcessing = True Then

            blnToolbarState = False

            ucBuilderBar1.Enabled = False

        Else
            blnToolbarState = True

            Call SessionRunStateChanged(mobjRun.RunState)

        End If

        ucRunBar1.Enabled = True

        Call EnableMainToolbars(blnToolbarState)

        On Error Resume Next

        If mobjDiag Is Nothing Then Exit Sub

        If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColorBlack, -1)

        Exit Sub

ErrorHandler:
        Dim lngErr As Int32
        Dim strDesc As String

        lngErr = Err.Number
        strDesc = Err.Description

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Only genmRunStateStopped gives False. Every other run state enables the main toolbars and
    ''' the builder bar, so a stop disables both and any other change enables both.
    ''' </summary>
    Private Sub mobjRun_RunStateChanged(ByVal intRunState As FOXEnum.genmRunState) Handles mobjRun.RunStateChanged

        Dim blnEnabled As Boolean = False

        On Error GoTo ErrorHandler

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColorBlack, -1)

        If intRunState = genmRunState.genmRunStateStopped Then
            blnEnabled = False

        Else
            blnEnabled = True

        End If

        Call EnableMainToolbars(blnEnabled)

        ucBuilderBar1.Enabled = blnEnabled

        On Error Resume Next

        If mobjDiag Is Nothing Then Exit Sub

        If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColorBlack, -1)

        Exit Sub

ErrorHandler:
        Dim lngErr As Int32
        Dim strDesc As String

        lngErr = Err.Number
        strDesc = Err.Description

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' The status text can be raised off the UI thread. When InvokeRequired is True, Me.Invoke runs
    ''' UpdateStatusText on the UI thread and blocks until it returns. On the UI thread it is called
    ''' directly. Both paths pass False as the second argument.
    ''' </summary>
    Private Sub mobjRun_UpdateExecutionStatusEvent(ByVal strUpdate As String) Handles mobjRun.UpdateExecutionStatusEvent

        Dim dl As System.Action(Of String, Boolean)
        Dim obj As New Object

        On Error GoTo ErrorHandler

        ' obj is a new local object on each call, and the lock is taken on it.
        SyncLock obj
            If Me.InvokeRequired Then
                dl = New System.Action(Of String, Boolean)(
                AddressOf ccInfoPanel1.UpdateStatusText)
                Call Me.Invoke(dl, strUpdate, False)
            Else
                ' This is the UI-thread.

                Call ccInfoPanel1.UpdateStatusText(strUpdate, False, Nothing)
            End If

        End SyncLock

        On Error Resume Next

        ' The local references are dropped once the update has been passed on.
        obj = Nothing
        dl = Nothing

        Exit Sub

ErrorHandler:
        Dim lngErr As Int32
        Dim strDesc As String

        lngErr = Err.Number
        strDesc = Err.Description

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn = True Then Call mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' The average speed arrives already formatted. Invalidate queues a repaint so ccInfoPanel1
    ''' draws the new string.
    ''' </summary>
    Private Sub mobjRun_UpdateStatAverageSpeed(ByVal strAverageSpeed As String) Handles mobjRun.UpdateStatAverageSpeed

        On Error GoTo ErrorHandler

        Me.ccInfoPanel1.AverageSpeed = strAverageSpeed
        Call Me.ccInfoPanel1.Invalidate()

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Dim lngErr As Int32
        Dim strDesc As String

        lngErr = Err.Number
        strDesc = Err.Description

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn = True Then Call mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' The completion time string is stored as sent and repainted on the next paint of
    ''' ccInfoPanel1.
    ''' </summary>
    Private Sub mobjRun_UpdateStatCompletionTime(ByVal strCompletionTime As String) Handles mobjRun.UpdateStatCompletionTime

        On Error GoTo ErrorHandler

        Me.ccInfoPanel1.CompletionTime = strCompletionTime
        Call Me.ccInfoPanel1.Invalidate()

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Dim lngErr As Int32
        Dim strDesc As String

        lngErr = Err.Number
        strDesc = Err.Description

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn = True Then Call mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' The per-minute figure follows the same store-then-invalidate pattern as the other
    ''' statistics.
    ''' </summary>
    Private Sub mobjRun_UpdateStatPerMinute(ByVal strPerMinute As String) Handles mobjRun.UpdateStatPerMinute

        On Error GoTo ErrorHandler

        Me.ccInfoPanel1.PerMinute = strPerMinute
        Call Me.ccInfoPanel1.Invalidate()

        Exit Sub

ErrorHandler:
        Dim lngErr As Int32
        Dim strDesc As String

        lngErr = Err.Number
        strDesc = Err.Description

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn = True Then Call mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' The string from UpdateStatRecordsCompleted is stored in the panel's RunsCompleted property.
    ''' </summary>
    Private Sub mobjRun_UpdateStatRecordsCompleted(ByVal strRunsCompleted As String) Handles mobjRun.UpdateStatRecordsCompleted

        On Error GoTo ErrorHandler

        Me.ccInfoPanel1.RunsCompleted = strRunsCompleted
        Call Me.ccInfoPanel1.Invalidate()

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Dim lngErr As Int32
        Dim strDesc As String

        lngErr = Err.Number
        strDesc = Err.Description

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn = True Then Call mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Although named for runs, this handler is wired to UpdateStatRecordsRemaining and stores that
    ''' string as RunsRemaining.
    ''' </summary>
    Private Sub mobjRun_UpdateStatRunsRemaining(ByVal strRunsRemaining As String) Handles mobjRun.UpdateStatRecordsRemaining

        On Error GoTo ErrorHandler

        Me.ccInfoPanel1.RunsRemaining = strRunsRemaining
        Call Me.ccInfoPanel1.Invalidate()

        Exit Sub

ErrorHandler:
        Dim lngErr As Int32
        Dim strDesc As String

        lngErr = Err.Number
        strDesc = Err.Description

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn = True Then Call mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' The elapsed time is stored as received, and no parsing takes place here.
    ''' </summary>
    Private Sub mobjRun_UpdateStatTimeElapsed(ByVal strTimeElapsed As String) Handles mobjRun.UpdateStatTimeElapsed

        On Error GoTo ErrorHandler

        Me.ccInfoPanel1.TimeElapsed = strTimeElapsed
        Call Me.ccInfoPanel1.Invalidate()

        Exit Sub

ErrorHandler:
        Dim lngErr As Int32
        Dim strDesc As String

        lngErr = Err.Number
        strDesc = Err.Description

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn = True Then Call mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' The remaining time string is stored as received and the panel is invalidated to redraw it.
    ''' </summary>
    Private Sub mobjRun_UpdateStatTimeRemaining(ByVal strTimeRemaining As String) Handles mobjRun.UpdateStatTimeRemaining

        On Error GoTo ErrorHandler

        Me.ccInfoPanel1.TimeRemaining = strTimeRemaining
        Call Me.ccInfoPanel1.Invalidate()

        Exit Sub

ErrorHandler:
        Dim lngErr As Int32
        Dim strDesc As String

        lngErr = Err.Number
        strDesc = Err.Description

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn = True Then Call mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc)
        Resume Next

    End Sub

#End Region

#Region "Run Settings Panel"

    ''' <summary>
    ''' When focus leaves the run settings panel, it collapses unless the run bar's run-settings
    ''' button now has focus. In that case focus is put back on the panel so it stays open.
    ''' </summary>
    Private Sub mobjRunSettingsPanel_Leave() Handles mobjRunSettingsPanel.Leave

        On Error GoTo ErrorHandler

        If ucRunBar1.RunSettingsButtonFocused() = False Then
            Call mobjRunSettingsPanel.CollapsePanel()
        Else
            Call mobjRunSettingsPanel.Focus()
        End If

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' The panel's new summary text is forwarded unchanged to the run bar.
    ''' </summary>
    Private Sub mobjRunSettingsPanel_UpdateRunSettingsText(ByVal strNewText As String) Handles mobjRunSettingsPanel.UpdateRunSettingsText

        On Error GoTo ErrorHandler

        Call ucRunBar1.UpdateRunSettingsText(strNewText)

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' blnResult is a ByRef result handed back to the panel and filled from the items view's
    ''' open-data command. If that call raises, the assignment is skipped and blnResult keeps the
    ''' value the caller passed in.
    ''' </summary>
    Private Sub mobjRunSettingsPanel_OpenData(ByRef blnResult As Boolean) Handles mobjRunSettingsPanel.OpenData

        On Error GoTo ErrorHandler

        blnResult = ucItemsView1.DoCmd_OpenData()

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

#End Region

#Region "Session Events"

    ''' <summary>
    ''' After any database close, controls are updated as if no data is open. The table name is not
    ''' used.
    ''' </summary>
    Private Sub mobjSession_AfterCloseDatabase(ByVal strTableName As String) Handles mobjSession.AfterCloseDatabase

        On Error GoTo ErrorHandler

        Call UpdateControls_DataOpenedChange(False)

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Dim lngErr As Int32
        Dim strDesc As String

        lngErr = Err.Number
        strDesc = Err.Description

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn = True Then

            Call mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)

        End If

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Only an event for the project's current botflow is handled. For example, ID 7 while
    ''' CurrentBotflowID is 7 passes both flags to HandleBotflowUnpublished, and ID 5 is ignored.
    ''' </summary>
    Private Sub mobjfrmBotflow_BotflowUnPublished(blnPublish As Boolean, blnNewProjet As Boolean, intBotflowID As Integer) Handles mobjDeclairedBotflows.BotflowUnPublished

        On Error GoTo ErrorHandler

        If intBotflowID = mobjSession.Project.Publish.CurrentBotflowID Then Call HandleBotflowUnpublished(blnPublish, blnNewProjet)

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub
#End Region

End Class
