Option Explicit On

Imports System.Reflection

Namespace Global.FOXSession

    ''' <summary>
    ''' Runs the open botflow. The run walks the actions of the startup task through the project's
    ''' stack (FTScriptProject.CStack: one level per running task) and loop trackers
    ''' (CLoopTrackers), translates tokens through the session's token engine (MeltaRia), and hands
    ''' each action to the target executor the program holds for its kind (Target.Target_Browser,
    ''' Target_FTP, Target_Prompts, Target_Images). Flow actions (If / Else / Loop / Run Task / Set
    ''' Variable ...) are carried out here.
    '''
    ''' A run goes on the caller's thread and hands the window messages on between actions, so the
    ''' run bar's Pause and Stop (which set RunState) are seen before the next action. RunScriptProject
    ''' returns when the run finished, paused, stopped, halted on a breakpoint or on an error.
    ''' </summary>
    Partial Public Class CRun
        Implements IDisposable

#Region "Events"
        Public Event FullSpeedLock(ByVal blnFullSpeedLock As Boolean)
        Public Event IgnoreBreakpointsToggled()
        Public Event ProcessSingleAction(ByVal blnBeginProcessing As Boolean)
        Public Event RunStateChanged(ByVal intRunState As FOXEnum.genmRunState)
        Public Event UpdateExecutionStatusEvent(ByVal strUpdate As String)
        Public Event UpdateStatAverageSpeed(ByVal strAverageSpeed As String)
        Public Event UpdateStatCompletionTime(ByVal strCompletionTime As String)
        Public Event UpdateStatPerMinute(ByVal strPerMinute As String)
        Public Event UpdateStatRecordsCompleted(ByVal strRunsCompleted As String)
        Public Event UpdateStatRecordsRemaining(ByVal strRunsRemaining As String)
        Public Event UpdateStatTimeElapsed(ByVal strTimeElapsed As String)
        Public Event UpdateStatTimeRemaining(ByVal strTimeRemaining As String)
        ''' <summary>Raised before an action is handed on (line = its place in its task).</summary>
        Public Event ActionExecuting(ByVal objAction As FTScriptProject.CAction, ByVal strTaskName As String, ByVal intActionLine As Integer)
        ''' <summary>Raised when an action failed and the run reports it (the text the user is shown).</summary>
        Public Event ActionFailed(ByVal objAction As FTScriptProject.CAction, ByVal strMessage As String)
#End Region

#Region "Private members"
        Private Const mintMAX_SPEED As Integer = 10
        Private Const mintDELAY_PER_SPEED_STEP_MS As Integer = 100

        Private mobjSession As CSession
        Private WithEvents mobjRunSettings As JalriRel.CRunSettings
        Private WithEvents mobjStack As FTScriptProject.CStack
        Private mobjLoopTrackers As FTScriptProject.CLoopTrackers
        Private mobjEngine_Tokens As MeltaRia.CEngine_Tokens
        Private mblnRunning As Boolean
        Private mintPassesCompleted As Integer
        Private mblnBeginPassPending As Boolean
        Private mblnAfterTaskDone As Boolean
        Private mobjRunClock As New Stopwatch
        Private mstrLastError As String = String.Empty
        Private mblnDisposed As Boolean
#End Region

        Public Sub New(ByVal objSession As CSession)
            mobjSession = objSession
            mobjRunSettings = New JalriRel.CRunSettings
            mobjRunSettings.RunSpeed = mintMAX_SPEED
            mobjStack = New FTScriptProject.CStack
            mobjLoopTrackers = New FTScriptProject.CLoopTrackers
            mobjStack.LoopTrackers = mobjLoopTrackers
            mobjLoopTrackers.Stack = mobjStack
            mobjLoopTrackers.RunSettings = mobjRunSettings
            Call AttachProject()
        End Sub

#Region "Properties"
        ''' <summary>The run's settings (state, speed, breakpoints, repeat); the project and the targets share it.</summary>
        Public ReadOnly Property RunSettings As JalriRel.CRunSettings
            Get
                Return mobjRunSettings
            End Get
        End Property

        ''' <summary>The run stack: one level per running task, the top level's pointer is the next action.</summary>
        Public ReadOnly Property Stack As FTScriptProject.CStack
            Get
                Return mobjStack
            End Get
        End Property

        Public ReadOnly Property LoopTrackers As FTScriptProject.CLoopTrackers
            Get
                Return mobjLoopTrackers
            End Get
        End Property

        Public Property RunState As FOXEnum.genmRunState
            Get
                Return mobjRunSettings.RunState
            End Get
            Set(value As FOXEnum.genmRunState)
                mobjRunSettings.RunState = value
            End Set
        End Property

        ''' <summary>0 (slowest) .. 10 (no pause between actions); larger values count as 10.</summary>
        Public Property RunSpeed As Integer
            Get
                Return mobjRunSettings.RunSpeed
            End Get
            Set(value As Integer)
                mobjRunSettings.RunSpeed = value
            End Set
        End Property

        Public ReadOnly Property IsRunning As Boolean
            Get
                Return mblnRunning
            End Get
        End Property

        ''' <summary>How many passes of the startup task finished since the run began.</summary>
        Public ReadOnly Property PassesCompleted As Integer
            Get
                Return mintPassesCompleted
            End Get
        End Property

        ''' <summary>The text of the last error the run reported ("" when none).</summary>
        Public ReadOnly Property LastError As String
            Get
                Return mstrLastError
            End Get
        End Property
#End Region

#Region "Run control"
        ''' <summary>
        ''' Runs the botflow from the stack's next action. blnSingleStep runs one action and halts;
        ''' blnRestartFromTop starts again at the top of the startup task. A run that finished or
        ''' was stopped starts at the top anyway. Returns False when nothing could run.
        ''' </summary>
        Public Function RunScriptProject(ByVal blnSingleStep As Boolean, ByVal blnRestartFromTop As Boolean) As Boolean
            Dim objProject As FTScriptProject.CScriptProject
            Dim objAction As FTScriptProject.CAction
            Dim blnFirstAction As Boolean = True
            Dim blnRan As Boolean = False

            If mblnRunning Then Return False
            objProject = mobjSession.Project
            If objProject Is Nothing OrElse objProject.StartupTask Is Nothing Then
                RunState = FOXEnum.genmRunState.genRunStateCantRunNoCodeLoaded
                Return False
            End If

            mblnRunning = True
            Try
                Call JoinSession()

                If blnRestartFromTop OrElse mobjStack.IsEmpty OrElse
                   RunState = FOXEnum.genmRunState.genRunStateFinished OrElse
                   RunState = FOXEnum.genmRunState.genmRunStateStopped OrElse
                   RunState = FOXEnum.genmRunState.GenError Then
                    Call StartFromTop()
                ElseIf Not IsHalted() Then
                    ' A new run from where the stack stands (a new botflow's top, or "go here").
                    Call StartCounting()
                    mblnBeginPassPending = True
                End If

                If mblnBeginPassPending Then Call BeginPass()

                mobjRunSettings.Error_Action.ClearError()
                mstrLastError = String.Empty
                mobjRunSettings.BreakButtonClicked = False
                If blnSingleStep Then
                    RunState = FOXEnum.genmRunState.genmRunStateStep
                    RaiseEvent ProcessSingleAction(True)
                Else
                    RunState = FOXEnum.genmRunState.genRunStateRunning
                End If
                If Not mobjRunClock.IsRunning Then mobjRunClock.Start()

                Do
                    Application.DoEvents()
                    If RunState = FOXEnum.genmRunState.genmRunStateStopped Then Exit Do
                    If RunState = FOXEnum.genmRunState.genmRunState_Pause Then Exit Do

                    objAction = mobjStack.GetCurrentActionToExecute()
                    If objAction Is Nothing Then
                        If Not EndOfPass() Then Exit Do
                        Continue Do
                    End If

                    ' A breakpoint halts before its action; the action that a resumed run starts
                    ' with has been halted on already.
                    If Not blnFirstAction AndAlso objAction.Breakpoint AndAlso Not objAction.Disabled AndAlso
                       Not mobjRunSettings.IgnoreBreakpoints Then
                        RunState = FOXEnum.genmRunState.genRunStateHaltedUserAddedBreakpointToRunningCode
                        Call UpdateStatus("Halted on the breakpoint of " & ActionName(objAction))
                        Exit Do
                    End If
                    blnFirstAction = False

                    blnRan = True
                    If Not ExecuteAction(objAction) Then Exit Do

                    If blnSingleStep Then
                        If RunState = FOXEnum.genmRunState.genmRunStateStep Then
                            RunState = FOXEnum.genmRunState.genRunStateHaltedUserClickedSingleStep
                        End If
                        Exit Do
                    End If

                    Call WaitForRunSpeed()
                Loop

                If RunState = FOXEnum.genmRunState.genmRunStateStopped Then
                    ' A stopped run starts again at the top of the startup task.
                    Call StartFromTop()
                    mobjRunClock.Reset()
                    Call UpdateStatus("Stopped.")
                    RunState = FOXEnum.genmRunState.genRunStateReadyToRunNoError
                ElseIf RunState = FOXEnum.genmRunState.genmRunState_Pause Then
                    mobjRunClock.Stop()
                    If mobjRunSettings.BreakButtonClicked Then Call UpdateStatus("Paused.")
                End If
                ' The info panel shows where the run stands, however it ended (an error too).
                Call RaiseStats()
                ' The items view shows the values the run left (variables, the record).
                mobjSession.RequestRefreshView()
            Finally
                mblnRunning = False
                If blnSingleStep Then RaiseEvent ProcessSingleAction(False)
            End Try

            Return blnRan
        End Function

        ''' <summary>Pauses a run after its current action (the next action stays next).</summary>
        Public Sub PauseRun()
            If mblnRunning Then
                mobjRunSettings.BreakButtonClicked = True
                RunState = FOXEnum.genmRunState.genRunStateHaltedUserClickedBreakButton
            End If
        End Sub

        ''' <summary>Stops a run: a running one after its current action, a paused one at once.</summary>
        Public Sub StopRun()
            RunState = FOXEnum.genmRunState.genmRunStateStopped
            If Not mblnRunning Then
                Call StartFromTop()
                mobjRunClock.Reset()
                Call UpdateStatus("Stopped.")
                RunState = FOXEnum.genmRunState.genRunStateReadyToRunNoError
            End If
        End Sub

        ''' <summary>Puts the stack at the first action of the startup task (loop trackers cleared).</summary>
        Public Sub ResetToTopOfStartupTask()
            Call AttachProject()
            If mobjSession.Project Is Nothing OrElse mobjSession.Project.StartupTask Is Nothing Then Exit Sub
            mobjStack.ResetToTopOfStartupTask()
            mblnBeginPassPending = True
        End Sub

        ''' <summary>Turns "ignore breakpoints" on or off (the project keeps the setting).</summary>
        Public Sub ToggleIgnoreBreakpoints()
            mobjRunSettings.IgnoreBreakpoints = Not mobjRunSettings.IgnoreBreakpoints
            RaiseEvent IgnoreBreakpointsToggled()
        End Sub

