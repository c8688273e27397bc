' Splash-screen startup and panel teardown for the main form. The session is started first; only
' if that succeeds is the rest of the session-dependent setup run. That setup binds one session
' object to the run bar, builder bar, info panel and home screen, and stores the run object that
' HideMeForTinyMode later reads. The logon step picks the default-user or security-login path and
' writes the next startup step into mvenmStartupStep. Every method logs errors through MyPrintErr
' and then resumes at the statement after the one that failed, so a failing step does not stop the
' steps after it.
Option Explicit On
Option Infer On

Imports FOXDiag.modDiag
Imports FOXConstants.modConstants_ProductInfo

Partial Public Class frmMain
    Inherits Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Takes the experience-level panel out of pnlMain, disposes it and clears the field, so a
    ''' second call finds Nothing and does nothing.
    ''' </summary>
    Private Sub HideExperienceLevelPanel()
        ' A Static local keeps its value between calls of this method only, so a call that arrives
        ' while this one is still running returns at once.
        Static blnProcessingNow As Boolean = False
        On Error GoTo PROC_ERR

        ' The early exit leaves the flag set, because the outer call that set it is the one that
        ' clears it.
        If blnProcessingNow Then Exit Sub
        blnProcessingNow = True

        If Not mobjExperienceLevelPanel Is Nothing Then
            pnlMain.Controls.Remove(mobjExperienceLevelPanel)
            mobjExperienceLevelPanel.Dispose()
            mobjExperienceLevelPanel = Nothing
        End If

        ' The handler resumes at the next statement, so an error in Remove or Dispose is logged
        ' and this reset still runs, which keeps the guard from staying True.
        blnProcessingNow = False

PROC_EXIT:
        On Error Resume Next
        Exit Sub

PROC_ERR:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        ' Resume Next returns to the statement after the one that raised the error. The rest of
        ' the body then runs and falls through PROC_EXIT.
        Resume Next
    End Sub

    ''' <summary>
    ''' Same guarded remove, dispose and clear as HideExperienceLevelPanel, applied to the language
    ''' panel.
    ''' </summary>
    Private Sub HideLanguagePanel()
        Static blnProcessingNow As Boolean = False
        On Error GoTo PROC_ERR

        If blnProcessingNow Then Exit Sub
        blnProcessingNow = True

        If Not mobjLanguagePanel Is Nothing Then
            pnlMain.Controls.Remove(mobjLanguagePanel)
            mobjLanguagePanel.Dispose()
            mobjLanguagePanel = Nothing
        End If

        blnProcessingNow = False

PROC_EXIT:
        On Error Resume Next
        Exit Sub

