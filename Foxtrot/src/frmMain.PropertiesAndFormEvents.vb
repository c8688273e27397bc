' Holds the main window's own state and its form-level event handlers for startup, resizing,
' drag-and-drop and closing. Load starts startup by running pre-splash setup and showing the
' splash step. From then on, mvenmStartupStep decides which layout Resize applies and whether
' DragEnter accepts a drop. DragEnter and DragDrop work as a pair: the first picks the drop effect
' by file extension and turns on the drag-drop visual mode, and the second turns that mode off and
' opens the file as a project, image or database. FormClosing refuses to close while
' initialization runs; otherwise it tears down the project, preferences, database, helper process
' and history session in a fixed order.
Option Explicit On
Option Infer Off
Imports FOXDiag.modDiag
Imports FOXEnum
Imports FOXSession.modSession
Imports FOXLicenseControls.frmBotflows
Imports System.IO
Partial Public Class frmMain
    Inherits Form

#Region "Property Declarations"
    ''' <summary>
    ''' Starts as menmInvalid and stays that way until a caller assigns BuildType.
    ''' </summary>
    Private mvenmBUILD_TYPE As genmFoxtrotBuildType = genmFoxtrotBuildType.menmInvalid

    ''' <summary>
    ''' Plain pass-through with no validation, so any enum value, including menmInvalid, can be
    ''' stored.
    ''' </summary>
    Property BuildType() As genmFoxtrotBuildType
        Get
            Return (mvenmBUILD_TYPE)
        End Get
        Set(ByVal value As genmFoxtrotBuildType)
            mvenmBUILD_TYPE = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the mobjRun field directly. Assigning it replaces the field and has no other side
    ''' effect here.
    ''' </summary>
    Property Run() As FOXSession.CRun
        Get
            Return (mobjRun)
        End Get
        Set(ByVal value As FOXSession.CRun)
            mobjRun = value
        End Set
    End Property
    ''' <summary>
    ''' Only stored and returned through TestsPassed; nothing in these handlers reads it.
    ''' </summary>
    Private mblnTestsPassed As Boolean = False


    Property TestsPassed() As Boolean
        Get
            Return mblnTestsPassed
        End Get
        Set(ByVal value As Boolean)
            mblnTestsPassed = value
        End Set
    End Property
#End Region

