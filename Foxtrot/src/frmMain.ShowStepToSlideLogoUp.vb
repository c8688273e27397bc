' Switches the main window between its startup stages and shows the popups and messages that
' appear around them. ShowStep stores the requested stage in mvenmStartupStep, then shows or hides
' the main, home, project, activation and splash panels and the main toolbar items to match it.
' The switch-user login and password-decrypt popups share one centered panel,
' mobjSwitchUserLoginPanel, which is rebuilt on each call, while the login control placed in it is
' created once and reused. SlideLogoUp animates the splash logo to its top position over about 300
' ms and then places the activation message panel below it. Each method logs errors through
' MyPrintErr and resumes at the next statement, so a failing step is skipped rather than ending
' the method.
Imports System.IO.Path
Imports System.Math
Imports System.Reflection
Imports FOXClientLicense
Imports FOXCommonControls
Imports FOXCommonControls.modCommonControls
Imports FOXCommonControls.modPicture
Imports FOXControls
Imports FOXControls.colMacros
Imports FOXControls.colTasks
Imports FOXControls.modMain
Imports FOXControls.modVariables
Imports FOXCore.basEngine_Encryption
Imports FOXCore.basEngine_Excel
Imports FOXCore.basEngine_Hllapi
Imports FOXCore.modSASCode
Imports FOXDiag
Imports FOXEnum
Imports FOXLicenseControls.modLicenseControls
Imports FOXProject.colEdits
Imports FOXProject.modProject
Imports FOXSession.basSessionObjects
Imports FOXTechEmail.colEmail_Accounts
Imports FOXTechExcel.colExcel_Workbooks
Imports FOXTimer

Partial Public Class frmMain
    Inherits Form