#End Region

#Region "Preparation"
        ''' <summary>Hands the run's objects (stack, loop trackers, settings) to the session's project.</summary>
        Private Sub AttachProject()
            Dim objProject As FTScriptProject.CScriptProject = mobjSession.Project
            If objProject Is Nothing Then Exit Sub
            If objProject.RunSettings IsNot mobjRunSettings Then objProject.RunSettings = mobjRunSettings
            If objProject.Stack IsNot mobjStack Then objProject.Stack = mobjStack
            If objProject.LiveStack Is Nothing Then objProject.LiveStack = mobjStack
            If objProject.LoopTrackers IsNot mobjLoopTrackers Then objProject.LoopTrackers = mobjLoopTrackers
            If objProject.Variables Is Nothing Then objProject.Variables = New JalriRel.CVariables
            If objProject.LookupLists Is Nothing Then objProject.LookupLists = mobjSession.LookupLists
            mobjStack.ScriptProject = objProject
            mobjStack.SessionSettings = mobjSession.SessionSettings
            mobjStack.Diagnostics = mobjSession.Diag
            mobjLoopTrackers.ScriptProject = objProject
            mobjLoopTrackers.LookupLists = objProject.LookupLists
            mobjLoopTrackers.Diagnostics = mobjSession.Diag
        End Sub

        ''' <summary>
        ''' Joins the run settings, the token engine and the session's targets to the session's
        ''' project and services (each run does it first; the session calls it once its target exists).
        ''' </summary>
        Public Sub JoinSession()
            Dim objProject As FTScriptProject.CScriptProject = mobjSession.Project
            If objProject Is Nothing Then Exit Sub

            Call AttachProject()
            mobjRunSettings.Core = mobjSession.Core
            mobjRunSettings.Diagnostics = mobjSession.Diag

            If mobjEngine_Tokens Is Nothing Then mobjEngine_Tokens = New MeltaRia.CEngine_Tokens
            With mobjEngine_Tokens
                .Diagnostics = mobjSession.Diag
                .RunSettings = mobjRunSettings
                .SessionSettings = mobjSession.SessionSettings
                .CurrentUser = mobjSession.CurrentUser
                .ScriptProject = objProject
                .Variables = objProject.Variables
                .LookupLists = objProject.LookupLists
                .Engine_Database = mobjSession.DataEng
                .Engine_ScriptControl = mobjSession.Engine_ScriptControl
                .Stack = mobjStack
                .LoopTrackers = mobjLoopTrackers
                ' Setting the core makes this engine the one CCore.TranslateEntireString uses.
                If mobjSession.Core IsNot Nothing AndAlso mobjSession.Core.TokenEngine IsNot mobjEngine_Tokens Then .Core = mobjSession.Core
            End With

            ' Run VBScript goes through the same script control, its scripts seeing the project's variables.
            mobjEngine_ScriptControl = mobjSession.Engine_ScriptControl
            If mobjEngine_ScriptControl IsNot Nothing Then mobjEngine_ScriptControl.Variables = objProject.Variables

            If mobjSession.DataEng IsNot Nothing Then
                mobjSession.DataEng.RunSettings = mobjRunSettings
                If mobjSession.DataEng.SessionSettings Is Nothing Then mobjSession.DataEng.SessionSettings = mobjSession.SessionSettings
            End If

            If mobjSession.Target IsNot Nothing Then
                With mobjSession.Target
                    .Diagnostics = mobjSession.Diag
                    .RunSettings = mobjRunSettings
                    .SessionSettings = mobjSession.SessionSettings
                    .CurrentUser = mobjSession.CurrentUser
                    .ActionDefs = mobjSession.ActionDefs
                    .DataEng = mobjSession.DataEng
                    .Engine_Tokens = mobjEngine_Tokens
                    .Stack = mobjStack
                    .ScriptProject = objProject
                End With
                mobjEngine_Tokens.Target_Images = mobjSession.Target.Target_Images
            End If
        End Sub

        ''' <summary>Starts a new run: the stack at the top of the startup task, the counters at zero, the first record to run on.</summary>
        Private Sub StartFromTop()
            Call ResetToTopOfStartupTask()
            Call StartCounting()
        End Sub

        ''' <summary>
        ''' A pass begins at the top of the startup task: the task marked "before" in the items view
        ''' (project property PROJECTBEFORETASK) runs first, as a level on top of the startup task.
        ''' </summary>
        Private Sub BeginPass()
            mblnBeginPassPending = False
            mblnAfterTaskDone = False
            Dim objTask As FTScriptProject.CTask = FlaggedTask(FOXControls.ucItemsView.PROJECT_PROPERTY_BEFORETASK)
            If objTask Is Nothing Then Exit Sub
            Dim objTop As FTScriptProject.CStackItem = mobjStack.GetTopStackItem()
            ' Only a run from the top of the startup task (not "go here" elsewhere) starts with the before task.
            If objTop Is Nothing OrElse objTop.ActionPointer <> 1 OrElse mobjStack.StackItems.Count <> 1 Then Exit Sub
            If Not String.Equals(objTop.TaskName, mobjSession.Project.StartupTask.TaskName, StringComparison.OrdinalIgnoreCase) Then Exit Sub
            ' The startup level waits before its first line; when the before task ends the stack moves it to line 1.
            objTop.ActionPointer = 0
            mobjStack.AddTopStackItem(objTask.TaskName, 1, True)
        End Sub

        ''' <summary>The task a project property names as before/after task, when it exists, has actions and is not the startup task.</summary>
        Private Function FlaggedTask(ByVal strProperty As String) As FTScriptProject.CTask
            Dim objProject As FTScriptProject.CScriptProject = mobjSession.Project
            If objProject Is Nothing OrElse objProject.ProjectProperties Is Nothing Then Return Nothing
            If Not objProject.ProjectProperties.PropertyExists(strProperty) Then Return Nothing
            Dim objValue As Object = objProject.ProjectProperties.Value(strProperty)
            Dim strName As String = If(objValue Is Nothing OrElse IsDBNull(objValue), String.Empty, CStr(objValue))
            If strName = String.Empty OrElse Not objProject.TaskExists(strName) Then Return Nothing
            Dim objTask As FTScriptProject.CTask = objProject.Task(strName)
            If objTask Is Nothing OrElse objTask.ActionCount = 0 Then Return Nothing
            If objProject.StartupTask IsNot Nothing AndAlso objTask Is objProject.StartupTask Then Return Nothing
            Return objTask
        End Function

        ''' <summary>A new run: the counters at zero and, for a run per record, the first record that is turned on.</summary>
        Private Sub StartCounting()
            mintPassesCompleted = 0
            mobjRunClock.Reset()
            Call RaiseStats()
            If RunsPerRecord() Then Call MoveToFirstRecordToRun()
        End Sub

        ''' <summary>True while a run is paused or halted (pause, breakpoint, a step): the next run goes on from there.</summary>
        Public Function IsHalted() As Boolean
            Select Case RunState
                Case FOXEnum.genmRunState.genmRunState_Pause, FOXEnum.genmRunState.genRunStateHaltedUserClickedSingleStep
                    Return True
                Case Else
                    Return False
            End Select
        End Function
#End Region

#Region "Passes and records"
        ''' <summary>True when the run goes once per data record (a data source is open and the repeat option says so).</summary>
        Private Function RunsPerRecord() As Boolean
            Return mobjRunSettings.Repeat AndAlso mobjRunSettings.RepeatOption = FOXEnum.genmRunRepeatOpt.PerDatabaseRec AndAlso
                   mobjSession.DataEng IsNot Nothing AndAlso mobjSession.DataEng.IsOpen
        End Function

        ''' <summary>Moves to the first record that is turned on (records turned off are skipped).</summary>
        Private Function MoveToFirstRecordToRun() As Boolean
            Dim objData As JalriRel.CEngine_Database = mobjSession.DataEng
            objData.MoveFirst(True)
            If Not IsRecordTurnedOff() Then Return True
            Return objData.FindNextUnmarkedRecord(objData.RecordCount, True)
        End Function

        Private Function IsRecordTurnedOff() As Boolean
            Dim objData As JalriRel.CEngine_Database = mobjSession.DataEng
            If objData.FieldValIsNull("ADDED") Then Return False
            Return CStr(objData.FieldVal("ADDED")).Trim.ToUpper = "A"
        End Function

        ''' <summary>
        ''' The startup task ran to its end. Returns True when another pass follows (repeat count,
        ''' repeat forever, or the next record that is turned on), False when the run finished.
        ''' </summary>
        Private Function EndOfPass() As Boolean
            Dim blnAnotherPass As Boolean = False
            Dim objData As JalriRel.CEngine_Database = mobjSession.DataEng

            ' The startup task is done: the task marked "after" (PROJECTAFTERTASK) runs before the pass counts.
            If Not mblnAfterTaskDone Then
                mblnAfterTaskDone = True
                Dim objAfterTask As FTScriptProject.CTask = FlaggedTask(FOXControls.ucItemsView.PROJECT_PROPERTY_AFTERTASK)
                If objAfterTask IsNot Nothing Then
                    mobjStack.ClearStack()
                    mobjStack.AddTopStackItem(objAfterTask.TaskName, 1, True)
                    Return True
                End If
            End If

            mintPassesCompleted += 1

            If mobjRunSettings.Repeat Then
                Select Case mobjRunSettings.RepeatOption
                    Case FOXEnum.genmRunRepeatOpt.Unlimited
                        blnAnotherPass = True
                    Case FOXEnum.genmRunRepeatOpt.Limit
                        blnAnotherPass = mintPassesCompleted < Math.Max(1, mobjRunSettings.RepeatLimit)
                    Case FOXEnum.genmRunRepeatOpt.PerDatabaseRec
                        If RunsPerRecord() Then
                            ' The record just run on is done: it is turned off, and the run goes on
                            ' with the next record that is still on.
                            objData.MarkRecords(objData.CurRecPtr)
                            blnAnotherPass = objData.FindNextUnmarkedRecord(objData.RecordCount, True)
                        End If
                End Select
            End If

            Call RaiseStats()

            If blnAnotherPass Then
                mobjStack.ResetToTopOfStartupTask()
                Call BeginPass()
                Return True
            End If

            mobjRunClock.Stop()
            Call UpdateStatus("Finished.")
            RunState = FOXEnum.genmRunState.genRunStateFinished
            mobjStack.ResetToTopOfStartupTask()
            Return False
        End Function

        Private Sub RaiseStats()
            Dim dblSeconds As Double = mobjRunClock.Elapsed.TotalSeconds
            Dim intRemaining As Integer = -1

            If mobjRunSettings.Repeat Then
                Select Case mobjRunSettings.RepeatOption
                    Case FOXEnum.genmRunRepeatOpt.Limit
                        intRemaining = Math.Max(0, Math.Max(1, mobjRunSettings.RepeatLimit) - mintPassesCompleted)
                    Case FOXEnum.genmRunRepeatOpt.PerDatabaseRec
                        If RunsPerRecord() Then intRemaining = mobjSession.DataEng.UnmarkedRecords()
                End Select
            Else
                intRemaining = If(mintPassesCompleted > 0, 0, 1)
            End If

            RaiseEvent UpdateStatRecordsCompleted(CStr(mintPassesCompleted))
            RaiseEvent UpdateStatRecordsRemaining(If(intRemaining < 0, "-", CStr(intRemaining)))
            RaiseEvent UpdateStatTimeElapsed(FormatSeconds(dblSeconds))
            If mintPassesCompleted > 0 Then
                Dim dblPerPass As Double = dblSeconds / mintPassesCompleted
                RaiseEvent UpdateStatAverageSpeed(dblPerPass.ToString("0.00") & " s")
                RaiseEvent UpdateStatPerMinute(If(dblPerPass > 0, (60 / dblPerPass).ToString("0.0"), "-"))
                If intRemaining >= 0 Then
                    RaiseEvent UpdateStatTimeRemaining(FormatSeconds(dblPerPass * intRemaining))
                    RaiseEvent UpdateStatCompletionTime(Now.AddSeconds(dblPerPass * intRemaining).ToString("T"))
                Else
                    RaiseEvent UpdateStatTimeRemaining("-")
                    RaiseEvent UpdateStatCompletionTime("-")
                End If
            Else
                RaiseEvent UpdateStatAverageSpeed("-")
                RaiseEvent UpdateStatPerMinute("-")
                RaiseEvent UpdateStatTimeRemaining("-")
                RaiseEvent UpdateStatCompletionTime("-")
            End If
        End Sub

        Private Shared Function FormatSeconds(ByVal dblSeconds As Double) As String
            Return TimeSpan.FromSeconds(Math.Round(dblSeconds)).ToString("c")
        End Function

        ''' <summary>Waits between actions as the run speed asks, handing window messages on meanwhile.</summary>
        Private Sub WaitForRunSpeed()
            Dim intDelay As Integer = (mintMAX_SPEED - Math.Min(mintMAX_SPEED, mobjRunSettings.RunSpeed)) * mintDELAY_PER_SPEED_STEP_MS
            If intDelay > 0 Then Call PumpFor(intDelay)
        End Sub

        ''' <summary>Hands window messages on for a time; ends early when the run is paused or stopped.</summary>
        Private Sub PumpFor(ByVal intMilliseconds As Integer)
            Dim objClock As Stopwatch = Stopwatch.StartNew()
            Do While objClock.ElapsedMilliseconds < intMilliseconds
                Application.DoEvents()
                If RunState = FOXEnum.genmRunState.genmRunStateStopped OrElse RunState = FOXEnum.genmRunState.genmRunState_Pause Then Exit Do
                Threading.Thread.Sleep(10)
            Loop
        End Sub
#End Region

#Region "Actions"
        ''' <summary>
        ''' Carries out one action and moves the stack on. False ends the run loop (the run halted
        ''' on an error, or an Exit / End action ended it).
        ''' </summary>
        Private Function ExecuteAction(ByVal objAction As FTScriptProject.CAction) As Boolean
            Dim objTopItem As FTScriptProject.CStackItem = mobjStack.GetTopStackItem()
            Dim strTaskName As String = objTopItem.TaskName
            Dim intLine As Integer = objTopItem.ActionPointer
            Dim objTask As FTScriptProject.CTask = mobjSession.Project.Task(strTaskName)
            Dim intJumpTo As Integer = 0
            Dim blnStackChanged As Boolean = False
            Dim strError As String = String.Empty
            Dim blnOk As Boolean = True
            Dim venmBlockedFeature As FOXEnum.genmBlockableFeatures = FOXEnum.genmBlockableFeatures.None

            RaiseEvent ActionExecuting(objAction, strTaskName, intLine)
            Call UpdateStatus(ActionName(objAction) & " (" & strTaskName & ", " & CStr(intLine) & ")")
            mobjRunSettings.Error_Action.ClearError()

            If objAction.Disabled Then
                ' A disabled action is passed over.
            ElseIf mobjSession.Project.IsActionBlocked(objAction, venmBlockedFeature) Then
                ' The licence does not allow this action: the edition's message is shown and the run stops.
                If mobjSession.Project.EditionInfo IsNot Nothing Then mobjSession.Project.EditionInfo.ShowBlockedFeatureMsg(venmBlockedFeature, ActionName(objAction))
                Call ReportError(objAction, "Your edition does not allow the action " & ActionName(objAction))
                RunState = FOXEnum.genmRunState.genmRunStateStopped
                Return False
            Else
                Try
                    blnOk = DispatchAction(objAction, objTask, intLine, intJumpTo, blnStackChanged, strError)
                Catch ex As Exception
                    blnOk = False
                    strError = ex.Message
                End Try
                If (blnOk OrElse strError = "") AndAlso mobjRunSettings.Error_Action.ErrorOccurred Then
                    blnOk = False
                    strError = ActionErrorText()
                End If
            End If

            If RunState = FOXEnum.genmRunState.genmRunStateStopped Then Return False

            If Not blnOk Then
                Return HandleActionError(objAction, strError)
            End If

            If blnStackChanged Then
                ' The action put another task on the stack or took one off; the stack is at its
                ' next action already.
                If mobjStack.IsEmpty Then Return EndOfPass()
                Return True
            End If

            If intJumpTo > 0 Then
                Call JumpTo(intJumpTo)
                Return True
            End If

            If Not mobjStack.SetNextActionToExecute() Then
                Return EndOfPass()
            End If
            Return True
        End Function

        ''' <summary>Moves the top level's pointer to a line of its task.</summary>
        Private Sub JumpTo(ByVal intLine As Integer)
            mobjStack.GetTopStackItem().ActionPointer = intLine
        End Sub

        ''' <summary>Hands one action to the code that carries it out. False with strError when it failed.</summary>
        Private Function DispatchAction(ByVal objAction As FTScriptProject.CAction, ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer,
                                        ByRef intJumpTo As Integer, ByRef blnStackChanged As Boolean, ByRef strError As String) As Boolean
            Dim objTarget As FTTarget.CTarget = mobjSession.Target

            Select Case objAction.ActionType
                ' ---- Flow ----
                Case FOXEnum.genmAction.actNote, FOXEnum.genmAction.actEndIf, FOXEnum.genmAction.actEndTask,
                     FOXEnum.genmAction.genmActionLabel
                    Return True

                Case FOXEnum.genmAction.actIf
                    Dim blnResult As Boolean
                    If Not EvaluateCondition(objAction, blnResult, strError) Then Return False
                    If Not blnResult Then intJumpTo = NextIfBranch(objTask, intLine, objAction)
                    Return True

                Case FOXEnum.genmAction.ElseIf_
                    ' Reached from the branch above it: that branch ran, so the If is done.
                    intJumpTo = IfComponentLine(objTask, intLine, objAction, FOXEnum.genmAction.actEndIf) + 1
                    Return True

                Case FOXEnum.genmAction.actElse
                    intJumpTo = IfComponentLine(objTask, intLine, objAction, FOXEnum.genmAction.actEndIf) + 1
                    Return True

                Case FOXEnum.genmAction.actLoop
                    Return StartLoop(objAction, objTask, intLine, intJumpTo, strError)

                Case FOXEnum.genmAction.actEndLoop
                    Call EndLoop(objAction, objTask, intLine, intJumpTo)
                    Return True

                Case FOXEnum.genmAction.actNextLoop
                    intJumpTo = EnclosingLoopEnd(objTask, intLine)
                    If intJumpTo = 0 Then intJumpTo = intLine + 1
                    Return True

                Case FOXEnum.genmAction.actExitLoop
                    Call ExitLoop(objTask, intLine, intJumpTo)
                    Return True

                Case FOXEnum.genmAction.actExitAllLoops
                    Dim intEnd As Integer = intLine
                    Do
                        Dim intNext As Integer = 0
                        Call ExitLoop(objTask, intEnd, intNext)
                        If intNext = 0 OrElse intNext = intEnd + 1 Then Exit Do
                        intEnd = intNext
                        intJumpTo = intNext
                    Loop
                    Return True

                Case FOXEnum.genmAction.actRestartLoop
                    Dim intStart As Integer = EnclosingLoopStart(objTask, intLine)
                    If intStart > 0 Then
                        Dim objTracker As FTScriptProject.CLoopTracker = TrackerFor(objTask.Action(intStart))
                        If objTracker IsNot Nothing Then objTracker.Iteration = objTracker.Start
                        intJumpTo = intStart + 1
                    End If
                    Return True

                Case FOXEnum.genmAction.actRunTask
                    Dim strTaskName As String = Translate(PropText(objAction, "TASKNAME"))
                    If Not mobjSession.Project.TaskExists(strTaskName) Then
                        strError = "There is no task named " & strTaskName
                        Return False
                    End If
                    mobjStack.AddTopStackItem(mobjSession.Project.Task(strTaskName).TaskName, 1, True)
                    blnStackChanged = True
                    Return True

                Case FOXEnum.genmAction.genmActionExitTask
                    ' Leaves the running task: its level comes off the stack and the task that
                    ' called it goes on after the call.
                    mobjStack.RemoveTopStackItem(True)
                    If Not mobjStack.IsEmpty Then mobjStack.SetNextActionToExecute()
                    blnStackChanged = True
                    Return True

                Case FOXEnum.genmAction.actSetVariable
                    Return SetVariable(objAction, strError)

                Case FOXEnum.genmAction.genmActionDelay
                    Dim dblSeconds As Double = Val(Translate(PropText(objAction, "SECONDS")))
                    Dim dblMilliseconds As Double = Val(Translate(PropText(objAction, "MILLISECONDS")))
                    Call PumpFor(CInt(dblSeconds * 1000 + dblMilliseconds))
                    Return True

                ' ---- Prompts ----
                Case FOXEnum.genmAction.actShowPrompt
                    Return ShowPrompt(objAction, strError)

                Case FOXEnum.genmAction.actFilePrompt, FOXEnum.genmAction.actFolderPrompt
                    Return ShowFileFolderPrompt(objAction, strError)

                Case FOXEnum.genmAction.actQuestion
                    Dim strAnswer As String = String.Empty
                    If objTarget Is Nothing Then Return NoExecutor(objAction, strError)
                    If Not objTarget.Target_Prompts.Execute_Question(objAction, strAnswer, strError) Then Return False
                    Call StoreIn(PropText(objAction, "SAVEANSWERTO"), strAnswer)
                    Return True
            End Select

            ' ---- The other groups, each in a file of its own (CRun.<group>.vb): Nothing when the kind is not theirs ----
            Dim blnDispatched As Boolean? = DispatchTargetAction(objAction, objTask, intLine, intJumpTo, blnStackChanged, strError)
            If Not blnDispatched.HasValue Then blnDispatched = DispatchWindowAction(objAction, objTask, intLine, intJumpTo, blnStackChanged, strError)
            If Not blnDispatched.HasValue Then blnDispatched = DispatchGeneralAction(objAction, objTask, intLine, intJumpTo, blnStackChanged, strError)
            If Not blnDispatched.HasValue Then blnDispatched = DispatchFeedbackAction(objAction, objTask, intLine, intJumpTo, blnStackChanged, strError)
            If blnDispatched.HasValue Then Return blnDispatched.Value

            Return NoExecutor(objAction, strError)
        End Function

        ''' <summary>An action kind the program holds no executor for: reported as an unknown action.</summary>
        Private Function NoExecutor(ByVal objAction As FTScriptProject.CAction, ByRef strError As String) As Boolean
            mobjRunSettings.Error_Action.SetError(FOXEnum.genmActionErrorType.AET_ActionProcessingError, MethodBase.GetCurrentMethod(), ActionName(objAction))
            strError = "Foxtrot cannot run this action here: " & ActionName(objAction)
            Return False
        End Function

