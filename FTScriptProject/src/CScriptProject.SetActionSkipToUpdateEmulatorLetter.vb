Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports MiraRex
Imports JalriRel
Imports EvlaRo
Imports GalvoTra
Imports GalvoTra.ControlTypeEnum
Imports GalvoTra.DataTypeEnum
Imports GalvoTra.JalriRelEnum
Imports GalvoTra.TaskLoopEnum
Imports FTScriptProject.CScriptStartup


Partial Public Class CScriptProject

    '============================================================================
    'Sets the supplied action's Skip Action (disabled) attribute
    'to the supplied value.
    'Inputs:    ByRef objAction - the action for which to set the disabled
    '                             attribute.
    '           intActionPtr - the pointer of the action.
    '           venmActionBlnValue - the disable flag to set.
    '           Following parms are used when a special component of a loop or
    '           if is being set. In this case, the non selected components
    '           are also affected. Should not set blnHandleLoopActionComponents
    '           to be true if also blnHandleIfActionComponents is true.
    '               blnHandleIfActionComponents
    '               blnHandleLoopActionComponents
    '============================================================================
    Public Sub SetActionSkip(ByRef objAction As CAction,
                             ByVal intActionPtr As Integer,
                             ByVal venmActionBlnValue As genmActionBlnValue,
                             ByRef blnHandleIfActionComponents As Boolean,
                             ByRef blnHandleLoopActionComponents As Boolean)

        ' Switches the Disabled flag of an action, or of all parts of its If or Loop block, inside
        ' CurrentTask. Nothing and locked actions are left alone. SkipChanged and the dirty flag
        ' fire per action, and only when its value actually changes, so repeating a call with the
        ' same value raises no events.
        On Error GoTo ProcErr

        Dim blnSkip As Boolean
        Dim lngErrorNum As Integer
        Dim strErrorDesc As String
        Dim intIfActionPtr As Integer
        Dim intElseActionPtr As Integer
        Dim intEndIfActionPtr As Integer
        Dim intLoopActionPtr As Integer
        Dim intEndLoopActionPtr As Integer

        If objAction Is Nothing Then
            GoTo CleanupAndExit
        End If
        If objAction.Locked = True Then
            GoTo CleanupAndExit
        End If

        ' This runs before the value is checked, so it happens even when venmActionBlnValue is out
        ' of range and nothing else changes.
        RemoveEndTaskFromMultiselectList()

        'Make sure suppplied value is a boolean value.
        Select Case venmActionBlnValue
            Case genmActionBlnValue.genmActionBlnSelectTrue
                blnSkip = True
            Case genmActionBlnValue.genmActionBlnSelectFalse
                blnSkip = False
            Case genmActionBlnValue.genmActionBlnToggle
                ' Toggle is decided from the supplied action alone. With component handling on,
                ' every If/Else/EndIf or Loop/EndLoop part gets the inverse of this one action's
                ' state, even if the parts disagreed before.
                blnSkip = Not objAction.Disabled
            ' Any other enum value leaves every action untouched.
            Case Else
                GoTo CleanupAndExit
        End Select

        ' intActionPtr is looked up in CurrentTask, not in the task that owns objAction. Both must
        ' therefore refer to the same action of the current task.
        With CurrentTask
            'For if actions get action pointers for if statement components.
            'index returned through arguments. This will be 0 if
            'there is no else action
            If .GetIfActionPositionIndices(intActionPtr, intIfActionPtr, intElseActionPtr, intEndIfActionPtr) Then
                ' In this branch the supplied action is not set on its own. It changes only as one
                ' of the If, Else or EndIf parts.
                If blnHandleIfActionComponents = True Then
                    'Set Skip for If component.
                    If .Action(intIfActionPtr).Disabled <> blnSkip Then
                        .Action(intIfActionPtr).Disabled = blnSkip
                        RaiseEvent SkipChanged(intIfActionPtr, blnSkip)
                        mobjDirty.Dirty = True
                    End If
                    If intElseActionPtr > 0 Then
                        'Set Skip for Else component.
                        If .Action(intElseActionPtr).Disabled <> blnSkip Then
                            .Action(intElseActionPtr).Disabled = blnSkip
                            RaiseEvent SkipChanged(intElseActionPtr, blnSkip)
                            mobjDirty.Dirty = True
                        End If
                    End If
                    'Set Skip for EndIf component.
                    If .Action(intEndIfActionPtr).Disabled <> blnSkip Then
                        .Action(intEndIfActionPtr).Disabled = blnSkip
                        RaiseEvent SkipChanged(intEndIfActionPtr, blnSkip)
                        mobjDirty.Dirty = True
                    End If
                    ' The flag is cleared through ByRef, so a caller passing the same flag for
                    ' several selected actions switches the whole block only once. Later calls
                    ' with it fall to the Else branch and set only their own action.
                    blnHandleIfActionComponents = False
                Else
                    If objAction.Disabled <> blnSkip Then
                        objAction.Disabled = blnSkip
                        RaiseEvent SkipChanged(intActionPtr, blnSkip)
                        mobjDirty.Dirty = True
                    End If
                End If
            Else
                'For loop actions get action pointers for loop
                'components. intActionPtr will be 0 if
                'there is no endloop action.
                If .GetLoopActionPositionIndices(intActionPtr, intLoopActionPtr, intEndLoopActionPtr) Then
                    If blnHandleLoopActionComponents = True Then
                        If .Action(intLoopActionPtr).Disabled <> blnSkip Then
                            .Action(intLoopActionPtr).Disabled = blnSkip
                            RaiseEvent SkipChanged(intLoopActionPtr, blnSkip)
                            mobjDirty.Dirty = True
                        End If
                        If .Action(intEndLoopActionPtr).Disabled <> blnSkip Then
                            .Action(intEndLoopActionPtr).Disabled = blnSkip
                            RaiseEvent SkipChanged(intEndLoopActionPtr, blnSkip)
                            mobjDirty.Dirty = True
                        End If
                        ' This is the same ByRef reset as for If blocks: the next call with this
                        ' flag touches only its own action.
                        blnHandleLoopActionComponents = False
                    Else
                        If objAction.Disabled <> blnSkip Then
                            objAction.Disabled = blnSkip
                            RaiseEvent SkipChanged(intActionPtr, blnSkip)
                            mobjDirty.Dirty = True
                        End If
                    End If
                    ' This runs for any loop component, whether or not the whole block was
                    ' switched above. It reads LOOPGUID from the supplied action.
                    If blnSkip Then
                        ' Delete Loop Tracker For Skipped Loop,
                        ' Otherwise the loop might not skip as expected!
                        Dim guid = CStr(objAction.ExtProp.Value("LOOPGUID"))
                        mobjLoopTrackers.DeleteAllLoopTrackerForLoopGUID(guid)
                    ElseIf objAction.ActionType = ftActionControlType.genmActLoopEnd Then
                        With mobjStack
                            ' JumpIfActionPtr is intended target for skipped End Loop
                            ' NOT NECESSARY the target for real As the End Loop was skipped
                            ' Must loop through the whole stack to find out how many items exists
                            ' within a loop with the given parent (first param)
                            For nIndex As Integer = 1 To .StackItems.StackCount

                                ' The Real Target Of the Jum Is stored In the Stack
                                If .StackItems.Item(nIndex).TaskName = CurrentTask.TaskName Then
                                    ' ActionPtr Is intended target for skipped End Loop
                                    Dim actionPtr = .StackItems.Item(nIndex).ActionPointer
                                    ' Only stack entries for the current task whose pointer lies
                                    ' inside the loop body count. For example, with the Loop
                                    ' action at 10 and its End Loop at 20, pointers 11 through 20
                                    ' are passed to HandleLoopJump, while pointers 10 and 21 are
                                    ' not.
                                    If actionPtr > intLoopActionPtr And actionPtr <= intEndLoopActionPtr Then
                                        mobjLoopTrackers.HandleLoopJump(intLoopActionPtr, actionPtr, nIndex)
                                    End If
                                End If

                            Next
                        End With
                    Else
                        ' JumpIfActionPtr doesn't to be handled
                    End If

                Else
                    If objAction.Disabled <> blnSkip Then
                        objAction.Disabled = blnSkip
                        RaiseEvent SkipChanged(intActionPtr, blnSkip)
                        mobjDirty.Dirty = True
                    End If
                End If
            End If
        End With


