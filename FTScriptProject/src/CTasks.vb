''' <summary>
''' COM clients reach tasks by their trimmed name, which is the collection key. The current, startup
''' and error tasks are held by name only. Their getters return Nothing once that name no longer
''' resolves to a task.
''' </summary>
<ComClass()> _
Public Class CTasks
    Inherits FTCollection.CGeneric_Collection

#Region "Member Variables"

    '-- Member variables that are passed in from owner of this object.
    '-----------------------------------------------------------------
    Private mobjDirty As JalriRel.CDirty
    Private mobjDiagnostics As EvlaRo.CDiag

    '-- Member variables used internally and NOT passed in.
    '--------------------------------------------------------
    Private mstrCurTaskName As String
    Private mstrStartupTaskName As String
    Private mstrErrorTaskName As String

#End Region

#Region "COM Interop Component Events Interface"

    ''' <summary>
    ''' Before/After events are raised only when the caller passes the raise flag. FTError is raised
    ''' whatever the flag.
    ''' </summary>
    Public Event BeforeAddTask(ByVal strTaskName As String, ByVal venmTaskType As GalvoTra.genmTaskType)
    Public Event AfterAddTask(ByVal objTask As CTask)
    Public Event BeforeClearCurrentTask(ByVal objTask As CTask)
    Public Event AfterClearCurrentTask()
    Public Event BeforeClearStartupTask(ByVal objTask As CTask)
    Public Event AfterClearStartupTask()
    Public Event BeforeClearErrorTask(ByRef objTask As CTask)
    Public Event AfterClearErrorTask()
    Public Event BeforeDeleteTask(ByVal objTask As CTask)
    Public Event AfterDeleteTask(ByRef strTaskName As String)
    Public Event BeforeRenameTask(ByVal strOrigTaskName As String, ByVal strNewTaskName As String)
    Public Event AfterRenameTask(ByVal strOrigTaskName As String, ByVal strNewTaskName As String)
    Public Event BeforeSetCurrentTask(ByVal objTask As CTask)
    Public Event AfterSetCurrentTask(ByVal objTask As CTask)
    Public Event BeforeSetStartupTask(ByVal objTask As CTask)
    Public Event AfterSetStartupTask(ByVal objTask As CTask)
    Public Event BeforeSetErrorTask(ByRef objTask As CTask)
    Public Event AfterSetErrorTask(ByRef objTask As CTask)
    Public Event FTError(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)

#End Region

#Region "COM Interop Component Public Properties"

    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count
        End Get
    End Property

    Public ReadOnly Property CurrentTask() As CTask
        Get
            ' CurrentTask and StartupTask look up the stored name untrimmed, while ErrorTask goes
            ' through Task(String), which trims.
            If ItemExists(mstrCurTaskName) Then
                Return DirectCast(ItemByKey(mstrCurTaskName), CTask)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Property Diagnostics() As EvlaRo.CDiag
        Set(ByVal Value As EvlaRo.CDiag)

            mobjDiagnostics = Value

            '-- Pass object pointer down to each member.
            ' -------------------------------------------
            For Each objMember As FTScriptProject.CTask In Me
                objMember.Diagnostics = Value
            Next
        End Set
        Get
            Diagnostics = mobjDiagnostics
        End Get
    End Property

    Public Property Dirty() As JalriRel.CDirty
        Set(ByVal Value As JalriRel.CDirty)

            mobjDirty = Value

            '-- Pass object pointer down to each member.
            ' -------------------------------------------
            For Each objMember As FTScriptProject.CTask In Me
                objMember.Dirty = Value
            Next
        End Set
        Get
            Dirty = mobjDirty
        End Get
    End Property

    Public ReadOnly Property ErrorTask() As CTask
        Get
            ' This returns Nothing when no error task is set or the name no longer exists.
            ErrorTask = Task(mstrErrorTaskName)
        End Get
    End Property

    Default Public Overloads ReadOnly Property Item(ByVal intPositionIndex As Integer) As CTask
        Get
            ' An index outside the collection returns Nothing rather than raising an error.
            ' Task(Integer) behaves the same way.
            If ItemExists(intPositionIndex) Then
                Return DirectCast(ItemByIndex(intPositionIndex), CTask)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property StartupTask() As CTask
        Get
            If ItemExists(mstrStartupTaskName) Then
                Return DirectCast(ItemByKey(mstrStartupTaskName), CTask)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Overloads Property Task(ByVal intPositionIndex As Integer) As CTask
        Get
            If ItemExists(intPositionIndex) Then
                Return DirectCast(ItemByIndex(intPositionIndex), CTask)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Overloads Property Task(ByVal strTaskName As String) As CTask
        Get
            ' Keys are stored trimmed, so trimming here lets " Main " find "Main". TaskExists
            ' passes the name untrimmed.
            If ItemExists(Trim(strTaskName)) Then
                Return DirectCast(ItemByKey(Trim(strTaskName)), CTask)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' This returns the first task whose TaskGUID matches exactly, or Nothing if none matches.
    ''' </summary>
    Public ReadOnly Property TaskByGUID(ByVal strTaskGUID As String) As CTask
        Get
            On Error GoTo Error_Handler

            Dim objCTmp As CTask

            TaskByGUID = Nothing
            For Each objCTmp In Me
                If objCTmp.TaskGUID = strTaskGUID Then
                    TaskByGUID = objCTmp
                    Exit For
                End If
            Next

            On Error Resume Next
            Exit Property

