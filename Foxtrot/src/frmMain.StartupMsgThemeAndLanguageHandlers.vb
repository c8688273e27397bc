' Handlers on the main form for events from the startup message controls, the experience-level
' selector, the theme, the language and the theme panel. Most startup handlers set
' mvenmStartupStep and then call frmMain_Shown directly, so the form's startup sequence continues
' from the chosen step. The login, switch-user and experience-level handlers share
' mobjStartupMsg_Login, mobjSwitchUserLoginPanel and pnlActivationMessages, each disposing and
' clearing whatever it has finished with. The switch-user path sets
' SessionSettings.ByPassExperienceLevel before the selector is shown. The ExperienceLevelSelected
' handler reads that flag and resets it, so those two must run in that order. Every handler traps
' errors with On Error GoTo PROC_ERR, logs them through MyPrintErr, and uses Resume Next so
' execution carries on at the statement after the one that failed.
Option Strict On
Option Explicit On

Imports FOXConstants.modConstants_ProductInfo
Imports FOXDiag.modDiag
Imports FOXEnum

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Members "

    ''' <summary>
    ''' Fixed size of the switch-user popup panel, which is centred in the form's client area; with
    ''' a 1280x800 client area it is placed at left (1280-830)/2 = 225 and top (800-570)/2 = 115.
    ''' </summary>
    Private Const mintSWITCH_USER_POPUP_WIDTH As Int32 = 830
    Private Const mintSWITCH_USER_POPUP_HEIGHT As Int32 = 570

#End Region