CleanupAndExit:


        On Error Resume Next
        Exit Sub

ProcErr:
        lngErrorNum = Err.Number
        strErrorDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod,
                                          lngErrorNum,
                                          strErrorDesc)
            End If
        End If
        ' Resume Next continues after logging, so a failure part way through can leave some block
        ' components switched and others not.
        Resume Next

    End Sub


    '============================================================================
    'This procedure sets the current task.
    'Inputs:    strTaskName - task name
    '           blnRaiseEvents (optional) - True = Raise events.
    'Outputs:   Event
    '============================================================================
    Public Sub SetCurrentTask(ByVal strTaskName As String, Optional ByVal blnRaiseEvents As Boolean = False)
        ' Clears the current task in every group before setting the new one, so at most one group
        ' holds a current task. The first group holding the name wins. A name found in no group
        ' leaves no current task at all.
        Const ProcName As String = "SetCurrentTask"

        On Error GoTo ProcErr
        Dim blnStoppedTaskEditorRedraw As Boolean
        Dim lngErrorNum As Integer
        Dim strErrorDesc As String

        'Change cursor to Wait
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' The handler reports through the ByRef flag whether it really stopped redraw. Redraw is
        ' restarted below only in that case.
        If blnRaiseEvents Then
            RaiseEvent StopTaskEditorRedrawEvent(blnStoppedTaskEditorRedraw)
        End If
        For Each objTaskGroup As CTaskGroup In mobjTaskGroups
            If Not objTaskGroup.Tasks.CurrentTask Is Nothing Then
                If blnRaiseEvents Then
                    RaiseEvent BeforeClearCurrentTask(objTaskGroup, objTaskGroup.Tasks.CurrentTask)
                End If
                objTaskGroup.Tasks.ClearCurrentTask(blnRaiseEvents)
                If blnRaiseEvents Then
                    RaiseEvent AfterClearCurrentTask()
                End If
            End If
        Next objTaskGroup
        For Each objTaskGroup As CTaskGroup In mobjTaskGroups
            If objTaskGroup.Tasks.TaskExists(strTaskName) Then
                objTaskGroup.Tasks.SetCurrentTask(strTaskName, blnRaiseEvents)
                If blnRaiseEvents Then
                    RaiseEvent AfterSetCurrentTask(objTaskGroup.Tasks.CurrentTask)
                    Exit For
                Else
                    Exit For
                End If
            End If
        Next objTaskGroup

        On Error Resume Next
        If blnRaiseEvents And blnStoppedTaskEditorRedraw Then
            RaiseEvent StartTaskEditorRedrawEvent()
        End If

        'Reset the cursor back to default
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Sub