PROC_ERR:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Records the form's window state and bounds in the run settings, then hides the form.
    ''' </summary>
    Private Sub HideMeForTinyMode()

        On Error GoTo PROC_ERR

        ' mobjRun is only assigned in Init_App_AfterSessionStarted. If this runs before that, the
        ' failing reads are logged and execution goes on toward Hide.
        With mobjRun.RunSettings
            .MainFormWindowState = Me.WindowState
            .MainFormBounds = Me.Bounds
        End With

        Me.Hide()

PROC_EXIT:
        On Error Resume Next
        Exit Sub

PROC_ERR:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same guarded remove, dispose and clear as the other Hide...Panel methods, applied to the
    ''' theme panel.
    ''' </summary>
    Private Sub HideThemePanel()
        Static blnProcessingNow As Boolean = False
        On Error GoTo PROC_ERR

        If blnProcessingNow Then Exit Sub
        blnProcessingNow = True

        If Not mobjThemePanel Is Nothing Then
            pnlMain.Controls.Remove(mobjThemePanel)
            mobjThemePanel.Dispose()
            mobjThemePanel = Nothing
        End If

        blnProcessingNow = False

PROC_EXIT:
        On Error Resume Next
        Exit Sub

PROC_ERR:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Starts the licensed session. On failure it marks the bot run state, drops any session object
    ''' and returns False. On success it returns whatever Init_App_AfterSessionStarted returns.
    ''' </summary>
    Private Function Init_App_DuringSplashScreen_GetLicense_StartSession(ByRef strSplashScreenMessage As String, ByRef venmStartupStep As FOXEnum.menmStartupStep) As Boolean

        ' Captured once so both disposal trace lines carry the same thread id.
        Dim intThreadID As Integer = System.Threading.Thread.CurrentThread.ManagedThreadId

        Dim objFont_13 As Font = New Font("Segoe UI", 13, FontStyle.Regular)

        On Error GoTo PROC_ERR

        Init_App_DuringSplashScreen_GetLicense_StartSession = False

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, FOXEnum.genmTraceLineColor.Black, -1)

        With mobjSessionStarter
            ' Both ByRef arguments go straight to StartSession, so whatever it writes to them is
            ' seen by the caller.
            If Not .StartSession(strSplashScreenMessage, venmStartupStep) Then

                ' The state and its detail together record that the licence or session start
                ' failed.
                mobjBotRunState.BotRunState = FOXEnum.genmBotRunState.ERROR_ON_START_SESSION
                mobjBotRunState.BotRunState_Detail = FOXEnum.genmBotRunState_Detail.ERR_ON_FAILED_LICENSE_STARTSESSION

                If Not mobjSession Is Nothing Then
                    If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "StartSession() Returned False -> Bef -> mobjSession.Dispose()", 0, 0, False, FOXEnum.genmTraceLineColor.Black, True, False, intThreadID)
                    mobjSession.Dispose()
                    ' Clearing the field makes later "Is Nothing" tests treat the session as
                    ' absent.
                    mobjSession = Nothing
                    If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "StartSession() Returned False -> Aft -> mobjSession.Dispose()", 0, 0, False, FOXEnum.genmTraceLineColor.Black, True, False, intThreadID)
                End If

                If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "StartSession Returned False -> Failed to create CSession object -> Return False!", 0, 0, False, FOXEnum.genmTraceLineColor.Black, True, False, -1)

                ' Jumps past the follow-up setup, so the function returns the False set above.
                GoTo PROC_EXIT
            End If

            If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "StartSession Returned True -> Successfully created CSession object!", 0, 0, False, FOXEnum.genmTraceLineColor.Black, True, False, -1)
        End With

        Init_App_DuringSplashScreen_GetLicense_StartSession = Init_App_AfterSessionStarted()

PROC_EXIT:
        On Error Resume Next
        Exit Function

PROC_ERR:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next
    End Function

    ''' <summary>
    ''' What follows a started session (a granted licence): command line, users, the session's
    ''' icon and product, history purge, the message listener, and the bars that read the session.
    ''' True when done.
    ''' </summary>
    Private Function Init_App_AfterSessionStarted() As Boolean

        On Error GoTo PROC_ERR

        Init_App_AfterSessionStarted = False

        ' Trim makes a whitespace-only command line such as "   " count as empty: no operation
        ' mode is set and the flag stays as it was.
        If Trim(mstrCommandLine) <> "" Then
            mobjSession.CommandLine.SetOperationMode(mstrCommandLine)
            mblnHandleCommandLineArguments = True
        End If

        ' In Normal mode with no login required, users are set up at once. In RunOnly mode with
        ' login required, the current user is forced to the User access level. Any other mode
        ' changes nothing here.
        If mobjSessionStarter.SessionSettings.OpMode = FOXEnum.genmOpMode.Normal Then
            If Not mobjSessionStarter.RequireLogin Then
                mobjSessionStarter.SetUsers(True)
            End If
        ElseIf mobjSessionStarter.SessionSettings.OpMode = FOXEnum.genmOpMode.RunOnly Then
            If mobjSessionStarter.RequireLogin Then
                mobjSessionStarter.Session.CurrentUser.UserAccessLevel = FOXEnum.genmUserAccessLevel.User
            End If
        End If

        With mobjSession
            .FoxtrotAppIcon = My.Resources.CytemexFoxtrotRPA
            .SessionSettings.BotMode = mblnBotMode
            .SessionSettings.ProductName = gstrPRODUCT_NAME_FOXTROT
            ' Read from the session's licence helper after the session exists.
            mblnBotFlowLicenseModel = .LicenseActivationHelper.BotflowLicenseing
        End With

        mobjSessionStarter.HistoryLogger.PurgeHistory(mobjSessionStarter.Globals.DaysMessages, False, False)

        ' Cleared only after the history purge above has run.
        mobjSessionStarter.SessionSettings.FoxtrotIsStarting = False
        mobjSessionStarter.FTWin32Helper.RestoreDoubleClickSpeed()

        Dim blnFoxtrotX As Boolean = mblnFoxtrotX

        mobjSession.DetectRunningAppsForSupportedTechnologies()
        ' Show(Me) makes the listener a form owned by this one.
        mfrmMsgListener = New FOXControls.frmMsgListener
        With mfrmMsgListener
            .Session = mobjSession
            .Show(Me)
        End With

        With ucHomeScreen1
            .BotMode = mblnBotMode
            .RPAFileIcon = My.Resources.RPA_32x32
            .FOXFileIcon = My.Resources.FOX_32x32
            .FSPFileIcon = My.Resources.FSP_32x32
        End With

        ' All four controls get the same Session from the starter.
        With mobjSessionStarter
            ucBuilderBar1.Session = .Session
            ccInfoPanel1.Session = .Session
            ucRunBar1.Session = .Session
            ucHomeScreen1.Session = .Session
        End With

        ' This assignment is what HideMeForTinyMode later relies on to save the window placement.
        mobjRun = mobjSession.Run

        With ucRunBar1
            With .IconImagelist24x24.Images
                ' The four run-bar images are stored under these string keys in the 24x24 list.
                .Add("RUNBAR_REWIND", My.Resources.RUNBAR_REWIND)
                .Add("RUNBAR_PLAY", My.Resources.RUNBAR_PLAY)
                .Add("RUNBAR_PAUSE", My.Resources.RUNBAR_PAUSE)
                .Add("RUNBAR_STOP", My.Resources.RUNBAR_STOP)
            End With
            ' Called only after the images are added and the run bar's Session is set.
            .LastPrepBeforeDisplay()
        End With

        ' Errors in earlier steps are logged and then resumed past. True therefore means the
        ' sequence ran through to here, not that every step succeeded.
        Init_App_AfterSessionStarted = True