#End Region

#Region "Flow: If"
        ''' <summary>Evaluates an If action's ITEMA OPERATOR ITEMB (tokens translated; numeric or text as COMPARISONTYPE says).</summary>
        Private Function EvaluateCondition(ByVal objAction As FTScriptProject.CAction, ByRef blnResult As Boolean, ByRef strError As String) As Boolean
            Dim strA As String = Translate(PropText(objAction, "ITEMA"))
            Dim strB As String = Translate(PropText(objAction, "ITEMB"))
            Dim strOperator As String = PropText(objAction, "OPERATOR").Trim.ToUpper
            Dim strType As String = PropText(objAction, "COMPARISONTYPE").Trim.ToUpper
            Dim blnNumeric As Boolean
            Dim intCompare As Integer

            If CBool(PropValue(objAction, "INTERACTIVE", False)) Then
                ' Conditions on a target ("the target is found" ...) are not held by the program.
                Return NoExecutor(objAction, strError)
            End If

            If mobjRunSettings.Error_Action.ErrorOccurred Then
                strError = ActionErrorText()
                Return False
            End If

            blnNumeric = (strType = "NUMERIC") OrElse ((strType = "AUTO" OrElse strType = "") AndAlso IsNumeric(strA) AndAlso IsNumeric(strB))
            If blnNumeric Then
                intCompare = Val(strA).CompareTo(Val(strB))
            ElseIf strType = "CASE SENSITIVE" OrElse strType = "TEXT (CASE SENSITIVE)" Then
                intCompare = String.CompareOrdinal(strA, strB)
            Else
                intCompare = String.Compare(strA, strB, StringComparison.OrdinalIgnoreCase)
            End If

            Select Case strOperator
                Case "IS EQUAL TO", "EQUALS", "=", "IS"
                    blnResult = (intCompare = 0)
                Case "IS NOT EQUAL TO", "DOES NOT EQUAL", "<>", "IS NOT"
                    blnResult = (intCompare <> 0)
                Case "IS GREATER THAN", ">"
                    blnResult = (intCompare > 0)
                Case "IS LESS THAN", "<"
                    blnResult = (intCompare < 0)
                Case "IS GREATER THAN OR EQUAL TO", ">="
                    blnResult = (intCompare >= 0)
                Case "IS LESS THAN OR EQUAL TO", "<="
                    blnResult = (intCompare <= 0)
                Case "CONTAINS"
                    blnResult = strA.IndexOf(strB, StringComparison.OrdinalIgnoreCase) >= 0
                Case "DOES NOT CONTAIN"
                    blnResult = strA.IndexOf(strB, StringComparison.OrdinalIgnoreCase) < 0
                Case "BEGINS WITH", "STARTS WITH"
                    blnResult = strA.StartsWith(strB, StringComparison.OrdinalIgnoreCase)
                Case "ENDS WITH"
                    blnResult = strA.EndsWith(strB, StringComparison.OrdinalIgnoreCase)
                Case "IS BLANK"
                    blnResult = (strA.Trim = "")
                Case "IS NOT BLANK"
                    blnResult = (strA.Trim <> "")
                Case "IS NUMERIC"
                    blnResult = IsNumeric(strA)
                Case "IS NOT NUMERIC"
                    blnResult = Not IsNumeric(strA)
                Case Else
                    strError = "Unknown comparison: " & PropText(objAction, "OPERATOR")
                    Return False
            End Select
            Return True
        End Function

        ''' <summary>Where a false If or ElseIf goes: the next ElseIf or Else of the same If (after it for Else), else after its End If.</summary>
        Private Function NextIfBranch(ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer, ByVal objIfAction As FTScriptProject.CAction) As Integer
            Dim strGUID As String = PropText(objIfAction, "IFGUID")
            For intIndex As Integer = intLine + 1 To objTask.ActionCount
                Dim objAction As FTScriptProject.CAction = objTask.Action(intIndex)
                If PropText(objAction, "IFGUID") = strGUID AndAlso strGUID <> "" Then
                    Select Case objAction.ActionType
                        Case FOXEnum.genmAction.ElseIf_
                            Return intIndex ' the ElseIf tests its own condition
                        Case FOXEnum.genmAction.actElse, FOXEnum.genmAction.actEndIf
                            Return intIndex + 1
                    End Select
                End If
            Next
            Return objTask.ActionCount
        End Function

        ''' <summary>The line of the If component of a kind (End If ...) that belongs with the action at intLine.</summary>
        Private Function IfComponentLine(ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer, ByVal objComponent As FTScriptProject.CAction,
                                         ByVal venmKind As FOXEnum.genmAction) As Integer
            Dim strGUID As String = PropText(objComponent, "IFGUID")
            For intIndex As Integer = intLine + 1 To objTask.ActionCount
                Dim objAction As FTScriptProject.CAction = objTask.Action(intIndex)
                If objAction.ActionType = venmKind AndAlso PropText(objAction, "IFGUID") = strGUID Then Return intIndex
            Next
            Return intLine
        End Function
#End Region

#Region "Flow: loops"
        Private Function LoopGUIDOf(ByVal objAction As FTScriptProject.CAction) As String
            Return PropText(objAction, "LOOPGUID").ToUpper
        End Function

        Private Function TrackerFor(ByVal objLoopAction As FTScriptProject.CAction) As FTScriptProject.CLoopTracker
            Dim intLevel As Integer = mobjStack.StackItems.StackCount
            Return mobjLoopTrackers.ItemByGUIDStackLevel(LoopGUIDOf(objLoopAction), intLevel)
        End Function

        Private Function LoopEndLine(ByVal objTask As FTScriptProject.CTask, ByVal intStartLine As Integer) As Integer
            Dim strGUID As String = LoopGUIDOf(objTask.Action(intStartLine))
            For intIndex As Integer = intStartLine + 1 To objTask.ActionCount
                Dim objAction As FTScriptProject.CAction = objTask.Action(intIndex)
                If objAction.ActionType = FOXEnum.genmAction.actEndLoop AndAlso LoopGUIDOf(objAction) = strGUID Then Return intIndex
            Next
            Return 0
        End Function

        Private Function LoopStartLine(ByVal objTask As FTScriptProject.CTask, ByVal intEndLine As Integer) As Integer
            Dim strGUID As String = LoopGUIDOf(objTask.Action(intEndLine))
            For intIndex As Integer = intEndLine - 1 To 1 Step -1
                Dim objAction As FTScriptProject.CAction = objTask.Action(intIndex)
                If objAction.ActionType = FOXEnum.genmAction.actLoop AndAlso LoopGUIDOf(objAction) = strGUID Then Return intIndex
            Next
            Return 0
        End Function

        ''' <summary>The start line of the innermost loop around intLine (0 when none).</summary>
        Private Function EnclosingLoopStart(ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer) As Integer
            For intIndex As Integer = intLine - 1 To 1 Step -1
                If objTask.Action(intIndex).ActionType = FOXEnum.genmAction.actLoop Then
                    If LoopEndLine(objTask, intIndex) > intLine Then Return intIndex
                End If
            Next
            Return 0
        End Function

        Private Function EnclosingLoopEnd(ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer) As Integer
            Dim intStart As Integer = EnclosingLoopStart(objTask, intLine)
            If intStart = 0 Then Return 0
            Return LoopEndLine(objTask, intStart)
        End Function

        ''' <summary>A loop is entered: its tracker is made from the loop's settings; a loop that runs no pass is passed over.</summary>
        Private Function StartLoop(ByVal objAction As FTScriptProject.CAction, ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer,
                                   ByRef intJumpTo As Integer, ByRef strError As String) As Boolean
            Dim objTracker As FTScriptProject.CLoopTracker = TrackerFor(objAction)
            If objTracker IsNot Nothing Then mobjLoopTrackers.Remove(objTracker)
            objTracker = mobjLoopTrackers.AddLoopTracker(objAction, False)
            If objTracker Is Nothing Then
                ' No pass to run (an empty list, a count below one): go on after the loop.
                Dim intEnd As Integer = LoopEndLine(objTask, intLine)
                If intEnd = 0 Then
                    strError = "The loop has no end."
                    Return False
                End If
                intJumpTo = intEnd + 1
            End If
            Return True
        End Function

        ''' <summary>The end of a loop's pass: back to the top of the loop for the next pass, or on after the loop.</summary>
        Private Sub EndLoop(ByVal objAction As FTScriptProject.CAction, ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer, ByRef intJumpTo As Integer)
            Dim objTracker As FTScriptProject.CLoopTracker = TrackerFor(objAction)
            Dim intStart As Integer
            If objTracker Is Nothing Then Exit Sub

            objTracker.LoopHitCount += 1
            If objTracker.IsInfinite OrElse objTracker.Iteration < objTracker.TotalIterations Then
                objTracker.Iteration += If(objTracker.Increment > 0, objTracker.Increment, 1)
                If objTracker.IsInfinite OrElse objTracker.Iteration <= objTracker.TotalIterations Then
                    intStart = LoopStartLine(objTask, intLine)
                    If intStart > 0 Then
                        intJumpTo = intStart + 1
                        Exit Sub
                    End If
                End If
            End If
            mobjLoopTrackers.Remove(objTracker)
        End Sub

        Private Sub ExitLoop(ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer, ByRef intJumpTo As Integer)
            Dim intStart As Integer = EnclosingLoopStart(objTask, intLine)
            If intStart = 0 Then Exit Sub
            Dim objTracker As FTScriptProject.CLoopTracker = TrackerFor(objTask.Action(intStart))
            If objTracker IsNot Nothing Then mobjLoopTrackers.Remove(objTracker)
            intJumpTo = LoopEndLine(objTask, intStart) + 1
        End Sub
