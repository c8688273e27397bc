' Reacts to events raised by the session object mobjSession and turns them into changes on the
' main window: menu and toolbar states, the center view, title and status text, cursors, dialogs
' and the compact run window. Several handlers work as pairs around one session operation.
' BeforeOpenProject sets a wait cursor and a status line that AfterOpenProject resets,
' BeforeSaveProject and AfterSaveProject do the same for the status text, and the Running and
' Stopped modes create and remove the compact window while hiding and restoring this form. Most
' handlers only hand the work to helpers on the form or its user controls. Each handler traps its
' errors and logs them, and the On Error handlers then carry on with the next statement, so one
' failing UI step does not cancel the rest.
Imports System.ComponentModel
Imports FOXCommonControls
Imports FOXControls
Imports FOXCore
Imports FOXDiag
Imports FOXEnum
Imports FOXProject
Imports FOXSession
Imports System.Threading
Imports FOXTechEmail
Imports FOXConstants
Imports FOXEncryptionHelper
Imports FOXWin32API
Imports FOXWin32
Imports System.Drawing.Drawing2D
Imports FOXTechRPABot
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Constants"
    ' These must match the names in the menu for the buttons to work

#End Region

#Region "Module attributes"
    ' Starting step

#End Region

#Region "Properties"

#End Region

#Region "Sub new procedures"

#End Region

#Region "Event handlers"
    'OK
    ' Mode was changed - modes are running/recording/etc.
    Private Sub mobjSession_ModeChanged(ByVal venmMode As FOXEnum.genmMode) Handles mobjSession.ModeChanged
        ' On Error GoTo sends any runtime error to PROC_ERR. Because that block ends with Resume
        ' Next, the failing statement is skipped and the handler carries on with the next one, so
        ' one failure never aborts the rest of the UI update. The same pattern is repeated in the
        ' On Error handlers below.
        On Error GoTo PROC_ERR

        ' Select Case
        Select Case venmMode
            ' Running: the compact run window is built and configured only the first time; if the
            ' reference already exists, the window is reused as it is and only shown again.
            Case genmMode.genmRunning
                If IsNothing(mobjRunRemoteTiny) Then
                    mobjRunRemoteTiny = New frmRunRemote_Tiny
                    With mobjRunRemoteTiny
                        .Session = mobjSession
                        .MainForm = Me
                        ' The four run-bar images are added under string keys to the compact
                        ' window's 24x24 image list before it is first displayed.
                        With .IconImagelist24x24.Images
                            .Add("RUNBAR_REWIND", My.Resources.RUNBAR_REWIND)
                            .Add("RUNBAR_PLAY", My.Resources.RUNBAR_PLAY)
                            .Add("RUNBAR_PAUSE", My.Resources.RUNBAR_PAUSE)
                            .Add("RUNBAR_STOP", My.Resources.RUNBAR_STOP)
                        End With
                        .Icon = My.Resources.CytemexFoxtrotRPA
                        .Text = Me.Text
                        ' Configuration is finished before the main form hides itself, so the main
                        ' window disappears only once the compact window is fully set up.
                        .LastPrepBeforeDisplay()
                        HideMeForTinyMode()
                    End With
                End If
                ' Show sits outside the If block, so it runs for both a newly built window and a
                ' reused one.
                mobjRunRemoteTiny.Show()

            ' Stopped: nothing happens unless the compact window exists and is visible, so a
            ' hidden one keeps its reference and is reused by the next Running. Modes other than
            ' Running and Stopped fall through the Select and are ignored.
            Case genmMode.genmStopped
                ' Handle TinyMode
                If (IsNothing(mobjRunRemoteTiny) = False) AndAlso mobjRunRemoteTiny.Visible = True Then
                    ' The flag is set before Close, so it is already True when the compact
                    ' window's own closing code runs.
                    mobjRunRemoteTiny.ClosedByMainForm = True
                    mobjRunRemoteTiny.Close()
                    ' Clearing the reference makes the next Running mode build and configure a
                    ' fresh window. The main form is restored only after the compact one is
                    ' closed.
                    mobjRunRemoteTiny = Nothing
                    UnhideMeAfterTinyMode()
                End If
        End Select

