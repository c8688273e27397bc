' Partial class frmMain holding main-window handlers that read and change shared form and session
' state. Handlers here rebuild the search-scope dropdown from what the session holds, load a
' project received from a manager into the session, refresh diagnostics, reset and save window
' geometry, black out panes, persist diagnostic and targeting preferences, and show the About
' dialog. mintDividerLocPercent is written by RememberDividerLoc and ResetWindow and saved by
' SaveWindowPosition. Each procedure arms On Error GoTo PROC_ERR, where the error is reported
' through MyPrintErr and Resume Next continues at the statement after the failing one, so one
' failure does not abort the rest of the method.
Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports FOXCommonControls
Imports FOXControls
Imports FOXCore
Imports FOXDiag
Imports FOXEnum
Imports FOXProject
Imports FOXSession
Imports FOXWin32

Partial Public Class frmMain
  Inherits Form

#Region " Member Variables "

#End Region
#Region " Control Procedures "
  ''' <summary>
  ''' Populate the list of searchable items.
  ''' </summary>
  Private Sub PopulateSearchDropdown()
    ' Scope to select once the list is rebuilt; stays at the current-task default unless a
    ' previous selection is found below.
    Dim enmSelectedSearchItem As genmItemsToSearch
    Dim cboSearch As ccCombo

    'default to the current task
    enmSelectedSearchItem = genmItemsToSearch.SearchHandler_ScopeTaskOnly

    ' Error handling is armed only after the default is set; a failure in any AddItem is reported
    ' and the next item is still tried, so the list can end up partly rebuilt.
    On Error GoTo PROC_ERR

    ' The combo is looked up by its key on the search toolbar on every call rather than held in a
    ' field.
    cboSearch = Me.tbrSearch.Item("cboSearch").ComboBox
    With cboSearch
      ' On the first population the list is empty, so there is no previous choice and the
      ' current-task default stands.
      If .Items.Count > 0 Then
        'Try to remember using the last filter
        If Not .SelectedItemTag Is Nothing Then
          ' AddItem stores the enum value as each item's tag, so casting the tag back recovers the
          ' last chosen scope; if the user had picked Email, Email is requested again after the
          ' rebuild.
          enmSelectedSearchItem = CType(.SelectedItemTag, genmItemsToSearch)
        End If
      End If

      'Add other dropdown items
      .Clear()
      ' Only the two scope entries and Tasks are added unconditionally; every other entry depends
      ' on session or project state at the time of the call.
      .AddItem(mobjSession.Lang("MAINFORM_SEARCHBAR_FILTER_CURRENTTASK"),
               genmItemsToSearch.SearchHandler_ScopeTaskOnly)
      .AddItem(mobjSession.Lang("MAINFORM_SEARCHBAR_FILTER_ALLTASKS"),
               genmItemsToSearch.SearchHandler_ScopeProjectOnly, , True)
      ' The data filter is offered only while the data engine is open.
      If mobjSession.DataEng.IsOpen Then
        .AddItem(mobjSession.Lang("MAINFORM_SEARCHBAR_FILTER_DATA"), genmItemsToSearch.Data)
      End If
      ' Each source-specific filter appears only when its collection is non-empty, so a project
      ' with no FTP connections offers no FTP entry.
      If mobjSession.EmailAccounts.Count > 0 Then
        .AddItem(mobjSession.Lang("MAINFORM_SEARCHBAR_EMAIL"), genmItemsToSearch.Email)
      End If
      If mobjSession.Project.EmulatorConnections.Count > 0 Then
        .AddItem(mobjSession.Lang("MAINFORM_SEARCHBAR_EMULATORS"), genmItemsToSearch.Emulators)
      End If
      If mobjSession.Project.ExcelConnections.Count > 0 Then
        .AddItem(mobjSession.Lang("MAINFORM_SEARCHBAR_EXCEL"), genmItemsToSearch.excel)
      End If
      If mobjSession.Project.FTPConnections.Count > 0 Then
        .AddItem(mobjSession.Lang("MAINFORM_SEARCHBAR_FTP"), genmItemsToSearch.FTP)
      End If
      If mobjSession.Project.LookupLists.Count > 0 Then
        .AddItem(mobjSession.Lang("MAINFORM_SEARCHBAR_LISTS"), genmItemsToSearch.Lists)
      End If
      ' The Logs entry is offered whenever the project has any file templates.
      If mobjSession.Project.FileTemplates.Count > 0 Then
        .AddItem(mobjSession.Lang("MAINFORM_SEARCHBAR_LOGS"), genmItemsToSearch.Logs)
      End If
      If mobjSession.Project.Credentials.Count > 0 Then
        .AddItem(mobjSession.Lang("MAINFORM_SEARCHBAR_PASSWORDS"), genmItemsToSearch.Passwords)
      End If
      If mobjSession.PdfConnections.Count > 0 Then
        .AddItem(mobjSession.Lang("MAINFORM_SEARCHBAR_PDF"), genmItemsToSearch.PDF)
      End If
      If mobjSession.NWCConnections.Count > 0 Then
        .AddItem(mobjSession.Lang("MAINFORM_SEARCHBAR_NWC"), genmItemsToSearch.NWCs)
      End If
      If mobjSession.SlackConnections.Count > 0 Then
        .AddItem(mobjSession.Lang("MAINFORM_SEARCHBAR_SLACK"), genmItemsToSearch.Slack)
      End If
      If mobjSession.SQLConnections.Count > 0 Then
        .AddItem(mobjSession.Lang("MAINFORM_SEARCHBAR_SQL"), genmItemsToSearch.Sqls)
      End If
      ' Tasks sits between SQL and Variables and is always present, even in an empty project.
      .AddItem(mobjSession.Lang("MAINFORM_SEARCHBAR_TASKS"), genmItemsToSearch.Tasks)
      If mobjSession.Project.Variables.Count > 0 Then
        .AddItem(mobjSession.Lang("MAINFORM_SEARCHBAR_VARIABLES"), genmItemsToSearch.Variables)
      End If
      ' Set from the final item count, which varies with each rebuild.
      .MaxDropdownItems = .Items.Count

      ' Restores the remembered scope, or the current-task default when nothing was selected
      ' before.
      .SelectItemByTag(enmSelectedSearchItem)
    End With
    cboSearch = Nothing

PROC_EXIT:
    On Error Resume Next
    Exit Sub

PROC_ERR:
    MyPrintErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    ' Resume Next returns into the procedure after the failing statement rather than leaving it.
    Resume Next
  End Sub

  'V15 - gets called by RunRemote session
#Region "Receive Project"
  ''' <summary>
  ''' Returns True only when StartNewProject and CopyFromProjectCore both succeed; the ByRef
  ''' intErrorCode and strErrorDescription carry whatever CopyFromProjectCore reports back to the
  ''' caller. The session's project is reset and then filled from the received core, tagged with
  ''' strProjectID, the run is positioned at the startup task, and the title shows strProjectName.
  ''' </summary>
  Private Function ReceiveProjectFromMgr(ByRef objRemotableProjectCore As CRemotableProjectCore, ByVal strProjectID As String, ByRef intErrorCode As Integer, ByRef strErrorDescription As String, ByVal strProjectName As String) As Boolean
    Dim lngThreadIDForDiag As Integer

    ' The thread id is captured once so every trace entry for this call can be matched to the same
    ' thread.
    lngThreadIDForDiag = Thread.CurrentThread.ManagedThreadId

    On Error GoTo PROC_ERR

    ' The result starts False and is set True only on the full success path.
    ReceiveProjectFromMgr = False
    ' Every trace call is guarded on mobjDiag existing and tracing being on, so tracing never runs
    ' when either is absent.
    If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
      mobjDiag.AddTraceEnter(MethodBase.GetCurrentMethod(), , , lngThreadIDForDiag)
    End If
    ' The null state of the session and its project is traced before either is used.
    If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
      If Not mobjSession Is Nothing Then
        mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod(), "mobjSession IsNot Nothing",,,,, True,, lngThreadIDForDiag)
        If Not mobjSession.Project Is Nothing Then
          mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod(), "mobjSession.Project IsNot Nothing",,,,, True,, lngThreadIDForDiag)
        Else
          mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod(), "mobjSession.Project is NOTHING!",,,,, True,, lngThreadIDForDiag)
        End If
      Else
        mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod(), "mobjSession is NOTHING!",,,,, True,, lngThreadIDForDiag)
      End If
    End If

    If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
      mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod(), "Bef -> Calling mobjSession_BeforeOpenProject(" & strProjectName & ")",,,,, True)
    End If
    ' The form's before-open handler runs with the incoming name before the session project is
    ' reset and filled.
    mobjSession_BeforeOpenProject(strProjectName)
    If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
      mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod(), "Aft -> Calling mobjSession_BeforeOpenProject(" & strProjectName & ")",,,,, True)
    End If

    ' If the reset fails nothing is copied and the error outputs are left as this method received
    ' them.
    If mobjSession.Project.StartNewProject(False, False) Then
      ' The remotable core is passed through the IProjectCore interface; on failure the ByRef
      ' error code and description are filled and traced below.
      If mobjSession.Project.CopyFromProjectCore(CType(objRemotableProjectCore, IProjectCore), intErrorCode, strErrorDescription) Then
        ' The remote id is recorded only after a successful copy.
        mobjSession.Project.RemoteProjectID = strProjectID
        ' Puts the run position at the top of the startup task of the newly copied project.
        mobjSession.Run.ResetToTopOfStartupTask()
        'Update the app's caption
        UpdateAppTitleText(strProjectName)

        ' Set after the title update, so the True result follows every success step.
        ReceiveProjectFromMgr = True
        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
          mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod(), "Aft Call -> mobjSession.Project.CopyFromProjectCore() -> Returned True!",,,,, True,, lngThreadIDForDiag)
        End If
      Else
        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
          mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod(), "Aft Call -> mobjSession.Project.CopyFromProjectCore() -> Returned False -> intErrorCode(" & intErrorCode & "), strErrorDescription(" & strErrorDescription & ")",,,,, True,, lngThreadIDForDiag)
        End If
      End If

    Else
      If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
        mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod(), "Call Failed to -> mobjSession.Project.StartNewProject(False, False)",,,,, True,, lngThreadIDForDiag)
      End If
    End If

' The exit trace records the final result together with the error outputs, on both success and
' failure.
PROC_EXIT:
    On Error Resume Next
    If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
      mobjDiag.AddTraceExit(MethodBase.GetCurrentMethod(), "Return(" & ReceiveProjectFromMgr & "), intErrorCode(" & intErrorCode & "), strErrorDescription(" & strErrorDescription & ")",,, lngThreadIDForDiag)
    End If
    Exit Function

PROC_ERR:
    If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
      mobjDiag.AddTraceErr(MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
    End If
    MyPrintErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    Resume Next
  End Function
#End Region

  ''' <summary>
  ''' Calls the four diagnostic refreshes in a fixed order with the same blnSilent flag; an error in
  ''' one is reported and the next still runs. The status text is set to a literal first and to the
  ''' localized ready text at the end.
  ''' </summary>
  Private Sub RefreshAll(blnSilent As Boolean)
    On Error GoTo PROC_ERR

    ccInfoPanel1.UpdateStatusText("Ready.")
    Me.DoCmd_DiagRefreshBrowsers(blnSilent)
    Me.DoCmd_DiagRefreshEmulators(blnSilent)
    Me.DoCmd_DiagRefreshPdfs(blnSilent)
    Me.DoCmd_DiagRefreshWorkbooks(blnSilent)
    ccInfoPanel1.UpdateStatusText(mobjSession.Lang("INFOPANEL_STATUS_READY"))