#End Region

#Region "Data and prompts"
        ''' <summary>A variable's name as an action holds it: bare, or as its token [%Name] (a field's: [!Name]).</summary>
        Private Shared Function VariableName(ByVal strName As String, Optional ByVal strTokenStart As String = "[%") As String
            strName = strName.Trim
            If strName.StartsWith(strTokenStart) AndAlso strName.EndsWith("]") Then strName = strName.Substring(2, strName.Length - 3)
            Return strName
        End Function

        Private Function SetVariable(ByVal objAction As FTScriptProject.CAction, ByRef strError As String) As Boolean
            Dim strName As String = VariableName(PropText(objAction, "VARIABLE"))
            Dim strValue As String = Translate(PropText(objAction, "VALUE"))
            If mobjRunSettings.Error_Action.ErrorOccurred Then
                strError = ActionErrorText()
                Return False
            End If
            If Not mobjSession.Project.Variables.VariableExists(strName) Then
                mobjRunSettings.Error_Action.SetError(FOXEnum.genmActionErrorType.VariableNotExist, MethodBase.GetCurrentMethod(), strName)
                strError = ActionErrorText()
                Return False
            End If
            Return mobjSession.Project.Variables.SetVariableValue(strName, strValue, False)
        End Function

        ''' <summary>Asks the user for a value (the main window shows the prompt) and keeps the answer in the variables the action names.</summary>
        Private Function ShowPrompt(ByVal objAction As FTScriptProject.CAction, ByRef strError As String) As Boolean
            Dim strValue As String = String.Empty
            Dim venmResponse As FOXEnum.genmMsgBoxResult = FOXEnum.genmMsgBoxResult.mmrCancel
            If Not mobjSession.RequestPrompt(objAction, strValue, venmResponse) Then
                Return NoExecutor(objAction, strError)
            End If
            Call StoreIn(PropText(objAction, "PROMPTSENDINPUTTO"), strValue)
            Call StoreIn(PropText(objAction, "PROMPTSENDRESPONSETO"), If(venmResponse = FOXEnum.genmMsgBoxResult.mmrOK, "OK", "Cancel"))
            Return True
        End Function

        Private Function ShowFileFolderPrompt(ByVal objAction As FTScriptProject.CAction, ByRef strError As String) As Boolean
            Dim strSelection As String = String.Empty
            ' A cancelled prompt hands back nothing, and the variable is emptied.
            Call mobjSession.RequestFileFolderPrompt(objAction, strSelection)
            Call StoreIn(PropText(objAction, "FILEFOLDERPROMPT_SAVEPATHTO"), strSelection)
            Return True
        End Function

        Private Sub StoreIn(ByVal strVariable As String, ByVal strValue As String)
            strVariable = VariableName(strVariable)
            If strVariable = "" Then Exit Sub
            With mobjSession.Project.Variables
                If Not .VariableExists(strVariable) Then .AddVariableByName(strVariable, FOXEnum.genmVariableDataType.Str, "")
                .SetVariableValue(strVariable, strValue, False)
            End With
        End Sub