ProcErr:
        lngErrorNum = Err.Number
        strErrorDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrorNum, strErrorDesc)
            End If
        End If
        ' Errors are logged and skipped, so the redraw restart and the cursor reset are still
        ' reached.
        Resume Next

    End Sub


    '============================================================================
    'This procedure sets the current task group. It clears the current task if one
    'exists for the current task group.
    'Inputs:    strTaskGroupName - task group name
    '           blnRaiseEvents (optional) - True = Raise events.
    'Outputs:   Event
    '============================================================================
    Public Sub SetCurrentTaskGroup(ByVal strTaskGroupName As String, Optional ByVal blnRaiseEvents As Boolean = False)
        ' Clears before setting, so an unknown name leaves no current task group.
        Const ProcName As String = "SetCurrentTaskGroup"

        On Error GoTo ProcErr
        Dim lngErrorNum As Integer
        Dim strErrorDesc As String

        If blnRaiseEvents Then
            RaiseEvent BeforeClearCurrentTaskGroup(mobjTaskGroups.CurrentTaskGroup)
        End If
        mobjTaskGroups.ClearCurrentTaskGroup(blnRaiseEvents)
        If blnRaiseEvents Then
            RaiseEvent AfterClearCurrentTaskGroup()
        End If
        If mobjTaskGroups.TaskGroupExists(strTaskGroupName) Then
            mobjTaskGroups.SetCurrentTaskGroup(strTaskGroupName, blnRaiseEvents)
            If blnRaiseEvents Then
                RaiseEvent AfterSetCurrentTaskGroup(mobjTaskGroups.CurrentTaskGroup)
            End If
        End If

        On Error Resume Next
        Exit Sub

