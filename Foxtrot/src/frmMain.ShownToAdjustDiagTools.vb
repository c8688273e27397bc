' Part of the main form that drives startup when the window is first shown, routes hotkeys to the
' toolbars, tears down owned forms, panels and services on dispose, and keeps the Edit menu and
' the diagnostics toolbar in line with current state. Startup is steered by mvenmStartupStep, with
' mblnInitializing and mblnCloseRequested deciding what happens once a step has run.
' AdjustEditMenu records what it added in mblnMenuItemAdded, mvenmAddedItemActionType,
' mblnContextMenuEnabled and mblnQuickEditEnabled, so its next call can undo that before
' rebuilding with AdjustMenuQuickEdit. Every method reports errors through MyPrintErr and then
' resumes at the next statement.
#Region "Imports"

Imports System.ComponentModel
Imports FOXCollection
Imports FOXEncryptionHelper
Imports FOXControls
Imports FOXEnum
Imports FOXCommonControls
Imports FOXCore
Imports FOXConstants
Imports FOXWin32API
Imports FOXDiag
Imports FOXTechRPABot
Imports FOXLanguage
Imports FOXLicenseControls
Imports FOXProject
Imports FOXClientLicense
Imports FOXTarget
Imports FOXTimer
Imports FOXWin32

#End Region 'Imports

Partial Public Class frmMain
  Inherits Form

#Region "Methods - Form Even Procedures"

  'MAIN FORM (UI) EVENTS