#Region "Methods"

    ''' <summary>
    ''' Lays out the form for one startup stage. Stages not listed below, and the three empty cases
    ''' at the end, change only the stored stage before the final refresh.
    ''' </summary>
    Private Sub ShowStep(venmStepToShow As menmStartupStep)
        On Error GoTo EH
        ' The stage is stored first because the toolbar loop below reads mvenmStartupStep, not the
        ' parameter, to decide how the HOME item is drawn.
        mvenmStartupStep = venmStepToShow

        Select Case venmStepToShow

            ' Activation and logon-message stages hide the working area and show the message panel
            ' over the splash screen.
            Case menmStartupStep.LogonMsg_ChooseExperienceLevel,
                 menmStartupStep.Activation_AddLicense,
                 menmStartupStep.Activation_Start,
                 menmStartupStep.PasswordExpired_Msg

                With pnlMain
                    .Enabled = False
                    .Visible = False
                End With

                With pnlActivationMessages
                    .Enabled = True
                    .Visible = True
                End With

                Init_Splash()

                ResetWindow()
                ' Diagnostic tools open at this stage only when diagnostic mode is on and a
                ' session starter exists.
                If venmStepToShow = menmStartupStep.LogonMsg_ChooseExperienceLevel AndAlso
                   Not mobjSessionStarter Is Nothing AndAlso
                   mblnDiagMode Then
                    ShowDiagTools(genmDiagToolsMode.ShowAll)
                End If

            ' Before initialization only the splash is prepared, and the activation panel keeps
            ' whatever state it already had.
            Case menmStartupStep.Uninitialized

                With pnlMain
                    .Enabled = False
                    .Visible = False
                End With

                Init_Splash()

                ResetWindow()


            ' The experience-level form replaces the working area, so pnlMain is hidden and the
            ' splash is not reinitialized.
            Case menmStartupStep.LogonComplete_ChooseExperienceLevelForm

                With pnlMain
                    .Enabled = False
                    .Visible = False
                End With

                ResetWindow()

                ShowSelectExperienceLevelForm()

            ' Home and Project share pnlMain and the builder bar, and only the inner panel that
            ' matches the stage is shown.
            Case menmStartupStep.Home,
                 menmStartupStep.Project

                With pnlMain
                    .Enabled = True
                    .Visible = True
                    ucBuilderBar1.Enabled = True
                End With

                With pnlHome
                    .Enabled = venmStepToShow = menmStartupStep.Home
                    .Visible = venmStepToShow = menmStartupStep.Home
                End With

                With pnlProject
                    .Enabled = venmStepToShow = menmStartupStep.Project
                    .Visible = venmStepToShow = menmStartupStep.Project
                End With

                ' The search toolbar appears only on the Project stage and only while search tools
                ' are in toolbar mode; it stays hidden in any other mode.
                With tbrSearch
                    .Enabled = venmStepToShow = menmStartupStep.Project _
                                         AndAlso mvenmSearchToolsMode = menmSearchToolsMode.Toolbar
                    .Visible = venmStepToShow = menmStartupStep.Project _
                                         AndAlso mvenmSearchToolsMode = menmSearchToolsMode.Toolbar
                End With

                ' Sets each main toolbar item by its key: fixed items stay visible, popup and edit
                ' items are hidden, and all other keys are treated as project items.
                For Each objToolbarItemY As CToolbarItem In tbrMain.MenuItems
                    With objToolbarItemY
                        Select Case .Key
                            Case "HOME"
                                .Visible = True
                                ' On Home the HOME item is locked and expanded, with the theme's
                                ' secondary header color, so it reads as the current page.
                                ' Elsewhere it is unlocked, collapsed and its not-expanded color
                                ' is cleared.
                                If mvenmStartupStep = menmStartupStep.Home Then
                                    .Locked = True
                                    .MenuPlaceholderBackcolorExpanded = mobjTheme.SecondaryHeaderBackcolor
                                    .MenuPlaceholderBackcolorNotExpanded = mobjTheme.SecondaryHeaderBackcolor
                                    .Expanded = True
                                Else
                                    .Locked = False
                                    .MenuPlaceholderBackcolorNotExpanded = Nothing
                                    .Expanded = False
                                End If
                                .Hovered = False
                            Case mstrMENUKEY_VERSION,
                                 mstrMENUKEY_HELP,
                                 mstrMENUKEY_ACCOUNT
                                .Visible = True
                            Case "WARNINGSYSTEM"
                                If mblnShowWarningSystemIcon Then
                                    .Enabled = True
                                    .Visible = True
                                Else
                                    .Visible = False
                                    .Enabled = False
                                End If
                            ' Return-to-project is offered only from Home, and only while the
                            ' session has a project open.
                            Case mstrMENUKEY_RETURNTOPROJECT
                                If venmStepToShow = menmStartupStep.Home AndAlso
                                   mobjSession.Project.IsProjectOpen Then
                                    .Visible = True
                                Else
                                    .Visible = False
                                End If
                            ' These keys are hidden on both stages, whatever their state before.
                            Case mstrMENUKEY_POPUP_RECENTLIST,
                                 mstrMENUKEY_POPUP_RECENTITEM,
                                 mstrMENUKEY_EDIT,
                                 mstrMENUKEY_HOTKEYS,
                                 mstrMENUKEY_POPUP_BUTTONS,
                                 mstrMENUKEY_POPUP_BLANKDATA,
                                 mstrMENUKEY_POPUP_DATA,
                                 mstrMENUKEY_POPUP_DATAFILTER,
                                 mstrMENUKEY_POPUP_EMAILACCOUNT,
                                 mstrMENUKEY_POPUP_EMAILMESSAGE,
                                 mstrMENUKEY_POPUP_EMULATORS,
                                 mstrMENUKEY_POPUP_EXCEL,
                                 mstrMENUKEY_POPUP_FTP,
                                 mstrMENUKEY_POPUP_LISTS,
                                 mstrMENUKEY_POPUP_LOGS,
                                 mstrMENUKEY_POPUP_CREDENTIALS,
                                 mstrMENUKEY_POPUP_NWC,
                                 mstrMENUKEY_POPUP_PDF,
                                 mstrMENUKEY_POPUP_SLACK,
                                 mstrMENUKEY_POPUP_SQL,
                                 mstrMENUKEY_POPUP_TASKS,
                                 mstrMENUKEY_POPUP_VARIABLES
                                .Visible = False
                            ' Any key not listed above is shown only on the Project stage.
                            Case Else ' Project
                                .Visible = venmStepToShow = menmStartupStep.Project
                        End Select
                    End With
                Next

                tbrMain.Refresh()

                ' Runs the resize handler directly so the panels that were just shown or hidden
                ' get laid out again.
                frmMain_Resize(Nothing, Nothing)

                ' Diagnostic tools go to full view only if they are currently hidden. If they are
                ' in minimal mode, their session-dependent tools are unlocked instead.
                If Not mobjSessionStarter Is Nothing AndAlso
                   mblnDiagMode AndAlso
                   mobjDiag.DiagToolsMode = genmDiagToolsMode.Hidden Then
                    ShowDiagTools(genmDiagToolsMode.ShowAll)
                ElseIf mobjDiag.DiagToolsMode = genmDiagToolsMode.Minimal Then
                    LockSessionDependentDiagTools(False)
                End If

                With pnlActivationMessages
                    .Visible = False
                    .Enabled = False
                End With
                With pnlSplash
                    .Visible = False
                    .Enabled = False
                End With

            Case menmStartupStep.Switch_User
            Case menmStartupStep.Switch_Company
            Case menmStartupStep.Logging_Off
        End Select

        Me.Refresh()

        ' Ignores errors for the rest of the method so the handler below cannot be re-entered on
        ' the way out.
        On Error Resume Next
        Exit Sub