ProcErr:

        lngErrorNum = Err.Number
        strErrorDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrorNum, strErrorDesc)
            End If
        End If
        Resume Next

    End Sub

    '============================================================================
    'This procedure sets the specified task to be the error task. If the current
    'task is the requested error task it is made into the error task.
    '
    'Inputs:    The name of the task to become the error task.
    '           blnIsErrorTaskOn (optional) - True = Set the error task on.
    '           blnRaiseEvents (optional) - True = Raise events
    '           blnUpdateDirtyFlag (optional) = True = Update the dirty flag.
    '
    'Outputs:   A boolean value representing the success or failue of setting
    '           the error task.
    '============================================================================
    Public Function SetErrorTask(ByVal strTaskName As String, Optional ByVal blnIsErrorTaskOn As Boolean = True, Optional ByVal blnRaiseEvents As Boolean = False, Optional ByVal blnUpdateDirtyFlag As Boolean = False) As Boolean
        Const ProcName As String = "SetErrorTask"

        On Error GoTo ProcErr
        Dim lngErrorNum As Integer
        Dim strErrorDesc As String
        Dim blnReturnValue As Boolean = False
        Dim strOldErrorTaskName As String

        ' The startup task is refused only when turning the error flag on. The warning is raised
        ' only with events on, but False is returned either way.
        If blnIsErrorTaskOn Then
            If Not StartupTask Is Nothing Then
                If StartupTask.TaskName = strTaskName Then
                    If blnRaiseEvents Then
                        RaiseEvent FTError("This task is currently the Startup Task and cannot be used as the Error Task.", "Warning", 0, 48)
                    End If
                    GoTo CleanupAndExit
                End If
            End If
        End If

        ' Turning on clears the error task in every group, so only one error task exists across
        ' the project. Turning off leaves other groups' error tasks as they are.
        If blnIsErrorTaskOn Then
            For Each objTaskGroup As CTaskGroup In mobjTaskGroups
                If Not objTaskGroup.Tasks.ErrorTask Is Nothing Then
                    If blnRaiseEvents Then
                        RaiseEvent BeforeClearErrorTask(objTaskGroup, objTaskGroup.Tasks.CurrentTask)
                    End If
                    strOldErrorTaskName = objTaskGroup.Tasks.ErrorTask.TaskName
                    objTaskGroup.Tasks.ClearErrorTask(blnRaiseEvents)
                    If blnRaiseEvents Then
                        RaiseEvent AfterClearErrorTask(strOldErrorTaskName)
                    End If
                End If
            Next objTaskGroup
        End If
        ' The first group holding the name wins.
        For Each objTaskGroup As CTaskGroup In mobjTaskGroups
            If objTaskGroup.Tasks.TaskExists(strTaskName) Then
                objTaskGroup.Tasks.SetErrorTask(strTaskName, blnIsErrorTaskOn, blnRaiseEvents, blnUpdateDirtyFlag)
                If blnRaiseEvents Then
                    If blnIsErrorTaskOn Then
                        RaiseEvent AfterSetErrorTask(objTaskGroup.Tasks.ErrorTask)
                    Else
                        RaiseEvent AfterSetErrorTaskOff(objTaskGroup.Tasks.Task(strTaskName))
                    End If
                End If
                Exit For
            End If
        Next

        ' This is also reached when the name is found in no group and after logged errors, because
        ' the handler resumes. False therefore means only the startup-task refusal above.
        blnReturnValue = True


CleanupAndExit:

        On Error Resume Next
        SetErrorTask = blnReturnValue
        Exit Function