#End Region

#Region "Errors"
        ''' <summary>
        ''' An action failed. The action's own error handling decides: go on with the next action,
        ''' or stop — unless the botflow has an error task, which then runs.
        ''' </summary>
        Private Function HandleActionError(ByVal objAction As FTScriptProject.CAction, ByVal strError As String) As Boolean
            Dim objErrorTask As FTScriptProject.CTask = mobjSession.Project.ErrorTask
            Dim objTop As FTScriptProject.CStackItem

            Call ReportError(objAction, strError)

            If objAction.ErrorHandlingType = FOXEnum.genmActionErrorHandlingOptions.[Continue] Then
                If Not mobjStack.SetNextActionToExecute() Then Return EndOfPass()
                Return True
            End If

            objTop = mobjStack.GetTopStackItem()
            If objErrorTask IsNot Nothing AndAlso objErrorTask.ActionCount > 0 AndAlso
               Not String.Equals(objTop.TaskName, objErrorTask.TaskName, StringComparison.OrdinalIgnoreCase) Then
                ' The error task runs in place of the rest of the botflow (Resume Script can go back).
                Call KeepErrorPosition()
                mobjStack.ClearStack()
                mobjStack.AddTopStackItem(objErrorTask.TaskName, 1, True)
                Call UpdateStatus("Running the error task " & objErrorTask.TaskName)
                Return True
            End If

            RunState = FOXEnum.genmRunState.GenError
            mobjRunClock.Stop()
            Return False
        End Function

        Private Sub ReportError(ByVal objAction As FTScriptProject.CAction, ByVal strError As String)
            mstrLastError = strError
            Call UpdateStatus(strError)
            If mobjSession.Diag IsNot Nothing AndAlso mobjSession.Diag.IsTraceOn Then
                mobjSession.Diag.AddTraceItem(MethodBase.GetCurrentMethod(), "Action failed: " & ActionName(objAction) & ": " & strError, 0, 0, True)
            End If
            RaiseEvent ActionFailed(objAction, strError)
        End Sub

        Private Function ActionErrorText() As String
            With mobjRunSettings.Error_Action
                Dim strText As String = .ActionErrorType.ToString
                If .ErrorDesc <> "" Then strText = .ErrorDesc
                If .ExtraErrorInfo <> "" Then strText &= ": " & .ExtraErrorInfo
                Return strText
            End With
        End Function