PROC_EXIT:
        ' From here on errors are ignored, so nothing in the exit path can jump back into the
        ' error block.
        On Error Resume Next

        Exit Sub
PROC_ERR:

        ' Err is copied into locals so the same number and text go both to the trace log, which is
        ' written only when tracing is on, and to MyPrintErr.
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not (mobjDiag Is Nothing) Then
            If (mobjDiag.IsTraceOn = True) Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
            End If
        End If

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        ' Resume Next returns to the statement after the one that raised the error, so the handler
        ' finishes its remaining steps instead of exiting early.
        Resume Next
    End Sub

    'OK
    ' The project was closed
    Private Sub mobjSession_AfterCloseProject(ByVal blnShowHomeScreen As Boolean) Handles mobjSession.AfterCloseProject
        On Error GoTo PROC_ERR

        ' A failed clear of the task editor only writes a red trace line, and only when tracing is
        ' on. The close sequence continues regardless.
        If (ucTaskEditor1.ScriptProjectClosed = False) Then
            If Not (mobjDiag Is Nothing) Then
                If (mobjDiag.IsTraceOn = True) Then
                    mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "ucTaskEditor1.SciptProjectClosed Failed to clear the TaskEditor.", 0, 0, True, genmTraceLineColor.genmRed)
                End If
            End If
        End If

        ' The center view is emptied first and the controls are switched to the no-project state,
        ' and only then are the title and status text refreshed.
        SwitchViewCenterView(genmViewCenterView.genmNothing)

        ' Do NOT show the home screen when closing the project (as was done previously)...
        UpdateControls_ProjectOpenedChange(False)

        Call UpdateAppTitleText()
        ccInfoPanel1.UpdateStatusText()

        ' The home screen appears only when the event passes True. Otherwise the window stays on
        ' the empty center view.
        If blnShowHomeScreen Then
            ShowStep(menmStartupStep.HomeScreen)
        End If

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not (mobjDiag Is Nothing) Then
            If (mobjDiag.IsTraceOn = True) Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc)
            End If
        End If

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_AfterOpenDatabase(ByVal strNewTableName As String) Handles mobjSession.AfterOpenDatabase
        On Error GoTo PROC_ERR

        ' Enter and exit trace lines bracket the work. The exit line is written in PROC_EXIT, so
        ' it is also logged when an error inside was resumed past.
        If (Not (mobjDiag Is Nothing)) Then
            If (mobjDiag.IsTraceOn = True) Then
                mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        ' Data-related controls are enabled first, then the project bar jumps to the Data view.
        ' The False argument is passed to SwitchView as it is.
        UpdateControls_DataOpenedChange(True)
        ucProjectBar1.SwitchView(genmViewCenterView.genmData, False)

PROC_EXIT:
        On Error Resume Next

        If Not (mobjDiag Is Nothing) Then
            If (mobjDiag.IsTraceOn = True) Then
                mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not (mobjDiag Is Nothing) Then
            If (mobjDiag.IsTraceOn = True) Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc)
            End If
        End If

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub mobjSession_AfterOpenProject(ByVal strProjectName As String) Handles mobjSession.AfterOpenProject
        On Error GoTo PROC_ERR

        ' Controls are switched to the project-open state before the title and the ready status
        ' are set.
        UpdateControls_ProjectOpenedChange(True)
        UpdateAppTitleText(strProjectName)
        ccInfoPanel1.UpdateStatusText(mobjSession.Lang("INFOPANEL_STATUS_READY"))

        ' The Task view is chosen only when no center view is showing yet, so a view the user
        ' already has open is kept.
        If ucItemsView1.CurrentView = genmViewCenterView.genmNothing Then ucProjectBar1.SwitchView(genmViewCenterView.genmTask, True)

        ' Both branches only write a trace line with the licence edition ID and differ only in the
        ' text prefix. When tracing is off, EditionID is never read.
        If mblnBotFlowLicenseModel = True Then
            If Not (mobjDiag Is Nothing) Then
                If (mobjDiag.IsTraceOn = True) Then
                    mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BotFlow Edition ID ->  " & mobjSession.LicenseActivationHelper.Edition.EditionID)
                End If
            End If
        Else
            If Not (mobjDiag Is Nothing) Then
                If (mobjDiag.IsTraceOn = True) Then
                    mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Not a BotFlow Edition ID ->  " & mobjSession.LicenseActivationHelper.Edition.EditionID)
                End If
            End If
        End If
        ' Restores the default cursor after the WaitCursor set in BeforeOpenProject. Because
        ' errors above are resumed past, this line still runs after an earlier failure.
        Me.Cursor = Cursors.Default
PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not (mobjDiag Is Nothing) Then
            If (mobjDiag.IsTraceOn = True) Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc)
            End If
        End If

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_AfterSaveProject() Handles mobjSession.AfterSaveProject
        On Error GoTo PROC_ERR
        ' Resets the status line that BeforeSaveProject set while saving.
        ccInfoPanel1.UpdateStatusText()
        ' The title names the file the botflow was saved as.
        UpdateAppTitleText()

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_BeforeOpenProject(ByVal strScriptProjectName As String) Handles mobjSession.BeforeOpenProject
        On Error GoTo PROC_ERR

        If (Not (mobjDiag Is Nothing)) Then
            If (mobjDiag.IsTraceOn = True) Then
                mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        ' If the startup step is already the waiting step, the re-show and repaint are skipped.
        ' Refresh paints the form at once, so the step is visible before the open begins, and the
        ' builder bar is invalidated so it repaints too.
        If mvenmStartupStep <> menmStartupStep.WaitingForUserToOpenProject Then
            ShowStep(menmStartupStep.WaitingForUserToOpenProject)
            Me.Refresh()
            ucBuilderBar1.Invalidate()
        End If

        ' The wait cursor set here stays until AfterOpenProject restores the default one.
        ccInfoPanel1.UpdateStatusText(mobjSession.Lang("INFOPANEL_STATUS_OPENINGFLOW") & "...", True)
        Me.Cursor = Cursors.WaitCursor

PROC_EXIT:
        On Error Resume Next

        If (Not (mobjDiag Is Nothing)) Then
            If (mobjDiag.IsTraceOn = True) Then
                mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not (mobjDiag Is Nothing) Then
            If (mobjDiag.IsTraceOn = True) Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc)
            End If
        End If

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_BeforeSaveProject() Handles mobjSession.BeforeSaveProject
        On Error GoTo PROC_ERR
        ' The status line stays until AfterSaveProject resets it.
        ccInfoPanel1.UpdateStatusText("Saving botflow...", True)


PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    ' Project either published or unpublished
    Private Sub mobjSession_BotflowUnPublished(ByVal blnPublish As Boolean, ByVal blnNewProject As Boolean) Handles mobjSession.BotflowUnPublished
        On Error GoTo PROC_ERR

        ' Uses the same two-step sequence as ProjectPublishChanged, but the state is handled by
        ' HandleBotflowUnpublished. Both flags are passed on unchanged, and the published-state
        ' controls are refreshed afterwards.
        Call HandleBotflowUnpublished(blnPublish, blnNewProject)
        Call UpdateControls_ProjectPublishedChange()

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_ClearCurrentTask(ByRef objTask As FOXProject.CTask) Handles mobjSession.ClearCurrentTask
        On Error GoTo PROC_ERR

        ' Only the task's name is used to clear the selection in the items view. A Nothing objTask
        ' raises an error that PROC_ERR logs.
        ucItemsView1.ClearTaskSelection(objTask.TaskName)

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_ClipboardAvailable() Handles mobjSession.ClipboardAvailable
        On Error GoTo PROC_ERR

        ' ClipboardAvailable and ClipboardUnavailable form a pair that only toggles the Paste item
        ' under the Edit menu. A missing menu key fails into PROC_ERR.
        tbrMain.Item(mstrMENUKEY_EDIT).Menu.Item(mstrMENUKEY_EDIT_PASTE).Enabled = True

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_ClipboardUnavailable() Handles mobjSession.ClipboardUnavailable
        On Error GoTo PROC_ERR

        ' Counterpart of ClipboardAvailable: Paste is disabled until the session reports clipboard
        ' content again.
        tbrMain.Item(mstrMENUKEY_EDIT).Menu.Item(mstrMENUKEY_EDIT_PASTE).Enabled = False

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_CloseRPABot() Handles mobjSession.CloseRPABot
        Try
            'Prevent to close the BotMode if a botflow is up running
            ' On the UI thread the wait moves to a worker thread, so the window stays responsive
            ' while the run finishes.
            If Not Me.InvokeRequired AndAlso Run.RunState = genmRunState.Running Then
                ' The worker re-enters this same handler. There InvokeRequired is True, so the
                ' check above is skipped and the worker falls into the polling loop.
                Threading.Tasks.Task.Run(Sub() mobjSession_CloseRPABot())
                Exit Sub
            End If
            ' Polls the run state once a second. On the UI thread this loop is reached only when
            ' nothing is running, so it never blocks the window.
            While Run.RunState = genmRunState.Running
                Threading.Thread.Sleep(1000)
            End While

            ' Off the UI thread, Close has to be marshalled to the form's thread. Invoke waits
            ' until the form has handled it.
            If Me.InvokeRequired Then
                Me.Invoke(Sub() Me.Close())
            Else
                Me.Close()
            End If
        Catch ex As Exception
            ' Inside a Catch, VB fills Err from the exception, so MyPrintErr receives a number and
            ' text just as it does from the On Error handlers.
            Dim lngErrNum2 As Integer = Err.Number
            Dim strErrDesc2 As String = Err.Description

            Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum2, strErrDesc2)
        End Try
    End Sub

    Private Sub mobjSession_DirtyChanged() Handles mobjSession.DirtyChanged
        ' Need to show whether the current view is dirty (showing unsaved changes)
        Dim blnDirty As Boolean = False

        On Error GoTo PROC_ERR

        ' Example: a freshly created project with no edits has Dirty.Dirty False but IsVirginNew
        ' True, so blnDirty becomes True and Save is enabled.
        With mobjSession.Project
            If .Dirty.Dirty OrElse .IsVirginNew Then blnDirty = True
        End With

        With Me.tbrMain
            ' Read-only users get the Save button, Save and Save As disabled whatever the dirty
            ' state. In bot mode none of the three items is touched for any user.
            If mobjSession.CurrentUser.UserAccessLevel = genmUserAccessLevel.ReadOnlyUser Then
                If Not mobjSession.BotMode Then
                    .Item("SAVE").Enabled = False
                    .MenuItem(mstrMENUKEY_PROJECT_SAVE).Enabled = False
                    .MenuItem(mstrMENUKEY_PROJECT_SAVEAS).Enabled = False
                End If
            Else
                If Not mobjSession.BotMode Then
                    ' Save As follows the dirty flag too, so for a saved, unchanged project all
                    ' three items are disabled.
                    .Item("SAVE").Enabled = blnDirty
                    .MenuItem(mstrMENUKEY_PROJECT_SAVE).Enabled = blnDirty
                    .MenuItem(mstrMENUKEY_PROJECT_SAVEAS).Enabled = blnDirty
                End If
            End If

        End With

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not (mobjDiag Is Nothing) Then
            If (mobjDiag.IsTraceOn = True) Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc)
            End If
        End If

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_EmailAccountPromptForCommonFolders(ByRef objEmailAccount As FOXTechEmail.CEmailAccount, lstFolderNames As System.Collections.Generic.List(Of String)) Handles mobjSession.EmailAccountPromptForCommonFolders
        On Error GoTo PROC_ERR

        ' The folder dialog opens only when the user answers OK to the warning. Cancel leaves the
        ' account's folders unchanged.
        If MsgBox(mobjSession.Lang("EMAILTESTFORM_ERRMSG_CHOOSECOMMONFOLDERS"), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, mobjSession.Lang("GENERAL_MSGBOX_TITLEBARTEXT_WARNING")) = MsgBoxResult.Ok Then

            ' The dialog is seeded with the account's current sent and trash folders and with the
            ' folder list passed in by the event.
            Dim frmCommonFolders As New frmCommonFolders
            With frmCommonFolders
                .ControlCore = mobjSession
                .SentFolder = objEmailAccount.SentFolder
                .TrashFolder = objEmailAccount.TrashFolder
                .FolderNames = lstFolderNames

                ' Folders are written back only on DialogResult.OK. The account is changed through
                ' its properties, so the object the session passed in carries the new choices.
                If .ShowDialog() = DialogResult.OK Then
                    objEmailAccount.SentFolder = .SentFolder
                    objEmailAccount.TrashFolder = .TrashFolder
                End If

            End With
        End If

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_EnableRedoButton(ByVal blnEnabled As Boolean) Handles mobjSession.EnableRedoButton
        On Error GoTo PROC_ERR

        ' In bot mode the Redo button keeps its state. This reads the field mblnBotMode, while
        ' DirtyChanged checks mobjSession.BotMode.
        If Not mblnBotMode Then tbrMain.Item("REDO").Enabled = blnEnabled

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_EnableUndoButton(ByVal blnEnabled As Boolean) Handles mobjSession.EnableUndoButton
        On Error GoTo PROC_ERR

        ' Same rule as Redo: in bot mode the Undo button is left as it is.
        If Not mblnBotMode Then tbrMain.Item("UNDO").Enabled = blnEnabled

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_OpenProjectLocationOnMainThread(ByVal strRemoteID As String, ByVal strProjectName As String) Handles mobjSession.OpenProjectLocationOnMainThread
        Try
            If (Not (mobjDiag Is Nothing)) Then
                If (mobjDiag.IsTraceOn = True) Then
                    mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.genmPurple)
                End If
            End If

            ' Invoke runs OpenProject on the form's thread and blocks this thread until it
            ' returns. Its return value is discarded.
            Invoke(Function() mobjSession.OpenProject(strProjectName))

            ' The remote ID is assigned only after OpenProject has returned, so it goes to
            ' whatever Project the session holds once the open has finished.
            mobjSession.Project.RemoteProjectID = strRemoteID

            If (Not (mobjDiag Is Nothing)) Then
                If (mobjDiag.IsTraceOn = True) Then
                    mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.genmPurple)
                End If
            End If

        Catch ex As Exception
            ' Err is filled from the caught exception, so the usual number and description reach
            ' MyPrintErr.
            Dim lngErrNum2 As Integer = Err.Number
            Dim strErrDesc2 As String = Err.Description

            Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum2, strErrDesc2)
        End Try

    End Sub

    Private Sub mobjSession_PrefsSaved() Handles mobjSession.PrefsSaved
        On Error GoTo PROC_ERR
        ' The experience level chosen in Preferences shows in the menus at once.
        Call ApplyExperienceLevel(mobjSession.CurrentUser.FTOPrefVal(genmFTO.Experience_Level))
        ' Invalidate queues a repaint of the task editor after the experience level has been
        ' applied.
        ucTaskEditor1.Invalidate()

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_ProjectPublishChanged(ByVal blnPublish As Boolean, ByVal blnNewProject As Boolean, ByVal blnRaiseEvents As Boolean) Handles mobjSession.ProjectPublishChanged
        ' Handle the published screen
        On Error GoTo PROC_ERR

        ' blnRaiseEvents is only passed on to Handle_PublishValueChanged. The published-state
        ' controls are refreshed afterwards either way.
        Call Handle_PublishValueChanged(blnPublish, blnNewProject, blnRaiseEvents)
        Call UpdateControls_ProjectPublishedChange()

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not (mobjDiag Is Nothing) Then
            If (mobjDiag.IsTraceOn = True) Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc)
            End If
        End If

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_PromptUserToAddProjectItemEvent(ByVal venmItemTypeToAdd As genmViewCenterView) Handles mobjSession.PromptUserToAddProjectItemEvent
        On Error GoTo PROC_ERR

        With ucItemsView1
            ' Each item type maps to one command on the items view. A value with no Case here does
            ' nothing.
            Select Case venmItemTypeToAdd
                Case genmViewCenterView.genmButton : .DoCmd_AddButton()
                Case genmViewCenterView.genmConstant : MyPrintMsg(System.Reflection.MethodBase.GetCurrentMethod(), "TODO -> Constants")
                Case genmViewCenterView.genmData : .DoCmd_OpenData()
                Case genmViewCenterView.genmDBConnector : .DoCmd_OpenSQL()
                Case genmViewCenterView.genmEmail : .DoCmd_AddEmail()
                Case genmViewCenterView.genmEmuConnection : .DoCmd_AddEmulatorConnection()
                Case genmViewCenterView.genmExcelConnection : .DoCmd_AddExcelConnection()
                Case genmViewCenterView.genmFTPConnection : .DoCmd_AddFTPConnection()
                Case genmViewCenterView.genmLookup : .DoCmd_AddLookupList()
                Case genmViewCenterView.genmImageTemplate : .DoCmd_AddFileTemplate()
                Case genmViewCenterView.genmItemCredentials : .DoCmd_AddCredential()
                Case genmViewCenterView.genmNWCConnection : .DoCmd_AddNWCConnection()
                Case genmViewCenterView.genmPDFConnection : .DoCmd_AddPDFConnection()
                Case genmViewCenterView.genmSlackConnection : .DoCmd_AddSlackConnection()
                Case genmViewCenterView.genmSQLConnection : .DoCmd_AddSQLConnection()
                Case genmViewCenterView.genmTask : .DoCmd_AddTask()
                Case genmViewCenterView.genmVariable : .DoCmd_AddVariable()
            End Select

        End With

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_RecordingStarted() Handles mobjSession.RecordingStarted
        On Error GoTo PROC_ERR
        ' Recording start gets exactly the same handling as selector targeting, because this calls
        ' that handler directly.
        mobjSession_SelectorTargetingStartedEvent()


PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_RefreshView() Handles mobjSession.RefreshView
        On Error GoTo PROC_ERR

        ' While mblnFullSpeedLock is True the refresh is skipped entirely. The items view and the
        ' project bar are redrawn only when it is False.
        If mblnFullSpeedLock = True Then
        Else
            ucItemsView1.RefreshView()
            ucProjectBar1.Refresh()
        End If


PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not (mobjDiag Is Nothing) Then
            If (mobjDiag.IsTraceOn = True) Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc)
            End If
        End If

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    'OK
    Private Sub mobjSession_ShowDeclareForm(ByVal strNameToDeclair As String, ByVal strSignatureToDeclair As String, ByVal blnIsEmbeddedBrowser As Boolean, ByVal blnIsBotFlow As Boolean) Handles mobjSession.ShowDeclareForm
        On Error GoTo PROC_ERR

        ' All four values are forwarded unchanged, and an error in the helper is traced and logged
        ' like the others.
        Call HandleShowDeclareForm(strNameToDeclair, strSignatureToDeclair, blnIsEmbeddedBrowser, blnIsBotFlow)

PROC_EXIT:
        On Error Resume Next
        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not (mobjDiag Is Nothing) Then
            If (mobjDiag.IsTraceOn = True) Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc)
            End If
        End If

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    'OK
    Private Sub mobjSession_ShowDeclaredLimitReachedMsg(ByVal blnIsBotFlow As Boolean) Handles mobjSession.ShowDeclaredLimitReachedMsg
        On Error GoTo PROC_ERR

        If (Not (mobjDiag Is Nothing)) Then
            If (mobjDiag.IsTraceOn = True) Then
                mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If
        ' The helper runs between the enter and exit trace lines. Because the exit line sits in
        ' PROC_EXIT, it is written even after a resumed error.
        Call Handle_ShowDeclaredLimitReachedMsg(blnIsBotFlow)