ProcErr:
        lngErrorNum = Err.Number
        strErrorDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod,
                                          lngErrorNum,
                                          strErrorDesc)
            End If
        End If
        Resume Next

    End Function

    '============================================================================
    'This procedure sets the specified task to be the startup task. If the current
    'task is the requested startup task it is made into the startup task.
    '
    'Inputs:    The name of the task to become the startup task.
    '           blnTemporaryStartupTask (optional) indicates whether a temporary
    '           startup task is being set
    '           blnClearAndResetRunStack (optional) indicates whether the run
    '           stack should be cleared and reset.
    '           blnUpdateDirtyFlag (optional) = True = Update the dirty flag.
    '============================================================================
    Public Sub SetStartupTask(ByVal strTaskName As String,
                              Optional ByVal blnRaiseEvents As Boolean = False,
                              Optional ByVal blnTemporaryStartupTask As Boolean = False,
                              Optional ByVal blnClearAndResetRunStack As Boolean = False,
                              Optional ByVal blnUpdateDirtyFlag As Boolean = False)
        ' Clears the startup task in every group, then sets it in the first group holding the
        ' name. An unknown name leaves the project with no startup task.
        Const ProcName As String = "SetStartupTask"

        Dim strCurrentStartupTaskName As String = String.Empty
        On Error GoTo ProcErr
        Dim lngErrorNum As Integer
        Dim strErrorDesc As String

        For Each objTaskGroup As CTaskGroup In mobjTaskGroups
            If Not objTaskGroup.Tasks.StartupTask Is Nothing Then
                If blnRaiseEvents Then
                    RaiseEvent BeforeClearStartupTask(objTaskGroup, objTaskGroup.Tasks.CurrentTask)
                End If
                ' If more than one group had a startup task, the name kept is the one from the
                ' last group cleared.
                strCurrentStartupTaskName = objTaskGroup.Tasks.StartupTask.TaskName
                objTaskGroup.Tasks.ClearStartupTask(blnRaiseEvents)
                If blnRaiseEvents Then
                    RaiseEvent AfterClearStartupTask(strCurrentStartupTaskName)
                End If
            End If
        Next objTaskGroup
        ' For a temporary startup task, the replaced task's name is kept in
        ' mstrOrigStartupTaskName; it is empty when none was set. Otherwise both fields are reset.
        If blnTemporaryStartupTask Then
            Me.mblnTempStartupTask = True
            Me.mstrOrigStartupTaskName = strCurrentStartupTaskName
        Else
            Me.mblnTempStartupTask = False
            Me.mstrOrigStartupTaskName = ""
        End If
        For Each objTaskGroup As CTaskGroup In mobjTaskGroups
            If objTaskGroup.Tasks.TaskExists(strTaskName) Then
                ' The error flag is cleared before and after setting the startup task, so the
                ' startup task is not also the error task. SetErrorTask refuses the same pairing
                ' from its side.
                objTaskGroup.Tasks.Task(strTaskName).IsErrorTask = False
                objTaskGroup.Tasks.SetStartupTask(strTaskName, blnRaiseEvents, blnUpdateDirtyFlag)
                objTaskGroup.Tasks.SetErrorTask(strTaskName, False, blnRaiseEvents,
                                                blnUpdateDirtyFlag)
                If blnRaiseEvents Then
                    RaiseEvent AfterSetStartupTask(objTaskGroup.Tasks.StartupTask)
                    Exit For
                Else
                    Exit For
                End If

            End If
        Next objTaskGroup
        ' This runs after the new startup task is in place, and also when the name was found in no
        ' group.
        If blnClearAndResetRunStack Then
            mobjStack.ResetToTopOfStartupTask()
        End If


        On Error Resume Next
        Exit Sub

ProcErr:
        lngErrorNum = Err.Number
        strErrorDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrorNum, strErrorDesc)
            End If
        End If
        Resume Next

    End Sub

    '============================================================================
    'This procedure sets the system task group.
    'Inputs:    strTaskGroupName - task group name
    '           blnRaiseEvents (optional) - True = Raise events.
    'Outputs:   Event
    '============================================================================
    Public Sub SetSystemTaskGroup(ByVal strTaskGroupName As String, Optional ByVal blnRaiseEvents As Boolean = False)
        ' Clears before setting, so an unknown name leaves no system task group.
        Const ProcName As String = "SetSystemTaskGroup"

        On Error GoTo ProcErr
        Dim lngErrorNum As Integer
        Dim strErrorDesc As String

        If blnRaiseEvents Then
            RaiseEvent BeforeClearSystemTaskGroup(mobjTaskGroups.SystemTaskGroup)
        End If
        mobjTaskGroups.ClearSystemTaskGroup(blnRaiseEvents)
        If blnRaiseEvents Then
            RaiseEvent AfterClearSystemTaskGroup()
        End If
        If mobjTaskGroups.TaskGroupExists(strTaskGroupName) Then
            mobjTaskGroups.SetSystemTaskGroup(strTaskGroupName, blnRaiseEvents)
            If blnRaiseEvents Then
                RaiseEvent AfterSetSystemTaskGroup(mobjTaskGroups.SystemTaskGroup)
            End If
        End If


        Exit Sub

ProcErr:
        lngErrorNum = Err.Number
        strErrorDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrorNum, strErrorDesc)
            End If
        End If
        Resume Next

    End Sub

    '============================================================================
    'This procedure stops redraw of the task editor window by
    'firing the StopTaskEditorRedraw.
    'Inputs: ByRef blnStoppedTaskEditorRedraw - True = Redraw was turned off.
    'Output:
    '  Event StopTaskEditorRedraw
    '============================================================================
    Public Sub StopTaskEditorRedraw(ByRef blnStoppedTaskEditorRedraw As Boolean)
        ' Handlers set blnStoppedTaskEditorRedraw. Pass it on so StartTaskEditorRedraw is called
        ' only when it is True, as SetCurrentTask does.
        Const ProcName As String = "StopTaskEditorRedraw"

        On Error GoTo ProcErr
        Dim lngErrorNum As Integer
        Dim strErrorDesc As String

        RaiseEvent StopTaskEditorRedrawEvent(blnStoppedTaskEditorRedraw)

        Exit Sub

