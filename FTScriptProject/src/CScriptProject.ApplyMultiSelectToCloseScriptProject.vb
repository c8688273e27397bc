' Applies project-level edits to the selected actions of the current task and tears down editing
' state: multi-select commands, the highlight position after a delete, recoloring, project-wide
' clearing of colors, breakpoints and error tasks, rebuilding a split variable from consecutive
' recordset rows, leaving mouse-sequence editing, and closing the project. The multi-select path
' first checks lock state and may refuse or ask the user. It then pauses task-editor redraw and
' hands the work either to a dedicated cut/copy/paste/insert/move routine or to a per-action loop.
' Afterwards it restarts redraw if it paused it and resets the cursor. Edits that really change
' something set mobjDirty.Dirty, which CloseScriptProject reads to decide on saving and clears at
' the end. Every routine traps errors and logs them through mobjDiagnostics when tracing is on;
' most then resume at the next statement, while ConstructExtendedVariable and CloseScriptProject
' jump to their exit point instead.
Option Explicit On

Imports EvlaRo.modDiagnostics
Imports GalvoTra
Imports FTEncryption.modEncryption
Imports DAO
Imports FTCollection
Partial Public Class CScriptProject

    'used to log when a script project is modified in any way

    Public Function ApplyMultiSelectAction(ByVal venmMultiSelectAction As genmMultiSelectAction,
                                           Optional ByVal venmActionBlnValue As genmActionBlnValue = genmActionBlnValue.gintACTION_ON,
                                           Optional ByVal venmColor As genmActionColors = genmActionColors.gintCOLOR_DEFAULT,
                                           Optional ByVal strWorkbookID As String = "",
                                           Optional ByVal strEmulatorConnectionID As String = "",
                                           Optional ByVal strFtpConnectionID As String = "",
                                           Optional ByVal strPdfConnectionID As String = "",
                                           Optional ByVal blnCopyGUID As Boolean = False,
                                           Optional ByRef objClipboard As CScriptProject = Nothing) As Boolean

        ' Starts False and is only filled in by the StopTaskEditorRedrawEvent raise, so on the
        ' refusal path, which jumps past that raise, it stays False and cleanup does not restart
        ' redraw.
        Dim blnTaskEditorRedrawStoped As Boolean

        ' The handler logs and resumes at the next statement, so a failure on one step does not
        ' abandon the rest of the selection, and the cleanup at DisallowMeassageDisplayed still
        ' runs.
        On Error GoTo ErrorHandler

        '##############################################################################################
        '# If ALL Selected Actions are Locked, then disallow the requested MultiSelect Action and    #
        '# display a messagebox indicating why the requested Action cannot be performed.              #
        '##############################################################################################
        If AllSelectedActionsAreLocked() Then
            ' Only Cut, Delete, ChangeColor, MakeInactive and the four Set...ID actions are
            ' refused here; any other action, such as Copy, Lock or Breakpoint, falls out of this
            ' Select and is carried out even when every selected action is locked.
            Select Case venmMultiSelectAction
                Case genmMultiSelectAction.genmMultiSelectActionCut
                    Call MsgBox("Locked actions cannot be cut.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Warning")
                    ' Jumping here skips the redraw pause and all of the work, leaving only the
                    ' cursor reset and a redraw restart that is not triggered because the flag is
                    ' still False.
                    GoTo DisallowMeassageDisplayed

                Case genmMultiSelectAction.genmMultiSelectActionDelete
                    Call MsgBox("Locked actions cannot be deleted.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Warning")
                    GoTo DisallowMeassageDisplayed

                Case genmMultiSelectAction.genmMultiSelectActionChangeColor
                    Call MsgBox("Locked actions cannot have their color modified.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Warning")
                    GoTo DisallowMeassageDisplayed

                Case genmMultiSelectAction.genmMultiSelectActionMakeInactive
                    Call MsgBox("Locked actions cannot be disabled or enabled.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Warning")
                    GoTo DisallowMeassageDisplayed

                Case genmMultiSelectAction.genmMultiSelectActionSetWorkbookID,
                     genmMultiSelectAction.genmMultiSelectActionSetEmulatorConnectionID,
                     genmMultiSelectAction.genmMultiSelectActionSetFtpConnectionID,
                     genmMultiSelectAction.genmMultiSelectActionSetPdfConnectionID
                    ' The four connection and workbook setters share one message, since each of
                    ' them changes a property on the locked action.
                    Call MsgBox("Locked actions cannot be modified.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Foxtrot")
                    GoTo DisallowMeassageDisplayed

            End Select

        ElseIf AllSelectedActionsAreUnLocked() Then
            '##############################################################################################
            '# If NO Selected Actions are Locked, then allow the requested MultiSelect Action.           #
            '##############################################################################################

        Else
            '##############################################################################################
            '# If SOME Selected Actions are Locked, then disallow the requested MultiSelect Action and   #
            '# display a messagebox indicating why the requested Action cannot be performed.             #
            '##############################################################################################

            Select Case venmMultiSelectAction

                ' With a mixed selection the user chooses; answering Yes carries on with the whole
                ' selection, and for color changes ChangeColor itself passes over the locked
                ' actions, while No skips all work exactly like the all-locked case.
                Case genmMultiSelectAction.genmMultiSelectActionCut
                    If MsgBox("Some actions are locked and cannot be cut. Would you like to continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "Foxtrot") = MsgBoxResult.No Then
                        GoTo DisallowMeassageDisplayed
                    End If

                Case genmMultiSelectAction.genmMultiSelectActionDelete
                    If MsgBox("Some actions are locked and cannot be deleted. Would you like to continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "Foxtrot") = MsgBoxResult.No Then
                        GoTo DisallowMeassageDisplayed
                    End If

                Case genmMultiSelectAction.genmMultiSelectActionChangeColor
                    If MsgBox("Some actions are locked and cannot have their color modified. Would you like to continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "Foxtrot") = MsgBoxResult.No Then
                        GoTo DisallowMeassageDisplayed
                    End If

                Case genmMultiSelectAction.genmMultiSelectActionMakeInactive
                    If MsgBox("Some actions are locked and cannot be disabled or enabled. Would you like to continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "Foxtrot") = MsgBoxResult.No Then
                        GoTo DisallowMeassageDisplayed
                    End If

                Case genmMultiSelectAction.genmMultiSelectActionSetWorkbookID,
                     genmMultiSelectAction.genmMultiSelectActionSetEmulatorConnectionID,
                     genmMultiSelectAction.genmMultiSelectActionSetFtpConnectionID,
                     genmMultiSelectAction.genmMultiSelectActionSetPdfConnectionID
                    If MsgBox("Some actions are locked and cannot be modified. Would you like to continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "Foxtrot") = MsgBoxResult.No Then
                        GoTo DisallowMeassageDisplayed
                    End If

            End Select

        End If

        '#####################################################################
        '# Stop Redraw of the TaskEditor if it is being redrawn!             #
        '#####################################################################
        RaiseEvent StopTaskEditorRedrawEvent(blnTaskEditorRedrawStoped)

        ' The wait cursor is shown only after the lock checks and redraw pause, so a refused
        ' action never changes the cursor.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Counts every action the loop visits, selected or not, so it holds the 1-based position
        ' of the current action; ChangeColor passes it on in the ColorChanged event.
        Dim intActionPointer As Integer = 0
        ' These two flags are declared once outside the loop and the same variables go to
        ' SetActionLock and SetActionSkip on every iteration, so whatever a call leaves in them
        ' carries to the next selected action.
        Dim blnDisallowLockOfCurrentAction As Boolean = True
        Dim blnSkipCurrentAction As Boolean = True

        '##################################################################################
        '# Go thru the Actions in the current Task and perform the Multi-Select Action on #
        '# each Action that is selected.                                                  #
        '##################################################################################
        Select Case venmMultiSelectAction
            ' Cut, Delete, Copy, Paste, Insert and the two moves each hand the whole selection to
            ' a dedicated routine instead of the per-action loop below; the caller's objClipboard
            ' is passed ByRef through to Cut, Copy, Paste and Insert.
            Case genmMultiSelectAction.genmMultiSelectActionCut
                Call DoCut_MultiSelect(False, False, True, True, True, True, False, True, True, blnCopyGUID, objClipboard)

            Case genmMultiSelectAction.genmMultiSelectActionDelete
                Call DoDelete_MultiSelect(False, True, True, False, True, True, True)

            Case genmMultiSelectAction.genmMultiSelectActionCopy
                Call DoCopy_MultiSelect(True, False, True, True, True, False, True, blnCopyGUID, objClipboard, False, False)

            Case genmMultiSelectAction.genmMultiSelectActionPaste
                Call DoPaste_MultiSelect(False, True, True, True, objClipboard, False)

            Case genmMultiSelectAction.genmMultiSelectActionInsert
                Call DoInsert_MultiSelect(False, True, True, True, blnCopyGUID, objClipboard, False)

            Case genmMultiSelectAction.genmMultiSelectActionMoveUp
                Call DoMoveUp_MultiSelect()

            Case genmMultiSelectAction.genmMultiSelectActionMoveDown
                Call DoMoveDown_MultiSelect()

            Case Else
                ' Only for MakeInactive and Lock, the three Synch routines run once on the current
                ' task before the loop, so whatever they change is already in place when the loop
                ' reads each action's Selected flag.
                If venmMultiSelectAction = genmMultiSelectAction.genmMultiSelectActionMakeInactive Or venmMultiSelectAction = genmMultiSelectAction.genmMultiSelectActionLock Then
                    Call SynchSelectedIfActionComponents(CurrentTask.TaskName, True)
                    Call SynchSelectedLoopActionComponents(CurrentTask.TaskName, True)
                    Call SynchSelectedMouseButtonActionComponents(CurrentTask.TaskName, True)
                End If
                ' The pointer is advanced before the Selected test, keeping it aligned with the
                ' action's position even across unselected actions.
                For Each objAction As CAction In CurrentTask
                    intActionPointer = intActionPointer + 1

                    If objAction.Selected Then
                        Select Case venmMultiSelectAction

                            Case genmMultiSelectAction.genmMultiSelectActionChangeColor
                                ' The function's result is assigned only here and is overwritten
                                ' on each selected action, so it reflects the last selected
                                ' action's ChangeColor outcome; for every other multi-select
                                ' action the function returns its default of False.
                                ApplyMultiSelectAction = ChangeColor(objAction, intActionPointer, venmColor)

                            Case genmMultiSelectAction.genmMultiSelectActionLock
                                Call SetActionLock(objAction, intActionPointer, venmActionBlnValue, blnDisallowLockOfCurrentAction, blnSkipCurrentAction)

                            Case genmMultiSelectAction.genmMultiSelectActionMakeInactive
                                Call SetActionSkip(objAction, intActionPointer, venmActionBlnValue, blnDisallowLockOfCurrentAction, blnSkipCurrentAction)

                            Case genmMultiSelectAction.genmMultiSelectActionBreakpoint
                                ' A False result from SetActionBreakpoint stops the loop, leaving
                                ' any later selected actions without a breakpoint change.
                                If Not SetActionBreakpoint(objAction, intActionPointer, venmActionBlnValue) Then
                                    Exit For
                                End If

                            ' The ID arguments are applied unchanged to each selected action; with
                            ' the optional defaults an empty string is passed.
                            Case genmMultiSelectAction.genmMultiSelectActionSetWorkbookID
                                Call SetActionWorkbookID(objAction, strWorkbookID)

                            Case genmMultiSelectAction.genmMultiSelectActionSetEmulatorConnectionID
                                Call SetActionEmulatorConnectionID(objAction, strEmulatorConnectionID)

                            Case genmMultiSelectAction.genmMultiSelectActionSetFtpConnectionID
                                Call SetActionFtpConnectionID(objAction, strFtpConnectionID)

                            Case genmMultiSelectAction.genmMultiSelectActionSetPdfConnectionID
                                Call SetActionPdfConnectionID(objAction, strPdfConnectionID)

                        End Select
                    End If
                Next objAction

        End Select

' Reached both when the work finishes normally and when a lock check refused or the user answered
' No.
DisallowMeassageDisplayed:
        '##############################################################################################
        '# The application was prevented from performing the requested MultiSelect Action on all     #
        '# selected Actions based on the existence of ALL or SOME Locked actions in the selection.    #
        '##############################################################################################

        '#######################################################################################
        '# Because this procedure temporarily paused the redraw of the TaskEditor, restart it. #
        '#######################################################################################
        On Error Resume Next

        ' Redraw is restarted only when the flag says it was stopped, so a caller that had already
        ' paused redraw does not have it restarted underneath it.
        If blnTaskEditorRedrawStoped Then
            RaiseEvent StartTaskEditorRedrawEvent()
        End If

        ' Reset on every path through this label, including refusals where the wait cursor was
        ' never set.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Function

ErrorHandler:
        If mobjDiagnostics IsNot Nothing AndAlso _
           mobjDiagnostics.IsTraceOn Then
            ' Unlike the other routines in this class, this handler records the error with
            ' AddTraceItem and a formatted number and description rather than AddTraceErr.
            Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.Number & " - " & Err.Description & "'", 0, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
        End If

        ' Execution continues at the statement after the one that failed, so the remaining steps
        ' and the cleanup still run.
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the 1-based position the highlight should move to after the selected actions of the
    ''' named task are deleted, or 0 when the task is not found or the starting pointer or target is
    ''' out of range.
    ''' </summary>
    Public Function CalculateNewActionPtrAftDelete(ByVal strTaskName As String,
                                                   ByVal intStartingActionPtr As Integer,
                                                   ByVal blnOverrideActionLock As Boolean) As Integer
        On Error GoTo ErrorHandler

        ' 0 is the not-found result every early exit returns.
        CalculateNewActionPtrAftDelete = 0

        ' The Task lookup returning Nothing means there is nothing to position in, so 0 is
        ' returned.
        Dim objTask As CTask = Task(strTaskName, Nothing)
        If objTask Is Nothing Then
            Exit Function
        End If
        '##################################################################################
        '# Ensure that the desired starting Action pointer value is valid                 #
        '# otherwise return 0 for not found.                                              #
        '##################################################################################
        If intStartingActionPtr >= 1 And intStartingActionPtr <= objTask.ActionCount Then

            Dim intCurrActionPointer As Integer

            ' The search result is range-checked before use; a value outside 1..ActionCount is
            ' read as no surviving action from the start onward, and 0 is returned.
            Dim intTargetActionPtr As Integer = objTask.GetFirstNonSelectedAction(blnOverrideActionLock, intStartingActionPtr)

            '#####################################################################################
            '# Determine if the target Action ptr is within range.  Simply, it will not be if    #
            '# ALL the Actions from that ptr to the end of the Task are already selected for the #
            '# Multi-Select Action.
            '#####################################################################################
            If intTargetActionPtr >= 1 And intTargetActionPtr <= objTask.ActionCount Then
                Dim intSelectedActionsPreceedingTarget As Integer = 0
                '########################################################################################
                '# Determine # of selected actions from beg of Task to the target ptr.                 #
                '# Subtract this number of selected Actions from the target ptr to determine the       #
                '# ptr to set the highlight on after the Delete MultiSelect action occurs.             #
                '########################################################################################
                For intCurrActionPointer = intTargetActionPtr - 1 To 1 Step -1
                    ' With the override every selected action before the target counts as deleted;
                    ' without it, selected but locked actions are not counted because they stay in
                    ' the task.
                    If (blnOverrideActionLock And objTask.Action(intCurrActionPointer).Selected) Or _
                            (Not blnOverrideActionLock And _
                             objTask.Action(intCurrActionPointer).Selected And _
                             Not objTask.Action(intCurrActionPointer).Locked) Then
                        intSelectedActionsPreceedingTarget = intSelectedActionsPreceedingTarget + 1
                    End If
                Next intCurrActionPointer

                ' Example with selected actions 2, 3 and 5 and a target of 4: with the override
                ' both 2 and 3 count, giving 4 - 2 = 2; without it and with action 3 locked only
                ' action 2 counts, giving 3, where the former action 4 sits after the delete.
                CalculateNewActionPtrAftDelete = intTargetActionPtr - intSelectedActionsPreceedingTarget
            End If
        End If

        ' Switches off the handler so nothing in the exit path can re-enter it.
        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso _
           mobjDiagnostics.IsTraceOn Then
            Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColorError)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Returns True only when the color was actually changed; in that case it raises ColorChanged
    ''' with the given position and marks the project dirty.
    ''' </summary>
    Public Function ChangeColor(ByRef objAction As CAction, _
                                ByVal intActionPtr As Integer, _
                                ByVal venmColor As genmActionColors) As Boolean
        On Error GoTo ErrorHandler

        ChangeColor = False

        ' A missing action is treated as nothing to do and returns False without an event.
        If objAction Is Nothing Then
            Exit Function
        End If

        With objAction
            '#################################################################################################{
            '# Ensure that the Action is Not locked and the Color requested is different from the new color. #
            '#################################################################################################}
            If .Locked Then
                ' Locked actions and actions already in the requested color both return False, so
                ' no event fires and the Dirty flag is left untouched for them.
                Exit Function
            ElseIf .Color = venmColor Then
                Exit Function
            End If

            .Color = venmColor
        End With

        ' Raised after the new color is stored, so handlers reading the action see the updated
        ' value.
        RaiseEvent ColorChanged(intActionPtr, venmColor)
        mobjDirty.Dirty = True
        ' Set last, so any earlier exit or unrecovered step leaves the result False.
        ChangeColor = True

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso _
           mobjDiagnostics.IsTraceOn Then
            Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColorError)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Clears action colors in every task group, marks the project dirty once if any group reported
    ''' a change, and warns once if locked actions were encountered.
    ''' </summary>
    Public Sub ClearAllColors()
        ' Passed to every task group's ClearAllColors and read only after all groups are
        ' processed, so the locked-action warning appears at most once per call.
        Dim blnLockedActionsFound As Boolean

        On Error GoTo ErrorHandler

        Dim blnSuccess As Boolean = False
        Dim blnColorsCleared As Boolean = False
        For Each objTaskGroup As CTaskGroup In mobjTaskGroups
            ' The groups' results are combined with OR: one group reporting success is enough to
            ' mark the project dirty.
            blnSuccess = objTaskGroup.Tasks.ClearAllColors(blnLockedActionsFound)
            If blnSuccess Then
                blnColorsCleared = True
            End If
        Next objTaskGroup

        '#################################################################################################################
        '# If ANY Action Color was actually modified, then set the Project's Dirty flag to TRUE.                         #
        '#################################################################################################################
        If blnColorsCleared Then
            ' Dirty and ClearAllColorsEvent happen once after the loop rather than per group, so
            ' listeners refresh a single time.
            mobjDirty.Dirty = True
            RaiseEvent ClearAllColorsEvent()
        End If
        If blnLockedActionsFound Then
            ' Shown whether or not some colors were cleared, so a mixed selection both updates and
            ' warns.
            MsgBox("Some Actions could not be modified because they are locked.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Warning")
        End If

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso _
           mobjDiagnostics.IsTraceOn Then
            Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColorError)
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Clears breakpoints in every task group and, only if at least one group reports a change,
    ''' marks the project dirty and raises ClearAllBreakpointsEvent once.
    ''' </summary>
    Public Sub ClearAllBreakpoints()
        On Error GoTo ErrorHandler

        Dim blnSuccess As Boolean = False
        Dim blnBreakpointsCleared As Boolean = False
        For Each objTaskGroup As CTaskGroup In mobjTaskGroups
            ' Each group's result is OR-combined into blnBreakpointsCleared; a single True is
            ' enough.
            blnSuccess = objTaskGroup.Tasks.ClearAllBreakpoints()
            If blnSuccess Then
                blnBreakpointsCleared = True
            End If
        Next objTaskGroup

        '#################################################################################################################
        '# If ANY Action Breakpoint was actually modified, then set the Project's Dirty flag to TRUE.                    #
        '#################################################################################################################
        If blnBreakpointsCleared Then
            mobjDirty.Dirty = True
            RaiseEvent ClearAllBreakpointsEvent()
        End If

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso _
           mobjDiagnostics.IsTraceOn Then
            Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColorError)
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Turns off the error task in each task group that has one, optionally raising a before and
    ''' after event around each change; groups without an error task are skipped.
    ''' </summary>
    Public Sub ClearErrorTask(Optional ByVal blnRaiseEvents As Boolean = True)
        On Error GoTo ErrorHandler

        Dim strErrorTaskName As String
        For Each objTaskGroup As CTaskGroup In mobjTaskGroups
            If objTaskGroup.Tasks.ErrorTask IsNot Nothing Then
                ' The name is captured first so the same task can be looked up for the after event
                ' regardless of what ErrorTask returns once it has been turned off.
                strErrorTaskName = objTaskGroup.Tasks.ErrorTask.TaskName

                If blnRaiseEvents Then
                    ' The before event gets the group and the task while it is still the error
                    ' task.
                    RaiseEvent BeforeClearErrorTask(objTaskGroup, objTaskGroup.Tasks.Task(strErrorTaskName))
                End If

                ' blnRaiseEvents is passed through as well, so with False neither this routine nor
                ' the call raises its events.
                objTaskGroup.Tasks.SetErrorTask(objTaskGroup.Tasks.ErrorTask.TaskName, False, blnRaiseEvents, True)

                If blnRaiseEvents Then
                    RaiseEvent AfterSetErrorTaskOff(objTaskGroup.Tasks.Task(strErrorTaskName))
                End If
            End If
        Next objTaskGroup

        On Error Resume Next
        Exit Sub

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso _
           mobjDiagnostics.IsTraceOn Then
            Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColorError)
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Rebuilds a variable whose value is spread over consecutive recordset rows named base-2,
    ''' base-3 and so on, appending each row's VALUE to objVariable and recursing for the next row.
    ''' </summary>
    Public Function ConstructExtendedVariable(ByRef rsVariables As Recordset, _
                                              ByVal strVaraibleName As String, _
                                              ByRef objVariable As JalriRel.CVariable, _
                                              Optional ByVal intIndex As Integer = 1) As Boolean
        ' Unlike most routines here, an error jumps to ExitPoint and ends this level instead of
        ' resuming, so a partly built value is kept with whatever result was already set.
        On Error GoTo ErrorHandler

        ConstructExtendedVariable = False

        ' The index is raised before the name is built, so with the default of 1 the first row
        ' expected is the -2 row; each recursive call passes the raised index on.
        intIndex = intIndex + 1
        ' Example: for variable "X" and index 1 the current record must be named "X-2"; the
        ' recursive call then expects "X-3".
        Dim strTempName As String = strVaraibleName & "-" & intIndex

        Dim strNextName As String
        Dim strTempValue As String
        ' Captured once per level, so each level appends its row to the value as it stood when
        ' that level started.
        Dim strVariableValue As String = DirectCast(objVariable.Value, String)

        With rsVariables
            '#####################################################################################################}
            '# Get the Name from the current record.  Make sure that the name matches the expected extended     #
            '# variable name.  IF it does NOT, then trace it.  IF it does, then get the value.                  #
            '#####################################################################################################}
            If Not IsDBNull(.Fields("VAR_NAME").Value) Then
                ' A null name becomes an empty string, which never equals the expected name and so
                ' takes the mismatch branch.
                strNextName = DirectCast(.Fields("VAR_NAME").Value, String)
            Else
                strNextName = ""
            End If
            ' On a mismatch the result stays False and the recordset is not advanced, leaving the
            ' unexpected row current for the caller.
            If strNextName <> strTempName Then
                '##################################################################################################################
                '# ***########################################## WARNING!!! ###################################################
                '# The extended variable name does NOT MATCH that expected!
                '# ***########################################## WARNING!!! ###################################################
                '##################################################################################################################
                If mobjDiagnostics IsNot Nothing AndAlso _
                   mobjDiagnostics.IsTraceOn Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The next varaible name '" & strNextName & "' does NOT MATCH strTempName '" & strTempName & "' !", 0, 0, False, genmTraceLineColor.genmTraceLineColorError, True, False)
                End If
            Else
                '##################################################################################################################
                '# The extended variable names DO MATCH!
                '##################################################################################################################
                If Not IsDBNull(.Fields("VALUE").Value) Then
                    strTempValue = DirectCast(.Fields("VALUE").Value, String)
                Else
                    strTempValue = ""
                End If

                ' The row's value is appended to the accumulated value; a null VALUE appends
                ' nothing but still consumes the row.
                objVariable.SetValue(strVariableValue & strTempValue, True)
                ' Advances past the consumed row, so on return the recordset sits on the first row
                ' that is not part of this variable, or at EOF.
                .MoveNext()

                If Not .EOF Then
                    '##################################################################################################################
                    '# Get variable records recusively for the next extended field while they are still part of the extended variable #
                    '##################################################################################################################
                    '##################################################################################################################
                    '# Get the Name from the current record.                                                                          #
                    '##################################################################################################################
                    If Not IsDBNull(.Fields("VAR_NAME").Value) Then
                        strNextName = DirectCast(.Fields("VAR_NAME").Value, String)
                    Else
                        strNextName = ""
                    End If

                    ' Only rows IsPartOfExtendedVariable accepts trigger recursion; any other row
                    ' ends the variable successfully and is left current.
                    If IsPartOfExtendedVariable(strNextName) Then
                        ' Success propagates up from the deepest level; a failed nested level
                        ' leaves this level's result False and adds a trace line.
                        If ConstructExtendedVariable(rsVariables, strVaraibleName, objVariable, intIndex) Then
                            ConstructExtendedVariable = True
                        Else
                            If mobjDiagnostics IsNot Nothing AndAlso _
                               mobjDiagnostics.IsTraceOn Then
                                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to ConstructExtendedVarailbe(rsVaraibles, " & strVaraibleName & ", objVariable, " & intIndex & ") Failed!", 0, 0, False, genmTraceLineColor.genmTraceLineColorError, True, False)
                            End If
                        End If
                    Else
                        '##########################################################################################################
                        '# All remaining variables belong to the next variable name so do NOT include them into extended variable #
                        '##########################################################################################################
                        ConstructExtendedVariable = True
                    End If
                Else
                    '##################################################################################################
                    '# The EOF was encountered, so the extended variable is complete.                                 #
                    '##################################################################################################
                    ConstructExtendedVariable = True
                End If
            End If
        End With

ExitPoint:
        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso _
           mobjDiagnostics.IsTraceOn Then
            Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColorError)
        End If

        ' Logs and leaves through ExitPoint, returning the value set so far, which is False unless
        ' success was already recorded.
        GoTo ExitPoint
    End Function

    ''' <summary>
    ''' Leaves mouse-sequence editing: empties the test stack, restores the startup task, clears the
    ''' stack type, refreshes the parent mouse-sequence action's Blocked state, returns the UI to
    ''' the parent task and step, and resets the stored parent location.
    ''' </summary>
    Public Sub CloseMouseSequence()

        Dim objMouseSeqAction As CAction = Nothing

        On Error GoTo ErrorHandler
        '##############################################################################################################
        '#  remove items from TestStack
        '#  Return to original operating task (TaskName=mstrMouseSequenceParentTaskName)
        '#      if successful search otherwise error
        '############################################################################################################## 
        If mobjDiagnostics IsNot Nothing AndAlso _
           mobjDiagnostics.IsTraceOn Then
            ' Entry and exit trace lines bracket the routine so the trace shows where it starts
            ' and ends.
            Call mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.genmTraceLineColorDefault)
        End If

        '##################################################################################
        '#  code for teststack
        '##################################################################################
        mobjTestStack.ClearStack()

        '##################################################################################
        '#  code to restore Start up
        '##################################################################################
        RestoreOriginalStartupTask(False)

        ' The stack type is cleared with an empty name before navigating back to the parent task.
        mobjRunSettings.SetStackType(genmStackType.genmNoStackBeingUsed, "")

        '##################################################################################
        '#  locate the mouse sequence parent task & step ptr and go.
        '##################################################################################
        If mobjDiagnostics IsNot Nothing AndAlso _
           mobjDiagnostics.IsTraceOn Then
            Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEFORE retrieving the 'Mouse Seq' Action.", 0, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
            Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "(TaskName=" & mstrMouseSequenceParentTaskName & ")" & "(ActionPointr=" & mintMouseSequenceParentStepNumber.ToString & ").", 0, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
        End If

        ' The parent is found by the task name and step stored in mstrMouseSequenceParentTaskName
        ' and mintMouseSequenceParentStepNumber; if the lookup throws, the handler resumes at the
        ' next line and objMouseSeqAction stays Nothing.
        objMouseSeqAction = Task(mstrMouseSequenceParentTaskName, Nothing).Action(mintMouseSequenceParentStepNumber)

        If mobjDiagnostics IsNot Nothing AndAlso _
           mobjDiagnostics.IsTraceOn Then
            Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER retrieving the 'Mouse Seq' Action -> (objMouseSeqAction.ActionType=" & objMouseSeqAction.ActionTypeAsString & ")", 0, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
        End If

        ' The Blocked update runs only when the stored location really holds a mouse-sequence
        ' action; otherwise the failure is only traced and closing continues.
        If objMouseSeqAction IsNot Nothing AndAlso _
           objMouseSeqAction.ActionType = genmActionType.genmActionTypeDoMouseSequence Then
            If mobjDiagnostics IsNot Nothing AndAlso _
               mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "SUCCESSFULLY found the 'Mouse Sequence' Action.", 0, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
            End If

            '###############################################################################################################
            '# Determine if ParentMouseSeqAction is Blocked based on ScriptProject's Privacy Setting
            If objMouseSeqAction.ActionType = genmActionType.genmActionTypeDoMouseSequence Then
                ' Blocked is recomputed from the project's privacy setting now that editing of the
                ' sequence is ending.
                objMouseSeqAction.Blocked = IsActionBlocked(objMouseSeqAction, genmBlockableFeatures.genmBlockableFeatureNone, 0)
            End If
            '###############################################################################################################
        Else
            If mobjDiagnostics IsNot Nothing AndAlso _
               mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "FAILED to find the 'Mouse Sequence' Action!", 0, 0, False, genmTraceLineColor.genmTraceAllTraceLineColorsError, True, False)
            End If
        End If

        ' When the parent task is already on top of the stack the UI is refreshed from that stack
        ' item; otherwise the parent task is made current and moved to the stored step.
        If mstrMouseSequenceParentTaskName = mobjStack.GetTopStackItem.TaskName Then
            mobjStack.UpdateUIWithTopStackItem(True, True, False)
        Else
            Call SetCurrentTask(mstrMouseSequenceParentTaskName, True)
            CurrentTask.MoveTo(mintMouseSequenceParentStepNumber, True, True, genmActionSelection.genmActionSelectionToggle)
        End If
        ' The stored location is reset to an empty name and step 1 only after navigation, since
        ' both branches above still read it.
        mstrMouseSequenceParentTaskName = ""
        mintMouseSequenceParentStepNumber = 1

        ' Cleared last, so the editing flag is still set while the stack and UI are restored.
        mobjSessionSettings.EditingMouseSequence = False

        On Error Resume Next
        ' Resume Next from here on means the cleanup and exit trace cannot raise.
        objMouseSeqAction = Nothing   'memory performance

        If mobjDiagnostics Is Nothing Then
            Exit Sub
        Else
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.genmTraceLineColorDefault)
            End If
        End If

        Exit Sub
ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso _
           mobjDiagnostics.IsTraceOn Then
            Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColorError)
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Closes the project: optionally saves or prompts to save, raises close events, clears the
    ''' clipboard if the privacy setting asks for it, restores run settings from user preferences,
    ''' reinitializes project state and optionally the stack; returns True only when the close
    ''' completes.
    ''' </summary>
    Public Function CloseScriptProject(Optional ByVal blnRaiseEvents As Boolean = False, _
                                       Optional ByVal blnPromptForDirtySave As Boolean = True, _
                                       Optional ByVal blnAutoSave As Boolean = False, _
                                       Optional ByVal blnCloseOpenDB As Boolean = True, _
                                       Optional ByVal blnResetStack As Boolean = True) As Boolean

        ' Filled in by StopTaskEditorRedrawEvent and read at exitpoint, so redraw is restarted on
        ' every exit, including a cancelled save prompt.
        Dim blnTaskEditorRedrawStoped As Boolean

        On Error GoTo ErrorHandler

        CloseScriptProject = False

        '#####################################################################
        '# Stop Redraw of the TaskEditor if it is being redrawn!             #
        '#####################################################################
        RaiseEvent StopTaskEditorRedrawEvent(blnTaskEditorRedrawStoped)

        ' Saving or prompting is considered only for these three access levels; for any other
        ' level dirty changes are discarded silently.
        If mobjCurrentUser.UserAccessLevel = genmUserAccessLevel.genmUserReadOnlyAccess Or _
           mobjCurrentUser.UserAccessLevel = genmUserAccessLevel.genmUserCreateEditAccess Or _
           mobjCurrentUser.UserAccessLevel = genmUserAccessLevel.genmUserFullAccess Then

            If mobjDirty.Dirty Then
                ' With prompting on, the user's answer decides; with prompting off, blnAutoSave
                ' alone decides, and when both are off unsaved changes are dropped.
                If blnPromptForDirtySave Then
                    Select Case MsgBox("Do you want to save changes to " & mstrScriptProjectName & "?", _
                                       MsgBoxStyle.OkCancel Or _
                                       MsgBoxStyle.AbortRetryIgnore Or _
                                       MsgBoxStyle.Critical Or _
                                       MsgBoxStyle.Question _
                                       , "Foxtrot")
                        ' Cancel aborts the whole close: control jumps to exitpoint with the
                        ' result still False and the project left open.
                        Case MsgBoxResult.Cancel
                            GoTo exitpoint
                        Case MsgBoxResult.No
                            '#########################################################################
                            '# Do nothing
                            '#########################################################################
                        Case MsgBoxResult.Yes
                            '#########################################################################
                            '# Save scriptfile.xml and scriptproject.db before closing project
                            '#########################################################################
                            WriteScriptProject(True)
                    End Select
                Else
                    '######################################################################################
                    '# Auto save Save ScriptProject if blnAutoSave is set and no prompt for saving is set #
                    '######################################################################################
                    If blnAutoSave Then
                        ' The same save as the Yes answer, done without asking.
                        WriteScriptProject(True)
                    End If
                End If
            Else
                '#####################################################################################
                '# Do nothing                                                                        #
                '#####################################################################################
            End If

        End If

        ' BeforeCloseProject is raised only when events are requested and task groups exist.
        If mobjTaskGroups IsNot Nothing Then
            If blnRaiseEvents Then
                RaiseEvent BeforeCloseProject(mstrScriptProjectName)
            End If
        End If

        '#############################################################
        '# Determine if the Clipboard should be cleared on closure   #
        '#############################################################
        If mblnLastPrivacySetting_ClearClipboard Then
            ' Uses the privacy setting recorded last, so the clipboard is emptied before project
            ' state is reset.
            My.Computer.Clipboard.Clear()
        End If

        '###############################################################################################################}
        '# Restore the RunSpeed and IgnoreBreakpoints values to the DEFAULT value stored in the User's Options table.  }
        '###############################################################################################################}
        mobjRunSettings.RunSpeed = CInt(mobjCurrentUser.FTOPrefVal(genmFTO.genmFTO_RunSpeed))
        ' A stored RunSpeed preference of exactly 11 also turns FullSpeed on; any other value
        ' turns it off.
        If CInt(mobjCurrentUser.FTOPrefVal(genmFTO.genmFTO_RunSpeed)) = 11 Then
            mobjRunSettings.FullSpeed = True
        Else
            mobjRunSettings.FullSpeed = False
        End If


        ' The IgnoreBreakpoints preference is copied as is, so closing drops any in-session
        ' breakpoint override.
        If mobjCurrentUser.FTOPrefVal(genmFTO.genmFTO_Breakpoints) Then
            mobjRunSettings.IgnoreBreakpoints = True
        Else
            mobjRunSettings.IgnoreBreakpoints = False
        End If

        '##########################################################################################################################
        '# Determine if the Display mode should be set back to default of 'Display' OR 'NotDisplay' based on users preferance.   #
        '##########################################################################################################################
        If mobjCurrentUser.FTOPrefVal(genmFTO.genmFTO_DisplayMode) Then
            ' The DisplayMode preference is inverted: a true preference turns ShowData off.
            mobjRunSettings.ShowData = False
        Else
            mobjRunSettings.ShowData = True
        End If
        ' Called after RunSpeed and FullSpeed are both set, so it works from the restored values.
        mobjRunSettings.UpdateRunSpeed()

        ' History is logged only when a project path is known, so closing a project without a path
        ' records nothing.
        If mstrFullScriptProjectPath <> "" Then
            RaiseEvent LogHistory(genmHistoryEventID.genmHistoryEventCloseScriptProject, "", "", "", mstrFullScriptProjectPath, "", "", "", "", "", False, "")
        End If

        ' blnCloseOpenDB is passed through, so callers can keep the open database across the
        ' reset.
        InitializeProject(blnCloseOpenDB)

        Ready = False

        If blnRaiseEvents Then
            RaiseEvent AfterCloseProject()

            ' DoEvents lets queued window messages, including those from AfterCloseProject
            ' handlers, be processed before the stack is reset.
            System.Windows.Forms.Application.DoEvents()
        End If

        If blnResetStack Then
            Call mobjRunSettings.ReinitializeStack()
        End If
        ' Cleared after the reset so a later close does not prompt again for the project just
        ' closed.
        mobjDirty.Dirty = False

        CloseScriptProject = True

' Shared by success, Cancel and error paths; the Resume Next here keeps the redraw restart from
' re-entering the handler.
exitpoint:
        On Error Resume Next

        If blnTaskEditorRedrawStoped Then
            RaiseEvent StartTaskEditorRedrawEvent()
        End If

        Exit Function
ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso _
           mobjDiagnostics.IsTraceOn Then
            Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColorError)
        End If

        ' Errors end the close at exitpoint with the result False, though steps already done are
        ' not undone.
        GoTo exitpoint
    End Function

End Class
