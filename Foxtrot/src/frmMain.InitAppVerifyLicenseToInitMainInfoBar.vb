' Runs the main form's startup in two stages that share state through form fields. The first
' routine runs during the splash screen: it loads toolbar images and creates the session and
' session starter. It then reads command-line switches for logging, bot port and hub server, and
' checks core count, hard expiration and the license, leaving early with the bot run state STOPPED
' when a check fails. It also shows the trial countdown bar and enables language modules per
' licensed feature. The second routine lays out the main panel, builds toolbars, theme and
' experience level, and picks the startup step. Every routine traps errors, logs them and resumes
' at the next statement, so a failure does not abort the startup sequence.
Imports System.IO
Imports System.Reflection
Imports FOXClientLicense
Imports FOXClientLicense.modLicense
Imports FOXCommonControls
Imports FOXConstants.modColleagueProductIDs
Imports FOXConstants.modConstants_ProductInfo
Imports FOXControls
Imports FOXCore.modCore_Properties
Imports FOXDiag
Imports FOXEnum
Imports FOXEnum.modCore
Imports FOXLanguage
Imports FOXLanguage.modLanguage_Const
Imports FOXSession
Imports FOXTechRPABot.modTechRPABot_Const
Imports FOXTechRPABot
Imports FOXThemes
Imports FOXTarget

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the session objects and decides whether the app may keep running. The early Exit Sub
    ''' paths mark the run state STOPPED with a detail code, so the caller can tell why startup
    ''' ended. Fields set here are read later by Init_Main: mblnDisplayTrialCountdownBar,
    ''' mobjHubClient, mobjServiceClient and mvenmStartupStep.
    ''' </summary>
    Private Sub Init_App_DuringSplashScreen_InstantiateObjects_VerifyLicense()

        Dim objLicActivation As CLicenseActivationHelper
        Dim objBuildDefs As FOXCore.CBuildDefs = Nothing
        Dim strBuildType As String = String.Empty
        Dim objLabel As New Label
        Dim hWnd As IntPtr = IntPtr.Zero
        Dim strAppExePath As String = String.Empty
        Dim strVerificationMsg As String = String.Empty
        Dim objFont As New Font("Segoe UI", 13, FontStyle.Regular)
        Const c_callerName As String = "Init_App_DuringSplashScreen_InstantiateObjects_VerifyLicense"

        On Error GoTo ErrHandler

        objLabel.Font = objFont
        objLabel.ForeColor = Color.White
        objLabel.AutoSize = True

        ' This is the folder that receives the StartLog file when the /STARTLOG switch is given.
        strAppExePath = My.Application.Info.DirectoryPath

        'Load the ImageList used for toolbar images.

        ilMain.Images.Clear()

        ' Every image resource is loaded under its resource name before the session starter and
        ' the trial bar receive ilMain. Both createResourceSet and tryParents are True, so images
        ' are also found through the fallback culture.
        Dim objResourceSet As System.Resources.ResourceSet = My.Resources.ResourceManager.GetResourceSet(Globalization.CultureInfo.CurrentCulture, True, True)

        ' A ResourceSet enumerates DictionaryEntry items, so each Object is unboxed as one.
        ' Entries that are strings or other non-image resources are skipped.
        For Each objEntry As DictionaryEntry In objResourceSet.OfType(Of Object)()
            If TypeOf objEntry.Value Is Image Then
                ilMain.Images.Add(objEntry.Key.ToString, CType(objEntry.Value, Image))
            End If
        Next objEntry

        objBuildDefs = New FOXCore.CBuildDefs

        ' The build definition is chosen by mvenmBUILD_TYPE. Its PreRelease, ShowPreReleaseMsg and
        ' IgnoreLicensing flags later decide which startup messages and license checks run.
        mobjBuildDef = objBuildDefs(mvenmBUILD_TYPE)

        'Init Session Settings.

        'Init Foxtrot Command Line settings.

        mblnPromptForDirtySave = True
        mblnAutoSave = False

        mblnHandleCommandLineArguments = False
        ' The raw command line is kept trimmed in the field. The switch checks below call
        ' Command() again and uppercase it, so switch matching ignores case.
        mstrCommandLine = Command().Trim

        mobjDiag.UseNewQueueItemThreads = True
        mobjSession = New CSession(Nothing)

        mobjSession.MainForm = Me
        mobjSession.BotRunState = mobjBotRunState
        mobjSession.LanguageEngine = mobjLanguage

        '----------------------------------------------------------
        'Start the log if the /startlog command line is used.
        '----------------------------------------------------------

        mblnDiagMode = InStr(1, Command().ToUpper, "/STARTLOG") > 0

        ' /STARTLOG can appear anywhere in the command line, in any case. The trace file goes
        ' beside the executable, stamped with a two-digit year and a 12-hour clock time.
        If mblnDiagMode Then
            With mobjDiag
                .SilentMode = mblnSilentMode
                .StartTrace(False, FileIO.FileSystem.CombinePath(strAppExePath, "StartLog_" & Now.ToString("yyMMdd_hhmmss") & ".txt"), True)
            End With
        End If
        '---------------------------------------------------------------------------------------
        ' Instantiate the key services via the Session Starter object.
        ' Note that the mobjSessionStarter.Session Property is set after this method returns.
        '---------------------------------------------------------------------------------------
        mobjSessionStarter = New CSessionStarter(mobjSession, mobjDiag, mobjTheme, ilMain)
        ' The encryption engine exists only once the session starter is constructed, so it is
        ' copied into the session right away for the code that follows.
        mobjSession.Engine_Encryption = mobjSessionStarter.EncryptonEngine

        With mobjSessionStarter

            '--------------------------------------------------------------
            ' Verify that this computer's core count is supported.
            '--------------------------------------------------------------
            If Not StartupCheck_UnsupportedCoreCount() Then
                ' The core-count check runs before any session setting is applied or the license
                ' is touched. On failure, only the run state records the reason.
                mobjBotRunState.BotRunState = genmBotRunState.STOPPED
                mobjBotRunState.BotRunState_Detail = genmBotRunState_Detail.Enterprise_Bot_Computer_CoreCount_Limit_Violation
                Exit Sub
            End If

            ' The session is flagged as starting before the license and path work begins.
            .SessionSettings.FoxtrotIsStarting = True
            .SilentMode = mblnSilentMode
            .FoxtrotX = mblnFoxtrotX
            .BotMode = mblnBotMode
            .HelpFilePath = "https://help.rpa-vendor.example/en-US/rpa/"

            ' Diagnostic mode also turns on the license server trace and records the activation
            ' settings. With that record, a failed license check can be compared against the
            ' network, domain and URL actually used.
            If mblnDiagMode Then
                '-----------------------------------------------------------------------
                ' Turn on Diag Trace in the CLicenseActivation object.
                ' This will track the License Activation Server commincation as well.
                ' We set this node so that our Folder.AddTraceItem calls will work 
                ' inside the CLicenseActivation object.
                '-----------------------------------------------------------------------
                .LicenseActivation.ServerDiagnosticTraceIsOn = True
                With .Diag
                    .AddTraceItem(MethodBase.GetCurrentMethod, "Exe Path='" & mobjSessionStarter.SessionSettings.ExePath & "'", 0, 0, False, genmTraceLineColor.Black, True, False, -1)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "mobjLicActivation.OutsideEnablesoftNetwork = " & mobjSessionStarter.LicenseActivation.OutsideEnablesoftNetwork, 0, 0, False, genmTraceLineColor.Black, True, False, -1)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "mobjLicActivation.LocalDomainName = " & mobjSessionStarter.LicenseActivation.LocalDomainName, 0, 0, False, genmTraceLineColor.Black, True, False, -1)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "mobjLicActivation.Secure = " & mobjSessionStarter.LicenseActivation.Secure, 0, 0, False, genmTraceLineColor.Black, True, False, -1)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "mobjLicActivation.GetFullAspUrl = " & mobjSessionStarter.LicenseActivation.GetFullAspUrl, 0, 0, False, genmTraceLineColor.Black, True, False, -1)
                End With
            End If

            ' The window handle, build definition and exe name are all assigned before
            ' InitializePaths. The paths read just below, such as FTSessionControlPath, are only
            ' used after that call.
            .FTAppHandle = Me.Handle
            .BuildDef = mobjBuildDef
            .AppExeName = My.Application.Info.AssemblyName & ".exe"
            .InitializePaths()

            ' Bot logging is requested by the LOG/FoxBot key in the session control ini, whose
            ' default is "0". CBool turns "0" into False and any other number into True.
            If mblnBotMode AndAlso CBool(.FTWin32Helper.GetPrivateProfileString("LOG", "FoxBot", "0", .FTSessionControlPath)) Then

                ' The bot log is written silently, and the switch to silent mode happens even when
                ' the log folder cannot be created.
                mobjDiag.SilentMode = True

                Dim strBotLogPath As String
                Dim strLastError As String = ""

                strBotLogPath = .FTWin32Helper.GetFoxtrotProgramDataFolder & "Logs\"
                ' The BotLog trace starts only if the Logs folder exists or could be created.
                ' Otherwise no bot log is written and strLastError holds the reason.
                If .FTWin32Helper.CreateFolderPath(strBotLogPath, strLastError) Then
                    mobjDiag.StartTrace(False, FileIO.FileSystem.CombinePath(strBotLogPath, "BotLog_" & Now.ToString("yyMMdd_hhmmss") & ".txt"), True)
                End If

            End If
            '----------------------------------------------------------
            ' Setup the License Activation Object for Verifying the 
            ' Colleague License.
            '----------------------------------------------------------
            objLicActivation = mobjSessionStarter.LicActivationHelper

            With objLicActivation
                ' The product has a fixed precedence: mblnFoxtrotX first, then bot mode, then the
                ' standard product. The license check is made against that product.
                If mblnFoxtrotX Then
                    .CurrentProduct = genmProduct.FOXTROTX
                ElseIf mblnBotMode Then
                    .CurrentProduct = genmProduct.FOXTROTBOTV
                Else
                    .CurrentProduct = genmProduct.FOXTROT
                End If
                .FoxtrotX = gblnFoxtrotX
                .ComputhinkContentverseBuild = gblnCompuThinkContentverseBuild
                .LicensePath = mobjSessionStarter.Workstation.LicenseSvrPath
                .OverrideProductVersionMaintenanceFlag = mobjSessionStarter.OverrideProductVersionMaintenanceFlag
                ' Failover notification defaults to on. In silent mode it stays on only when
                ' gblnFoxtrotX is set, and mblnSuppressStartupMsgs turns it off in every case. For
                ' example, silent mode with gblnFoxtrotX False gives False.
                Dim blnFailoverNotification As Boolean = True

                If mobjSessionStarter.SessionSettings.SilentMode Then
                    If gblnFoxtrotX Then
                        blnFailoverNotification = True
                    Else
                        blnFailoverNotification = False
                    End If
                End If

                If mblnSuppressStartupMsgs Then
                    blnFailoverNotification = False
                End If

                ' Non-bot products open their session history record before the license check. The
                ' bot product opens it only after VerifyLicense succeeds.
                If .CurrentProduct <> genmProduct.FOXTROTBOTV Then
                    mobjSessionStarter.StartSessionHistoryRecord()
                End If

                If .CurrentProduct = genmProduct.FOXTROTBOTV Then
                    Dim lngCmdLnlength As Integer = 0
                    Dim strCmdPortNumber As String = String.Empty
                    Dim intBotPort As Integer

                    ' The port text is whatever follows the last "/" on the command line, so /PORT
                    ' must be the final switch. For "/SERVER HUB1 /PORT 9000", LastIndexOf gives
                    ' 13, the substring is "/PORT 9000", and removing six characters leaves
                    ' "9000". lngCmdLnlength keeps 13 for the server parse below.
                    If InStr(1, Command().ToUpper, "/PORT") > 0 Then
                        lngCmdLnlength = Command().ToUpper.LastIndexOf("/")
                        strCmdPortNumber = Command().ToUpper.Substring(lngCmdLnlength)
                        strCmdPortNumber = strCmdPortNumber.Remove(0, 6)
                    End If

                    ' Empty port text counts as no /PORT switch. Text that does not parse as an
                    ' integer also falls back to the listener's default port.
                    If strCmdPortNumber <> String.Empty Then
                        ' When TryParse fails it sets mintBotPort to 0, and the listener is then
                        ' built without an explicit port.
                        If Not Integer.TryParse(strCmdPortNumber, mintBotPort) Then
                            mobjBotListener = New CBotListener(mobjDiag)
                        Else
                            mobjBotListener = New CBotListener(mintBotPort, mobjDiag)
                        End If
                    Else
                        mobjBotListener = New CBotListener(mobjDiag)
                    End If

                    mobjServiceClient = New CServiceClient()
                    mobjServiceClient.Diag = mobjDiag

                    ' InStr returns a 1-based position, and Substring is 0-based, so the cut
                    ' begins just after the "/". For "/SERVER HUB1 /PORT 9000", lngSvrPos is 1,
                    ' and Substring(1, 13 - 1 - 1) gives "SERVER HUB1".
                    Dim lngSvrPos As Integer = InStr(1, Command().ToUpper, "/SERVER")
                    If lngSvrPos > 0 Then
                        mblnStartedByService = True
                        mobjSession.SessionSettings.ControlledByHub = mblnStartedByService
                        Dim servername As String = String.Empty
                        ' lngCmdLnlength is above zero only when /PORT was found. In that case the
                        ' server text stops before the last "/"; otherwise it runs to the end of
                        ' the line.
                        If lngCmdLnlength > 0 Then
                            servername = Command().ToUpper.Substring(lngSvrPos, lngCmdLnlength - 1 - lngSvrPos)
                        Else
                            servername = Command().ToUpper.Substring(lngSvrPos)
                        End If

                        ' Seven characters are removed, "SERVER" plus its separator, so "SERVER
                        ' HUB1" becomes "HUB1".
                        servername = servername.Remove(0, 7)

                        ' intBotPort is reused here as the 1-based position of any later "/" in
                        ' the server text. Whatever follows it is cut off and trailing spaces are
                        ' trimmed, so only the hub name is left.
                        intBotPort = InStr(1, servername, "/")
                        If intBotPort > 0 Then
                            servername = servername.Substring(0, intBotPort - 1).TrimEnd()

                        End If

                        mobjSession.SessionSettings.HubMachineName = servername

                        ' The hub is treated as local when its name matches this machine's name,
                        ' compared ordinal after uppercasing both. Only mblnStartedByLocalHub
                        ' records the result; both branches otherwise just trace.
                        If String.CompareOrdinal(mobjSession.LicenseActivationHelper.MachineName.ToUpper, servername.ToUpper) = 0 Then
                            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
                                mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "This Bot '" & mobjSession.LicenseActivationHelper.MachineName.ToUpper & "' has been started By a Hub call from the LOCAL Computer '" & servername.ToUpper & "'", 1, 0, False, genmTraceLineColor.Black, True, False, -1)
                            End If
                            mblnStartedByLocalHub = True

                        Else
                            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
                                mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "This Bot '" & mobjSession.LicenseActivationHelper.MachineName.ToUpper & "' has been started By a Hub call from the REMOTE Computer '" & servername.ToUpper & "'", 1, 0, False, genmTraceLineColor.Black, True, False, -1)
                            End If
                        End If

                        ' Once the hub client exists, the run state moves to STARTED and waits for
                        ' a message box response. The service is then told that the bot started on
                        ' this machine, and objlast carries no data.
                        mobjHubClient = New CHubClient(servername, mobjDiag)
                        Dim objlast As New Object
                        mobjBotRunState.BotRunState = genmBotRunState.STARTED
                        mobjBotRunState.BotRunState_Detail = genmBotRunState_Detail.Waiting_For_MsgBox_Response
                        mobjServiceClient.SendMsgToSvc(System.Environment.MachineName, genmServiceTransactionEventType.TEVENT_GP_BOT_STARTED, objlast, genmBotRunState.STARTED)
                        objlast = Nothing
                    End If
                End If


                If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
                    ' The condition reduces to "not a bot started by the service". Permission
                    ' logging is done for interactive starts, and only while tracing is on.
                    If (Not mblnBotMode) OrElse (mblnBotMode AndAlso Not mblnStartedByService) Then
                        Dim appPid As UInt32 = 0

                        If mblnBotMode Then
                            mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "Starting FoxBot manually Bef logging startup privileges ", 1, 0, False, genmTraceLineColor.Black, True, False, -1)
                        Else
                            mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "Starting Foxtrot Bef logging startup privileges ", 1, 0, False, genmTraceLineColor.Black, True, False, -1)
                        End If

                        ' The process ID comes from FTAppHandle, set from Me.Handle above. If it
                        ' cannot be found, the permissions are not logged.
                        If Not mobjSession.FTWin32Helper.GetAppProcessID(mobjSession.SessionSettings.FTAppHandle, appPid) Then
                            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
                                mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "Failed to obtain the Application Process ID", 1, 0, True, genmTraceLineColor.Red, True, False, -1)
                            End If
                        Else
                            Dim objApplicationLoad As New CApplicationLoad
                            objApplicationLoad.Diag = mobjDiag
                            If Not objApplicationLoad.LogFoxtrotPermissions(appPid) Then
                                If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
                                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "Call to objApplicationLoad.LogFoxtrotPermissions(" & appPid.ToString & ") Failed!", 1, 0, True, genmTraceLineColor.Red, True, False, -1)
                                End If
                            End If

                            If objApplicationLoad IsNot Nothing Then
                                objApplicationLoad.Dispose()
                                objApplicationLoad = Nothing
                            End If

                        End If
                    End If
                End If


                ' The pre-release notice sets WaitForOkStep. Unless a license failure or the hard
                ' expiration check exits first, the WaitForOkStep branch after a successful
                ' VerifyLicense shows the message and exits.
                If mobjBuildDef.PreRelease AndAlso mobjBuildDef.ShowPreReleaseMsg AndAlso Not mblnSuppressStartupMsgs Then
                    strVerificationMsg = "Thank you for participating in the " & gstrPRODUCT_NAME_FOXTROT & " Pre-Release Program!   " & vbNewLine & vbNewLine &
                                         "This pre-release version is a preview of our upcoming release." & vbNewLine &
                                         "Please send suggestions or bugs to Cytemex UK Ltd" & vbNewLine & vbNewLine &
                                         "Email:  rpasupport@vendor.example"

                    ShowStartupMsgWithOkBtn(strVerificationMsg, menmStartupStep.DoNothingStep)
                    mvenmStartupStep = menmStartupStep.WaitForOkStep
                End If

                ' The hard expiration date is checked before the license. When it fails, the sub
                ' reports Shutting_Down_ExpiredLicense and VerifyLicense is never called.
                If Not StartupCheck_HardExpirationDate(strVerificationMsg) Then
                    mobjBotRunState.BotRunState = genmBotRunState.STOPPED
                    mobjBotRunState.BotRunState_Detail = genmBotRunState_Detail.Shutting_Down_ExpiredLicense
                    Exit Sub
                End If

                ' When IgnoreLicensing is set, VerifyLicense is skipped. The bot product then
                ' never reaches the StartSessionHistoryRecord call in this block.
                If Not mobjBuildDef.IgnoreLicensing Then
                    If Not .VerifyLicense(.LicensePath, blnFailoverNotification, strVerificationMsg, mvenmStartupStep) Then
                        mobjBotRunState.BotRunState = genmBotRunState.STOPPED
                        mobjBotRunState.BotRunState_Detail = genmBotRunState_Detail.Shutting_Down_ExpiredLicense
                        ' The session is released once verification fails. For a step other than
                        ' the two handled below, execution carries on to the trial and language
                        ' sections, which use only mobjSessionStarter.
                        mobjSession = Nothing

                        Select Case mvenmStartupStep
                            Case menmStartupStep.RestartAppStep
                                'If the app implementing this license shared component needs to be restarted,
                                'wait for the OK in the Startup Message to restart the app so the user has time
                                'to read the message before the app restarts.

                                ShowStartupMsgWithCloseBtn(strVerificationMsg)
                                Exit Sub

                            Case menmStartupStep.WaitForOkStep
                                'After successfully backing up an old corrupt license file, we want to leave the message on
                                'the screen until the user clicks OK.

                                ShowStartupMsgWithOkBtn(strVerificationMsg, menmStartupStep.DoNothingStep)
                                Exit Sub

                        End Select

                    ElseIf mvenmStartupStep = menmStartupStep.WaitForOkStep Then
                        ShowStartupMsgWithOkBtn(strVerificationMsg, menmStartupStep.DoNothingStep)
                        Exit Sub
                    ElseIf objLicActivation.CurrentProduct = genmProduct.FOXTROTBOTV Then
                        mobjSessionStarter.StartSessionHistoryRecord()
                    End If
                End If

            End With

            '----------------------------------------------------------
            ' Enable or disable language modules, now that the
            ' License info has been verified or updated.
            '----------------------------------------------------------
            With mobjSessionStarter.LicActivationHelper
                ' Trial mode shows the countdown strip and sets mblnDisplayTrialCountdownBar.
                ' Init_Main uses that flag to place pnlMain below the strip.
                If .TrialMode Then
                    Dim intTrialDaysLeft As Integer
                    Dim objUCTrialCntdwnBar As ucTrialCountdownBar

                    mblnDisplayTrialCountdownBar = True
                    intTrialDaysLeft = .TrialDaysRemaining
                    ' A negative remaining count is clamped to zero. That way the text never shows
                    ' negative days, and the expired message below still fires.
                    intTrialDaysLeft = Math.Max(intTrialDaysLeft, 0)

                    objUCTrialCntdwnBar = ucTrialCountdownBar1
                    ' The text uses "day" only for exactly 1, so 1 gives "You have 1 free day
                    ' remaining." and 0 gives "0 free days". IIf returns Object, hence the
                    ' ToString.
                    objUCTrialCntdwnBar.DisplayText = "You have " & intTrialDaysLeft & " free " & IIf(intTrialDaysLeft = 1, "day", "days").ToString & " remaining."

                    ' The strip spans the full client width at the top, at its standard height,
                    ' and is brought in front of the other controls.
                    objUCTrialCntdwnBar.SetBounds(0, 0, Me.ClientSize.Width, objUCTrialCntdwnBar.StandardHeight)
                    objUCTrialCntdwnBar.BringToFront()

                    objUCTrialCntdwnBar.MainImageList = ilMain
                    objUCTrialCntdwnBar.Enabled = True
                    objUCTrialCntdwnBar.Visible = True


                    ' Only the local reference is cleared. The control stays on the form.
                    objUCTrialCntdwnBar = Nothing

                    ' At zero days the bar still shows, and the close-button message is displayed
                    ' as well.
                    If intTrialDaysLeft = 0 Then
                        ShowStartupMsgWithCloseBtn("Trial expired.")
                    End If
                End If
            End With


            ' Each language module is enabled from its feature's permission value in the licensed
            ' edition. The value is cast to genmFeaturePermissionType2, then CBool maps zero to
            ' False and any other value to True. Modules with an Unknown feature ID keep their
            ' current Enabled state.
            For Each objLangDef As CLanguageDef In mobjLanguage.LanguageDefs
                With objLangDef
                    If .LangFeatureID = genmFeatureID.Unknown Then Continue For
                    .Enabled = CBool(CType(mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(.LangFeatureID).Value, genmFeaturePermissionType2))
                End With
            Next objLangDef

        End With

        ' Cleanup is made error-proof so that releasing references cannot enter the handler.
        On Error Resume Next
        objResourceSet = Nothing
        objBuildDefs = Nothing

        Exit Sub