#Region "Form Show Event & Startup Steps"

  ''' <summary>
  ''' Runs whichever startup step mvenmStartupStep names. In every branch except the early
  ''' termination exit, mblnInitializing is cleared afterwards, and a close requested during startup
  ''' is carried out only at the end of this method.
  ''' </summary>
  Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown

    On Error GoTo ErrHandler

    If mblnSilentMode Then
      ' Silent mode hides the form before any startup work is drawn.
      Me.Visible = False
    End If

    ' Refresh forces an immediate repaint, so the form is drawn before the synchronous startup
    ' work below runs.
    Me.Refresh()

    ' Every trace call is guarded by IsTraceOn, so the message text is only built while tracing is
    ' on.
    If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "mobjBuildDef = " & mobjBuildDef.ToString(), 0, 0, False, genmTraceLineColor.Black, True, False, -1)

    Select Case mvenmStartupStep

      Case menmStartupStep.menmStartupStep_Splash

        'The first step - always.
        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Always the first step [SPLASH]", 0, 0, False, genmTraceLineColor.Black, True, False, -1)

        ' Initialisation can mark the run state as terminating. In that case this returns at once,
        ' skipping history logging, the step dispatch and the close or test-code tail below.
        Init_App_DuringSplashScreen_InstantiateObjects_VerifyLicense()

        If mobjBotRunState.BotRunState_Detail = genmBotRunState_Detail.BREAK_Terminating Then
          mblnInitializing = False
          Exit Sub
        End If

        ' These two toolbar texts read from mobjSessionStarter, so they must come after the
        ' initialisation call that creates it.
        tbrDiag.ToolbarItem("SESSIONID").Text = "Session " & mobjSessionStarter.HistoryLogger.SessionHistoryID
        tbrDiag.ToolbarItem("CURCULTURE").Text = Globalization.CultureInfo.CurrentCulture.DisplayName

        ' The logged path is the application directory joined with the assembly name plus ".exe".
        mobjSessionStarter.HistoryLogger.LogHistory(genmHistoryEventID.System_App_Start, "", "", "", mobjSessionStarter.FTWin32Helper.FinishPath(My.Application.Info.DirectoryPath, My.Application.Info.AssemblyName & ".exe"), "", "", "", "", "", False, "", False, "", 0)

        ' if starting by opening a file, then the history class has already logged this. skip and do not log again
        If mstrCommandLine.Trim <> "" Then
          ' Because of Trim, a command line made only of spaces counts as empty and nothing is
          ' logged. When mblnFoxtrotX is set, the command line is never logged here.
          If Not mblnFoxtrotX Then
            mobjSessionStarter.HistoryLogger.LogHistory(genmHistoryEventID.System_CommandLine, "", "", "", mstrCommandLine.Trim, "", "", "", "", "", False, "", False, "", 0)
          End If
        End If

        ' Initialisation may have moved the step to RequestLanguage or ExclusiveLicense, which
        ' ShowStep presents. Any other outcome goes straight on to login.
        If mvenmStartupStep = menmStartupStep.menmStartupStep_RequestLanguage OrElse mvenmStartupStep = menmStartupStep.menmStartupStep_ExclusiveLicense Then

          If mobjSessionStarter.BotMode AndAlso mblnStartedByService Then
            'Bot mode started with noninteractive service
            ' Shutdown app
            Me.Close()
          Else
            ShowStep(mvenmStartupStep)
          End If
        Else
          ' Next step started from ucMessages_LoginComplete.
          DoStartupStep_LogIn()
        End If

      ' Login step; what follows is driven from the login control once the user acts.
      Case menmStartupStep.menmStartupStep_Login

        ' typically Step #2.

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Typically Step #2 (after Licenses have been verified and any Broadcast msg has been displayed on the Splash Screen). Display User Logon control (ucStartupMsg_Login) in pnlActivationMessages (in Splash screen, pnlSplash) [LOGIN]", 0, 0, False, genmTraceLineColor.Black, True, False, -1)

        ' and process is dropped until the user clicks [Login] button.

        DoStartupStep_LogIn()

      ' Licence step, handled entirely by DoStartupStep_GetLicense_StartSession.
      Case menmStartupStep.menmStartupStep_GetLicense_StartSession

        ' typically Step #1.

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Obtain an available Semaphore License (FTESxx.net) from the Protection Plus License file (FTSuite.lf). If a Semaphore License is obtained (or Licenses are IGNORED), then INSTANTIATE the MAIN CSession object [GETLICENSE_STARTSESSION]", 0, 0, False, genmTraceLineColor.Black, True, False, -1)
        DoStartupStep_GetLicense_StartSession()

      ' Final step: nothing runs here besides the trace line before the shared tail below.
      Case menmStartupStep.menmStartupStep_Done

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "This step is only executed if Foxtrot is allowed to Start and the MAIN CSession object has been SUCCESSFULLY CREATED [FINALSTEP]", 0, 0, False, genmTraceLineColor.Black, True, False, -1)

      ' With no step set yet, the splash step is shown.
      Case menmStartupStep.menmStartupStepNone

        ShowStep(menmStartupStep.menmStartupStep_Splash)

    End Select

    mblnInitializing = False

    ' A close requested while initializing is honoured now. The run state is set to BREAK with the
    ' stop-or-restart detail before closing, and in bot mode the hub client is first told, with
    ' the application version, that the bot is closing.
    If mblnCloseRequested Then
      mobjBotRunState.BotRunState = genmBotRunState.menmBotRunState_BREAK
      mobjBotRunState.BotRunState_Detail = genmBotRunState_Detail.BREAK_RequestedToStopOrRestart
      If mobjSessionStarter.BotMode Then
        If mobjHubClient IsNot Nothing Then
          mobjHubClient.BotClosing(mobjSessionStarter.FTWin32Helper.GetApplicationVersion())
        End If
      End If
      Me.Close()
    Else
      ' RunTestCode runs only when no close was requested.
      RunTestCode()
    End If

    ' The handler is switched off for the tail, and Exit Sub keeps normal flow from falling into
    ' ErrHandler.
    On Error Resume Next

    Exit Sub

' Err is copied to locals before reporting. Resume Next then continues at the statement after the
' failing one, so one failed startup call does not abort the rest.
ErrHandler:  'Continue here

    Dim intErrNo As Int32 = Err.Number()
    Dim strErrDesc As String = Err.Description()
    MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), intErrNo, strErrDesc)
    Resume Next

  End Sub

#End Region 'Form Show Event & Startup Steps

#End Region 'Methods - Form Even Procedures

#Region "Methods - Form Method Procedures"

#Region "Misc Form-level Methods"

#Region "Form Event Handlers"

#Region "ProcessCmdKey"

  ''' <summary>
  ''' Ctrl+Alt+Shift+D toggles the diagnostics tools; any other key is offered to the main, search
  ''' and diag toolbars in that order. The first toolbar that handles it stops the chain, and True
  ''' is returned so the key goes no further. Unhandled keys go to the base form.
  ''' </summary>
  Protected Overrides Function ProcessCmdKey(ByRef msg As Message,
                               ByVal keyData As Keys) As Boolean

    'DESCRIPTION:  This Function catches all toolbar hotkeys and forwards them to the appropriate child tbrs for processing

    Dim blnHotKeyFound As Boolean = False

    On Error GoTo ErrHandler

    ' The equality demands exactly these modifiers: Ctrl+Shift+D without Alt, or the same keys
    ' plus Win, does not match.
    If (keyData = (Keys.Control Or Keys.Alt Or Keys.D Or Keys.Shift)) Then

      ' From Visible or Hidden the tools open as a dialog; from any other mode, such as Dialog,
      ' they switch to Visible.
      Select Case mobjDiag.DiagToolsMode
        Case genmDiagToolsMode.menmDiagToolsModeVisible, genmDiagToolsMode.menmDiagToolsModeHidden
          ShowDiagTools(genmDiagToolsMode.menmDiagToolsModeDialog)
        Case Else
          ShowDiagTools(genmDiagToolsMode.menmDiagToolsModeVisible)
      End Select

      blnHotKeyFound = True

    ElseIf tbrMain.Enabled AndAlso Not tbrMain.BlackedOut Then

      ' When the diag hotkey matched, this ElseIf is skipped, and the later blocks also skip
      ' because blnHotKeyFound is already True.
      blnHotKeyFound = tbrMain.HandleHotkeys(keyData)

    End If

    ' The search toolbar only gets the key if the main toolbar did not take it and the search bar
    ' is visible, enabled and not blacked out.
    If Not blnHotKeyFound AndAlso
           tbrSearch.Visible AndAlso
           tbrSearch.Enabled AndAlso
           Not tbrSearch.BlackedOut Then

      blnHotKeyFound = tbrSearch.HandleHotkeys(keyData)

    End If

    ' Same gating for the diag toolbar, which is last in line.
    If Not blnHotKeyFound AndAlso
           tbrDiag.Visible AndAlso
           tbrDiag.Enabled AndAlso
           Not tbrDiag.BlackedOut Then

      blnHotKeyFound = tbrDiag.HandleHotkeys(keyData)

    End If

    ' If an error was raised above, Resume Next leaves blnHotKeyFound as last set, often False, so
    ' the key falls through to the base form.
    On Error Resume Next

    If blnHotKeyFound Then
      ProcessCmdKey = True
    Else
      ProcessCmdKey = MyBase.ProcessCmdKey(msg, keyData)
    End If

    Exit Function