PROC_EXIT:
    On Error Resume Next
    Exit Sub

PROC_ERR:
    MyPrintErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    Resume Next
  End Sub

  ''' <summary>
  ''' The flag is always set True here, so the warning-system toolbar item always ends up visible
  ''' and enabled, and the form-level flag keeps that value for other code to read.
  ''' </summary>
  Private Sub RefreshWarningSystem()
    Dim ccti As CToolbarItem

    On Error GoTo PROC_ERR

    mblnShowWarningSystemIcon = True
    ccti = Me.tbrMain.Item("WARNINGSYSTEM")
    ccti.Visible = mblnShowWarningSystemIcon
    ccti.Enabled = mblnShowWarningSystemIcon
    ccti = Nothing

PROC_EXIT:
    On Error Resume Next
    Exit Sub

PROC_ERR:
    MyPrintErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    Resume Next
  End Sub

  ''' <summary>
  ''' Stores the divider position as a rounded percentage of client width, e.g. Left 580 in a
  ''' 1000-wide client gives 58. With a zero width the division yields a non-finite value, CInt
  ''' raises an error, and the previous percentage is kept.
  ''' </summary>
  Private Sub RememberDividerLoc()
    On Error GoTo PROC_ERR

    mintDividerLocPercent = CInt(Me.pnlDivider.Left / Me.ClientSize.Width * 100)

PROC_EXIT:
    On Error Resume Next
    Exit Sub

PROC_ERR:
    MyPrintErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    Resume Next
  End Sub

  ''' <summary>
  ''' Sidebars are forced visible and expanded before the window is sized to 75% of the screen
  ''' working-area width and its full height, aligned to the right edge and top. For a working area
  ''' at Left 0, 1920 wide and 1040 tall, the size is 1440 by 1040 at X = 1920 - 1440 = 480.
  ''' </summary>
  Private Sub ResetWindow()
    Dim intLeftPos As Integer
    Dim sizNewMainWindowSize As Size
    Dim poiNewMainWindowPoi As Point

    On Error GoTo PROC_ERR

    'Ensure all of SideBars are visible (IE they are not stuck in a collpase state)
    ShowSidebars(True)
    Me.ucBuilderBar1.Collapse(False)
    Me.ccInfoPanel1.Collapse()

    sizNewMainWindowSize = New Size(CInt(My.Computer.Screen.WorkingArea.Width * 0.75),
                                    My.Computer.Screen.WorkingArea.Height)
    poiNewMainWindowPoi = New Point((My.Computer.Screen.WorkingArea.Left + My.Computer.Screen.WorkingArea.Width) - sizNewMainWindowSize.Width,
                                     My.Computer.Screen.WorkingArea.Top)

    'If the main window is in BotMode with the Remote Run, then store the size in the run settings
    If Not Me.mobjRun Is Nothing AndAlso Not mobjRun.RunSettings Is Nothing AndAlso mobjRun.RunSettings.Mode = genmMode.RunRemote Then
      ' In remote-run mode the new bounds go into the run settings instead of being applied to
      ' this form, and the tiny remote form is made Normal.
      With mobjRun.RunSettings
        .MainFormWindowState = FormWindowState.Normal
        .MainFormBounds = New Rectangle(poiNewMainWindowPoi.X, poiNewMainWindowPoi.Y, sizNewMainWindowSize.Width, sizNewMainWindowSize.Height)
      End With
      mobjRunRemoteTiny.WindowState = FormWindowState.Normal
    Else
      'We are not in botmode, so put the main window in its NORMAL state (not minimized, not maximixed...) and set its size accordingly
      If Me.WindowState <> FormWindowState.Normal Then
        Me.WindowState = FormWindowState.Normal
      End If
      ' The state is made Normal first so the new bounds are applied to the window as shown.
      Me.Bounds = New Rectangle(poiNewMainWindowPoi.X, poiNewMainWindowPoi.Y, sizNewMainWindowSize.Width, sizNewMainWindowSize.Height)
    End If

    ' During initialization the divider is left alone; layouts are still reset below.
    If Not mblnInitializing Then
      'Default the divider location at about 58% of form width
      Me.mintDividerLocPercent = 58

      ' The divider is placed at 58% of client width; a 1400-wide client gives 1400 / 100 * 58 =
      ' 812 before EnforceDividerLocRules and SnapFillDividerContent lay out the panes.
      intLeftPos = CInt((Me.ClientSize.Width / 100) * Me.mintDividerLocPercent)
      EnforceDividerLocRules(intLeftPos)
      Me.pnlDivider.Left = intLeftPos
      SnapFillDividerContent(False)
    End If
    Me.ucItemsView1.ResetLayouts()