ErrHandler:

        ' The error number and description are copied into locals before any other call can change
        ' the Err object.
        Dim lngErrNbr As Integer
        Dim strErrDesc As String

        lngErrNbr = Err.Number
        strErrDesc = Err.Description

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
            mobjDiag.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, lngErrNbr, strErrDesc, 0, genmTraceLineColor.Red, -1)
        End If

        FOXDiag.modDiag.MyPrintErr(Reflection.MethodBase.GetCurrentMethod, lngErrNbr, strErrDesc)
        ' Resume Next continues at the statement after the one that failed. A runtime error
        ' therefore logs and lets the rest of startup run.
        Resume Next

    End Sub

    ''' <summary>
    ''' Lays out and fills the main window after the license stage, then picks mvenmStartupStep,
    ''' which decides what opens first.
    ''' </summary>
    Private Sub Init_Main()

        Const c_callerName As String = "Init_Main"

        Dim strHomeScreenControlName As String
        Dim strDefaultProjectFilename As String
        Dim strRecDoc As String = String.Empty

        On Error GoTo ErrHandler

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
            mobjDiag.AddTraceEnter(MethodBase.GetCurrentMethod, 0, genmTraceLineColor.Black, -1)
        End If

        With pnlMain
            ' The panel sits below the trial strip when it is shown; failing that, below the
            ' diagnostics toolbar in any non-Normal diag tools mode; otherwise it covers the whole
            ' client area. For example, a strip Bottom of 40 in a 600-high client gives y 40 and
            ' height 560.
            If mblnDisplayTrialCountdownBar Then
                .Location = New Point(0, ucTrialCountdownBar1.Bottom)
                .Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height - ucTrialCountdownBar1.Bottom)
            ElseIf mobjDiag IsNot Nothing AndAlso mobjDiag.DiagToolsMode <> genmDiagToolsMode.Normal Then
                .Location = New Point(0, tbrDiag.Bottom)
                .Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height - tbrDiag.Bottom)
            Else
                .Location = New Point(0, 0)
                .Size = Me.ClientSize
            End If

            ' Docking is replaced by anchoring on all four sides, so the panel keeps its top
            ' offset while resizing with the form.
            .Dock = DockStyle.None
            .Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Top Or AnchorStyles.Right
        End With

        ' Toolbars are built only if they are not already initialized; bot mode gets its own
        ' toolbar set. This routine itself never sets mblnToolbarInitialized.
        If Not mblnToolbarInitialized Then
            If mblnBotMode Then
                Init_Main_Toolbars_BotMode()
            Else
                Init_Main_Toolbars()
            End If
        End If

        tbrSearch.Session = mobjSession

        Init_Main_HomeScreen()
        Init_Main_Panels()
        Init_Main_InfoBar()
        Init_Main_RunBar()

        ' Bot mode always uses the dark theme. It also hands the hub and service clients created
        ' during license verification to the session; either one is still Nothing unless the bot
        ' was started with /SERVER.
        If mblnBotMode Then
            mobjTheme.ThemeType = genmAppThemes.Dark

            If mobjHubClient IsNot Nothing Then
                mobjSession.HubClient = mobjHubClient
            End If

            If mobjServiceClient IsNot Nothing Then
                mobjSession.ServiceClient = mobjServiceClient
            End If
        Else
            mobjTheme.ThemeType = mobjSession.CurrentUser.FTOPref(genmFTO.Current_Theme).Value
        End If

        ' The chosen theme is applied once, after both branches have set ThemeType.
        mobjTheme.SwitchTheme(mobjTheme.ThemeType, False)

        ' Only the three listed levels apply anything. Any other stored value leaves the
        ' experience level unchanged.
        Select Case mobjSession.CurrentUser.FTOPref(genmFTO.Experience_Level).Value
            Case genmExperienceLevel.Beginner
                Call ApplyExperienceLevel(genmExperienceLevel.Beginner)
            Case genmExperienceLevel.Intermediate
                Call ApplyExperienceLevel(genmExperienceLevel.Intermediate)
            Case genmExperienceLevel.Advanced
                Call ApplyExperienceLevel(genmExperienceLevel.Advanced)
        End Select

        ' Stay-on-top follows the user preference only in the AutomationStudio mode, and the
        ' selector icon is refreshed to match.
        If mobjSessionStarter.Session.SessionSettings.OpMode = genmOpMode.AutomationStudio Then
            If mobjSession.CurrentUser.FTOPrefVal(genmFTO.Stay_On_Top_Preference) = genmStayOnTopPreference.Yes Then
                mobjSession.StayOnTop = True
            Else
                mobjSession.StayOnTop = False
            End If

            mobjSession.UpdateSelectorIcon()
        End If

        ' An /OPEN switch, or a bot started by the service, goes straight to the options step.
        ' Otherwise the user's startup view preference decides. Any view mode not listed leaves
        ' mvenmStartupStep unchanged.
        If InStr(1, Command().ToUpper, "/OPEN") > 0 Then
            mvenmStartupStep = menmStartupStep.OpenOptionsS999
        ElseIf mblnBotMode AndAlso mblnStartedByService Then
            mvenmStartupStep = menmStartupStep.OpenOptionsS999
        ElseIf mobjSession.CurrentUser.FTOPrefVal(genmFTO.Startup_View_Mode) = genmStartupView.LastDoc Then

            With mobjSession.CurrentUser
                ' Recent documents are scanned from key 1 upward, and the first one whose path
                ' ends in ".rpa" in any case is used. For example, "Report.RPA" matches.
                For i As Integer = 1 To .FTOPrefs.FTO_RecentDocs.Count
                    If CType(.FTOPrefs.FTO_RecentDocs.PrefByKey(i).Value, String).ToUpper.EndsWith(".rpa".ToUpper) Then
                        strRecDoc = CType(.FTOPrefs.FTO_RecentDocs.PrefByKey(i).Value, String)
                        Exit For
                    End If
                Next
            End With

            ' An .rpa recent document that still exists leads to the options step. If it is
            ' missing, or none was found, the open-file dialog step is used instead.
            If strRecDoc <> "" Then

                If Me.mobjSessionStarter.FTWin32Helper.FileExists(strRecDoc, True, False) Then
                    mvenmStartupStep = menmStartupStep.OpenOptionsS999
                Else
                    mvenmStartupStep = menmStartupStep.ShowCommonDialogS500
                End If
            Else
                mvenmStartupStep = menmStartupStep.ShowCommonDialogS500
            End If 'Last doc is an .rpa project.
        ElseIf mobjSession.CurrentUser.FTOPrefVal(genmFTO.Startup_View_Mode) = genmStartupView.Options Then
            mvenmStartupStep = menmStartupStep.OpenOptionsS999
        ElseIf mobjSession.CurrentUser.FTOPrefVal(genmFTO.Startup_View_Mode) = genmStartupView.OpenWindow Then
            mvenmStartupStep = menmStartupStep.ShowCommonDialogS500
        End If

        ' The controls are set for the state with no project open.
        UpdateControls_ProjectOpenedChange(False)

        ApplyPowerTargetingSetting()
        ApplyDiagShowFutureFeaturesSetting()
        ApplyDiagTestLanguageEngineSetting()

        On Error Resume Next
        Exit Sub