ErrHandler:  'Continue here

    Dim intErrNo As Int32 = Err.Number
    Dim strErrDesc As String = Err.Description
    MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), intErrNo, strErrDesc)

    Resume Next

  End Function

#End Region 'ProcessCmdKey

#End Region 'Form Event Handlers

#End Region 'Misc Form-level Methods

#Region "Diag & Debug Code"

#Region "GUI Element Properties"

#Region "Toolbars & Main Menu"

#Region "StartUp Sequence"

  ''' <summary>
  ''' Hides the form and stops redraw first, so nothing repaints while child objects are torn down.
  ''' Then it closes owned forms, diag forms and panels, drops session references, disposes
  ''' services, the session starter, language and search results, and disposes mobjDiag last. Being
  ''' last keeps tracing available through every earlier step.
  ''' </summary>
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)

    'Always applies.  DESCRIPTION: Dispose Form Window

    Dim intTID As Integer = System.Threading.Thread.CurrentThread.ManagedThreadId
    On Error GoTo ErrHandler

    If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, intTID)

    Me.Visible = False

    ' Redraw is switched off on each toolbar and hosted control before their dependencies go away.
    tbrDiag.Redraw = False
    tbrMain.Redraw = False
    tbrSearch.Redraw = False
    ucHomeScreen1.Redraw = False
    ucBuilderBar1.Redraw = False
    ucTaskEditor1.Redraw = False
    ucItemsView1.Redraw = False
    ucProjectBar1.Redraw = False
    ccInfoPanel1.Redraw = False
    ucRunBar1.Redraw = False

    ' Each owned form is checked again after Close; if closing left the field Nothing, Dispose is
    ' skipped for it.
    If Not mfrmMsgListener Is Nothing Then
      mfrmMsgListener.Close()
      If Not mfrmMsgListener Is Nothing Then
        mfrmMsgListener.Dispose()
        mfrmMsgListener = Nothing
      End If
    End If

    If Not mobjMouseRecorderForm Is Nothing Then
      mobjMouseRecorderForm.Close()
      If Not mobjMouseRecorderForm Is Nothing Then
        mobjMouseRecorderForm.Dispose()
        mobjMouseRecorderForm = Nothing
      End If
    End If

    If Not mobjImageEditorForm Is Nothing Then
      mobjImageEditorForm.Close()
      If Not mobjImageEditorForm Is Nothing Then
        mobjImageEditorForm.Dispose()
        mobjImageEditorForm = Nothing
      End If
    End If

    If Not (mobjImagePreviewForm Is Nothing) Then
      mobjImagePreviewForm.Close()
      If Not mobjImagePreviewForm Is Nothing Then
        mobjImagePreviewForm.Dispose()
        mobjImagePreviewForm = Nothing
      End If
    End If

    ' All diagnostics forms are closed before the panels and session objects they may show.
    CloseAndDisposeAllDiagForms()

    ' The account panel goes as it closes (its sub panels first: losing the focus, each looks at it).
    If Not mobjAccountPanel Is Nothing Then HideAccountPanel()
    ' HideAccountPanel may already have cleared mobjAccountPanel, hence the second check before
    ' disposing it.
    If Not mobjAccountPanel Is Nothing Then
      mobjAccountPanel.Dispose()
      mobjAccountPanel = Nothing
    End If

    If Not mobjLanguagePanel Is Nothing Then
      mobjLanguagePanel.Dispose()
      mobjLanguagePanel = Nothing
    End If

    If Not mobjExperienceLevelPanel Is Nothing Then
      mobjExperienceLevelPanel.Dispose()
      mobjExperienceLevelPanel = Nothing
    End If

    If Not mobjThemePanel Is Nothing Then
      mobjThemePanel.Dispose()
      mobjThemePanel = Nothing
    End If

    If Not mobjRunSettingsPanel Is Nothing Then
      mobjRunSettingsPanel.Dispose()
      mobjRunSettingsPanel = Nothing
    End If

    ' Run, build definition and session are only released here, not disposed.
    mobjRun = Nothing
    mobjBuildDef = Nothing
    mobjSession = Nothing

    If Not mobjBotListener Is Nothing Then
      mobjBotListener.Dispose()
      mobjBotListener = Nothing
    End If

    If Not mobjHubClient Is Nothing Then
      mobjHubClient.Dispose()
      mobjHubClient = Nothing
    End If

    If Not mobjServiceClient Is Nothing Then
      mobjServiceClient.Dispose()
      mobjServiceClient = Nothing
    End If

    ' The run state and, below, the theme are dropped without Dispose.
    mobjBotRunState = Nothing

    If Not mobjSessionStarter Is Nothing Then
      mobjSessionStarter.Dispose()
      mobjSessionStarter = Nothing
    End If

    If mobjTheme IsNot Nothing Then
      mobjTheme = Nothing
    End If

    If Not mobjLanguage Is Nothing Then
      mobjLanguage.Dispose()
      mobjLanguage = Nothing
    End If

    If Not mobjCurrentSearchResults Is Nothing Then
      mobjCurrentSearchResults.Dispose()
      mobjCurrentSearchResults = Nothing
    End If

    If Not mobjCurrentSearchResult Is Nothing Then
      mobjCurrentSearchResult.Dispose()
      mobjCurrentSearchResult = Nothing
    End If

    If Not mobjDeclairedBotflows Is Nothing Then
      mobjDeclairedBotflows.Close()
      If Not mobjDeclairedBotflows Is Nothing Then
        mobjDeclairedBotflows.Dispose()
        mobjDeclairedBotflows = Nothing
      End If
    End If

    ' The exit trace is written while mobjDiag still exists. After it is disposed, the error
    ' handler's null check skips tracing and only MyPrintErr reports.
    If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, intTID)

    If Not mobjDiag Is Nothing Then
      mobjDiag.Dispose()
      mobjDiag = Nothing
    End If

    ' Designer components are disposed only on an explicit dispose, following the standard Form
    ' pattern.
    If disposing AndAlso (Not components Is Nothing) Then
      components.Dispose()
    End If

    MyBase.Dispose(disposing)

    On Error Resume Next

    Exit Sub