PROC_EXIT:
        On Error Resume Next
        ' Runs on both the normal path and after a handled error, because the handler resumes into
        ' the body, which falls through to this label.
        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, FOXEnum.genmTraceLineColor.Black, -1)
        Exit Function

PROC_ERR:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, FOXEnum.genmTraceLineColor.Red, -1)
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next
    End Function

    ''' <summary>
    ''' Sets up users and chooses the next startup step from mvenmStartUpOpMode.
    ''' </summary>
    Private Sub Init_App_DuringSplashScreen_Logon()

        On Error GoTo PROC_ERR

        With mobjSessionStarter

            Select Case mvenmStartUpOpMode

                ' Normal mode always goes on to Next_ClassicExperience. Users are set up first
                ' only when no login is required.
                Case FOXEnum.genmOpMode.Normal
                    If Not .RequireLogin Then
                        .SetUsers(True)
                    End If
                    mvenmStartupStep = FOXEnum.menmStartupStep.Next_ClassicExperience

                ' RunOnly mode never asks for a login here.
                Case FOXEnum.genmOpMode.RunOnly
                    .SetUsers(True)
                    mvenmStartupStep = FOXEnum.menmStartupStep.Next_ClassicExperience

                Case Else
                    ' Any one of these three conditions is enough to open as the default user, and
                    ' service start counts only together with local-hub start.
                    If Not .RequireLogin _
                    OrElse mobjBuildDef.IgnoreLogins _
                    OrElse (mblnStartedByService AndAlso mblnStartedByLocalHub) Then
                        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
                            ' The trace reason is picked by the first match, and this first test
                            ' checks IgnoreLicensing rather than IgnoreLogins. A case admitted
                            ' only through IgnoreLogins writes none of the three lines.
                            If mobjBuildDef.IgnoreLicensing Then
                                mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                      "Opening as 'Default User' -> mobjBuildDef.IgnoreLicensing = True",
                                                      1, 0, False, FOXEnum.genmTraceLineColor.Black, True, False, -1)

                            ElseIf Not .RequireLogin Then
                                mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                      "Opening as 'Default User' -> mobjSessionStarter.RequireLogin = False",
                                                      1, 0, False, FOXEnum.genmTraceLineColor.Black, True, False, -1)

                            ElseIf mblnStartedByService AndAlso mblnStartedByLocalHub Then
                                mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                      "Opening as 'Default User' -> (mblnStartedByService = True) AndAlso " &
                                                              "(mblnStartedByLocalHub = True)",
                                                      1, 0, False, FOXEnum.genmTraceLineColor.Black, True, False, -1)

                            End If
                        End If

                        .SetUsers(True)
                        mvenmStartupStep = FOXEnum.menmStartupStep.Next_ClassicExperience

                    Else
                        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
                            mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                  "Demand Login' -> mobjBuildDef.IgnoreLicensing -> " &
                                                  mobjBuildDef.IgnoreLicensing _
                                                  & " mobjSessionStarter.RequireLogin -> " _
                                                  & .RequireLogin.ToString _
                                                  & " mblnStartedByService -> " _
                                                  & mblnStartedByService.ToString _
                                                  & " mblnStartedByLocalHub -> " _
                                                  & mblnStartedByLocalHub.ToString,
                                                  1, 0, False, FOXEnum.genmTraceLineColor.Black, True, False, -1)
                        End If

                        ' Users are set up without the default user, and the login uses the
                        ' edition from the starter's licence activation helper before the step
                        ' moves to Next_Security.
                        .SetUsers(False)
                        .SecurityLogin(.LicActivationHelper.Edition)
                        mvenmStartupStep = FOXEnum.menmStartupStep.Next_Security
                    End If

            End Select
        End With

PROC_EXIT:
        On Error Resume Next
        Exit Sub

PROC_ERR:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, FOXEnum.genmTraceLineColor.Red, -1)
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next
    End Sub


End Class