#End Region

#Region "Helpers"
        Private Function Translate(ByVal strText As String) As String
            ' A token error of the action's earlier text stands (the token engine clears it when it starts).
            If mobjRunSettings.Error_Action.ErrorOccurred Then Return String.Empty
            If strText = "" OrElse mobjSession.Core Is Nothing Then Return strText
            Return mobjSession.Core.TranslateEntireString(strText)
        End Function

        Private Shared Function PropValue(ByVal objAction As FTScriptProject.CAction, ByVal strName As String, ByVal objDefault As Object) As Object
            If Not objAction.ExtProp.PropertyExists(strName) Then Return objDefault
            Dim objValue As Object = objAction.ExtProp.Value(strName)
            If objValue Is Nothing OrElse IsDBNull(objValue) Then Return objDefault
            Return objValue
        End Function

        Private Shared Function PropText(ByVal objAction As FTScriptProject.CAction, ByVal strName As String) As String
            Return CStr(PropValue(objAction, strName, String.Empty))
        End Function

        Private Function ActionName(ByVal objAction As FTScriptProject.CAction) As String
            Dim strName As String = String.Empty
            If mobjSession.ActionDefs IsNot Nothing Then strName = mobjSession.ActionDefs.RetrieveActionNameFromActionType(objAction.ActionType)
            If strName = "" Then strName = objAction.ActionType.ToString
            Return strName
        End Function

        Private Sub UpdateStatus(ByVal strText As String)
            RaiseEvent UpdateExecutionStatusEvent(strText)
        End Sub