' A failing teardown step is reported and skipped, so the remaining objects are still released.
ErrHandler: 'Continue here

    Dim intErrNo As Int32 = Err.Number
    Dim strErrDesc As String = Err.Description
    If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), intErrNo, strErrDesc, 0, genmTraceLineColor.Red, -1)
    MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), intErrNo, strErrDesc)
    Resume Next
  End Sub

#End Region 'Start Up Sequence

#End Region 'Toolbars & Main Menu

#Region "Edit Toolbars & Main Menu Sub-procedures"

  ''' <summary>
  ''' Works in two phases. It first undoes what the previous call added, using the state fields,
  ''' then rebuilds for the action at the editor's ActiveAction: Quick Edit items, the loop submenu
  ''' for loop-start actions, and Paste enablement from the project clipboard. Nothing changes until
  ''' a session exists.
  ''' </summary>
  Private Sub AdjustEditMenu()

    'DESCRIPTION: Adjusts the Edit menu by enabling, disabling, showing or hiding the menu items that are (not) currently available.

    Dim intCurrentActionPos As Int32 = 0
    Dim objTask As CTask = Nothing     ' only used while within this subroutine
    Dim objAction As CAction = Nothing
    Dim intStartLoopPos As Int32 = 0
    Dim intEndLoopPos As Int32 = 0
    Dim intTopOfStack As Int32 = 0

    On Error GoTo ErrHandler

    If mobjSession Is Nothing Then

      ' we can't adjust menu items until a session exists

      Exit Sub

    End If

    ' Undo phase. The added type is stored as DoWhile for both loop kinds, and this case lists
    ' both anyway, so either one resets the loop submenu.
    If mblnMenuItemAdded Then

      'SANITY CHECK:
      '    The Loop Sub-Menu item is CONDITIONALLY added ONLY if the cursor is at any position in a Loop stmt

      Select Case mvenmAddedItemActionType

        Case genmAction.ActionCode_StartLoop_DoWhile, genmAction.ActionCode_StartLoop_ForEach

          'CLEAR SUBMENU
          With tbrMain
            .MenuItem(mstrMENUKEY_EDIT_LOOP).Enabled = False
            .MenuItem(mstrMENUKEY_EDIT_LOOP).Visible = False
          End With

          'Open menu & DISABLE all items
          If mblnContextMenuEnabled Then

            ' The loop submenu's children are disabled only if the previous call had enabled them.
            With tbrMain.MenuItem(mstrMENUKEY_EDIT_LOOP).Menu

              For i = 0 To .MenuItems.Count - 1

                .MenuItems(i).Enabled = False

              Next 'i

            End With

          End If

        Case Else
          'CLEAR SUBMENU
          If mblnQuickEditEnabled Then
            ' Items are removed as well as hidden, since AdjustMenuQuickEdit adds them afresh each
            ' time it shows the menu.
            With tbrMain.MenuItem(mstrMENUKEY_EDIT_QUICKEDIT)
              .Enabled = False
              .Visible = False
              .Menu.MenuItems.Clear()

            End With

          End If

      End Select

      'RESET STATE VARS
      mblnQuickEditEnabled = False
      ' The state is cleared so the rebuild below records only what this call adds.
      mblnMenuItemAdded = False
      mblnContextMenuEnabled = False
      mvenmAddedItemActionType = 0

    End If

    With ucTaskEditor1

      intCurrentActionPos = .ActiveAction
      objTask = .TaskToDisplay

    End With 'ucTaskEditor1

    ' The top stack item's action pointer marks where the run currently is; the loop check below
    ' compares it with the loop bounds.
    intTopOfStack = mobjSession.Run.Stack.GetTopStackItem.ActionPointer

    objAction = objTask.Action(intCurrentActionPos)

    'Open menu & ADD ITEMS
    If AdjustMenuQuickEdit(objAction, objTask, intCurrentActionPos) Then
      mblnMenuItemAdded = True
      mblnQuickEditEnabled = True
    End If

    'determine type of ActionCode
    Select Case objAction.ActionType

      Case genmAction.ActionCode_StartLoop_DoWhile, genmAction.ActionCode_StartLoop_ForEach
        mblnMenuItemAdded = True
        ' Both loop kinds are recorded as DoWhile; the undo phase treats them alike.
        mvenmAddedItemActionType = genmAction.ActionCode_StartLoop_DoWhile

        'open appropriate menu
        objTask.GetLoopActionPositionIndices(intCurrentActionPos, intStartLoopPos, intEndLoopPos)

        With tbrMain.MenuItem(mstrMENUKEY_EDIT_LOOP)
          .Enabled = True
          .Visible = True
        End With

        'Open menu & ENABLE ITEMS
        If (intTopOfStack >= intStartLoopPos) AndAlso (intTopOfStack <= intEndLoopPos) Then
          mblnContextMenuEnabled = True
          With tbrMain.MenuItem(mstrMENUKEY_EDIT_LOOP).Menu
            For i = 0 To .MenuItems.Count - 1
              .MenuItems(i).Enabled = True
            Next 'i
          End With
        End If

    End Select

    ' Only Paste's Enabled is set here, never its visibility. Branch order matters: the ElseIf
    ' clipboard is tested first, then the restricted mouse button, then out-of-sequence content.
    ' An empty clipboard leaves Paste enabled.
    With mobjSession.Project
      'GRAY out Paste submenu until all clipboard requirements are satisfied (if possible)
      If .HasClipboard Then

        If .ProjectClipboard.ClipboardContainsElseIfAction Then

          ' The ElseIf action may be pasted only where the project allows it, between the
          ' clipboard's minimum and maximum insertion points, for this task and position.
          If Not .IsElseIfPasteAllowed(.ProjectClipboard.ClipboardRestictedActionGIUID,
                                       objTask,
                                       intCurrentActionPos,
                                       .ProjectClipboard.MinInsertionPt,
                                       .ProjectClipboard.MaxInsertionPt) Then
            With tbrMain.MenuItem(mstrMENUKEY_EDIT_PASTE)
              .Enabled = False

            End With

          Else

            With tbrMain.MenuItem(mstrMENUKEY_EDIT_PASTE)
              .Enabled = True

            End With

          End If

        ' Restricted mouse-button content is checked only inside mouse recorder tasks; elsewhere
        ' it falls through to the later tests.
        ElseIf .ProjectClipboard.ClipboardContainsRestrictedMouseBtn AndAlso
        objTask.TaskType = genmTaskType.MouseRecorderAction Then

          If Not .IsMouseButtonPasteAllowed(objTask, intCurrentActionPos, .ProjectClipboard.ClipboardRestictedActionGIUID, .ProjectClipboard.MinInsertionPt, .ProjectClipboard.MaxInsertionPt) Then
            With tbrMain.MenuItem(mstrMENUKEY_EDIT_PASTE)
              .Enabled = False

            End With

          Else

            With tbrMain.MenuItem(mstrMENUKEY_EDIT_PASTE)
              .Enabled = True

            End With

          End If

        ' Out-of-sequence content disables Paste outside mouse recorder tasks; inside one it
        ' reaches the final Else and stays enabled.
        ElseIf .ProjectClipboard.ClipboardNotAllowedOutOfSequence AndAlso
        objTask.TaskType <> genmTaskType.MouseRecorderAction Then

          With tbrMain.MenuItem(mstrMENUKEY_EDIT_PASTE)
            .Enabled = False

          End With

        Else

          With tbrMain.MenuItem(mstrMENUKEY_EDIT_PASTE)
            .Enabled = True

          End With

        End If

      Else

        'clipboard is empty

        With tbrMain.MenuItem(mstrMENUKEY_EDIT_PASTE)
          .Enabled = True

        End With

      End If

    End With 'mobjSession.Project

    'FINISH

    On Error Resume Next

    ' Releases the local references before leaving.
    objAction = Nothing
    objTask = Nothing

    Exit Sub