#Region "Private Data Type Declarations"
    ''' <summary>
    ''' These fields are declared WithEvents, so Handles clauses on them follow the instance.
    ''' Assigning a new object moves the event subscriptions to it, and assigning Nothing drops
    ''' them.
    ''' </summary>
    Dim WithEvents mobjHubClient As FOXHubClient.HubClient = Nothing
    Dim WithEvents mobjServiceClient As ServiceClient = Nothing
    Dim WithEvents mobjBotRunState As FOXConstants.clsBotRunState = Nothing
    Dim WithEvents mobjLanguage As CLang = Nothing


    Dim WithEvents mobjStartupMsg_UnsupportedCoreCount As CStartupMessages = Nothing

    Dim WithEvents mobjCurrentSearchResult As FOXSession.CSearchResult = Nothing
    Dim WithEvents mobjCurrentSearchResults As FOXSession.CSearchResults = Nothing
    Dim WithEvents mobjSwitchUserLoginPanel As Control = Nothing
    Dim WithEvents mfrmMsgListener As FOXControls.frmMessageListener = Nothing
    Dim WithEvents mobjMouseRecorderForm As FOXControls.frmMouseRecorder = Nothing
    Dim WithEvents mobjViewBrowsersForm As FOXControls.frmShowBrowsers = Nothing
    Dim WithEvents mobjViewEmulatorsForm As FOXControls.frmShowEmulators = Nothing
    Dim WithEvents mobjViewWorkbooksForm As FOXControls.frmShowWorkbooks = Nothing
    Dim WithEvents mobjViewPdfsForm As FOXControls.frmShowPdfs = Nothing
    Dim WithEvents mobjUIAInspectorForm As FOXControls.frmUIAInspector = Nothing
    Dim WithEvents mobjEmulatorDictionaryForm As FOXControls.frmEmulatorDictionary = Nothing
    Dim WithEvents mobjRunStackForm As FOXControls.frmRunStack = Nothing
    Dim WithEvents mobjTestStackForm As FOXControls.frmTestStack = Nothing
    Dim WithEvents mobjLoopTrackersForm As FOXControls.frmLoopTrackers = Nothing
    Dim WithEvents mobjHistoryForm As FOXControls.frmHistory = Nothing
    Dim WithEvents mobjUnlockerStatusForm As FOXControls.frmUnlockerStatus = Nothing
    Dim WithEvents mobjSAPInspectorForm As FOXControls.frmSAPInspector = Nothing


#End Region

#Region "Private Variable Declarations"
    Dim mstrCommandLine As String = String.Empty
    Dim mblnDiagMode As Boolean = False
    Dim mintBotPort As Integer = 12652
    ''' <summary>
    ''' Starts True. While it stays True, FormClosing cancels every close request and records it in
    ''' mblnCloseRequested instead of tearing anything down.
    ''' </summary>
    Dim mblnInitializing As Boolean = True
    ''' <summary>
    ''' Set only by FormClosing, when a close arrives during initialization, so the pending request
    ''' is not lost.
    ''' </summary>
    Dim mblnCloseRequested As Boolean = False
    Dim mblnMovingMainDivider As Boolean = False
    ''' <summary>
    ''' Drives two decisions. Resize uses it to choose the splash, home or project layout. DragEnter
    ''' uses it to accept drops only on the home and project steps.
    ''' </summary>
    Dim mvenmStartupStep As menmStartupStep = menmStartupStep.menmInvalidStartupStep
    Dim mintDividerLocPercent As Integer = 0
    Dim mblnShowSideBars As Boolean = True
    Dim mblnSilentMode As Boolean = False
    Dim mblnFoxtrotX As Boolean = False
    Dim mblnBotMode As Boolean = False
    Dim mblnHandleCommandLineArguments As Boolean = False
    Dim mblnProcessDoubleClick As Boolean = False
    Dim mvenmStartUpOpMode As genmOpMode = genmOpMode.menmUserMode
    Dim mblnSuppressStartupMsgs As Boolean = False
    ''' <summary>
    ''' FormClosing consumes this flag. When it is True, the hub BotClosing notification is skipped
    ''' and the flag is reset to False, so a later close notifies the hub again.
    ''' </summary>
    Dim mblnClosedByCloseMeFromBot As Boolean = False
    Dim mblnPromptForDirtySave As Boolean = True
    Dim mblnAutoSave As Boolean = False
    Dim mblnFormMaximizedBeforeTargeting As Boolean = False
    Dim mvenmCurrentFoxtrotLogoPosition As menmFoxtrotLogoPosition = menmFoxtrotLogoPosition.Middle
    Dim mblnLogoIsMoving As Boolean = False
    Dim mblnToolbarInitialized As Boolean = False

    ''' <summary>
    ''' When True, Resize places the trial countdown bar at the top, or directly under the
    ''' diagnostics toolbar if that is visible, and pushes pnlMain below the bar.
    ''' </summary>
    Dim mblnDisplayTrialCountdownBar As Boolean = False
    Dim mblnDisplayNotificationBar As Boolean = False
    Dim mvenmProductVersionUpdate As genmProductVersionUpdate = genmProductVersionUpdate.None
    Dim mstrNotificationBarIconKey As String = String.Empty
    Dim mstrNotificationBarText As String = String.Empty
    Dim mstrNotificationBarLinkText As String = String.Empty
    Dim mblnBotFlowLicenseModel As Boolean = False
    Dim mblnBotFlowRequiresPublishing As Boolean = False
    Dim mstrUnpublishedBarIconKey As String = String.Empty
    Dim mstrUnpublishedBarText As String = String.Empty
    Dim mstrPublishBarLinkText As String = String.Empty
    Dim mblnMenuItemAdded As Boolean = False
    Dim mblnContextMenuEnabled As Boolean = False
    Dim mblnQuickEditEnabled As Boolean = False
    Dim mblnTaskEditorHasFocus As Boolean = False
    Dim mblnSearchForward As Boolean = True
    Dim mblnShowWarningSystemIcon As Boolean = False
    Dim mblnSwitchingUser As Boolean = False
    Dim mblnStartedByService As Boolean = False
    Dim mblnStartedByLocalHub As Boolean = False
    Dim mvenmItemsToSearch As genmItemsToSearch = genmItemsToSearch.menmAllItems
    Dim mstrStringToSearch As String = String.Empty
    Dim mblnNewSearch As Boolean = False
    Dim mvenmCurrentSearchSortOrder As genmSortOrder = genmSortOrder.menmRowColSort
    Dim mblnFullSpeedLock As Boolean = False
    Dim WithEvents mobjRunRemoteTiny As FOXControls.frmResultsMain = Nothing
    Dim mblnDecryptAllFilesInFolder As Boolean = False
    Dim mvenmSearchToolsMode As menmSearchToolsMode = menmSearchToolsMode.Off

#End Region

    ''' <summary>
    ''' Any error raised by InitializeComponent is logged through MyPrintErr, and construction then
    ''' continues at the next statement rather than failing.
    ''' </summary>
    Public Sub New()

        On Error GoTo ErrorHandler


        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        On Error Resume Next

        Exit Sub

ErrorHandler:

        Dim lngErrorNumber As Int32 = Err.Number
        Dim strErrorText As String = Err.Description
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrorNumber, strErrorText)

        Resume Next

    End Sub

    Private Sub frmMain_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Dim arrFiles As String()
        Dim strFileExt As String = String.Empty

        On Error GoTo ErrorHandler

        Const DROP_ITEM_TYPE_SCRIPT_PROJECT As String = ".fsp"
        Const DROP_ITEM_TYPE_OLD_SCRIPT_PROJECT As String = ".fox"
        Const DROP_ITEM_TYPE_OLD_ROBOTIC_PROCESS_AUTOMATION As String = ".rpa"

        ' The drag highlight is cleared first, so it disappears even when the drop is ignored or
        ' rejected below.
        ShowDragDropMode(False, False)

        ' A drop that carries no file list, such as dragged text, is ignored.
        If Not e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Exit Sub
        End If

        arrFiles = e.Data.GetData(DataFormats.FileDrop)

        ' Dropping several files shows a warning and opens nothing; DragEnter judged the drop by
        ' the first file only.
        If arrFiles.Length > 1 Then
            MsgBox("Unable to open more than one file at a time.", MsgBoxStyle.Exclamation, "Warning")
        Else
            ' The extension keeps its leading dot and is upper-cased, so matching ignores case.
            ' For example, C:\Data\Report.xlsx yields .XLSX, which matches the database case.
            strFileExt = FileIO.FileSystem.GetFileInfo(arrFiles(0)).Extension.Trim.ToUpper
            Select Case strFileExt
                ' The three project constants are upper-cased at comparison time so they match the
                ' upper-cased extension.
                Case DROP_ITEM_TYPE_SCRIPT_PROJECT.ToUpper, DROP_ITEM_TYPE_OLD_SCRIPT_PROJECT.ToUpper, DROP_ITEM_TYPE_OLD_ROBOTIC_PROCESS_AUTOMATION.ToUpper
                    DoCmd_OpenProject(arrFiles(0), False)
                Case ".BMP", ".GIF", ".JPEG", ".JPG", ".PNG", ".TIFF", ".TIF", ".WMF"
                    ' Images go straight to the session target's image opener. DragEnter only
                    ' allows this when a project is open.
                    mobjSession.Target.Target_Images.OpenImage(arrFiles(0), genmTiming.menmMSECS, 0, 0, "")

                ' Any extension not listed in these cases falls through with no action and no
                ' message.
                Case ".ACCDB", ".MDB", ".CSV", ".DBF", ".XLSX", ".XLS", ".XLSM", ".TXT", ".PRN", ".SDF", _
                    ".XML"
                    DoCmd_OpenDatabaseFromDragDrop(arrFiles(0))
            End Select
        End If


        On Error Resume Next

        Exit Sub

ErrorHandler:

        Dim lngErrorNumber As Int32 = Err.Number
        Dim strErrorText As String = Err.Description
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrorNumber, strErrorText)

        Resume Next

    End Sub

    ''' <summary>
    ''' Decides the drop effect for the first dragged file and always ends by turning the drag
    ''' visual mode on, passing blnShowMove to say whether the drop will be accepted.
    ''' </summary>
    Private Sub frmMain_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        Dim arrFiles As String()
        Dim blnShowMove As Boolean = False

        On Error GoTo ErrorHandler

        ' On any step other than home or project, the handler jumps to ExitHandler. The visual
        ' mode is still shown there, but with blnShowMove False, and e.Effect is left untouched.
        If mvenmStartupStep <> menmStartupStep.menmHome AndAlso mvenmStartupStep <> menmStartupStep.menmProject Then
            GoTo ExitHandler
        End If

        ' Every link in the chain is checked for Nothing. The main window is activated only in
        ' user mode with a normal run mode, and only when the helper does not report it as iconic
        ' (minimized).
        If Not mobjSession Is Nothing Then
            If Not mobjSession.SessionSettings Is Nothing Then
                If mobjSession.SessionSettings.OpMode = genmOpMode.menmUserMode Then
                    If Not mobjSession.Run Is Nothing Then
                        If Not mobjSession.Run.RunSettings Is Nothing Then
                            If mobjSession.Run.RunSettings.Mode = genmMode.menmNormal Then
                                If Not mobjSession.FTWin32Helper Is Nothing Then
                                    If mobjSession.FTWin32Helper.IsIconic(mobjSession.SessionSettings.FTAppHandle) = False Then
                                        mobjSession.FTWin32Helper.ActivateWindow(mobjSession.SessionSettings.FTAppHandle)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' If the drag carries no file list, e.Effect is left unchanged.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            arrFiles = e.Data.GetData(DataFormats.FileDrop)

            ' Project files are accepted at any time. For example, Flow.FSP ends with .FSP once
            ' upper-cased, so the effect becomes Move.
            If (arrFiles(0).ToUpper.EndsWith(".rpa".ToUpper) = True) OrElse _
               (arrFiles(0).ToUpper.EndsWith(".fox".ToUpper) = True) OrElse _
               (arrFiles(0).ToUpper.EndsWith(".fsp".ToUpper) = True) Then
                e.Effect = DragDropEffects.Move
                blnShowMove = True

            ElseIf IsValidImageFileExt(arrFiles(0)) = True Then
                ' Images, and databases below, need an open project. Without one, the effect is
                ' None, so DragDrop is never raised for them.
                If mobjSession.Project.IsProjectOpen = True Then
                    e.Effect = DragDropEffects.Move
                    blnShowMove = True
                Else
                    e.Effect = DragDropEffects.None
                End If

            ElseIf IsValidDatabaseFileExt(arrFiles(0)) = True Then
                If mobjSession.Project.IsProjectOpen = True Then
                    e.Effect = DragDropEffects.Move
                    blnShowMove = True
                Else
                    e.Effect = DragDropEffects.None
                End If
            Else
                e.Effect = DragDropEffects.None
            End If
        End If

' Every path reaches this point, including an early exit on the wrong startup step. The visual
' mode is therefore always switched on when a drag enters; DragLeave or DragDrop switches it off.
ExitHandler:
        On Error Resume Next

        ShowDragDropMode(True, blnShowMove)

        Exit Sub

ErrorHandler:

        Dim lngErrorNumber As Int32 = Err.Number
        Dim strErrorText As String = Err.Description
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrorNumber, strErrorText)

        Resume Next

    End Sub

    ''' <summary>
    ''' Mirrors the first step of DragDrop, so the highlight is cleared whether the drag is dropped
    ''' or abandoned.
    ''' </summary>
    Private Sub frmMain_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.DragLeave

        On Error GoTo ErrorHandler

        ShowDragDropMode(False, False)

        On Error Resume Next

        Exit Sub

ErrorHandler:

        Dim lngErrorNumber As Int32 = Err.Number
        Dim strErrorText As String = Err.Description
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrorNumber, strErrorText)

        Resume Next

    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim lngManagedThreadID As Int32 = System.Threading.Thread.CurrentThread.ManagedThreadId
        Dim lngProcessID As Int32 = Process.GetCurrentProcess.Id

        On Error GoTo ErrorHandler

        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), "intProcessID(" & lngProcessID & ")", 0, genmTraceLineColor.menmDefault, lngManagedThreadID)
            End If
        End If

        ' Raised for the whole handler and lowered again at ExitHandler. Every path, including
        ' cancellations and the CloseProject jump, passes through ExitHandler.
        mobjSessionStarter.SessionSettings.MainFormClosing = True

        ' A close during initialization is cancelled and remembered rather than run against
        ' half-built session state.
        If mblnInitializing Then
            e.Cancel = True
            mblnCloseRequested = True
        Else
            If mobjSession Is Nothing Then
                'OK
            ElseIf mobjSession.CurrentUser Is Nothing Then
                mobjSession = Nothing
            Else
                ' The builder bar is collapsed before the open-image check.
                ucBuilderBar1.Collapse(True)

                ' If the open image cannot be closed, the form close is cancelled and nothing else
                ' is torn down.
                If CloseOpenImage() = False Then
                    e.Cancel = True
                Else
                    SaveWindowPosition()

                    If Not mobjDiag Is Nothing Then
                        If mobjDiag.IsTraceOn Then
                            mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "BEFORE calling CloseScriptProject().", 0, 0, False, genmTraceLineColor.menmDefault, True, False, -1)
                        End If
                    End If

                    ' Bot licensees and bot-mode sessions skip CloseProject. They only notify the
                    ' hub client, and they skip even that when the close came from a bot CloseMe
                    ' request.
                    If mobjSession.CurrentUser.UserAccessLevel = genmUserAccessLevel.menmBotLicensee OrElse mobjSession.BotMode = True Then
                        If mblnClosedByCloseMeFromBot = False Then
                            If Not mobjHubClient Is Nothing Then
                                mobjHubClient.BotClosing(mobjSession.Version)
                            End If
                        Else
                            mblnClosedByCloseMeFromBot = False
                        End If
                    Else
                        ' For user sessions, a failed CloseProject cancels the close and jumps to
                        ' ExitHandler. Preferences, the database, the helper process and history
                        ' are then left untouched.
                        If CloseProject() = False Then
                            e.Cancel = True
                            GoTo ExitHandler
                        End If
                    End If

                    ' Preferences are written only after the project has closed successfully, or
                    ' after the bot branch has run.
                    mobjSession.CurrentUser.FTOPrefs.WriteAllPrefs(False, False, False, False, False)

                    ' The database is closed only when the data engine exists, has a non-blank
                    ' database name and reports itself open; otherwise the skip is traced.
                    If Not mobjSession.DataEng Is Nothing AndAlso mobjSession.DataEng.DatabaseName.Trim <> "" AndAlso mobjSession.DataEng.IsOpen Then
                        If Not mobjDiag Is Nothing Then
                            If mobjDiag.IsTraceOn Then
                                mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "BEFORE calling mobjSession.DataEng.CloseDatabase(False).", 0, 0, False, genmTraceLineColor.menmDefault, True, False, -1)
                            End If
                        End If

                        mobjSession.DataEng.CloseDatabase(False)

                        If Not mobjDiag Is Nothing Then
                            If mobjDiag.IsTraceOn Then
                                mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "AFTER calling mobjSession.DataEng.CloseDatabase(False).", 0, 0, False, genmTraceLineColor.menmDefault, True, False, -1)
                            End If
                        End If
                    Else
                        If Not mobjDiag Is Nothing Then
                            If mobjDiag.IsTraceOn Then
                                mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "No database open -> Skip calling mobjSession.DataEng.CloseDatabase(False).", 0, 0, False, genmTraceLineColor.menmDefault, True, False, -1)
                            End If
                        End If
                    End If

                    If Not mobjSession.FTWin32Helper Is Nothing Then
                        If Not mobjDiag Is Nothing Then
                            If mobjDiag.IsTraceOn Then
                                mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "BEFORE calling mobjSession.FTWin32Helper.CloseFoxtrot64Exe(False).", 0, 0, False, genmTraceLineColor.menmDefault, True, False, -1)
                            End If
                        End If

                        ' Asks the Win32 helper to shut down its 64-bit executable. This runs only
                        ' when the helper object exists.
                        mobjSession.FTWin32Helper.CloseFoxtrot64Exe(False)

                        If Not mobjDiag Is Nothing Then
                            If mobjDiag.IsTraceOn Then
                                mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "AFTER calling mobjSession.FTWin32Helper.CloseFoxtrot64Exe(False).", 0, 0, False, genmTraceLineColor.menmDefault, True, False, -1)
                            End If
                        End If
                    End If

                    ' The session record is updated after the project, preferences, database and
                    ' helper have been handled.
                    mobjSessionStarter.UpdateSessionRecord(True, True)

                    Dim HistoryLogger As FOXCore.CHistoryLogger
                    HistoryLogger = mobjSession.Core.HistoryLogger

                    ' A user logout history event is written only when login is required, the
                    ' session is not silent, FoxtrotX is off and the current user name is not
                    ' blank.
                    If mobjSessionStarter.RequireLogin = False OrElse mobjSession.SessionSettings.SilentMode = True OrElse mobjSessionStarter.FoxtrotX = True Then
                        'Do not log user out
                    ElseIf mobjSessionStarter.Users.CurrentUser.UserName = "" Then
                        'Do not log user out
                    Else
                        HistoryLogger.LogHistory(genmHistoryEventID.menmSetUserFalse_4002, "", "", "", "", "", "", "", "", "", False, "", False, "", 0)
                    End If

                    ' The terminating-session event is skipped for builds that ignore licensing.
                    ' The ending-session event is always logged, and it is logged before
                    ' StopSessionHistoryRecord so that it lands inside the session record.
                    If mobjBuildDef.IgnoreLicensing = False Then
                        HistoryLogger.LogHistory(genmHistoryEventID.menmTerminatingnSession_3002, "", "", "", "", "", "", "", "", "", False, "", False, "", 0)
                    End If

                    HistoryLogger.LogHistory(genmHistoryEventID.menmEndingSession_5003, "", "", "", "", "", "", "", "", "", False, "", False, "", 0)
                    HistoryLogger.StopSessionHistoryRecord()

                    HistoryLogger = Nothing

                    mobjSession.FTWin32Helper.RestoreDoubleClickSpeed()
                End If
            End If
        End If

' Shared exit for every path. Errors are suppressed from here on, so resetting MainFormClosing and
' writing the trace exit cannot raise.
ExitHandler:
        On Error Resume Next

        mobjSessionStarter.SessionSettings.MainFormClosing = False

        If mobjDiag Is Nothing Then
            Exit Sub
        End If

        If mobjDiag.IsTraceOn Then
            mobjDiag.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), "intProcessID(" & lngProcessID & ")", 0, genmTraceLineColor.menmDefault, lngManagedThreadID)
        End If

        Exit Sub

ErrorHandler:

        Dim lngErrorNumber As Int32 = Err.Number
        Dim strErrorText As String = Err.Description
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrorNumber, strErrorText)

        ' After logging, execution resumes at the statement after the failing one. A single
        ' failure therefore does not abort the rest of the shutdown sequence.
        Resume Next

    End Sub

    ''' <summary>
    ''' Main Form Load event.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Startup begins here. The caption is set, pre-splash setup runs, and the splash step is
        ' shown; later startup steps advance mvenmStartupStep from there.
        On Error GoTo ErrorHandler


        Me.Text = "Cytemex Foxtrot RPA"

        Init_PreSplashScreen()
        ShowStep(menmStartupStep.menmDisplaySplash)

        On Error Resume Next

        Exit Sub

ErrorHandler:

        Dim lngErrorNumber As Int32 = Err.Number
        Dim strErrorText As String = Err.Description
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrorNumber, strErrorText)

        Resume Next

    End Sub

    ''' <summary>
    ''' Stacks three bands from the top: the diagnostics toolbar when diagnostics are on, the trial
    ''' bar when it is shown, and pnlMain filling the rest. For example, with a client height of
    ''' 800, a toolbar height of 30 and a bar height of 40, pnlMain starts at 70 and is 730 tall.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error GoTo ErrorHandler


        If Not mobjDiag Is Nothing AndAlso mobjDiag.DiagToolsMode <> genmDiagToolsMode.menmDiagToolsOff Then
            With tbrDiag
                .SetBounds(0, 0, Me.ClientSize.Width, .StandardHeight)
            End With
        End If

        ' The trial bar sits under the diagnostics toolbar when diagnostics are on, otherwise at
        ' the very top.
        If mblnDisplayTrialCountdownBar = True Then
            If Not mobjDiag Is Nothing AndAlso mobjDiag.DiagToolsMode <> genmDiagToolsMode.menmDiagToolsOff Then
                With ucTrialCountdownBar1
                    .SetBounds(0, tbrDiag.Bottom, Me.ClientSize.Width, .StandardHeight)
                End With
            Else
                With ucTrialCountdownBar1
                    .SetBounds(0, 0, Me.ClientSize.Width, .StandardHeight)
                End With
            End If
        End If

        ' pnlMain's top edge follows the lowest visible band, so its height is the client height
        ' minus that band's bottom.
        If mblnDisplayTrialCountdownBar = True Then
            With pnlMain
                .SetBounds(0, ucTrialCountdownBar1.Bottom, Me.ClientSize.Width, Me.ClientSize.Height - ucTrialCountdownBar1.Bottom)
            End With
        ElseIf Not mobjDiag Is Nothing AndAlso mobjDiag.DiagToolsMode <> genmDiagToolsMode.menmDiagToolsOff Then
            With pnlMain
                .SetBounds(0, tbrDiag.Bottom, Me.ClientSize.Width, Me.ClientSize.Height - tbrDiag.Bottom)
            End With
        Else
            With pnlMain
                .SetBounds(0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
            End With
        End If

        ' All pre-login steps share the splash layout. The auto-authenticated, bot and no-license
        ' steps make no step-specific layout call here.
        Select Case mvenmStartupStep
            Case menmStartupStep.menmPreSplash, menmStartupStep.menmForcedUpdate, menmStartupStep.menmStartup, menmStartupStep.menmLogin, menmStartupStep.menmDisplaySplash
                DoResize_Splash()
            Case menmStartupStep.menmHome
                DoResize_Home()
            Case menmStartupStep.menmProject
                DoResize_Project()
            Case menmStartupStep.menmProjectAutoAuthenticated
            Case menmStartupStep.menmSplashAutoAuthenticated
            Case menmStartupStep.menmBot
            Case menmStartupStep.menmNoLicense
        End Select

        ' Each optional panel is shown again after the resize, but only while its panel object
        ' exists.
        If Not mobjAccountPanel Is Nothing Then
            ShowAccountPanel()
        End If

        If Not mobjLanguagePanel Is Nothing Then
            ShowLanguagePanel()
        End If

        If Not mobjExperienceLevelPanel Is Nothing Then
            ShowExperienceLevelPanel()
        End If

        If Not mobjThemePanel Is Nothing Then
            ShowThemePanel()
        End If

        On Error Resume Next

        Exit Sub

ErrorHandler:

        Dim lngErrorNumber As Int32 = Err.Number
        Dim strErrorText As String = Err.Description
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrorNumber, strErrorText)

        Resume Next

    End Sub

    ''' <summary>
    ''' ResizeBegin fires once when an interactive resize starts, before the Resize events of that
    ''' drag, so the divider location is recorded before the layout changes.
    ''' </summary>
    Private Sub frmMain_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeBegin
        On Error GoTo ErrorHandler


        RememberDividerLoc()

        On Error Resume Next

        Exit Sub

ErrorHandler:

        Dim lngErrorNumber As Int32 = Err.Number
        Dim strErrorText As String = Err.Description
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrorNumber, strErrorText)

        Resume Next

    End Sub

End Class