PROC_EXIT:
    On Error Resume Next
    Exit Sub

PROC_ERR:
    MyPrintErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    Resume Next
  End Sub

  ''' <summary>
  ''' Restore the main window after targeting
  ''' </summary>
  Private Sub ResetWindowAfterTargeting(Optional blnAnimateBuilderBar As Boolean = True)
    ' Shows the secondary forms again and brings the window back to its pre-targeting horizontal
    ' position; only Left is restored from the session, not Top or size.
    On Error GoTo PROC_ERR

    ShowSecondaryForms(True)
    If mblnFormMaximizedBeforeTargeting Then
      ' A form that was maximized is hidden while Left is restored and is shown again only after
      ' it is maximized.
      Me.Visible = False
    End If
    'Make the main window come back to its position from before targeting (to retrive the little popup that was behind it)
    Me.Left = (Me.mobjSession.MainFormPosBeforeTargeting.Left)
    If mblnFormMaximizedBeforeTargeting Then
      Me.WindowState = FormWindowState.Maximized
      Me.Visible = True
    Else
      'Leave all this alone for now.
      'I have noticed that making the form go from min to max seems to "spin" the builder bar (strangely)
      If Me.WindowState <> FormWindowState.Normal Then
        ' A form that was not maximized is only changed to Normal when it is not Normal already.
        Me.WindowState = FormWindowState.Normal
      End If
    End If

    'V15 - Oct 2023 - Ensure that the builder bar is back in the right shape by default after targeting
    AnimateBuilderBar(blnAnimateBuilderBar)

    ' The builder bar is shown only when sidebars are enabled; otherwise its visibility is left as
    ' it is.
    If Me.mblnShowSideBars Then
      Me.ucBuilderBar1.Visible = True
    End If

PROC_EXIT:
    On Error Resume Next
    Exit Sub

PROC_ERR:
    MyPrintErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    Resume Next
  End Sub

  ''' <summary>
  ''' Saves the window size as percentages of the work area reported for the window's handle, plus
  ''' location, divider percentage, work-area size and origin, and the maximized flag, into the
  ''' current user's preferences. A 1200 by 800 window on a 1600 by 1000 work area saves width 75
  ''' and height 80.
  ''' </summary>
  Private Sub SaveWindowPosition()
    Dim mptCurrentAppLocaton As Point
    Dim intCurrentHeight As Integer
    Dim intCurrentWidth As Integer
    Dim intAppHeightAsPercent As Double
    Dim intAppWidthAsPercent As Double
    ' Created before any early exit so the exit trace can read it on every path.
    Dim iSI As CScreenInfo = New CScreenInfo()
    Dim blnMaximized As Boolean = False

    'Capture application form size/location
    If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
      mobjDiag.AddTraceEnter(MethodBase.GetCurrentMethod)
    End If

    On Error GoTo PROC_ERR

    'for the remotetiny bot mode, there is not point to store any of the GUI settings
    'between runs. so we simply skip to the end of this routine here
    If mblnBotMode AndAlso mblnStartedByService Then
      GoTo PROC_EXIT
    End If

    If Me.WindowState = FormWindowState.Maximized Then
      blnMaximized = True
    End If
    mptCurrentAppLocaton = Me.Location
    intCurrentHeight = Me.Height
    intCurrentWidth = Me.Width

    'CAPTURE SCREEN SIZE OF CURRENT DEV ENVIRONMENT (for Pref file use later on multiple screen)
    iSI.SetupScreenInfo(Me.Handle)
    ' When maximized, the saved size and location are the work area itself, so both percentages
    ' come out as 100.
    If blnMaximized Then
      'get the screen workarea instead on the saved app dimension
      intCurrentHeight = iSI.WorkAreaHeight
      intCurrentWidth = iSI.WorkAreaWidth
      mptCurrentAppLocaton.X = iSI.X
      mptCurrentAppLocaton.Y = iSI.Y
    End If

    ' Declared Double, so fractional percentages are kept rather than rounded.
    intAppHeightAsPercent = intCurrentHeight / iSI.WorkAreaHeight * 100
    intAppWidthAsPercent = intCurrentWidth / iSI.WorkAreaWidth * 100

    Me.mobjSession.CurrentUser.FTOPref(genmFTO.MainFormWindowHeightAsPercentageOfScreen).SetValue(intAppHeightAsPercent)
    Me.mobjSession.CurrentUser.FTOPref(genmFTO.MainFormWindowWidthAsPercentageOfScreen).SetValue(intAppWidthAsPercent)
    Me.mobjSession.CurrentUser.FTOPref(genmFTO.MainFormLocX).SetValue(mptCurrentAppLocaton.X)
    Me.mobjSession.CurrentUser.FTOPref(genmFTO.MainFormLocY).SetValue(mptCurrentAppLocaton.Y)

    ' Saves whatever mintDividerLocPercent currently holds, as last set by RememberDividerLoc or
    ' ResetWindow.
    Me.mobjSession.CurrentUser.FTOPref(genmFTO.MainFormDividerLoc).SetValue(mintDividerLocPercent)
    Me.mobjSession.CurrentUser.FTOPref(genmFTO.MainFormHeightDuringLastSave).SetValue(iSI.WorkAreaHeight)
    Me.mobjSession.CurrentUser.FTOPref(genmFTO.MainFormWidthDuringLastSave).SetValue(iSI.WorkAreaWidth)
    Me.mobjSession.CurrentUser.FTOPref(genmFTO.MainFormWorkingScreenLocX).SetValue(iSI.X)
    Me.mobjSession.CurrentUser.FTOPref(genmFTO.MainFormWorkingScreenLocY).SetValue(iSI.Y)
    Me.mobjSession.CurrentUser.FTOPref(genmFTO.MainFormIsMaximized).SetValue(blnMaximized)

PROC_EXIT:
    On Error Resume Next
    If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
      mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "mptCurrentAppLocaton.X ->" & mptCurrentAppLocaton.X.ToString)
      mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "mptCurrentAppLocaton.Y ->" & mptCurrentAppLocaton.Y.ToString)
      mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentHeight = " & intCurrentHeight.ToString)
      mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentWidth = " & intCurrentWidth.ToString)
      mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intAppHeightAsPercent = " & intAppHeightAsPercent.ToString)
      mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intAppWidthAsPercent = " & intAppWidthAsPercent.ToString)
      mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "WorkAreaHeight -> " & iSI.WorkAreaHeight.ToString)
      mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "WorkingAreaWidth ->" & iSI.WorkAreaWidth.ToString)
      mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "WorkingArea.X -> " & iSI.X.ToString)
      mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "WorkingArea.Y ->" & iSI.Y.ToString)
      mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "Primary = " & iSI.Primary.ToString())
      mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "DeviceName = " & iSI.DeviceName)
    End If
    If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
      mobjDiag.AddTraceExit(MethodBase.GetCurrentMethod)
    End If
    iSI = Nothing
    mptCurrentAppLocaton = Nothing
    Exit Sub

PROC_ERR:
    If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
      mobjDiag.AddTraceErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    End If
    MyPrintErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    Resume Next

  End Sub
  ''' <summary>
  ''' Only the stopped and running states change the form: stopped disables the builder bar and
  ''' running enables it. The debug states and any other value leave it unchanged, and every branch
  ''' ends at PROC_EXIT.
  ''' </summary>
  Private Sub SessionRunStateChanged(intRunState As genmRunState)
    On Error GoTo PROC_ERR

    If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
      mobjDiag.AddTraceEnter(MethodBase.GetCurrentMethod)
    End If

    Select Case intRunState
      Case genmRunState.RUNSTATE_STOPPED
        Me.ucBuilderBar1.Enabled = False
        GoTo PROC_EXIT
      Case genmRunState.RUNSTATE_RUNNING
        Me.ucBuilderBar1.Enabled = True
        GoTo PROC_EXIT
      Case genmRunState.RUNSTATE_DEBUGSTART
        GoTo PROC_EXIT
      Case genmRunState.RUNSTATE_DEBUGREGULAR
        GoTo PROC_EXIT
      Case genmRunState.RUNSTATE_DEBUGPAUSE
        GoTo PROC_EXIT
    End Select