#Region " Events "

    ''' <summary>
    ''' Runs when the startup login control reports its result. A "Please wait..." label first
    ''' replaces the panel's message and the logging-on step is shown. On success, the user is
    ''' loaded and the session and history records are updated. On failure or cancel, a "Login
    ''' Failed." label is shown. Either way the next startup step is set and frmMain_Shown is
    ''' re-entered with a Nothing sender and event args.
    ''' </summary>
    Private Sub mobjStartupMsg_Login_UserLogon(ByVal blnAuthenticated As Boolean, ByVal strAuthenticatedUsername As String, ByVal intAuthenticatedProfileID As Int32) Handles mobjStartupMsg_Login.UserLogon

        Dim objSender As Object = Nothing
        Dim objEventArgs As EventArgs = Nothing
        Dim objErrorMessage As Label = New Label
        Dim objMessage As Label = New Label
        Dim strText As String = String.Empty
        Dim objFont As Font = New Font("Segoe UI", 13, FontStyle.Bold)
        ' Width of the panel before the message swap; the failure branch restores it before
        ' centring the error label.
        Dim intStartWidth As Int32 = pnlActivationMessages.Width

        On Error GoTo PROC_ERR

        ' Set up Error Message
        With objErrorMessage
            .ForeColor = Color.White
            .Font = objFont
            .Text = "Login Failed."
            .AutoSize = True
            .Visible = True
        End With

        ' Show Activation Messages
        With objMessage
            .Font = New Font("Segoe UI", 13, FontStyle.Regular)
            .ForeColor = mobjTheme.AboutBoxSecondaryForecolor
            .BackColor = Color.Transparent
            .TextAlign = ContentAlignment.MiddleCenter
            .AutoSize = True
            .Text = "Please wait..."
        End With

        With pnlActivationMessages
            ' Swaps out the first child for the wait label; if the panel has no children,
            ' Controls(0) raises, the handler logs it and Resume Next still adds the label.
            .Controls.Remove(.Controls(0))
            .Controls.Add(objMessage)
            ' Centres the label horizontally; with AutoSize on, its width is already measured, so
            ' a 400-pixel panel and a 120-pixel label give Left = (400-120)/2 = 140.
            .Controls.Item(0).Left = CInt((pnlActivationMessages.Width - objMessage.Width) / 2)
        End With

        ' Show the step in this screen to tell user to wait when doing the glow up or login
        Call ShowStep(menmStartupStep.menmStartupStep_LoggingOn)

        ' The success path loads the authenticated profile before updating the session and history
        ' records, so those updates follow the user change. It then disposes the login control and
        ' continues startup at the upgrade-session-log step.
        If blnAuthenticated = True Then

            ' Update user info
            Call mobjSessionStarter.Users.ReadUser(intAuthenticatedProfileID)

            ' Update the session's associated user record
            Call mobjSessionStarter.UpdateSessionRecord(False, True)

            ' Update the session history record
            Call mobjSessionStarter.HistoryLogger.UpdateSessionHistoryRecord(strAuthenticatedUsername, True)

            ' Dispose of the ucStartupMsg_Login control
            If Not mobjStartupMsg_Login Is Nothing Then
                ' The field is set to Nothing after disposal so later Is Nothing checks on it, as
                ' in the switch-user handler, skip the dead control.
                Call mobjStartupMsg_Login.Dispose()
                mobjStartupMsg_Login = Nothing
            End If

            ' Set next Startup step
            mvenmStartupStep = menmStartupStep.menmStartupStep_UpgradeSessionLog

            ' Call Handle Shown event
            Call frmMain_Shown(objSender, objEventArgs)

        Else

            ' Update the diagnostics
            If mblnDiagMode = True Then
                ' Software tracing
                With mobjSessionStarter.Diag
                    ' Trace lines are written only when diagnostics mode is on and tracing is
                    ' active; the failure is recorded as a message followed by a stop-of-trace
                    ' marker between dividers.
                    If .IsTraceOn = True Then
                        Call .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "User FAILED to log in OR CANCELLED OUT of the 'Login Form'! -> END the Application (" & gstrPRODUCT_NAME_FOXTROT & ")!!", 0, 0, False, genmTraceLineColor.genmTraceLineColor_Default, True, False, -1)
                        Call .AddTraceDivider("+", 0, 100, genmTraceLineColor.genmTraceLineColor_Default, -1)
                        Call .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "STOPPING Trace - " & gstrPRODUCT_NAME_FOXTROT, 0, 0, False, genmTraceLineColor.genmTraceLineColor_Default, True, False, -1)
                        Call .AddTraceDivider("+", 0, 100, genmTraceLineColor.genmTraceLineColor_Default, -1)
                        ' Marks the diagnostics tools as being in an error condition once the
                        ' failed or cancelled login has been traced.
                        .DiagToolsMode = genmDiagToolsMode.genmDiagToolsMode_ErrorCondition
                    End If
                End With
            End If

            ' Show the Error Message
            With pnlActivationMessages
                ' On the failure path the error label replaces the wait label and the step becomes
                ' Exit, so frmMain_Shown moves forward to the exit step rather than into the
                ' session.
                .Width = intStartWidth
                .Controls.Remove(.Controls(0))
                .Controls.Add(objErrorMessage)
                .Controls.Item(0).Left = CInt((pnlActivationMessages.Width - objErrorMessage.Width) / 2)
            End With

            ' Set next Startup step so can "go forward" on the form
            mvenmStartupStep = menmStartupStep.menmStartupStep_Exit

            ' Call Handle Shown event
            Call frmMain_Shown(objSender, objEventArgs)

        End If

PROC_EXIT:
        ' Errors during cleanup are ignored so the exit trace and Exit Sub are always reached.
        On Error Resume Next

        ' Release references
        objErrorMessage = Nothing
        objFont = Nothing
        objSender = Nothing
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn = True Then Call mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.genmTraceLineColor_Default, -1)
        End If

        Exit Sub
PROC_ERR:
        ' Logs the error with the method and the Err details, then resumes at the statement after
        ' the one that failed, so later steps of the handler still run.
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Switch-user login result. On success, the current user is replaced, the login controls and
    ''' blackout are removed, and the new user's theme is applied. If that user's experience level
    ''' is Novice, the experience-level selector is shown in a new centred popup. On failure or
    ''' cancel, only the login controls and blackout are removed, and the current user stays as it
    ''' was.
    ''' </summary>
    Private Sub mobjStartupMsg_Login_SwitchUser(ByVal blnAuthenticated As Boolean, ByVal strAuthenticatedUsername As String, ByVal intAuthenticatedProfileID As Int32) Handles mobjStartupMsg_Login.SwitchUser

        Dim objErrorMessage As Label = New Label
        Dim objMessage As Label = New Label
        Dim strText As String = String.Empty
        Dim objFont As Font = New Font("Segoe UI", 13, FontStyle.Bold)
        Dim intStartWidth As Int32 = pnlActivationMessages.Width
        Dim venmOriginalExperienceLevel As genmExperienceLevel = genmExperienceLevel.genmExperienceLevel_Novice

        On Error GoTo PROC_ERR

        ' The previous user's experience level is read from the session's current user first,
        ' before the current user is cleared and the new profile is read, because afterwards that
        ' preference would come from the new user.
        If blnAuthenticated = True Then

            ' Store the original experience level
            venmOriginalExperienceLevel = CType(mobjSession.CurrentUser.FTOPrefVal(genmFTO.genmFTO_FOXTROTSetExperienceLevel), genmExperienceLevel)

            ' Set current user to blank so reset
            Call mobjSessionStarter.Users.SetCurrentUser("")

            ' Update user info
            Call mobjSessionStarter.Users.ReadUser(intAuthenticatedProfileID)

            ' Update the session's associated user record
            Call mobjSessionStarter.UpdateSessionRecord(False, True)

            ' Update the session history record
            Call mobjSessionStarter.HistoryLogger.UpdateSessionHistoryRecord(strAuthenticatedUsername, True)

            ' Dispose of the ucStartupMsg_Login control
            If Not mobjStartupMsg_Login Is Nothing Then
                ' Both the login control and its host panel are disposed and cleared before the
                ' Novice check, which may build a fresh panel in the same field.
                Call mobjStartupMsg_Login.Dispose()
                mobjStartupMsg_Login = Nothing
            End If

            ' Dispose of the login control area
            If Not mobjSwitchUserLoginPanel Is Nothing Then
                Call mobjSwitchUserLoginPanel.Dispose()
                mobjSwitchUserLoginPanel = Nothing
            End If

            ' Hide blackout panels so can see user
            Call SetBlackout(False, True, True, True)

            ' Update menu and toolbar options
            tbrMain.Item("SAVE").Enabled = mobjSession.Project.Dirty.Dirty
            ' The Save button follows the project's dirty flag, then the remaining menu and
            ' toolbar items are refreshed as for an opened project.
            Call UpdateControls_ProjectOpenedChange(True)

            ' Update Theme
            mobjTheme.ThemeType = CType(mobjSession.CurrentUser.FTOPref(genmFTO.genmFTO_FOXTROTAppearanceTheme).Value, genmAppThemes)
            ' The theme type is taken from the newly loaded user's appearance preference and
            ' applied.
            Call mobjTheme.SwitchTheme(mobjTheme.ThemeType, False)

            ' Show the select experience level panel for this user
            If CType(mobjSession.CurrentUser.FTOPrefVal(genmFTO.genmFTO_FOXTROTSetExperienceLevel), genmExperienceLevel) = genmExperienceLevel.genmExperienceLevel_Novice Then

                ' Display the blackout and select experience level
                Call SetBlackout(True, True, True, True)

                ' Remove the switch user login panel
                If Not mobjSwitchUserLoginPanel Is Nothing Then Call Me.Controls.Remove(mobjSwitchUserLoginPanel) : mobjSwitchUserLoginPanel = Nothing

                ' Create the switch user login panel and controls
                mobjSwitchUserLoginPanel = New Panel
                ' The panel is enabled and made visible before it is added to the form's controls.
                With mobjSwitchUserLoginPanel
                    .Enabled = True
                    .Visible = True
                End With
                ' Add the login panel and controls to the form and move to front
                Call Me.Controls.Add(mobjSwitchUserLoginPanel)
                With mobjSwitchUserLoginPanel
                    .BackColor = mobjTheme.AboutBoxBackcolor
                    ' Centres the popup using the constants above, then BringToFront puts it above
                    ' the blackout panels just shown.
                    Call .SetBounds(CInt((ClientSize.Width - mintSWITCH_USER_POPUP_WIDTH) / 2), CInt((ClientSize.Height - mintSWITCH_USER_POPUP_HEIGHT) / 2), mintSWITCH_USER_POPUP_WIDTH, mintSWITCH_USER_POPUP_HEIGHT)

                    .Visible = True
                    .BringToFront()
                End With

                ' The selector fills the whole popup panel; its ExperienceLevelSelected and
                ' RequestHelp events are handled further down this file.
                mobjStartupMsg_SelectExperienceLevel = New FOXControls.ucStartupMsg_SelectExperienceLevel
                With mobjStartupMsg_SelectExperienceLevel
                    .Diag = mobjDiag
                    .MainImageList = ilMain
                    .Theme = mobjTheme
                    Call .SetBounds(0, 0, mobjSwitchUserLoginPanel.Width, mobjSwitchUserLoginPanel.Height)
                    .Anchor = AnchorStyles.Left
                End With
                With mobjSwitchUserLoginPanel.Controls
                    Call .Add(mobjStartupMsg_SelectExperienceLevel)
                End With

                ' Set the current experience level from this user so wont change
                mobjSession.SessionSettings.ByPassExperienceLevel = True
                ' ByPassExperienceLevel makes the selection handler close the popup instead of
                ' running the final startup step; TempExperienceLevel keeps the level the previous
                ' user had before the switch.
                mobjSession.SessionSettings.TempExperienceLevel = venmOriginalExperienceLevel
            End If

        Else

            ' Update the diagnostics
            If Not mobjDiag Is Nothing Then
                ' Software tracing
                If mobjDiag.IsTraceOn = True Then _
                Call mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "User FAILED to log in OR CANCELLED OUT of the 'Login Form'! -> DO NOT SWITCH USER!!", 0, 0, False, genmTraceLineColor.genmTraceLineColor_Default, True, False, -1)
            End If

            ' Dispose of the ucStartupMsg_Login control
            If Not mobjStartupMsg_Login Is Nothing Then
                ' Cancel or failure performs the same cleanup as success, but leaves the current
                ' user and the startup step unchanged.
                Call mobjStartupMsg_Login.Dispose()
                mobjStartupMsg_Login = Nothing
            End If

            ' Dispose of the login control area
            If Not mobjSwitchUserLoginPanel Is Nothing Then
                Call mobjSwitchUserLoginPanel.Dispose()
                mobjSwitchUserLoginPanel = Nothing
            End If

            ' Hide blackout panels so can see user
            Call SetBlackout(False, True, True, True)
        End If