ErrHandler:

        Dim lngErrNbr As Integer
        Dim strErrDesc As String

        lngErrNbr = Err.Number
        strErrDesc = Err.Description

        ' This handler only prints the error and does not write to the diag trace. Resume Next
        ' still lets the remaining setup calls run.
        FOXDiag.modDiag.MyPrintErr(Reflection.MethodBase.GetCurrentMethod, lngErrNbr, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' The home screen control is set to fill its container. Errors are traced and resumed like the
    ''' other init routines.
    ''' </summary>
    Private Sub Init_Main_HomeScreen()

        Const c_callerName As String = "Init_Main_HomeScreen"

        On Error GoTo ErrHandler

        With ucHomeScreen1
            .Dock = DockStyle.Fill
        End With

        On Error Resume Next
        Exit Sub

ErrHandler:

        Dim lngErrNbr As Integer
        Dim strErrDesc As String

        lngErrNbr = Err.Number
        strErrDesc = Err.Description

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
            mobjDiag.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, lngErrNbr, strErrDesc, 0, genmTraceLineColor.Red, -1)
        End If

        FOXDiag.modDiag.MyPrintErr(Reflection.MethodBase.GetCurrentMethod, lngErrNbr, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' TabStop False keeps the info panel out of the keyboard Tab order, and the panel is aligned
    ''' to the left edge.
    ''' </summary>
    Private Sub Init_Main_InfoBar()

        Const c_callerName As String = "Init_Main_InfoBar"

        On Error GoTo ErrHandler

        With ccInfoPanel1
            .TabStop = False
            .Left = 0
        End With

        On Error Resume Next
        Exit Sub

ErrHandler:

        Dim lngErrNbr As Integer
        Dim strErrDesc As String

        lngErrNbr = Err.Number
        strErrDesc = Err.Description

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
            mobjDiag.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, lngErrNbr, strErrDesc, 0, genmTraceLineColor.Red, -1)
        End If

        FOXDiag.modDiag.MyPrintErr(Reflection.MethodBase.GetCurrentMethod, lngErrNbr, strErrDesc)
        Resume Next

    End Sub

End Class