PROC_EXIT:
    On Error Resume Next
    If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
      mobjDiag.AddTraceExit(MethodBase.GetCurrentMethod)
    End If
    Exit Sub

PROC_ERR:
    If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then
      mobjDiag.AddTraceErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    End If
    MyPrintErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    Resume Next

  End Sub

  ''' <summary>
  ''' Both toolbars always follow blnShowBlackout. Once startup has finished only the home screen is
  ''' added; before that, the task editor, info panel and run bar always follow, while the builder
  ''' bar, items view and project bar follow only when their include flag is True.
  ''' </summary>
  Private Sub SetBlackout(blnShowBlackout As Boolean, blnIncludeBuilderBar As Boolean, blnIncludeItemsView As Boolean, blnIncludeProjectBar As Boolean)
    On Error GoTo PROC_ERR

    Me.tbrDiag.BlackedOut = blnShowBlackout
    Me.tbrMain.BlackedOut = blnShowBlackout

    If mvenmStartupStep = menmStartupStep.FINISHED_STARTUP_STEPS Then
      Me.ucHomeScreen1.BlackedOut = blnShowBlackout
    Else
      Me.ucTaskEditor1.BlackedOut = blnShowBlackout

      If blnIncludeBuilderBar Then
        Me.ucBuilderBar1.BlackedOut = blnShowBlackout
      End If

      If blnIncludeItemsView Then
        Me.ucItemsView1.BlackedOut = blnShowBlackout
      End If

      If blnIncludeProjectBar Then
        Me.ucProjectBar1.BlackedOut = blnShowBlackout
      End If

      Me.ccInfoPanel1.BlackedOut = blnShowBlackout
      Me.ucRunBar1.BlackedOut = blnShowBlackout
    End If

PROC_EXIT:
    On Error Resume Next
    Exit Sub

PROC_ERR:
    MyPrintErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    Resume Next
  End Sub

#End Region
#Region " Setting Procedures "

  ''' <summary>
  ''' Sets the mode on the diagnostics object rather than in user preferences, then checks exactly
  ''' the one menu item that matches; a value outside the three leaves all three unchecked.
  ''' </summary>
  Private Sub SetDiagPowerTargetingSetting(venmPowerTargetingMode As genmPowerTargetingMode)
    On Error GoTo PROC_ERR

    Me.mobjDiag.PowerTargetingMode = venmPowerTargetingMode

    With Me.tbrDiag
      .MenuItem(mstrDIAGMENUKEY_TOOLS_POWERTARGETING_OFF).Checked = (venmPowerTargetingMode = genmPowerTargetingMode.Off)
      .MenuItem(mstrDIAGMENUKEY_TOOLS_POWERTARGETING_SIMPLE).Checked = (venmPowerTargetingMode = genmPowerTargetingMode.Simple)
      .MenuItem(mstrDIAGMENUKEY_TOOLS_POWERTARGETIN_ROBUST).Checked = (venmPowerTargetingMode = genmPowerTargetingMode.Robust)
    End With

PROC_EXIT:
    On Error Resume Next
    Exit Sub

PROC_ERR:
    MyPrintErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    Resume Next
  End Sub

  ''' <summary>
  ''' The preference is written before the apply call, which reads the stored setting.
  ''' </summary>
  Private Sub SetDiagShowFutureFeaturesSetting(blnShowFutureFeatures As Boolean)
    On Error GoTo PROC_ERR

    Me.mobjSession.CurrentUser.FTOPref(genmFTO.DiagnosticsShowFutureFeatures).SetValue(blnShowFutureFeatures)
    ApplyDiagShowFutureFeaturesSetting()