PROC_EXIT:
        On Error Resume Next

        ' The exit trace is written only when a diagnostics object exists and tracing is on.
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn = True Then Call mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.genmTraceLineColor_Default, -1)
        End If

        Exit Sub
PROC_ERR:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' The Close button on a startup message ends the application through HandleExit, with enter
    ''' and exit traces when tracing is on.
    ''' </summary>
    Private Sub mobjStartupMsg_MsgWithClose_Close() Handles mobjStartupMsg_MsgWithClose.Close

        On Error GoTo PROC_ERR

        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn = True Then Call mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.genmTraceLineColor_Default, -1)
        End If

        ' Exit app
        Call HandleExit()

PROC_EXIT:
        On Error Resume Next

        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn = True Then Call mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.genmTraceLineColor_Default, -1)
        End If

        Exit Sub
PROC_ERR:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' The Ok button on a startup message supplies the step to continue from; storing it and
    ''' re-entering frmMain_Shown resumes the startup sequence at that step.
    ''' </summary>
    Private Sub mobjStartupMsg_MsgWithOk_Ok(ByVal venmNextStartupStepAfterOk As FOXEnum.menmStartupStep) Handles mobjStartupMsg_MsgWithOk.Ok

        Dim objSender As Object = Nothing
        Dim objEventArgs As EventArgs = Nothing
        Dim intErrNumber As Int32
        Dim strErrDescription As String

        On Error GoTo PROC_ERR

        ' Save the new startup step
        mvenmStartupStep = venmNextStartupStepAfterOk

        ' Call Handle Shown event
        Call frmMain_Shown(objSender, objEventArgs)