#End Region

#Region "Stack and settings events"
        Private Sub mobjRunSettings_RunStateChangedEvent(ByVal venmRunState As FOXEnum.genmRunState) Handles mobjRunSettings.RunStateChangedEvent
            RaiseEvent RunStateChanged(venmRunState)
        End Sub

        Private Sub mobjRunSettings_FullSpeedLockEvent(ByVal blnFullSpeedLock As Boolean) Handles mobjRunSettings.FullSpeedLockEvent
            RaiseEvent FullSpeedLock(blnFullSpeedLock)
        End Sub

        Private Sub mobjRunSettings_UpdateExecutionStatusEvent(ByVal strUpdate As String) Handles mobjRunSettings.UpdateExecutionStatusEvent
            RaiseEvent UpdateExecutionStatusEvent(strUpdate)
        End Sub

        ''' <summary>
        ''' "Go here" in the task editor while a run is under way: the top level's pointer moves to
        ''' the editor's current action (the loops jumped in or out of follow), or the stack starts
        ''' over at the editor's task.
        ''' </summary>
        Private Sub mobjStack_HandleStackJumpEvent(ByVal blnUpdateUI As Boolean, ByVal blnShowInsertionHighlight As Boolean) Handles mobjStack.HandleStackJumpEvent
            Dim objTask As FTScriptProject.CTask = mobjSession.Project.CurrentTask
            Dim objTop As FTScriptProject.CStackItem = mobjStack.GetTopStackItem()
            If objTask Is Nothing Then Exit Sub
            If objTop IsNot Nothing AndAlso String.Equals(objTop.TaskName, objTask.TaskName, StringComparison.OrdinalIgnoreCase) Then
                mobjLoopTrackers.HandleLoopJump(objTop.ActionPointer, objTask.ActionPointer)
                objTop.ActionPointer = objTask.ActionPointer
            Else
                mobjStack.ClearStack()
                mobjStack.AddTopStackItem(objTask.TaskName, objTask.ActionPointer, False)
            End If
        End Sub
#End Region

        Public Sub Dispose() Implements IDisposable.Dispose
            If mblnDisposed Then Exit Sub
            mblnDisposed = True
            mobjEngine_Tokens = Nothing
            mobjSession = Nothing
        End Sub

    End Class

End Namespace