ProcErr:
        lngErrorNum = Err.Number
        strErrorDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrorNum, strErrorDesc)
            End If
        End If
        Resume Next

    End Sub

    '============================================================================
    'This procedure initiates redraw of the task editor window by
    'firing the StartTaskEditorRedraw.
    'Inputs:    None.
    'Output:
    '  Event StartTaskEditorRedraw
    '============================================================================
    Public Sub StartTaskEditorRedraw()
        Const ProcName As String = "StartTaskEditorRedraw"

        On Error GoTo ProcErr
        Dim lngErrorNum As Integer
        Dim strErrorDesc As String

        RaiseEvent StartTaskEditorRedrawEvent()

        Exit Sub

ProcErr:
        lngErrorNum = Err.Number
        strErrorDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrorNum, strErrorDesc)
            End If
        End If
        Resume Next

    End Sub

    '================================================================================
    ' Description: Sets the Selected property to true for the comonents of
    '              selected IF actions.
    '
    ' Parameters: strTaskName -  The task name.
    '             blnHighlightActions - Whether or not to highlight the condition,
    '             If, Else, and End If components.
    ' Returns: N/A
    '================================================================================
    Public Sub SynchSelectedIfActionComponents(ByVal strTaskName As String, ByVal blnHighlightActions As Boolean)
        ' Only ever sets Selected to True and never clears it. An unknown task name changes
        ' nothing.
        Const ProcName As String = "SynchSelectedIfActionComponents"

        Dim objTask As CTask = Nothing
        On Error GoTo ProcErr
        Dim lngErrorNum As Integer
        Dim strErrorDesc As String

        Dim intTaskActionIdx As Integer
        Dim objTaskGroup As CTaskGroup = Nothing
        objTask = Task(strTaskName, objTaskGroup)
        If (objTask Is Nothing) Then
            GoTo CleanupAndExit
        End If


        ' The index counts from 1 in enumeration order, so the third action enumerated is checked
        ' as index 3. The task's component lookups receive this position.
        intTaskActionIdx = 0
        For Each objAction As CAction In objTask
            intTaskActionIdx = intTaskActionIdx + 1
            If (objAction.Selected) Then
                If (objTask.IsIfActionComponent(intTaskActionIdx)) Then
                    objTask.SetIfActionComponentsSelectedValue(intTaskActionIdx, True, blnHighlightActions)
                End If

            End If
        Next

CleanupAndExit:
        On Error Resume Next
        objTask = Nothing
        Exit Sub

ProcErr:
        lngErrorNum = Err.Number
        strErrorDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrorNum, strErrorDesc)
            End If
        End If
        Resume Next

    End Sub

    '================================================================================
    ' Description: Sets the Selected property to true for the comonents of
    '              selected Loop actions.
    '
    ' Parameters: strTaskName -  The task name.
    '             blnHighlightActions - Whether or not to highlight the condition,
    '             loop, and end loop components.
    ' Returns: N/A
    '================================================================================
    Public Sub SynchSelectedLoopActionComponents(ByVal strTaskName As String, ByVal blnHighlightActions As Boolean)
        ' Only ever sets Selected to True and never clears it. An unknown task name changes
        ' nothing. Positions count from 1 in enumeration order.
        Const ProcName As String = "SynchSelectedLoopActionComponents"

        Dim objTask As CTask = Nothing
        On Error GoTo ProcErr
        Dim lngErrorNum As Integer
        Dim strErrorDesc As String

        Dim intTaskActionIdx As Integer
        Dim objTaskGroup As CTaskGroup = Nothing
        objTask = Task(strTaskName, objTaskGroup)
        If (objTask Is Nothing) Then
            GoTo CleanupAndExit
        End If

        intTaskActionIdx = 0
        For Each objAction As CAction In objTask
            intTaskActionIdx = intTaskActionIdx + 1
            If (objAction.Selected) Then
                If (objTask.IsLoopActionComponent(intTaskActionIdx)) Then
                    objTask.SetLoopActionComponentsSelectedValue(intTaskActionIdx, True, blnHighlightActions)
                End If
            End If
        Next

CleanupAndExit:
        On Error Resume Next
        objTask = Nothing
        Exit Sub