PROC_EXIT:
        On Error Resume Next

        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn = True Then Call mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.genmTraceLineColor_Default, -1)
        End If

        Exit Sub
PROC_ERR:
        ' Err values are copied first so the trace call that follows cannot change them before
        ' they reach MyPrintErr.
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn = True Then Call mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColor_Red, -1)
        End If
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription)
        Resume Next
    End Sub

    Private Sub mobjStartupMsg_SelectExperienceLevel_RequestHelp() Handles mobjStartupMsg_SelectExperienceLevel.RequestHelp
        ' PURPOSE: Show help on Experience Levels

        On Error GoTo PROC_ERR

        ' Opens the experience-level topic through the session's help display, using a path
        ' relative to the help content.
        Call mobjSession.ShowHelp("Environment/Experience_Levels.htm")

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Applies the chosen level and clears the activation messages, then picks a branch by the
    ''' bypass flag. During startup the flag is False and the final startup step runs. After a
    ''' switch user it is True, so the flags are reset and the popup and blackout are removed.
    ''' </summary>
    Private Sub mobjStartupMsg_SelectExperienceLevel_ExperienceLevelSelected(ByVal venmExperienceLevel As FOXEnum.genmExperienceLevel) Handles mobjStartupMsg_SelectExperienceLevel.ExperienceLevelSelected
        ' PURPOSE: Experience level selected, continue startup process

        On Error GoTo PROC_ERR

        ' Apply the selected experience level
        Call ApplyExperienceLevel(venmExperienceLevel)

        ' Clear the activation messages
        pnlActivationMessages.Controls.Clear()

        ' False means the selector was shown as part of normal startup.
        If mobjSession.SessionSettings.ByPassExperienceLevel = False Then

            ' Do the final startup step
            Call DoStartupStep_FinalStep()

        Else

            ' Bypass experience level
            mobjSession.SessionSettings.ByPassExperienceLevel = False
            ' Returns both settings to their defaults so a later selection during startup is not
            ' treated as a switch-user bypass.
            mobjSession.SessionSettings.TempExperienceLevel = genmExperienceLevel.genmExperienceLevel_Novice

            ' Dispose of the switch user panel
            If Not mobjSwitchUserLoginPanel Is Nothing Then
                Call mobjSwitchUserLoginPanel.Dispose()
                mobjSwitchUserLoginPanel = Nothing
            End If

            ' Hide blackout panels so can see user
            Call SetBlackout(False, True, True, True)
            ' Repaints the form at once after the blackout panels are hidden.
            Call Me.Refresh()

        End If

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    Private Sub mobjThemes_ThemeChanged() Handles mobjTheme.ThemeChanged
        ' PURPOSE: Apply the theme to the application

        On Error GoTo PROC_ERR

        ' Re-applies the current theme to the form whenever the theme object raises ThemeChanged.
        Call ApplyTheme()

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub mobjLanguage_LanguageChanged() Handles mobjLanguage.LanguageChanged
        ' PURPOSE: Show the window in the language just loaded

        On Error GoTo PROC_ERR

        ' Re-applies the texts of the newly loaded language to the form.
        Call ApplyLang()

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' The theme panel is always hidden on losing focus. The account panel then keeps focus only if
    ''' the mouse is over it; otherwise it is hidden too.
    ''' </summary>
    Private Sub mobjThemePanel_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles mobjThemePanel.LostFocus
        ' PURPOSE: Hide the theme panel if the mouse has left focus

        On Error GoTo PROC_ERR

        Call HideThemePanel()

        ' Get Mouse positioning
        Dim objPoint As Point = System.Windows.Forms.Cursor.Position
        ' Converts the screen cursor position into account-panel client coordinates; a cursor at
        ' screen (500,300) over a panel whose client origin is at (450,250) becomes (50,50), which
        ' counts as inside if the panel is at least 51x51.
        objPoint = mobjAccountPanel.PointToClient(objPoint)

        ' Check if the mouse is in the account panel
        If mobjAccountPanel.ClientRectangle.Contains(objPoint) = True Then
            mobjAccountPanel.Focus()
        Else
            Call HideAccountPanel()
        End If

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

#End Region

#Region " Initialisation "

#End Region

End Class