Error_Handler:

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
                End If
            End If
        End Get
    End Property

#End Region

#Region "COM Interop Component Constructors"


    Public Sub New()
        MyBase.New()

        '-- Perform any initialization logic here...
        Try
            ' Exceptions raised while setting up are swallowed, so construction always succeeds.
            Call InitializeProject()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "COM Interop Component Public Methods"

    Public Function AddTask _
    ( _
        ByVal strTaskName As String, _
        ByVal venmTaskType As GalvoTra.genmTaskType, _
        ByVal strTaskDescription As String, _
        Optional ByVal strInsertAfterTaskName As String = "", _
        Optional ByVal bRaiseEvents As Boolean = False, _
        Optional ByRef objDirty As JalriRel.CDirty = Nothing _
    ) As Boolean

        ' Every error here is traced, but only when diagnostics are set and tracing is on. Resume
        ' Next then carries on at the following statement, so no error ever reaches the COM
        ' caller. The Boolean result is whatever was assigned last.
        On Error GoTo Error_Handler

        Dim objCAction As CAction
        Dim objCTask As CTask

        AddTask = False

        ' -- Raise "Before Add Task" event.
        ' ----------------------------------
        If bRaiseEvents Then
            ' This is raised before any validation, so listeners can see BeforeAddTask with no
            ' matching AfterAddTask when the name is empty, already taken, or the type is out of
            ' range.
            RaiseEvent BeforeAddTask(strTaskName, venmTaskType)
        End If

        '-- NO Task name specified? You MUST have a unique Task name.
        ' -------------------------------------------------------------
        If strTaskName = vbNullString Then
            ' A name of only spaces passes this check but is stored under an empty trimmed key.
            RaiseEvent FTError("Cannot add a Task without a Task Name.", "Add Task", 0, 0)
            Exit Function
        End If

        '-- A Task with the specified name already exists.
        '--------------------------------------------------
        If TaskExists(strTaskName) Then
            RaiseEvent FTError("A Task with the specified Task Name, '" & strTaskName & "', already exists. Please specify a unique name for the Task Name and try again.", "Add Task", 0, 0)
            Exit Function
        End If

        '-- Invalid Task type specified?
        '--------------------------------
        If (venmTaskType < 0) Or (venmTaskType > 2) Then
            ' Only task types 0 to 2 are accepted. This rejection is silent, with no FTError,
            ' unlike the empty and duplicate name checks above.
            Exit Function
        End If

        '-- Create new task.
        '-------------------
        objCTask = New CTask

        '-- Assign values to as many public properties/members as are passed in.
        '------------------------------------------------------------------------
        With objCTask
            .TaskName = strTaskName
            .TaskType = venmTaskType
            .TaskDescription = strTaskDescription
            ' The new task takes the caller's objDirty, or this collection's mobjDirty when none
            ' is passed. AddTaskObj always uses mobjDirty.
            .Dirty = If(objDirty, mobjDirty)
        End With

        '-- Add the default 506 Comment action to the task.
        ' --------------------------------------------------
        objCAction = New CAction
        With objCAction
            .ActionType = GalvoTra.genmAction.ACT_COMMENT_EOT
        End With
        ' Every task created here starts with one ACT_COMMENT_EOT action. LockAllActions skips
        ' actions of that type.
        objCTask.AddAction(objCAction, True, False)

        '-- Add the task to the collection.
        '-----------------------------------
        If TaskExists(strInsertAfterTaskName) Then
            MyBase.Add(objCTask, Trim(strTaskName), Trim(strInsertAfterTaskName))
        Else
            MyBase.Add(objCTask, Trim(strTaskName))
        End If
        AddTask = True

        '-- Set all necessary flags.
        '---------------------------
        objCTask.Dirty.Dirty = True

        ' -- Raise "After AddTask" event.
        ' ----------------------------------
        If bRaiseEvents Then
            RaiseEvent AfterAddTask(objCTask)
        End If

        '-- Clean up objects.
        '-----------------------
        On Error Resume Next
        objCAction = Nothing
        objCTask = Nothing

        Exit Function

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Function

    Public Function AddTaskObj _
    ( _
        ByRef objTask As CTask, _
        Optional ByVal strInsertAfterTaskName As String = "", _
        Optional ByVal blnRaiseEvents As Boolean = False _
    ) As Boolean

        On Error GoTo Error_Handler

        AddTaskObj = False

        ' AddTaskObj validates before raising BeforeAddTask and fails silently, so a rejected
        ' object raises no event at all.
        If objTask Is Nothing Then Exit Function
        If objTask.TaskName = vbNullString Then Exit Function
        If TaskExists(objTask.TaskName) Then Exit Function
        If (objTask.TaskType < 0) Or (objTask.TaskType > 2) Then Exit Function

        ' -- Raise "Before Add Task" event.
        ' ----------------------------------
        If blnRaiseEvents Then RaiseEvent BeforeAddTask(objTask.TaskName, objTask.TaskType)

        '-- Assign values to as many public properties/members as are passed in.
        '------------------------------------------------------------------------
        With objTask
            ' Any Dirty object already on the task is replaced with this collection's one.
            .Dirty = mobjDirty
        End With

        '-- Add the task to the collection.
        '-----------------------------------
        If TaskExists(strInsertAfterTaskName) Then
            MyBase.Add(objTask, Trim(objTask.TaskName), Trim(strInsertAfterTaskName))
        Else
            MyBase.Add(objTask, Trim(objTask.TaskName))
        End If
        AddTaskObj = True

        ' -- Raise "After AddTask" event.
        ' ----------------------------------
        If blnRaiseEvents Then RaiseEvent AfterAddTask(objTask)

        On Error GoTo 0
        Exit Function

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Unlike InitializeProject, this does not reset the current, startup and error task names, so
    ''' they can refer to tasks that are gone.
    ''' </summary>
    Public Overrides Sub Clear()
        '-- Note: This procedure overrides (not overloads) the super's Clear method.
        Try
            MyBase.Clear()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The copy is returned but not added to this collection, so the caller must add it, for
    ''' example with AddTaskObj. Only the name, the type and the actions are carried over.
    ''' TaskDescription and Dirty are not.
    ''' </summary>
    Public Function CopyTask _
    ( _
        ByRef objTaskToDuplicate As CTask, _
        ByVal strNewTaskName As String _
    ) As CTask

        On Error GoTo Error_Handler

        Dim objCAction As CAction
        Dim objCTaskDup As CTask
        Dim objCActionDup As CAction

        CopyTask = Nothing

        ' -- Does the new task to be duplicated already exist?
        ' -----------------------------------------------------
        If TaskExists(strNewTaskName) Then
            Exit Function
        End If

        ' -- Create new task to be added to the "target" tasks collection.
        '-------------------------------------------------------------------
        objCTaskDup = New CTask
        With objCTaskDup
            .TaskName = strNewTaskName
            .TaskType = objTaskToDuplicate.TaskType
        End With

        ' -- Duplicate/copy the actions (if any).
        ' ---------------------------------------
        For Each objCAction In objTaskToDuplicate
            ' -- Create new action to be added to the "target" task collection.
            '-----------------------------------------------------------------
            objCActionDup = New CAction
            objCActionDup.Diagnostics = mobjDiagnostics
            ' Each action is copied into a fresh CAction, so the copy shares no action objects
            ' with the source task.
            objCActionDup.Copy(objCAction, False, True, False)
            objCTaskDup.AddAction(objCActionDup, True, True)
        Next

        CopyTask = objCTaskDup

        ' -- Clean up any objects we've created.
        '----------------------------------------
        On Error Resume Next
        objCActionDup = Nothing
        objCTaskDup = Nothing

        Exit Function

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Breakpoints are cleared on locked actions too. Unlike colours and the disabled state, Locked
    ''' is not checked here.
    ''' </summary>
    Public Function ClearAllBreakpoints() As Boolean
        On Error GoTo Error_Handler

        Dim objCTask As CTask
        Dim blnChanges As Boolean = False

        ClearAllBreakpoints = False

        For Each objCTask In Me
            ' -- No actions in task? Skip to next task.
            ' -------------------------------------------
            If objCTask.ActionCount = 0 Then
                Continue For
            Else
                ' -- No, go ahead and clear breakpoints for each action.
                '--------------------------------------------------------
                For Each objCAction As CAction In objCTask
                    ' -- Only clear if a breakpoint is set.
                    ' --------------------------------------
                    If objCAction.Breakpoint = True Then
                        objCAction.Breakpoint = False
                        blnChanges = True
                    End If
                Next
            End If
        Next

        ' -- Return results.
        ' -------------------
        ClearAllBreakpoints = blnChanges

        On Error Resume Next
        Exit Function

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' blnLockedActionsSkipped is only ever set to True and never reset, so the caller must pass in
    ''' False. The return is True only if at least one colour was cleared.
    ''' </summary>
    Public Function ClearAllColors(ByRef blnLockedActionsSkipped As Boolean) As Boolean
        On Error GoTo Error_Handler

        Dim objCTask As CTask
        Dim blnChanges As Boolean = False

        ClearAllColors = False

        For Each objCTask In Me
            ' -- No actions in task? Skip to next task.
            ' -------------------------------------------
            If objCTask.ActionCount = 0 Then
                Continue For
            Else
                ' -- No, go ahead and clear the colors for each action.
                '-------------------------------------------------------
                For Each objCAction As CAction In objCTask
                    ' -- Only clear if a color has been set and NOT locked.
                    ' ------------------------------------------------------
                    If objCAction.Color <> GalvoTra.genmActionColors.COLOR_NONE Then
                        ' -- Only clear if NOT locked.
                        ' ----------------------------
                        If objCAction.Locked = False Then
                            objCAction.Color = GalvoTra.genmActionColors.COLOR_NONE
                            blnChanges = True
                        Else
                            blnLockedActionsSkipped = True
                        End If
                    End If
                Next
            End If
        Next

        ' -- Return results.
        ' -------------------
        ClearAllColors = blnChanges

        On Error Resume Next
        Exit Function

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Function

    Public Sub ClearCurrentTask(Optional ByVal bRaiseEvents As Boolean = False)
        On Error GoTo Error_Handler

        '-- Raise "Before ClearCurrentTask" event.
        '-------------------------------------------
        If bRaiseEvents Then
            RaiseEvent BeforeClearCurrentTask(Task(mstrCurTaskName))
        End If

        '-- Set Current Task name to null. This lets others
        '-- know that NO Current Task is specified.
        '-----------------------------------------------------
        mstrCurTaskName = ""

        '-- Raise "After ClearCurrentTask" event.
        '-------------------------------------------
        If bRaiseEvents Then
            RaiseEvent AfterClearCurrentTask()
        End If

        On Error GoTo 0
        Exit Sub

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Sub

    Public Sub ClearErrorTask(Optional ByVal bRaiseEvents As Boolean = False)
        On Error GoTo Error_Handler

        '-- Raise "Before ClearErrorTask" event.
        '-------------------------------------------
        If bRaiseEvents Then
            RaiseEvent BeforeClearErrorTask(Task(mstrErrorTaskName))
        End If

        '-- Set Error Task status to False and clear
        '-- Error Task name. This lets others
        '-- know that an Error Task is no longer specified.
        '------------------------------------------------
        Task(mstrErrorTaskName).IsErrorTask = False
        mstrErrorTaskName = ""

        '-- Raise "After ClearErrorTask" event.
        '-------------------------------------------
        If bRaiseEvents Then
            RaiseEvent AfterClearErrorTask()
        End If

        On Error GoTo 0
        Exit Sub

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Sub

    Public Sub ClearStartupTask(Optional ByVal bRaiseEvents As Boolean = False)
        On Error GoTo Error_Handler

        '-- Raise "Before ClearStartupTask" event.
        '-------------------------------------------
        If bRaiseEvents Then
            RaiseEvent BeforeClearStartupTask(Task(mstrStartupTaskName))
        End If

        '-- We need to set the Task Type back to "Runnable"
        '-- for the current startup task but only if the
        '-- current startup task is NOT a Mouse-Path task.
        '---------------------------------------------------
        If Task(mstrStartupTaskName).TaskType = GalvoTra.genmTaskType.TASK_MSE_SEQ Then
            '-- Current startup task is a Mouse-Path task.
            '-----------------------------------------------
        Else
            ' This undoes SetStartupTask. A non-mouse-sequence startup task goes back to
            ' TASK_RUNNABLE, and a mouse-sequence task was never changed.
            Task(mstrStartupTaskName).TaskType = GalvoTra.genmTaskType.TASK_RUNNABLE
        End If

        '-- Set Startup Task name to null. This lets others
        '-- know that NO Startup Task is specified.
        '-----------------------------------------------------
        mstrStartupTaskName = ""

        '-- Raise "After ClearStartupTask" event.
        '-------------------------------------------
        If bRaiseEvents Then
            RaiseEvent AfterClearStartupTask()
        End If

        On Error GoTo 0
        Exit Sub

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Sub

    Public Function DeleteTask(ByVal strTaskName As String, Optional ByVal bRaiseEvents As Boolean = False) As Boolean
        '-- Note: A Task object is automatically freed (unloaded) if it is taken out of the collection.
        On Error GoTo Error_Handler

        DeleteTask = False

        '-- If the specified task does not exist, get outta here!
        ' ---------------------------------------------------------
        If Not TaskExists(strTaskName) Then
            Exit Function
        End If

        ' -- Raise "Before DeleteTask" event.
        ' -----------------------------------
        If bRaiseEvents Then
            ' The Before event needs the task object, so it is raised while the task can still be
            ' found.
            RaiseEvent BeforeDeleteTask(Task(strTaskName))
        End If

        '-- Delete the specified task from the collection.
        '---------------------------------------------------
        MyBase.Remove(strTaskName)

        ' -- Raise "After DeleteTask" event.
        ' -----------------------------------
        If bRaiseEvents Then
            ' AfterDeleteTask is raised before the dirty flag is set, so listeners can see the
            ' collection still marked clean.
            RaiseEvent AfterDeleteTask(strTaskName)
        End If

        '-- Return success.
        '------------------
        DeleteTask = True

        '-- Mark this collection object and all of its
        '-- members as "dirty".
        '---------------------------------------------
        mobjDirty.Dirty = True

        On Error GoTo 0
        Exit Function

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' As in ClearAllColors, the caller must pass blnLockedActionsSkipped as False, because it is
    ''' only ever set True. The return is True only if an action was enabled.
    ''' </summary>
    Public Function EnableAllActions(ByRef blnLockedActionsSkipped As Boolean) As Boolean
        On Error GoTo Error_Handler

        Dim objCTask As CTask
        Dim blnChanges As Boolean = False

        EnableAllActions = False

        For Each objCTask In Me
            ' -- No actions in task? Skip to next task.
            ' -------------------------------------------
            If objCTask.ActionCount = 0 Then
                Continue For
            Else
                ' -- No, go ahead and enable each action.
                '-------------------------------------------
                For Each objCAction As CAction In objCTask
                    ' -- Only enable if disabled and NOT locked.
                    ' -------------------------------------------
                    If objCAction.Disabled = True Then
                        ' -- Only enable if NOT locked.
                        ' ----------------------------
                        If objCAction.Locked = False Then
                            objCAction.Disabled = False
                            blnChanges = True
                        Else
                            blnLockedActionsSkipped = True
                        End If
                    End If
                Next
            End If
        Next

        ' -- Return results.
        ' -------------------
        EnableAllActions = blnChanges

        On Error Resume Next
        Exit Function

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Function

    Public Sub InitializeProject()
        On Error GoTo Error_Handler

        ' The three names are reset before the tasks are cleared, so no role ever names a task
        ' that has been removed.
        mstrCurTaskName = ""
        mstrStartupTaskName = ""
        mstrErrorTaskName = ""

        ' ClearTasks goes straight to the base Clear, bypassing the Clear override.
        Call ClearTasks()

        On Error GoTo 0
        Exit Sub

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Sub

    Public Function LockAllActions(ByVal blnLockOn As Boolean) As Boolean

        On Error GoTo Error_Handler

        Dim objCTask As CTask
        Dim blnChanges As Boolean = False

        LockAllActions = False

        ' Only actions not already in the requested state are changed, so the result is True only
        ' when something actually toggled. ACT_COMMENT_EOT actions are skipped and keep their
        ' Locked value.
        For Each objCTask In Me

            ' -- No actions in task? Skip to next task.
            ' -------------------------------------------
            If objCTask.ActionCount = 0 Then
                Continue For
            Else
                '-- Yes, lock all actions.
                '--------------------------
                For Each objCAction As CAction In objCTask

                    ' -- Ignore this "dummy" action.
                    ' ------------------------------------
                    If objCAction.ActionType = GalvoTra.genmAction.ACT_COMMENT_EOT Then Continue For

                    '- Only toggle the status of the action if the action is NOT already
                    '- in the requested state (i.e. lock).
                    '- -----------------------------------------------------------------------------------------
                    If objCAction.Locked = Not blnLockOn Then
                        objCAction.Locked = blnLockOn
                        blnChanges = True
                    End If
                Next
            End If
        Next

        ' -- Return results.
        ' -------------------
        LockAllActions = blnChanges

        On Error Resume Next
        Exit Function

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Function

    Public Function RenameTask _
    ( _
        ByVal strOrigTaskName As String, _
        ByVal strNewTaskName As String, _
        Optional ByVal bRaiseEvents As Boolean = False _
    ) As Boolean
        '-- Note: This procedure does NOT use the inherited method.
        '-- This is because we may need to change the name of the
        '-- index which may be different than the Name property.
        '---------------------------------------------------------
        On Error GoTo Error_Handler

        Dim objCTask As CTask

        RenameTask = False

        '-- Does the task to be renamed exist?
        '-------------------------------------
        If Not TaskExists(strOrigTaskName) Then
            RaiseEvent FTError("The Task to be renamed does NOT exist.", "Rename Task", 0, 0)
            Exit Function
        End If

        '-- Is the new Tack name is 'BLANK'?
        '------------------------------------
        If Trim(strNewTaskName) = vbNullString Then
            RaiseEvent FTError("Cannot specify a 'BLANK' name for the Task.", "Rename Task", 0, 0)
            Exit Function
        End If

        '-- Does another task already have the new name?
        '------------------------------------------------
        If Task(strNewTaskName) IsNot Nothing AndAlso Task(strNewTaskName) IsNot Task(strOrigTaskName) Then
            RaiseEvent FTError("A Task with the specified Task Name, '" & strNewTaskName & "', already exists. Please specify a unique name for the Task Name and try again.", "Rename Task", 0, 0)
            Exit Function
        End If

        ' -- Raise "Before RenameTask" event.
        ' ------------------------------------
        If bRaiseEvents Then
            RaiseEvent BeforeRenameTask(strOrigTaskName, strNewTaskName)
        End If

        '-- Remove the task.
        '--------------------
        ' -- Copy object reference.
        ' -------------------------
        objCTask = Task(strOrigTaskName)

        ' -- Remove task from collection.
        ' ----------------------------
        MyBase.Remove(strOrigTaskName)

        ' -- Change task name.
        ' -----------------
        objCTask.TaskName = strNewTaskName

        ' -- Add task to the collection.
        ' ----------------------------
        RenameTask = AddTaskObj(objCTask, "", False)

        ' -- Raise "After RenameTask" event.
        ' ------------------------------------
        If (RenameTask And bRaiseEvents) Then
            ' AfterRenameTask is raised only when the re-add succeeded.
            RaiseEvent AfterRenameTask(strOrigTaskName, strNewTaskName)
        End If

        ' -- Clean up object.
        '--------------------
        On Error Resume Next
        objCTask = Nothing

        Exit Function

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Names are compared trimmed and case-insensitively, but the name is stored exactly as passed
    ''' in. The mouse-sequence parent arguments are not read here.
    ''' </summary>
    Public Sub SetCurrentTask(ByVal strTaskName As String, Optional ByVal bRaiseEvents As Boolean = False, Optional ByVal strMouseSeqParentTaskName As String = "", Optional ByVal intMouseSeqParentStepNo As Integer = 0)
        On Error GoTo Error_Handler

        '-- Are we simply just trying to set the same task as the current task?
        '-- If so, then get outta here because we are done. It doesn't get any
        '-- easier than that!!
        '--------------------------------------------------------------------------
        If Trim(UCase(strTaskName)) = Trim(UCase(mstrCurTaskName)) Then
            Exit Sub
        End If

        '-- Before we even try setting the current task, let's perform
        '-- a sanity check by making sure that the task we are trying to
        '-- assign as the current task ACTUALLY exists!
        '----------------------------------------------------------------
        If TaskExists(strTaskName) Then

            ' -- Raise "Before SetCurrentTask" event.
            ' ---------------------------------------
            If bRaiseEvents Then
                ' The Before event carries the outgoing current task, which is Nothing when none
                ' was set. The After event carries the new one. An unknown name changes nothing
                ' and raises nothing.
                RaiseEvent BeforeSetCurrentTask(Task(mstrCurTaskName))
            End If

            '-- Ok, go ahead and set the current task!
            '-------------------------------------------
            mstrCurTaskName = strTaskName

            ' -- Raise "After SetCurrentTask" event.
            ' --------------------------------------
            If bRaiseEvents Then
                RaiseEvent AfterSetCurrentTask(Task(mstrCurTaskName))
            End If

        End If

        On Error GoTo 0
        Exit Sub


Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Sub

    Public Sub SetErrorTask _
    ( _
        ByVal strTaskName As String, _
        ByVal blnIsErrorTaskOn As Boolean, _
        ByVal bRaiseEvents As Boolean, _
        ByVal blnUpdateDirtyFlag As Boolean _
    )

        On Error GoTo Error_Handler

        '-- Let's make sure that the specified task actually EXISTS!
        '-------------------------------------------------------------
        If TaskExists(strTaskName) Then

            '-- Raise "Before SetErrorTask" event.
            '--------------------------------------
            If bRaiseEvents Then
                ' The Before event carries the error task as it was before this call, which may be
                ' Nothing.
                RaiseEvent BeforeSetErrorTask(Task(mstrErrorTaskName))
            End If

            '-- Check to see if we are turning an Error Task ON or OFF.
            ' -----------------------------------------------------------
            If blnIsErrorTaskOn Then

                '-- Ok, set the specified task as the Error Task.
                '-------------------------------------------------
                If Task(mstrErrorTaskName) IsNot Nothing Then ClearErrorTask()
                mstrErrorTaskName = strTaskName

            Else
                '-- Turning OFF the specified task as the Error Task.
                '-- However, only do this if the task to be turned OFF
                '-- the task specified as the Error Task. If NOT,
                '-- then ignore and get outta here.
                '----------------------------------------------------
                If mstrErrorTaskName = strTaskName Then
                    ' -- Clear Error Task name. This lets others know that an
                    '-- Error Task is no longer specified.
                    ' ----------------------------------------------------
                    mstrErrorTaskName = ""
                End If
            End If

            ' This runs even when turning off a task that is not the current error task. That
            ' task's IsErrorTask then becomes False while mstrErrorTaskName stays unchanged.
            Task(strTaskName).IsErrorTask = blnIsErrorTaskOn

            ' -- Set the appropriate dirty flag(s).
            ' ------------------------------------------
            If blnUpdateDirtyFlag Then
                mobjDirty.Dirty = True
            End If

            '-- Raise "After SetErrorTask" event.
            '--------------------------------------
            If bRaiseEvents Then
                ' The After event carries the task named in the call, whether it was turned on or
                ' off.
                RaiseEvent AfterSetErrorTask(Task(strTaskName))
            End If

        End If

        On Error Resume Next
        Exit Sub

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Sub

    Public Sub SetStartupTask _
    ( _
        ByVal strTaskName As String, _
        ByVal bRaiseEvents As Boolean, _
        ByVal blnUpdateDirtyFlag As Boolean _
    )

        On Error GoTo Error_Handler

        ' -- Is the task to be set as the Startup task already the Startup
        ' -- task? If so, then get outta here...we are done!!
        ' ---------------------------------------------------------------
        If strTaskName = mstrStartupTaskName Then
            ' This comparison is exact and case-sensitive, unlike SetCurrentTask. A name differing
            ' only in case or spacing goes on to the existence check.
            Exit Sub
        End If

        ' -- Before we even try setting the Startup task, let's perform
        ' -- a sanity check by making sure that the task we are assinging as the Startup
        ' -- task ACTUALLY exists!
        ' ----------------------------------------------------------------------------
        If TaskExists(strTaskName) Then

            ' -- Raise "Before SetStartupTask" event.
            ' ---------------------------------------
            If bRaiseEvents Then
                ' The Before event carries the outgoing startup task, which may be Nothing.
                RaiseEvent BeforeSetStartupTask(Task(mstrStartupTaskName))
            End If

            ' -- Ok, go ahead and set the Startup task!
            ' -----------------------------------------------
            If Task(mstrStartupTaskName) IsNot Nothing Then ClearStartupTask()
            mstrStartupTaskName = strTaskName

            '-- We need to set the Task Type to "Startup" for
            '-- the new startup task but only if the new startup
            '-- task is NOT a Mouse-Path task.
            '---------------------------------------------------
            If Task(strTaskName).TaskType = GalvoTra.genmTaskType.TASK_MSE_SEQ Then
                '-- New startup task is a Mouse-Path task.
                '-------------------------------------------
            Else
                '-- New startup task is a 'normal' type of task.
                Task(mstrStartupTaskName).TaskType = GalvoTra.genmTaskType.TASK_STARTUP
            End If

            ' -- Set the appropriate dirty flag(s).
            ' ------------------------------------------
            If blnUpdateDirtyFlag Then
                mobjDirty.Dirty = True
            End If

            ' -- Raise "After SetStartupTask" event.
            ' -------------------------------------------
            If bRaiseEvents Then
                RaiseEvent AfterSetStartupTask(Task(mstrStartupTaskName))
            End If
        End If

        On Error GoTo 0
        Exit Sub

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' blnIncludeMouseSeqTasks = True leaves mouse-sequence tasks out of the count, and False
    ''' counts every task. Example: 5 tasks, 2 of them TASK_MSE_SEQ, gives 5 for False and 3 for
    ''' True.
    ''' </summary>
    Public Function TaskCount(Optional ByVal blnIncludeMouseSeqTasks As Boolean = False) As Integer
        On Error GoTo Error_Handler

        Dim objCTask As CTask
        Dim intCount As Integer

        '-- We want a breakdown of just total tasks.
        '   Note: 'Mouse Sequence' tasks are included in the total count.
        '-------------------------------------------------------------------
        If blnIncludeMouseSeqTasks = False Then
            TaskCount = MyBase.Count
        Else
            intCount = 0
            For Each objCTask In Me
                If objCTask.TaskType = GalvoTra.genmTaskType.TASK_MSE_SEQ Then
                Else
                    intCount = intCount + 1
                End If
            Next
            TaskCount = intCount
        End If

        On Error GoTo 0
        Exit Function

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Function

    Public Function TaskExists(ByVal strTaskName As String) As Boolean
        On Error GoTo Error_Handler

        TaskExists = MyBase.ItemExists(strTaskName)

        On Error GoTo 0
        Exit Function

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Function

#End Region

#Region "Private Methods"

    Private Sub ClearTasks()
        On Error GoTo Error_Handler

        MyBase.Clear()

        On Error GoTo 0
        Exit Sub

Error_Handler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.TRACE_COLOR_DEFAULT, True, False)
            End If
        End If
        Resume Next
    End Sub

#End Region

End Class