ProcErr:
        lngErrorNum = Err.Number
        strErrorDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrorNum, strErrorDesc)
            End If
        End If
        Resume Next

    End Sub

    '================================================================================
    ' Description: Sets the Selected property to true for the comonents of Mouse
    '              Actions.
    '
    ' Parameters: strTaskName -  The task name.
    '             blnHighlightActions - Whether or not to highlight the information
    '             being clicked per the mouse button action.
    ' Returns: N/A
    '================================================================================
    Public Sub SynchSelectedMouseButtonActionComponents(ByVal strTaskName As String, ByVal blnHighlightActions As Boolean)
        ' Only ever sets Selected to True and never clears it. An unknown task name changes
        ' nothing. Positions count from 1 in enumeration order.
        Const ProcName As String = "SynchSelectedMouseButtonActionComponents"

        Dim objTask As CTask = Nothing
        On Error GoTo ProcErr
        Dim lngErrorNum As Integer
        Dim strErrorDesc As String

        Dim intTaskActionIdx As Integer
        Dim objTaskGroup As CTaskGroup = Nothing
        objTask = Task(strTaskName, objTaskGroup)
        If (objTask Is Nothing) Then
            GoTo CleanupAndExit
        End If

        intTaskActionIdx = 0
        For Each objAction As CAction In objTask
            intTaskActionIdx = intTaskActionIdx + 1
            If (objAction.Selected) Then
                If (objTask.IsMouseButtonActionComponent(intTaskActionIdx)) Then
                    objTask.SetMouseButtonActionComponentsSelectedValue(intTaskActionIdx, True, blnHighlightActions)
                End If
            End If
        Next

CleanupAndExit:
        On Error Resume Next
        objTask = Nothing
        Exit Sub

ProcErr:
        lngErrorNum = Err.Number
        strErrorDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrorNum, strErrorDesc)
            End If
        End If
        Resume Next

    End Sub

    '============================================================================
    'This procedure returns the task in the project matching the
    'supplied name.
    'Inputs:    strTaskName - task name
    '           objParentTaskGroup (Ref, Optional) - Parent task group
    'Output:    task object
    '============================================================================
    Public Function Task(ByVal strTaskName As String, Optional ByRef objParentTaskGroup As CTaskGroup = Nothing) As CTask
        Const ProcName As String = "Task"

        On Error GoTo ProcErr
        Dim objTask As CTask
        Dim lngErrorNum As Integer
        Dim strErrorDesc As String

        objTask = Nothing
        ' Groups are searched in order and the first match wins, so a name present in two groups
        ' resolves to the earlier group.
        For Each objTaskGroup As CTaskGroup In mobjTaskGroups
            With objTaskGroup.Tasks
                objTask = .Task(strTaskName)
                If Not objTask Is Nothing Then
                    ' objParentTaskGroup is assigned only on a match. When no task is found, the
                    ' caller's variable keeps its previous value.
                    objParentTaskGroup = objTaskGroup
                    Exit For
                End If
            End With
        Next
        On Error Resume Next
        Task = objTask
        Exit Function

ProcErr:
        lngErrorNum = Err.Number
        strErrorDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod,
                                          lngErrorNum,
                                          strErrorDesc)
            End If
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Same search as Task but by GUID. The first group holding it wins, and objParentTaskGroup is
    ''' left untouched when nothing matches.
    ''' </summary>
    Public Function TaskByGUID(ByVal strTaskByGUID As String, Optional ByRef objParentTaskGroup As CTaskGroup = Nothing) As CTask
        Const ProcName As String = "TaskByGUID"

        On Error GoTo ProcErr
        Dim objTaskGroup As CTaskGroup
        Dim objTask As CTask
        Dim lngErrorNum As Integer
        Dim strErrorDesc As String

        objTask = Nothing
        For Each objTaskGroup In mobjTaskGroups
            With objTaskGroup.Tasks
                objTask = .TaskByGUID(strTaskByGUID)
                If Not objTask Is Nothing Then
                    objParentTaskGroup = objTaskGroup
                    Exit For
                End If
            End With
        Next
        On Error Resume Next
        TaskByGUID = objTask
        Exit Function