' After reporting, Resume Next continues; if objTask is Nothing, each later line that uses it
' fails and is reported in turn.
ErrHandler:  'Continue here

    Dim intErrNo As Int32 = Err.Number
    Dim strErrDesc As String = Err.Description
    If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), intErrNo, strErrDesc, 0, genmTraceLineColor.Red, -1)
    MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), intErrNo, strErrDesc)

    Resume Next

  End Sub

#Region "Quick Edit, Optional Lower-level Subs"

  ''' <summary>
  ''' Scans the selected actions and sets one flag per technology, so several actions of one
  ''' technology add a single item. Items are added in a fixed order whatever the selection order,
  ''' with a header when more than one action is selected. Example: two Excel actions and one SQL
  ''' action give the header, then Excel, then SQL. With no session, no logged-in user, bot mode or
  ''' an empty selection, it returns False without touching the menu.
  ''' </summary>
  Private Function AdjustMenuQuickEdit(ByRef objCurrentAction As CAction,
                                       ByRef objCurrentTask As CTask,
                                       ByVal intCurrentActionPos As Int32
                                       ) As Boolean

    'DESCRIPTION: Shows the Quick Edit menu with a connection item for each technology used by the selected actions, or hides it when none applies.

    Dim objNextAction As CAction = Nothing
    Dim enmActionType As genmAction
    Dim colSelectedActions As List(Of Integer)
    Dim enmTechnology As FOXEnum.genmTechnology

    Dim blnQuickEditEnabled As Boolean = False
    Dim blnEmail As Boolean = False
    Dim blnEmulator As Boolean = False
    Dim blnExcel As Boolean = False
    Dim blnFTP As Boolean = False

    Dim blnNWC As Boolean = False
    Dim blnPDF As Boolean = False
    Dim blnSlack As Boolean = False
    Dim blnSQL As Boolean = False
    Dim blnMultipleSelections As Boolean = False

    On Error GoTo ErrHandler

    ' False unless the menu is actually filled below.
    AdjustMenuQuickEdit = False

    If mobjSession Is Nothing OrElse
            mobjSession.CurrentUser Is Nothing OrElse
            mobjSession.CurrentUser.UserAccessLevel = genmUserAccessLevel.NotLoggedIn OrElse
            mobjSession.BotMode Then

      'we cannot adjust menu items until a user successfully registers
      Exit Function

    End If

    ' The list holds action indices into objCurrentTask.
    colSelectedActions = ucTaskEditor1.SelectedActionsList

    If colSelectedActions.Count < 1 Then
      Exit Function
    ElseIf colSelectedActions.Count > 1 Then
      ' A header is added later only when more than one action is selected.
      blnMultipleSelections = True
    End If

    ' The action type comes from the current action, not from each selected one.
    enmActionType = objCurrentAction.ActionType

    For i = 0 To colSelectedActions.Count - 1

      objNextAction = objCurrentTask.Action(colSelectedActions(i))

      enmTechnology = objNextAction.TargetTechnology

      mobjSession.ActionDefs.GetActionDefFromActionType(enmActionType)

      Select Case enmTechnology

        Case genmTechnology.Technology_PDF
          'pdf

          blnPDF = True
          blnQuickEditEnabled = True

        Case genmTechnology.Technology_Emulator,
             genmTechnology.Technology_EmulatorHLLAPI,
             genmTechnology.Technology_Emulator3270,
             genmTechnology.Technology_Emulator5250,
             genmTechnology.Technology_EmulatorVT,
             genmTechnology.Technology_EmulatorUTS
          'emulator

          blnEmulator = True
          blnQuickEditEnabled = True

        Case genmTechnology.Technology_FTP
          'ftp

          blnFTP = True
          blnQuickEditEnabled = True

        Case genmTechnology.Technology_SMTPPOP
          'email

          blnEmail = True
          blnQuickEditEnabled = True

        Case genmTechnology.Technology_Excel
          'excel

          blnExcel = True
          blnQuickEditEnabled = True

        Case genmTechnology.Technology_NovellNWC
          'nwc

          blnNWC = True
          blnQuickEditEnabled = True

        Case genmTechnology.Technology_Slack
          'slack

          blnSlack = True
          blnQuickEditEnabled = True

        Case genmTechnology.Technology_SQL
          'sql

          blnSQL = True
          blnQuickEditEnabled = True

        ' Technologies not listed here add no menu item.
        Case Else : Continue For

      End Select

    Next 'i

    ' When no selected action matched, the submenu is hidden and disabled, and False is returned.
    If blnQuickEditEnabled Then
      With tbrMain.MenuItem(mstrMENUKEY_EDIT_QUICKEDIT)
        .Enabled = True
        .Visible = True
      End With

    Else
      With tbrMain.MenuItem(mstrMENUKEY_EDIT_QUICKEDIT)
        .Enabled = False
        .Visible = False
      End With

      Exit Function

    End If

    'settings have been added, open the menu now

    With tbrMain.MenuItem(mstrMENUKEY_EDIT_QUICKEDIT).Menu

      'CLEAR SUBMENU FROM PREVIOUS DISPLAY CALL
      .MenuItems.Clear()

      If blnMultipleSelections Then .AddMenuItem(mstrMENUKEY_EDIT_QUICKEDIT_HEADERALLACTIONS, ccToolbar.genmMenuItemType.menmMenuItemTypeGrayHeading, mobjSession.Lang("MAINFORM_MENU_EDIT_QUICKEDIT_HEADERALLACTIONS", genmLanguage.First), "", True, True, Nothing, Nothing, Nothing, Nothing, Nothing, "")

      ' Each label comes from mobjSession.Lang with "..." appended.
      If blnEmail Then .AddMenuItem(mstrMENUKEY_EDIT_QUICKEDIT_EMAILCONNECTION, ccToolbar.genmMenuItemType.menmMenuItemTypeRegular, mobjSession.Lang("MAINFORM_MENU_EDIT_QUICKEDIT_EMAILCONNECTION", genmLanguage.First) & "...", "", True, True, Nothing, Nothing, Nothing, Nothing, Nothing, "")
      If (blnEmulator) Then .AddMenuItem(mstrMENUKEY_EDIT_QUICKEDIT_EMULATORCONNECTION, ccToolbar.genmMenuItemType.menmMenuItemTypeRegular, mobjSession.Lang("MAINFORM_MENU_EDIT_QUICKEDIT_EMULATORCONNECTION", genmLanguage.First) & "...", "", True, True, Nothing, Nothing, Nothing, Nothing, Nothing, "")
      If blnExcel Then .AddMenuItem(mstrMENUKEY_EDIT_QUICKEDIT_EXCELCONNECTION, ccToolbar.genmMenuItemType.menmMenuItemTypeRegular, mobjSession.Lang("MAINFORM_MENU_EDIT_QUICKEDIT_EXCELCONNECTION", genmLanguage.First) & "...", "", True, True, Nothing, Nothing, Nothing, Nothing, Nothing, "")
      If blnFTP Then .AddMenuItem(mstrMENUKEY_EDIT_QUICKEDIT_FTPCONNECTION, ccToolbar.genmMenuItemType.menmMenuItemTypeRegular, mobjSession.Lang("MAINFORM_MENU_EDIT_QUICKEDIT_FTPCONNECTION", genmLanguage.First) & "...", "", True, True, Nothing, Nothing, Nothing, Nothing, Nothing, "")
      If blnNWC Then .AddMenuItem(mstrMENUKEY_EDIT_QUICKEDIT_NWCCONNECTION, ccToolbar.genmMenuItemType.menmMenuItemTypeRegular, mobjSession.Lang("MAINFORM_MENU_EDIT_QUICKEDIT_NWCCONNECTION", genmLanguage.First) & "...", "", True, True, Nothing, Nothing, Nothing, Nothing, Nothing, "")
      If blnPDF Then .AddMenuItem(mstrMENUKEY_EDIT_QUICKEDIT_PDFCONNECTION, ccToolbar.genmMenuItemType.menmMenuItemTypeRegular, mobjSession.Lang("MAINFORM_MENU_EDIT_QUICKEDIT_PDFCONNECTION", genmLanguage.First) & "...", "", True, True, Nothing, Nothing, Nothing, Nothing, Nothing, "")
      If blnSlack Then .AddMenuItem(mstrMENUKEY_EDIT_QUICKEDIT_SLACKCONNECTION, ccToolbar.genmMenuItemType.menmMenuItemTypeRegular, mobjSession.Lang("MAINFORM_MENU_EDIT_QUICKEDIT_SLACKCONNECTION", genmLanguage.First) & "...", "", True, True, Nothing, Nothing, Nothing, Nothing, Nothing, "")
      If blnSQL Then .AddMenuItem(mstrMENUKEY_EDIT_QUICKEDIT_SQLCONNECTION, ccToolbar.genmMenuItemType.menmMenuItemTypeRegular, mobjSession.Lang("MAINFORM_MENU_EDIT_QUICKEDIT_SQLCONNECTION", genmLanguage.First) & "...", "", True, True, Nothing, Nothing, Nothing, Nothing, Nothing, "")

    End With 'quick edit menu properties

    ' True tells AdjustEditMenu that Quick Edit was shown, so its next call clears it.
    AdjustMenuQuickEdit = True

    'FINISH

    On Error Resume Next

    objNextAction = Nothing
    colSelectedActions = Nothing

    Exit Function

' Because of Resume Next, the result is whatever was last assigned when the function ends.
ErrHandler:  'Where to continue when error occurs

    Dim intErrNo As Int32 = Err.Number
    Dim strErrDesc As String = Err.Description
    If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), intErrNo, strErrDesc, 0, genmTraceLineColor.Red, -1)
    MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), intErrNo, strErrDesc)
    Resume Next

  End Function

#End Region 'Quick Edit, Optional Lower-level Subs

  ''' <summary>
  ''' Shows or hides the builder bar, and calls SetBlackout with the same flag so the blackout state
  ''' follows the bar's visibility.
  ''' </summary>
  Private Sub AnimateBuilderBar(blnShowBuilderBar As Boolean)

    On Error GoTo ErrHandler

    ucBuilderBar1.Visible = blnShowBuilderBar
    SetBlackout(blnShowBuilderBar, False, True, True)

    On Error Resume Next

    Exit Sub

ErrHandler:  'Continue here

    Dim intErrNo As Int32 = Err.Number
    Dim strErrDesc As String = Err.Description
    MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), intErrNo, strErrDesc)
    Resume Next

  End Sub

#End Region 'Edit Toolbars & Main Menu Sub-procedures

#Region "Diag Toolbar"

  ''' <summary>
  ''' Syncs the diag toolbar with IsTraceOn. While logging, START shows DIAG_STOPLOG, and CANCEL,
  ''' Stop and Cancel are enabled while both Start items are disabled. With logging off, all of this
  ''' is reversed and START shows LOG_LIGHT.
  ''' </summary>
  Private Sub AdjustDiagTools()

    On Error GoTo ErrHandler

    Dim blnIsLogging As Boolean = mobjDiag.IsTraceOn

    With tbrDiag

      ' IIf returns Object, hence the ToString.
      .Item("START").IconKey = IIf(Not blnIsLogging, "LOG_LIGHT", "DIAG_STOPLOG").ToString

      .Item("CANCEL").Enabled = blnIsLogging

      .MenuItem(mstrDIAGMENUKEY_LOG_START).Enabled = Not blnIsLogging

      .MenuItem(mstrDIAGMENUKEY_LOG_STARTTOFILE).Enabled = Not blnIsLogging

      .MenuItem(mstrDIAGMENUKEY_LOG_STOP).Enabled = blnIsLogging

      .MenuItem(mstrDIAGMENUKEY_LOG_CANCEL).Enabled = blnIsLogging

    End With

    On Error Resume Next

    Exit Sub

ErrHandler:  'Continue here

    Dim intErrNo As Int32 = Err.Number
    Dim strErrDesc As String = Err.Description
    MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), intErrNo, strErrDesc)
    Resume Next

  End Sub

#End Region 'Diag Toolbar

#End Region 'GUI Element Properties

#End Region 'Diag & Debug Code

#End Region 'Methods - Form Method Procedures

End Class 'frmMain