PROC_EXIT:
    On Error Resume Next
    Exit Sub

PROC_ERR:
    MyPrintErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    Resume Next
  End Sub

  ''' <summary>
  ''' Inline and numbered test-language modes are kept exclusive: turning inline on clears numbered
  ''' first, while turning it off leaves numbered untouched.
  ''' </summary>
  Private Sub SetDiagTestLanguageEngineSetting(blnTestLanguage As Boolean)
    On Error GoTo PROC_ERR

    If blnTestLanguage Then
      If CBool(Me.mobjSession.CurrentUser.FTOPrefVal(genmFTO.DiagnosticsTestLanguageNumbered)) Then
        'if we are setting to true, ensure the other one is false
        Me.mobjSession.CurrentUser.FTOPref(genmFTO.DiagnosticsTestLanguageNumbered).SetValue(False)
      End If
    End If
    Me.mobjSession.CurrentUser.FTOPref(genmFTO.DiagnosticsTestLanguageInline).SetValue(blnTestLanguage)
    ApplyDiagTestLanguageEngineSetting()

PROC_EXIT:
    On Error Resume Next
    Exit Sub

PROC_ERR:
    MyPrintErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    Resume Next
  End Sub

  ''' <summary>
  ''' Mirror of the inline setter: turning numbered on clears inline, and both setters finish with
  ''' the same apply call.
  ''' </summary>
  Private Sub SetDiagTestLanguageNumberedSetting(blnTestLanguage As Boolean)
    On Error GoTo PROC_ERR

    If blnTestLanguage Then
      If CBool(Me.mobjSession.CurrentUser.FTOPrefVal(genmFTO.DiagnosticsTestLanguageInline)) Then
        'if we are setting to true, ensure the other one is false
        Me.mobjSession.CurrentUser.FTOPref(genmFTO.DiagnosticsTestLanguageInline).SetValue(False)
      End If
    End If
    Me.mobjSession.CurrentUser.FTOPref(genmFTO.DiagnosticsTestLanguageNumbered).SetValue(blnTestLanguage)
    ApplyDiagTestLanguageEngineSetting()