ProcErr:
        lngErrorNum = Err.Number
        strErrorDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod,
                                          lngErrorNum,
                                          strErrorDesc)
            End If
        End If
        Resume Next

    End Function

    '============================================================================
    'This function checks the existance of a given task. It returns
    'TRUE if the task exists; otherwise returns FALSE.
    'Inputs:    strTaskName - task name
    'Outputs:   Boolean value (True = task exists, False = task does not exist).
    '============================================================================
    Public Function TaskExists(ByVal strTaskName As String) As Boolean

        Const ProcName As String = "TaskExists"

        On Error GoTo ProcErr
        TaskExists = False
        ' Find the task
        Dim objTask As CTask
        ' Uses the same first-match search over all task groups as Task.
        objTask = Task(strTaskName)
        If Not objTask Is Nothing Then
            TaskExists = True
        End If

        On Error Resume Next
        objTask = Nothing
        Exit Function

ProcErr:
        Dim lngErrorNum As Integer
        Dim strErrorDesc As String
        lngErrorNum = Err.Number
        strErrorDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod,
                                          lngErrorNum,
                                          strErrorDesc)
            End If
        End If
        Resume Next

    End Function


    '============================================================================
    Public Function TaskGroupExists(ByVal strTaskGroupName As String) As Boolean
        Const ProcName As String = "TaskGroupExists"

        On Error GoTo ProcErr

        TaskGroupExists = mobjTaskGroups.TaskGroupExists(strTaskGroupName)

        On Error Resume Next
        Exit Function

ProcErr:

        Dim lngErrorNum As Integer
        Dim strErrorDesc As String
        lngErrorNum = Err.Number
        strErrorDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod,
                                          lngErrorNum,
                                          strErrorDesc)
            End If
        End If
        Resume Next

    End Function

    '================================================================================
    ' Description: This function returns whether or not a task with the
    '              parameterized name is the current task. It does NOT look at the
    '              run stack, only at the current task.
    '
    ' Parameters: The name of the Task.
    ' Returns: True if the task specified is the current task.
    '================================================================================
    Public Function TaskIsAtTopOfRunStack(ByVal strTaskName As String) As Boolean
        Const ProcName As String = "TaskIsAtTopOfRunStack"

        On Error GoTo ProcErr

        TaskIsAtTopOfRunStack = False

        ' Compares case-insensitively with the task name of the top run stack item.
        If UCase(strTaskName) = UCase(mobjStack.GetTopStackItem.TaskName) Then
            TaskIsAtTopOfRunStack = True
        Else
            TaskIsAtTopOfRunStack = False
        End If

CleanupAndExit:

        On Error Resume Next
        Exit Function

ProcErr:
        Dim lngErrorNum As Integer
        Dim strErrorDesc As String
        lngErrorNum = Err.Number
        strErrorDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod,
                                          lngErrorNum,
                                          strErrorDesc)
            End If
        End If
        ' Unlike the other handlers, this one does not resume. Any error in the comparison returns
        ' the False set above.
        GoTo CleanupAndExit

    End Function

    'Update the Letter in all HLLApi Actions within the script (Task Version)
    Public Sub UpdateEmulatorLetterInAllActions(ByVal strOldLetter As String, ByVal strNewLetter As String)
        ' Walks every action of every task in every group, not only the current task.
        Const ProcName As String = "UpdateEmulatorLetterInAllActions"

        Dim blnChanged As Boolean
        On Error GoTo ProcErr
        Dim lngErrorNum As Integer
        Dim strErrorDesc As String

        ' Equal letters change nothing and leave the dirty flag alone.
        If strOldLetter = strNewLetter Then GoTo CleanupAndExit

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        blnChanged = False

        For Each objTaskGroup As CTaskGroup In mobjTaskGroups
            For Each objTask As CTask In objTaskGroup.Tasks
                For Each objAction As CAction In objTask

                    With objAction.ExtProp
                        ' Only actions that carry HLLAPI_LETTER and hold exactly the old letter
                        ' are changed. All other actions keep their letter.
                        If .PropertyExists("HLLAPI_LETTER") Then
                            If CStr(.Value("HLLAPI_LETTER")) = strOldLetter Then
                                .SetValue("HLLAPI_LETTER", strNewLetter)
                                blnChanged = True
                            End If

                        End If
                    End With

                Next objAction
            Next objTask
        Next objTaskGroup

CleanupAndExit:
        On Error Resume Next
        ' Dirty is set once after the walk. It is also set after logged errors if anything had
        ' changed before them.
        If blnChanged = True Then
            mobjDirty.Dirty = True
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Sub

ProcErr:
        lngErrorNum = Err.Number
        strErrorDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod,
                                          lngErrorNum,
                                          strErrorDesc)
            End If
        End If
        Resume Next

    End Sub

End Class