' Logs the error and continues with the statement after the one that failed, so the remaining
' layout steps still run.
EH:
        Dim lngErrNbr As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(MethodInfo.GetCurrentMethod(), lngErrNbr, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the login popup used to switch user. It returns before anything on screen changes if
    ''' the edition blocks the connection type the login needs.
    ''' </summary>
    Private Sub ShowSwitchUserLogin(ByVal strUserDatabase As String,
                                    ByVal objEdition As CEdition)

        ' LDAP is used only when the global authentication method is LDAP; every other method goes
        ' through the SQL connection check below.
        Dim blnUseLDAPAuthentication As Boolean = IIf(mobjSessionStarter.Globals.AuthMethod = genmAuthenticationMethods.LDAP, True, False)

        On Error GoTo EH

        ' A Denied or ReadOnly permission for the needed connection feature blocks the switch and
        ' shows the matching blocked-feature message. When objEdition is Nothing, the check is
        ' skipped.
        If blnUseLDAPAuthentication Then
            If Not objEdition Is Nothing Then
                If objEdition.Features.ItemByFeatureID(genmFeatureID.UseLDAP_Connection).Value = genmFeaturePermissionType2.Denied OrElse
                   objEdition.Features.ItemByFeatureID(genmFeatureID.UseLDAP_Connection).Value = genmFeaturePermissionType2.ReadOnly Then
                    objEdition.ShowBlockedFeatureMsg(genmBlockableFeatures.LoginLDAP, "")
                    Exit Sub
                End If
            End If
        Else
            If Not objEdition Is Nothing Then
                If objEdition.Features.ItemByFeatureID(genmFeatureID.UseSQL_Connection).Value = genmFeaturePermissionType2.Denied OrElse
                   objEdition.Features.ItemByFeatureID(genmFeatureID.UseSQL_Connection).Value = genmFeaturePermissionType2.ReadOnly Then
                    objEdition.ShowBlockedFeatureMsg(genmBlockableFeatures.LoginSQL, "")
                    Exit Sub
                End If
            End If
        End If


        ' Dims the form behind the popup before the popup panel is built.
        SetBlackout(True, True, True, True)

        ' The login control is detached before the old panel is disposed, because disposing a
        ' WinForms container also disposes its child controls, and that control is reused.
        If Not mobjSwitchUserLoginPanel Is Nothing Then
            Controls.Remove(mobjSwitchUserLoginPanel)
            mobjSwitchUserLoginPanel.Controls.Remove(mobjStartupMsg_Login)
            mobjSwitchUserLoginPanel.Dispose()
            mobjSwitchUserLoginPanel = Nothing
        End If

        mobjSwitchUserLoginPanel = New Panel()
        Controls.Add(mobjSwitchUserLoginPanel)

        With mobjSwitchUserLoginPanel
            .BackColor = mobjTheme.AboutBoxBackcolor
            ' Centers the popup in the client area. For example, a client width of 1000 and a
            ' popup width of 400 give a left edge of 300.
            .SetBounds(CInt((ClientSize.Width - mintSWITCH_USER_POPUP_WIDTH) / 2),
                       CInt((ClientSize.Height - mintSWITCH_USER_POPUP_HEIGHT) / 2),
                       mintSWITCH_USER_POPUP_WIDTH, mintSWITCH_USER_POPUP_HEIGHT)
            .Visible = True
            .BringToFront()
        End With

        ' The login control is created only on the first call and then reconfigured each time,
        ' with SwitchingUser set and admin privileges not required.
        If mobjStartupMsg_Login Is Nothing Then mobjStartupMsg_Login = New FOXControls.ucStartupMsg_Login()
        With mobjStartupMsg_Login
            .Core = mobjSession.Core
            .MainImageList = ilMain
            .BotMode = mblnBotMode
            .SwitchingUser = True
            .Theme = mobjTheme
            .Diag = mobjDiag
            .UserDatabasePath = strUserDatabase
            .UseLDAPAuthentication = blnUseLDAPAuthentication
            .RequireAdminPrivileges = False
            .SetBounds(0, 0, mobjSwitchUserLoginPanel.Width, mobjSwitchUserLoginPanel.Height)
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        End With

        ' Clears the new panel so that the login control is its only child.
        mobjSwitchUserLoginPanel.Controls.Clear()

        ' The login control's Show is called only when a session exists, but it is added to the
        ' panel and focused either way.
        If Not mobjSession Is Nothing Then
            mobjStartupMsg_Login.Show()
        End If

        mobjSwitchUserLoginPanel.Controls.Add(mobjStartupMsg_Login)
        mobjStartupMsg_Login.Focus()

        On Error Resume Next
        Exit Sub
EH:
        Dim lngErrNbr As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(MethodInfo.GetCurrentMethod(), lngErrNbr, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Shows the password-decrypt popup in the same shared panel used for the switch-user login,
    ''' replacing whichever popup was there.
    ''' </summary>
    Private Sub ShowDecryptPassword()

        On Error GoTo EH

        SetBlackout(True, True, True, True)

        ' Even here the reusable login control is detached first, so it survives the disposal of
        ' the panel.
        If Not mobjSwitchUserLoginPanel Is Nothing Then
            Controls.Remove(mobjSwitchUserLoginPanel)
            mobjSwitchUserLoginPanel.Controls.Remove(mobjStartupMsg_Login)
            mobjSwitchUserLoginPanel.Dispose()
            mobjSwitchUserLoginPanel = Nothing
        End If

        mobjSwitchUserLoginPanel = New Panel()
        Controls.Add(mobjSwitchUserLoginPanel)

        With mobjSwitchUserLoginPanel
            .BackColor = mobjTheme.AboutBoxBackcolor
            .SetBounds(CInt((ClientSize.Width - mintPASSWORD_USER_POPUP_WIDTH) / 2),
                       CInt((ClientSize.Height - mintPASSWORD_USER_POPUP_HEIGHT) / 2),
                       mintPASSWORD_USER_POPUP_WIDTH, mintPASSWORD_USER_POPUP_HEIGHT)
            .Visible = True
            .BringToFront()
        End With


        ' A new password control is created on every call, wired to the session's encryption
        ' engine.
        mobjDecryptPassword_Login = New FOXControls.ucPassword()
        With mobjDecryptPassword_Login
            .MainImageList = ilMain
            .Theme = mobjTheme
            .Diag = mobjDiag
            .Encryption_Engine = mobjSession.Engine_Encryption
            ' Sized to the panel's client area and anchored on all sides, so it resizes along with
            ' the panel.
            .SetBounds(0, 0, mobjSwitchUserLoginPanel.ClientSize.Width, mobjSwitchUserLoginPanel.ClientSize.Height)
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        End With

        mobjSwitchUserLoginPanel.Controls.Clear()
        mobjSwitchUserLoginPanel.Controls.Add(mobjDecryptPassword_Login)
        mobjDecryptPassword_Login.Focus()

        On Error Resume Next
        Exit Sub
EH:
        Dim lngErrNbr As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(MethodInfo.GetCurrentMethod(), lngErrNbr, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Shows the run-count diagnostic form modally, then closes and disposes it once the dialog
    ''' returns.
    ''' </summary>
    Private Sub ShowRunCountForm()

        Dim Obj As FOXControls.frmDiag_RunCount = Nothing
        On Error GoTo EH

        Obj = New FOXControls.frmDiag_RunCount()
        With Obj
            'Setup Form
            .Session = mobjSession

            'Display Form
            .ShowDialog()
        End With

        ' Cleanup runs after the dialog closes or after a logged error, and skips the form if it
        ' was never created.
        On Error Resume Next
        If Not Obj Is Nothing Then
            Obj.Close()
            Obj.Dispose()
            Obj = Nothing
        End If

        Exit Sub
EH:
        Dim lngErrNbr As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(MethodInfo.GetCurrentMethod(), lngErrNbr, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the theme sub-panel beside the account panel, replacing any theme panel already open.
    ''' </summary>
    Private Sub ShowThemePanel()

        ' Guard that persists between calls, so a call made while the panel is still loading
        ' returns at once instead of building a second panel.
        Static sblnAlreadyLoading As Boolean = False

        On Error GoTo EH

        If sblnAlreadyLoading Then Exit Sub
        sblnAlreadyLoading = True

        If Not mobjThemePanel Is Nothing Then
            HideThemePanel()
        End If

        mobjThemePanel = New FOXControls.ucAccountSubPanel

        With mobjThemePanel
            .SessionStarter = mobjSessionStarter
            .Session = mobjSession
            .MenuType = genmAccountPanelMenuType.Theme
            pnlMain.Controls.Add(mobjThemePanel)
            ' Places the panel one pixel to the left of the account panel, level with the account
            ' panel's theme entry.
            .Location = New Drawing.Point((mobjAccountPanel.Left - .Width) - 1, mobjAccountPanel.Top + mobjAccountPanel.ThemeTop)
            .BringToFront()
            .Focus()
            .Refresh()
        End With

        ' Because errors resume at the next statement, this reset is still reached after a failure
        ' in the setup above, so later calls are not blocked.
        sblnAlreadyLoading = False

        On Error Resume Next
        Exit Sub
EH:
        Dim lngErrNbr As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(MethodInfo.GetCurrentMethod(), lngErrNbr, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Shows the unauthorized-version message inside the activation message panel, with trace entry
    ''' and exit recorded when tracing is on.
    ''' </summary>
    Private Sub ShowUnauthorizedVersionMsg(ByRef objCurrentVersionInfo As CVersionInfo,
                                           ByRef objLastAllowedOfficialVersionInfo As CVersionInfo)

        Dim Obj As FOXControls.frmMsg_UnauthorizedVersion = Nothing

        On Error GoTo EH

        If Not mobjDiag Is Nothing AndAlso
           mobjDiag.IsTraceOn Then
            mobjDiag.AddTraceEnter(MethodInfo.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)
        End If

        ' Restores the normal cursor so the message is not shown under a busy cursor.
        Cursor.Current = Cursors.Default

        ' The form is hosted as a child of pnlActivationMessages and shown without being modal, so
        ' this method returns at once and the form stays on screen.
        Obj = New FOXControls.frmMsg_UnauthorizedVersion()
        With Obj
            'Setup Form
            .CurrentVersionInfo = objCurrentVersionInfo
            .LastAllowedOfficialVersionInfo = objLastAllowedOfficialVersionInfo

            'Display Form
            pnlActivationMessages.Controls.Add(Obj)
            .Show()
        End With

        ' Only the local reference is dropped, and the form itself remains in the panel's
        ' controls.
        On Error Resume Next
        If Not Obj Is Nothing Then
            Obj = Nothing
        End If

        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceExit(MethodInfo.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)
            End If
        End If

        Exit Sub
EH:
        Dim lngErrNbr As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiag Is Nothing AndAlso
           mobjDiag.IsTraceOn Then
            mobjDiag.AddTraceErr(MethodInfo.GetCurrentMethod(), lngErrNbr, strErrDesc, 0, genmTraceLineColor.Red, -1)
        End If
        MyPrintErr(MethodInfo.GetCurrentMethod(), lngErrNbr, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Animates the splash logo from its current top to a position set as a fraction of the client
    ''' height, then shows the activation panel below it.
    ''' </summary>
    Private Sub SlideLogoUp()

        Dim objTiming As New CHighPerformanceTimer()
        Dim objPauseTiming As New CHighPerformanceTimer()
        Dim dtmEnd As DateTime
        Dim lngTotalMillisecs As Integer = 0
        Dim dblPercentDone As Double = 0
        Dim intNewTop As Integer
        ' The logo's current top is the animation's starting point.
        Dim intBottomPos As Integer = picFoxtrotLogo.Top

        On Error GoTo EH
        mblnLogoIsMoving = True
        ' The position is recorded as Top before the animation starts, and mblnLogoIsMoving stays
        ' True until the method ends.
        mvenmCurrentFoxtrotLogoPosition = frmMain.menmFoxtrotLogoPosition.Top
        dtmEnd = Now
        dtmEnd.AddMilliseconds(300)

        objPauseTiming.Pause(100, 0) 'Startup Delay

        With lblStartupStatus
            .Visible = False
            .Enabled = False
        End With

        objTiming.StartTimer()

        ' Target top is the client height times mdblLOGOTOPPERCENT_TOPPOS.
        Dim intTopPos As Integer = CInt(ClientSize.Height * mdblLOGOTOPPERCENT_TOPPOS)


        Do
            lngTotalMillisecs = CInt(objTiming.GetElapsedMillisecs(False, ""))
            ' The fraction left falls from 1 to 0 over 300 ms. With a start of 400 and a target of
            ' 100, 150 ms gives 0.5 and a top of 250. At 330 ms the fraction is -0.1, which gives
            ' 70, and Max clamps that to 100.
            dblPercentDone = ((300 - lngTotalMillisecs) / 300)

            'Determine Position
            intNewTop = Max(intTopPos + CInt((intBottomPos - intTopPos) * dblPercentDone), intTopPos)
            picFoxtrotLogo.Top = intNewTop

            picFoxtrotLogo.Refresh()

            ' Stops once time is up or the logo reaches the target. If the logo starts above the
            ' target, Max puts it at the target on the first pass and the loop ends. Otherwise it
            ' waits about 10 ms per frame.
            If dblPercentDone <= 0 OrElse intNewTop = intTopPos Then
                Exit Do
            Else
                objPauseTiming.Pause(10, 0)
            End If

        Loop

        ' Places the activation panel just below the logo, using its left offset as the gap. Its
        ' bottom edge then sits that same distance above the bottom of pnlSplash.
        With pnlActivationMessages
            .Top = picFoxtrotLogo.Bottom + .Left
            .Height = pnlSplash.Height - .Left - .Top

            .Enabled = True
            .Visible = True
        End With

        ' Cleanup ignores errors so that the moving flag is always cleared and the timer stopped.
        On Error Resume Next
        mblnLogoIsMoving = False
        objPauseTiming = Nothing
        objTiming.StopTimer()
        objTiming = Nothing

        Exit Sub
EH:
        Dim lngErrNbr As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(MethodInfo.GetCurrentMethod(), lngErrNbr, strErrDesc)
        Resume Next
    End Sub

#End Region

End Class