PROC_EXIT:
        On Error Resume Next

        If (Not (mobjDiag Is Nothing)) Then
            If (mobjDiag.IsTraceOn = True) Then
                mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not (mobjDiag Is Nothing) Then
            If (mobjDiag.IsTraceOn = True) Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc)
            End If
        End If

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    'This one shows the modal UI with the name of the WebSite to load
    Private Sub mobjSession_ShowManageWebsitesFormEvent(ByVal blnIsBotFlow As Boolean) Handles mobjSession.ShowManageDeclarationFormEvent
        On Error GoTo PROC_ERR

        ' Forwards the bot-flow flag unchanged to the shared manage-websites handler.
        Call HandleManageWebsitesClicked(blnIsBotFlow)

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_ShowVariableContextMenuEvent(ByVal pntContextMenuLoc As System.Drawing.Point, ByVal blnSelectionExists As Boolean, ByVal blnPasteAvailable As Boolean) Handles mobjSession.ShowVariableContextMenuEvent
        On Error GoTo PROC_ERR

        ' In bot mode the handler returns before any menu work, so no popup appears. Exit Sub also
        ' skips PROC_EXIT, which holds no cleanup here.
        If mblnBotMode Then Exit Sub

        Dim tbr As ccToolbar = Me.tbrMain
        tbr.MenuItem(mstrMENUKEY_POPUP_VARIABLES_EDIT).Enabled = blnSelectionExists
        tbr.MenuItem(mstrMENUKEY_POPUP_VARIABLES_DELETE).Enabled = blnSelectionExists
        tbr.MenuItem(mstrMENUKEY_POPUP_VARIABLES_DUPLICATE).Enabled = blnSelectionExists
        tbr.MenuItem(mstrMENUKEY_POPUP_VARIABLES_COPYVALUE).Enabled = blnSelectionExists
        ' Example: with a variable selected but nothing to paste, Edit, Delete, Duplicate, Copy
        ' Value and Clear are enabled and Paste Value is disabled. With no selection, all six are
        ' disabled.
        tbr.MenuItem(mstrMENUKEY_POPUP_VARIABLES_PASTEVALUE).Enabled = blnSelectionExists And blnPasteAvailable
        tbr.MenuItem(mstrMENUKEY_POPUP_VARIABLES_CLEAR).Enabled = blnSelectionExists

        ' The items are set before the popup is shown, so it opens with the states computed above.
        tbr.ShowContextMenu(mstrMENUKEY_POPUP_VARIABLES, pntContextMenuLoc)

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_RequestCloseImagePreviewForm() Handles mobjSession.RequestCloseImagePreviewForm
        On Error GoTo PROC_ERR

        ' OrElse stops at a Nothing reference before IsDisposed is read, and a disposed form is
        ' not closed again, so a repeated close request does nothing.
        If (mobjImagePreviewForm Is Nothing = True) OrElse (mobjImagePreviewForm.IsDisposed = True) Then
            '//the form has already been closed so do nothing.
        Else
            mobjImagePreviewForm.Close()
        End If

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_RequestCloseImageViewerForm() Handles mobjSession.RequestCloseImageViewerForm
        On Error GoTo PROC_ERR

        ' Same check as the preview form, applied to mobjImageEditorForm: a Nothing or disposed
        ' form is left alone.
        If (mobjImageEditorForm Is Nothing = True) OrElse (mobjImageEditorForm.IsDisposed = True) Then
            '//the form has already been closed so do nothing.
        Else
            mobjImageEditorForm.Close()
        End If

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

    Private Sub mobjSession_RequestEditPhotoEvent() Handles mobjSession.RequestEditPhotoEvent
        On Error GoTo PROC_ERR

        ' The event is handed straight to DoCmd_ShowPhotoEditorForm. Any error it raises is logged
        ' here and then resumed past.
        DoCmd_ShowPhotoEditorForm()

PROC_EXIT:
        On Error Resume Next

        Exit Sub
PROC_ERR:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        Resume Next
    End Sub

#End Region

#Region "Private subs/functions/procedures"

#End Region

#Region "Public subs/functions/procedures"

#Region "Event handlers"

#End Region

#End Region

End Class