PROC_EXIT:
    On Error Resume Next
    Exit Sub

PROC_ERR:
    MyPrintErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    Resume Next
  End Sub
  ''' <summary>
  ''' Persists the mode as a user preference and then applies it, unlike the diagnostic setter,
  ''' which writes only to the diagnostics object.
  ''' </summary>
  Private Sub SetPowerTargetingSetting(venmPowerTargetingMode As genmPowerTargetingMode)
    On Error GoTo PROC_ERR

    Me.mobjSession.CurrentUser.FTOPref(genmFTO.PowerTargetingMode).SetValue(venmPowerTargetingMode)
    ApplyPowerTargetingSetting()

PROC_EXIT:
    On Error Resume Next
    Exit Sub

PROC_ERR:
    MyPrintErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    Resume Next
  End Sub
#End Region
#Region " Show/Add Forms Procedures "
  ''' <summary>
  ''' Shows the About dialog modally with non-bot mode and the current session.
  ''' </summary>
  Private Sub ShowAboutBox()
    Dim frm As frmAbout = Nothing
    On Error GoTo PROC_ERR

    frm = New frmAbout()
    With frm
      .FoxtrotLogo = My.Resources.CYTEMEX_FOXTROT_RPA_LOGO
      .Icon = My.Resources.CytemexFoxtrotRPA
      .BotMode = False
      .Session = Me.mobjSession
      .ShowDialog()
    End With

PROC_EXIT:
    On Error Resume Next
    ' The guard covers a failed construction, and close and dispose run on both the normal and the
    ' error path.
    If Not frm Is Nothing Then
      frm.Close()
      frm.Dispose()
      frm = Nothing
    End If
    Exit Sub

PROC_ERR:
    MyPrintErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
    Resume Next
  End Sub

#End Region
End Class
