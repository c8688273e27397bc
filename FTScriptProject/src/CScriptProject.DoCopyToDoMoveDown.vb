' Copies, cuts, deletes, pastes and moves down the selected actions of the current task, using a
' clipboard project whose startup task holds the copied actions. DoCopy_MultiSelect marks the rows
' to take, copies them (with any task called by a mouse click action) into a clipboard, then gives
' If and Loop groups fresh GUIDs. DoCut_MultiSelect is that copy followed by DoDelete_MultiSelect,
' which removes selected rows bottom-up while keeping the execution stack pointer in step.
' DoInsert_MultiSelect pastes a clipboard after the action pointer and reselects the pasted rows,
' and DoMoveDown_MultiSelect cuts the selection into the move-actions clipboard and pastes it
' further down. Each method records trapped errors in the diagnostics trace when tracing is on;
' all but DoMoveDown_MultiSelect then resume at the next statement.
Option Strict Off
Option Explicit On

Imports System.IO.File
Imports System.Runtime.InteropServices
Imports FTWin32
Imports EvlaRo
Imports JalriRel
Imports ZenveRel
Imports FTEncryption
Imports FTCollection
Imports System.ComponentModel

Partial Public Class CScriptProject


    ''' <summary>
    ''' Works in two passes over the current task's 1-based rows: the first builds a mask of extra
    ''' rows to copy, the second copies every qualifying row in row order into the clipboard's
    ''' startup task, so the clipboard keeps the task's relative order. The clipboard is the
    ''' caller's if one is passed; otherwise it is one of the two member clipboards, chosen by
    ''' blnUseClipboardForMovingActions.
    ''' </summary>
    Public Sub DoCopy_MultiSelect(blnOverrideActionLock As Boolean, blnIncludeBreakpoint As Boolean, blnSynchSelectedIfActionComponents As Boolean, blnSynchSelectedLoopActionComponents As Boolean, blnSynchSelectedMouseDownActionComponents As Boolean, blnUseClipboardForMovingActions As Boolean, blnChangeMouseSeqGUIDs As Boolean,
    Optional blnCopyGUID As Boolean = False, Optional ByRef objClipboard As CScriptProject = Nothing,
    Optional blnSuppressGUIDChanges As Boolean = False, Optional blnCopyEndTaskAction As Boolean = False)
        Dim objAction As CAction = Nothing
        Dim intCalledByActionIndex As Integer
        Dim objTask As CTask = Nothing
        Dim strSequenceGUID As String = String.Empty
        Dim intThenIndex As Integer
        Dim intElseIndex As Integer
        Dim intEndIfIndex As Integer
        Dim strIfGUID As String = String.Empty
        Dim intCalledByLoopIndex As Integer
        Dim intNextIndex As Integer
        Dim strLoopGUID As String = String.Empty
        Dim lngErr As Integer
        Dim strErr As String
        Dim blnObjClipboardProvided As Boolean = True

        ' The handler resumes at the statement after a failure, so one bad action is skipped and
        ' the copy carries on with the rest.
        On Error GoTo HandleErr

        ' When blnCopyEndTaskAction is False the end task action is dropped from the selection;
        ' when True it stays selected and is marked in the mask further down.
        If Not blnCopyEndTaskAction Then
            RemoveEndTaskFromMultiselectList()
        End If

        '---Configure the objClipboard variable
        Dim blnCopiedSeq(CurrentTask.ActionCount) As Boolean
        ' The mask blnCopiedSeq runs from 0 to ActionCount; element 0 is never used because rows
        ' start at 1. blnObjClipboardProvided records whether the caller supplied a clipboard,
        ' which later decides both the ClipboardAvailable event and the reset of objClipboard.
        If objClipboard Is Nothing Then
            blnObjClipboardProvided = False
            If blnUseClipboardForMovingActions Then
                objClipboard = mobjClipboard_MoveActions
            Else
                objClipboard = mobjClipboard
            End If
        End If

        ' Emptying the clipboard first means it holds only the actions taken by this call.
        ClearClipboard(objClipboard)

        ' A selected row that is part of an If, Loop or mouse-button group, and carries that
        ' group's GUID, marks itself and every row with the same GUID. Example: If at row 3, Else
        ' at 5 and EndIf at 8 share one IFGUID; selecting only row 8 marks rows 3, 5 and 8. Each
        ' match costs a full scan of the task.
        For intPropIndex As Integer = 1 To CurrentTask.ActionCount
            With CurrentTask(intPropIndex)
                If .Selected Then
                    If blnSynchSelectedIfActionComponents Then
                        If CurrentTask.IsIfActionComponent(intPropIndex) Then
                            If .ExtProp.PropertyExists("IFGUID") Then
                                blnCopiedSeq(intPropIndex) = True
                                'Check the rest of the If action components
                                For intPropIndex2 As Integer = 1 To CurrentTask.ActionCount
                                    If CurrentTask.IsIfActionComponent(intPropIndex2) Then
                                        If CurrentTask(intPropIndex2).ExtProp.PropertyExists("IFGUID") Then
                                            ' Both values go through CStr, so the match is a
                                            ' string comparison of the GUID properties.
                                            If CStr(.ExtProp.Value("IFGUID")) = CStr(CurrentTask(intPropIndex2).ExtProp.Value("IFGUID")) Then
                                                blnCopiedSeq(intPropIndex2) = True
                                            End If
                                        End If
                                    End If
                                Next intPropIndex2
                            End If
                        End If
                    End If
                    If blnSynchSelectedLoopActionComponents Then
                        If CurrentTask.IsLoopActionComponent(intPropIndex) Then
                            If .ExtProp.PropertyExists("LOOPGUID") Then
                                blnCopiedSeq(intPropIndex) = True
                                'Check the rest of the Loop action components
                                For intPropIndex2 As Integer = 1 To CurrentTask.ActionCount
                                    If CurrentTask.IsLoopActionComponent(intPropIndex2) Then
                                        If CurrentTask(intPropIndex2).ExtProp.PropertyExists("LOOPGUID") Then
                                            If CStr(.ExtProp.Value("LOOPGUID")) = CStr(CurrentTask(intPropIndex2).ExtProp.Value("LOOPGUID")) Then
                                                blnCopiedSeq(intPropIndex2) = True
                                            End If
                                        End If
                                    End If
                                Next intPropIndex2
                            End If
                        End If
                    End If
                    If blnSynchSelectedMouseDownActionComponents Then
                        If CurrentTask.IsMouseButtonActionComponent(intPropIndex) Then
                            If .ExtProp.PropertyExists("MOUSEBUTTONGUID") Then
                                blnCopiedSeq(intPropIndex) = True
                                'Check the rest of the mouse button action components
                                For intPropIndex2 As Integer = 1 To CurrentTask.ActionCount
                                    If CurrentTask.IsMouseButtonActionComponent(intPropIndex2) Then
                                        If CurrentTask(intPropIndex2).ExtProp.PropertyExists("MOUSEBUTTONGUID") Then
                                            If CStr(.ExtProp.Value("MOUSEBUTTONGUID")) = CStr(CurrentTask(intPropIndex2).ExtProp.Value("MOUSEBUTTONGUID")) Then
                                                blnCopiedSeq(intPropIndex2) = True
                                            End If
                                        End If
                                    End If
                                Next intPropIndex2
                            End If
                        End If
                    End If
                    ' This is the only way an end task action enters the copy, since the second
                    ' pass skips a selected end task unless its mask entry is set.
                    If blnCopyEndTaskAction Then
                        If CurrentTask.Action(intPropIndex).ActionType = GalvoTra.genmAction.gintENDTASKACTION Then
                            blnCopiedSeq(intPropIndex) = True
                        End If
                    End If
                End If
            End With 'CurrentTask(intPropIndex)
        Next intPropIndex

        ' A row is copied if it is selected and not the end task, or if the first pass marked it.
        ' A locked row is copied only when blnOverrideActionLock is True.
        For intActionIndex As Integer = 1 To CurrentTask.ActionCount
            Dim objFromAction As CAction = CurrentTask(intActionIndex)
            With objFromAction
                If (.Selected And .ActionType <> GalvoTra.genmAction.gintENDTASKACTION) OrElse blnCopiedSeq(intActionIndex) Then
                    If blnOverrideActionLock Or (Not blnOverrideActionLock And Not .Locked) Then
                        objAction = New CAction
                        ' The clipboard receives a new CAction filled by Copy, so later edits to
                        ' clipboard actions work on the new object; blnCopyGUID is passed on to
                        ' Copy.
                        objAction.Copy(objFromAction, blnCopyGUID, True, False)

                        ' Breakpoints are cleared on the copy unless blnIncludeBreakpoint asks to
                        ' keep them.
                        If Not blnIncludeBreakpoint Then
                            objAction.Breakpoint = False
                        End If
                        objClipboard.StartupTask.AddAction(objAction, True, True)

                        '---Task Actions
                        If objAction.ActionType = GalvoTra.genmAction.gintMOUSE_CLICK_ACTION Then
                            'We'll be calling a task by sequence GUID in the added action
                            strSequenceGUID = objAction.ExtProp.Value("SEQGUID")
                            ' A mouse click action refers to a task by its SEQGUID. That task is
                            ' copied into a new CTask, a standard task of the same name is added
                            ' to the clipboard project, and the copy's content is copied onto it,
                            ' so the clipboard carries the called task along with the action.
                            objTask = New CTask()
                            objTask.CopyFromTask(TaskByGUID(strSequenceGUID, Nothing), True, True)
                            objClipboard.AddTask(objTask.TaskName, GalvoTra.genmTaskType.gintTASK_STANDARD, "")
                            objClipboard.Task(objTask.TaskName, Nothing).CopyFromTask(objTask, True, True)
                        End If

                        ' This runs after the called task has been placed in the clipboard, so
                        ' AssignNewMouseSeqGUID gets both the clipboard and the copied action.
                        If blnChangeMouseSeqGUIDs Then AssignNewMouseSeqGUID(objClipboard, objAction)
                    End If
                End If
            End With 'objFromAction
        Next intActionIndex

        ' A copy into the move-actions clipboard keeps its GUIDs, does not call
        ' NoteClipboardRestrictions and raises no event; only an ordinary copy does these steps.
        If Not blnUseClipboardForMovingActions Then
            '---Refresh the If, Else and EndIf Vars
            If objClipboard.StartupTask.ActionCount > 0 Then
                ' intCalledByActionIndex tracks the 1-based position of objClipAction in the
                ' clipboard task, which is what the position-index lookups expect. When
                ' blnSuppressGUIDChanges is set the loop exits on its first pass, so no GUID
                ' changes, but the restrictions are still noted below.
                intCalledByActionIndex = 0
                For Each objClipAction As CAction In objClipboard.StartupTask
                    If blnSuppressGUIDChanges Then Exit For
                    intCalledByActionIndex += 1
                    If objClipAction.ActionType = GalvoTra.genmAction.gintIFCONDITIONACTION Then
                        With objClipboard.StartupTask
                            'Get a new IFGUID & assign it to the three actions if the three actions have GUIDs
                            If .GetIfActionPositionIndices(intCalledByActionIndex, intThenIndex, intElseIndex, intEndIfIndex) Then
                                'Use the same GUID for the three actions
                                strIfGUID = mobjFTWin32.GenerateGUID(True, False)
                                If intThenIndex > 0 Then
                                    .Action(intThenIndex).ExtProp.SetValue("IFGUID", strIfGUID, True)
                                End If
                                If intElseIndex > 0 Then
                                    .Action(intElseIndex).ExtProp.SetValue("IFGUID", strIfGUID, True)
                                End If
                                If intEndIfIndex > 0 Then
                                    .Action(intEndIfIndex).ExtProp.SetValue("IFGUID", strIfGUID, True)
                                End If
                            End If
                        End With 'objClipboard.StartupTask
                    ElseIf objClipAction.ActionType = GalvoTra.genmAction.gintLoopAction Then
                        With objClipboard.StartupTask
                            'Do the same for the nxt action & its corresponding loop action
                            If .GetLoopActionPositionIndices(intCalledByActionIndex, intCalledByLoopIndex, intNextIndex) Then
                                strLoopGUID = mobjFTWin32.GenerateGUID(True, False)
                                If intCalledByLoopIndex > 0 Then
                                    .Action(intCalledByLoopIndex).ExtProp.SetValue("LOOPGUID", strLoopGUID, True)
                                End If
                                If intNextIndex > 0 Then
                                    .Action(intNextIndex).ExtProp.SetValue("LOOPGUID", strLoopGUID, True)
                                End If
                            End If
                        End With 'objClipboard.StartupTask
                    End If
                Next objClipAction
                ' The restrictions are noted against the task the actions came from.
                objClipboard.NoteClipboardRestrictions(CurrentTask)

                ' The event fires only when this method picked the member clipboard itself, not
                ' when a caller supplied its own.
                If Not blnObjClipboardProvided Then
                    '---We just did a menu copy action
                    RaiseEvent ClipboardAvailable()
                End If
            End If
        End If

        ' objClipboard is ByRef; if it was Nothing on entry, it is set back to Nothing so the
        ' caller's variable does not keep pointing at the member clipboard.
        On Error Resume Next
        objAction = Nothing
        If Not blnObjClipboardProvided Then
            objClipboard = Nothing
        End If
        Exit Sub

' The error number and text are traced only when diagnostics exist and tracing is on. Resume Next
' then continues after the failing statement, so no error reaches the caller.
HandleErr:
        lngErr = Err.Number
        strErr = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strErr)
            End If
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies the selection, then deletes the same selection. The copy never renews mouse sequence
    ''' GUIDs, and blnCopyGUID is also passed as blnSuppressGUIDChanges, so a cut that keeps GUIDs
    ''' also keeps the If and Loop GUIDs in the clipboard.
    ''' </summary>
    Public Sub DoCut_MultiSelect(blnOverrideActionLock As Boolean, blnIncludeBreakpoint As Boolean, blnSynchSelectedIfActionComponents As Boolean, blnSynchSelectedLoopActionComponents As Boolean, blnForceDeleteLoopTracker As Boolean, blnSynchSelectedMouseDownActionComponents As Boolean, blnUseClipboardForMovingActions As Boolean, blnAdjustStackPtrsAfterCut As Boolean, blnRefreshActionsAftDelete As Boolean,
    Optional blnCopyGUID As Boolean = False, Optional ByRef objClipboard As CScriptProject = Nothing)
        On Error GoTo HandleErr

        ' The end task is taken out of the selection before the copy, so it is neither copied nor
        ' deleted.
        RemoveEndTaskFromMultiselectList()

        Call Me.DoCopy_MultiSelect(blnOverrideActionLock, blnIncludeBreakpoint, blnSynchSelectedIfActionComponents, blnSynchSelectedLoopActionComponents, blnSynchSelectedMouseDownActionComponents, blnUseClipboardForMovingActions, False, blnCopyGUID, objClipboard, blnCopyGUID)
        ' DoCopy_MultiSelect handles its own errors, so this delete runs whatever the copy did.
        ' Group synching is off here, so only the rows still selected are removed; the lock
        ' override, loop-tracker flag, stack and refresh options are passed through.
        Call Me.DoDelete_MultiSelect(blnOverrideActionLock, False, False, blnForceDeleteLoopTracker, False, blnAdjustStackPtrsAfterCut, blnRefreshActionsAftDelete)

        On Error Resume Next

        Exit Sub

HandleErr:
        Dim lngErr As Integer = Err.Number
        Dim strErr As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strErr)
            End If
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' The order of steps matters. Selections are extended to whole groups first, then the
    ''' selection range and action pointer are captured, the stack pointer and the new action
    ''' pointer are worked out while the doomed rows still exist, the rows are deleted bottom-up,
    ''' and the display is refreshed.
    ''' </summary>
    Public Sub DoDelete_MultiSelect(blnOverrideActionLock As Boolean, blnSynchSelectedIfActionComponents As Boolean, blnSynchSelectedLoopActionComponents As Boolean, blnForceDeleteLoopTracker As Boolean, blnSynchSelectedMouseDownActionComponents As Boolean, blnAdjustStackPtrsAfterDelete As Boolean, blnRefreshActionsAftDelete As Boolean)
        Dim lngRow As Integer
        Dim strTaskName As String = String.Empty
        Dim lngPointerAction As Integer
        Dim lngActionIndex As Integer
        Dim lngTotSelectedActions As Integer
        Dim lngFirstSelectedAction As Integer
        Dim lngLastSelectedAction As Integer
        Dim lngNewActionPtr As Integer
        Dim blnWasStackPointerSelected As Boolean
        Dim lngErr As Integer
        Dim strErr As String
        Dim objStack As CStack

        On Error GoTo HandleErr
        ' objStack and mobjStack refer to the same stack here, so the calls made through either
        ' one act on that stack.
        objStack = mobjStack

        'Remove any Endtask actions from the multi-select list
        RemoveEndTaskFromMultiselectList()

        '---Because we could be deleting part of an If block, we need to remove actions from other If blocks
        'To assist here, add in each part of an ifgrp
        If blnSynchSelectedIfActionComponents Then
            ' These calls must come before the counts and first/last rows are read below, because
            ' those values are taken from the selection after it has been synched.
            Call Me.SynchSelectedIfActionComponents(CurrentTask.TaskName, False)
        End If
        If blnSynchSelectedLoopActionComponents Then
            Call Me.SynchSelectedLoopActionComponents(CurrentTask.TaskName, False)
        End If
        If blnSynchSelectedMouseDownActionComponents Then
            Call Me.SynchSelectedMouseButtonActionComponents(CurrentTask.TaskName, False)
        End If

        strTaskName = CurrentTask.TaskName
        lngPointerAction = CurrentTask.ActionPointer
        lngTotSelectedActions = CurrentTask.GetTotalSelectedActionCount(blnOverrideActionLock)
        lngFirstSelectedAction = CurrentTask.GetFirstSelectedAction(blnOverrideActionLock, 1)
        lngLastSelectedAction = CurrentTask.GetLastSelectedAction(blnOverrideActionLock, -1)
        ' The bold font is removed from the pointer row while that row still exists at its current
        ' index.
        CurrentTask.UnBoldActionFont(CurrentTask.ActionPointer)

        blnWasStackPointerSelected = False

        ' This runs only when the stack top is in this task. Example with the stack pointer at row
        ' 10: deleting rows 4 to 6 gives 4 < 10, so the pointer is cleared now and redrawn at the
        ' end; deleting rows 10 to 12 leaves it drawn but sets the flag; deleting rows 12 to 14
        ' changes nothing.
        If blnAdjustStackPtrsAfterDelete Then
            If Not objStack.IsEmpty Then
                If objStack.GetTopStackItem.TaskName = CurrentTask.TaskName Then
                    'The current position in the stack can be influenced by the delete()
                    'function
                    'If we delete an action whose position is less than the current
                    'position in the stack then the stack pointer gets clobbered.
                    'Must prevent this by redrawing the pointer at the end of this procedure

                    'Similarly if the selected actions to be deleted includes the pointer's
                    'current position, then the stack is cleared and this too needs to be redrawn
                    If lngFirstSelectedAction < objStack.GetTopStackItem.ActionPointer Then
                        blnWasStackPointerSelected = True
                        Call objStack.ClearExecutionPointer()
                    ElseIf Me.CurrentTask.Action(objStack.GetTopStackItem.ActionPointer).Selected = True Then
                        blnWasStackPointerSelected = True
                    End If

                End If
            End If
        End If

        With CurrentTask
            'Get the new action pointer before deleting
            lngNewActionPtr = Me.CalculateNewActionPtrAftDelete(strTaskName, lngPointerAction, blnOverrideActionLock)

            ' The stack pointers are adjusted while the selection still marks which rows will go.
            If blnAdjustStackPtrsAfterDelete Then
                'The action pointers in the stack must be adjusted when
                'the user deletes actions from tasks high in the stack
                Call mobjStack.AdjustActionPtrsAfterDelete(strTaskName, blnOverrideActionLock)
            End If

            ' Going from the last row up means deleting a row never shifts the index of a row not
            ' yet visited. Going downward, deleting row 3 would turn row 5 into row 4 and the
            ' wrong row would be checked next.
            For lngActionIndex = CurrentTask.ActionCount To 1 Step -1
                If CurrentTask.Action(lngActionIndex).Selected Then
                    If Not CurrentTask.Action(lngActionIndex).Locked Or blnOverrideActionLock Then
                        With CurrentTask.Action(lngActionIndex)
                            ' A mouse click action owns the task named by its SEQGUID, and that
                            ' task is deleted with it. Loop trackers for a deleted loop's LOOPGUID
                            ' are removed only when loop synching or blnForceDeleteLoopTracker is
                            ' set.
                            If .ActionType = GalvoTra.genmAction.gintMOUSE_CLICK_ACTION Then
                                Call Me.DeleteTask(Me.TaskByGUID(.ExtProp.Value("SEQGUID"), Nothing).TaskName)
                            ElseIf .ActionType = GalvoTra.genmAction.gintLoopAction Then
                                If blnSynchSelectedLoopActionComponents Or blnForceDeleteLoopTracker Then
                                    mobjLoopTrackers.DeleteAllLoopTrackersForLoopGUID(.ExtProp.Value("LOOPGUID"))
                                End If
                            End If
                        End With 'CurrentTask.Action(lngActionIndex)
                        ' This resolves to CurrentTask through the outer With, because the inner
                        ' With block has already ended.
                        .DeleteSpecificAction(lngActionIndex)
                    End If
                End If
            Next lngActionIndex

            ' Only the rows that now fill the deleted range are refreshed. Example: first selected
            ' 4, last 9, with 3 rows deleted, refreshes rows 4 to 6.
            If blnRefreshActionsAftDelete Then
                For lngRow = lngFirstSelectedAction To lngLastSelectedAction - lngTotSelectedActions
                    .MoveTo(lngRow, False, False)
                    Call .RefreshAction(lngRow)
                Next lngRow

                ' Colors are recomputed from the first deleted row down. If no selected row is
                ' left, the pointer moves to the position computed before the delete; if selected
                ' rows survived, for example locked rows, it moves to the last of them.
                Call .RefreshAlternatingColors(lngFirstSelectedAction)
                If Not blnOverrideActionLock Then
                    .RefreshHighlightForAllSelectedActions()
                End If

                If .GetTotalSelectedActionCount(True) = 0 Then
                    'No more selected actions -- make the next action after the deleted blocks the current action
                    .MoveTo(lngNewActionPtr, True, True, GalvoTra.genmActionSelection.gintSELECTION_EXTEND)
                Else
                    .MoveTo(.GetLastSelectedAction(True, -1), True, False)
                End If

            End If

        End With 'CurrentTask


        ' The flag is only set when blnAdjustStackPtrsAfterDelete is True, so this redraws exactly
        ' the pointer cleared or covered earlier.
        If blnWasStackPointerSelected And blnAdjustStackPtrsAfterDelete Then Call objStack.ShowExecutionPointer()

        objStack = Nothing

        On Error Resume Next
        Exit Sub

HandleErr:
        lngErr = Err.Number
        strErr = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strErr)
            End If
        End If
        Resume Next


    End Sub

    ''' <summary>
    ''' Pastes the clipboard's startup task after the current action pointer. The pointer position
    ''' and action count are recorded before the paste because the stack adjustment needs the
    ''' pre-paste values.
    ''' </summary>
    Public Sub DoInsert_MultiSelect(blnUseClipboardForMovingActions As Boolean, blnAdjustStackPtrsAfterInsert As Boolean, blnRefreshActionsAftInsert As Boolean, blnChangeMouseSeqGUIDs As Boolean,
    Optional blnCopyGUID As Boolean = False, Optional ByRef objClipboard As CScriptProject = Nothing, Optional blnSuppressGUIDChanges As Boolean = False)
        '---Corresponds to the old paste procedure in the old FTScript 15 client
        Dim blnStackShown As Boolean
        Dim blnDoNotUnHighlight As Boolean
        Dim objAction As CAction = Nothing
        Dim strTaskName As String = String.Empty
        Dim lngClipboardPasteAction As Integer
        Dim lngPreviousActionCount As Integer
        Dim intCalledByActionIndex As Integer
        Dim intThenIndex As Integer
        Dim intElseIndex As Integer
        Dim intEndIfIndex As Integer
        Dim strIfGUID As String = String.Empty
        Dim intCalledByLoopIndex As Integer
        Dim intNextIndex As Integer
        Dim strLoopGUID As String = String.Empty
        Dim lngErr As Integer
        Dim strErr As String

        On Error GoTo HandleErr

        ' The clipboard is chosen by the same rule as in DoCopy_MultiSelect.
        If objClipboard Is Nothing Then
            If blnUseClipboardForMovingActions Then
                objClipboard = mobjClipboard_MoveActions
            Else
                objClipboard = mobjClipboard
            End If
        End If

        ' An empty clipboard returns before the stack or any highlight is touched; on this path
        ' objClipboard is left referring to the chosen clipboard.
        If objClipboard.StartupTask.ActionCount = 0 Then Exit Sub

        ' Inside this block a leading dot means the execution stack, not the task.
        With mobjStack
            strTaskName = CurrentTask.TaskName
            lngClipboardPasteAction = CurrentTask.ActionPointer
            lngPreviousActionCount = CurrentTask.ActionCount

            '---Determine whether the stack pointer should be shown
            'This must be done before the paste occurs
            'This prevents the OCX stack from being accidentaly
            'redrawn when the ocx caption is changed
            'which clobbers the stack pointer
            blnStackShown = False
            ' The pointer is cleared when pasting at or above the stack top's row in this task.
            ' Example: stack pointer at 7 and paste point 5 gives 5 <= 7, so it is cleared now and
            ' shown again after the stack pointers are adjusted.
            If blnAdjustStackPtrsAfterInsert Then
                If Not .IsEmpty Then
                    If .GetTopStackItem.TaskName = CurrentTask.TaskName Then
                        If lngClipboardPasteAction <= .GetTopStackItem.ActionPointer Then
                            blnStackShown = True
                            .ClearExecutionPointer()
                        End If

                    End If
                End If
            End If

            'Unhighlight the current action
            CurrentTask.UnBoldActionFont(CurrentTask.ActionPointer)
            CurrentTask.UnHighlightAction(CurrentTask.ActionPointer)

            ' False makes the first AddAction unhighlight as usual; it is set True after the first
            ' paste.
            blnDoNotUnHighlight = False
            ' These edits change the clipboard's own actions, so pasting the same clipboard again
            ' gives another set of unique label names and fresh GUIDs. The move-actions clipboard
            ' and a suppressed call skip them.
            If Not blnUseClipboardForMovingActions Then
                '---Refresh the if, else and endif vars
                If objClipboard.StartupTask.ActionCount > 0 Then
                    intCalledByActionIndex = 0
                    For Each objClipAction As CAction In objClipboard.StartupTask
                        If blnSuppressGUIDChanges Then Exit For
                        intCalledByActionIndex += 1
                        If objClipAction.ActionType = GalvoTra.genmAction.gintLABELACTION Then
                            ' The label name is made unique within the task that receives the
                            ' paste.
                            objClipAction.ExtProp.SetValue("LABELNAME", CurrentTask.GetUniqueNameForLabelAction(objClipAction.ExtProp.Value("LABELNAME")), True)
                        ElseIf objClipAction.ActionType = GalvoTra.genmAction.gintIFCONDITIONACTION Then
                            With objClipboard.StartupTask
                                'Get a new IFGUID & assign it to the three actions if the three actions have GUIDs
                                If .GetIfActionPositionIndices(intCalledByActionIndex, intThenIndex, intElseIndex, intEndIfIndex) Then
                                    'Use the same GUID for the three actions
                                    strIfGUID = mobjFTWin32.GenerateGUID(True, False)
                                    If intThenIndex > 0 Then
                                        .Action(intThenIndex).ExtProp.SetValue("IFGUID", strIfGUID, True)
                                    End If
                                    If intElseIndex > 0 Then
                                        .Action(intElseIndex).ExtProp.SetValue("IFGUID", strIfGUID, True)
                                    End If
                                    If intEndIfIndex > 0 Then
                                        .Action(intEndIfIndex).ExtProp.SetValue("IFGUID", strIfGUID, True)
                                    End If
                                End If
                            End With 'objClipboard.StartupTask
                        ElseIf objClipAction.ActionType = GalvoTra.genmAction.gintLoopAction Then
                            With objClipboard.StartupTask
                                'Do the same for the nxt action & its corresponding loop action
                                If .GetLoopActionPositionIndices(intCalledByActionIndex, intCalledByLoopIndex, intNextIndex) Then
                                    strLoopGUID = mobjFTWin32.GenerateGUID(True, False)
                                    If intCalledByLoopIndex > 0 Then
                                        .Action(intCalledByLoopIndex).ExtProp.SetValue("LOOPGUID", strLoopGUID, True)
                                    End If
                                    If intNextIndex > 0 Then
                                        .Action(intNextIndex).ExtProp.SetValue("LOOPGUID", strLoopGUID, True)
                                    End If
                                End If
                            End With 'objClipboard.StartupTask
                        ElseIf objClipAction.ActionType = GalvoTra.genmAction.gintMOUSE_CLICK_ACTION Then
                            ' Mouse click actions get a new sequence GUID here only when
                            ' blnChangeMouseSeqGUIDs is set.
                            If blnChangeMouseSeqGUIDs Then AssignNewMouseSeqGUID(objClipboard, objClipAction)
                        End If
                    Next objClipAction
                End If
            End If

            '---Perform the paste of the new tasks into the current task
            'If the current task is blank then blnAddAfter should be set to false
            For Each objClipAction As CAction In objClipboard.StartupTask
                ' Each clipboard action is copied again, so the task and the clipboard never share
                ' an action object and the clipboard can be pasted again.
                objAction = New CAction
                objAction.Copy(objClipAction, blnCopyGUID, True, False)
                'blnAddAfter = False on first call and then black
                'True on all subsequent calls
                CurrentTask.AddAction(objAction, blnDoNotUnHighlight, True)
                'Once we paste 1 action don't paste actions before the added action.
                blnDoNotUnHighlight = True
            Next objClipAction

            'Add the IfSeqGUID variables to the target task
            AddClipboardMouseSeqTasksToProject(objClipboard)

            'Refresh the stack list
            If blnAdjustStackPtrsAfterInsert Then .AdjustActionPtrsAfterInsert(strTaskName, lngClipboardPasteAction, lngPreviousActionCount, objClipboard.StartupTask.ActionCount)

            'Show the stack pointer if required -- it was redrawn when the value of the stack pointer varaible changed
            If blnStackShown Then Call .ShowExecutionPointer()

        End With 'mobjStack

        ' The reselect loop treats the action pointer as the last pasted row. Example: 3 clipboard
        ' actions with the pointer ending at 12 select rows 10, 11 and 12.
        With CurrentTask
            ' Colors are redrawn from the original paste point, because every row from there down
            ' may have shifted.
            If blnRefreshActionsAftInsert Then .RefreshAlternatingColors(lngClipboardPasteAction)
            .ClearAllSelectedActions()
            For intCalledByActionIndex = CurrentTask.ActionPointer - objClipboard.StartupTask.ActionCount + 1 To CurrentTask.ActionPointer
                Call .AddActionToMultiselectList(intCalledByActionIndex)
            Next intCalledByActionIndex

            If blnRefreshActionsAftInsert Then .MoveTo(CurrentTask.ActionPointer, True, False, GalvoTra.genmActionSelection.gintSELECTION_EXTEND)
        End With

        On Error Resume Next
        objAction = Nothing
        ' From this point on the caller's objClipboard is Nothing, whether a clipboard was passed
        ' in or chosen here.
        objClipboard = Nothing

        Exit Sub


' Like the other handlers, this traces and resumes, so the reselect and cleanup steps still run
' after a failure.
HandleErr:
        lngErr = Err.Number
        strErr = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strErr)
            End If
        End If
        Resume Next


    End Sub


    ''' <summary>
    ''' Moves the selected block down past the next row, or past the whole If, Loop or mouse-button
    ''' group that starts just below it. It cuts the block into the move-actions clipboard, pastes
    ''' it at the shifted target row, reselects the block in its new place, and updates the stack
    ''' pointers and loop trackers.
    ''' </summary>
    Public Sub DoMoveDown_MultiSelect()
        Dim strTaskName As String = String.Empty
        Dim lngTotSelectedActions As Integer
        Dim lngFirstSelectedAction As Integer
        Dim lngLastSelectedAction As Integer
        Dim blnExecutionPtrSelected As Boolean
        Dim lngFirstLoopAction As Integer
        Dim objAction As CAction, objAction2 As CAction
        Dim lngIfRowNbr As Integer
        Dim strGUID As String
        Dim lngLoopRowNbr As Integer
        Dim strLoopGUID As String
        Dim lngActionRow As Integer
        Dim lngStartupLoopRow As Integer
        Dim lngStartupNextRow As Integer
        Dim lngStartupActionRow As Integer
        Dim lngStartupIfRow As Integer
        Dim lngStartupEndIfRow As Integer
        Dim lngStartupElseRow As Integer
        Dim lngStartupFirstMouseButtonAction As Integer
        Dim lngStartupLastMouseButtonAction As Integer
        Dim lngLastSelectedAction2 As Integer
        Dim lngSelectedRows As Integer
        Dim lngPreviousExecPtr As Integer
        Dim lngErr As Integer
        Dim strErr As String

        On Error GoTo HandleErr

        'Do not allow this procedure to occur if target task is an Existing_and_paused_task
        If Not IsMoveDownAllowed() Then GoTo HandleExit

        ' The end task is dropped from the selection so it never moves.
        RemoveEndTaskFromMultiselectList()

        ' All counts pass True for the lock override, so locked actions move like any other.
        strTaskName = CurrentTask.TaskName
        'Get the first highlighted action row
        lngTotSelectedActions = CurrentTask.GetTotalSelectedActionCount(True)
        lngFirstSelectedAction = CurrentTask.GetFirstSelectedAction(True, -1)
        lngLastSelectedAction = CurrentTask.GetLastSelectedAction(True, -1)

        'Determine whether the stack pointer is among the list of selected actions
        blnExecutionPtrSelected = IsExecutionPtrSelected()

        ' lngFirstLoopAction is the row later handed to HandleLoopJump. Without the execution
        ' pointer in the selection it starts just after the stack top's row. If the selection
        ' splits a group and the row below it starts an If, it moves to the matching EndIf; if
        ' that row starts a Loop, it moves to the row after the matching Next. Example: If at 9
        ' with its EndIf at 14 gives 14, while Loop at 9 with its Next at 14 gives 15.
        If blnExecutionPtrSelected Then
            lngFirstLoopAction = lngFirstSelectedAction
        Else
            lngFirstLoopAction = mobjStack.GetTopStackItem.ActionPointer + 1
            If SelectionContainsPartialIfAction_MoveDown() Or SelectionContainsPartialLoopAction_MoveDown() Then

                ' The row after the last selected one decides what the block jumps over.
                objAction = CurrentTask.Action(lngLastSelectedAction + 1)
                If objAction.ActionType = GalvoTra.genmAction.gintIFCONDITIONACTION Then
                    strGUID = objAction.ExtProp.Value("IFGUID")
                    For lngIfRowNbr = lngFirstLoopAction + 1 To CurrentTask.ActionCount - 1
                        objAction2 = CurrentTask.Action(lngIfRowNbr)
                        If objAction2.ActionType = GalvoTra.genmAction.gintENDIFACTION Then
                            If CStr(objAction2.ExtProp.Value("IFGUID")) = strGUID Then
                                lngFirstLoopAction = lngIfRowNbr
                                Exit For
                            End If
                        End If
                    Next lngIfRowNbr
                ElseIf objAction.ActionType = GalvoTra.genmAction.gintLoopAction Then
                    strLoopGUID = objAction.ExtProp.Value("LOOPGUID")
                    For lngLoopRowNbr = lngFirstLoopAction + 1 To CurrentTask.ActionCount - 1
                        objAction2 = CurrentTask.Action(lngLoopRowNbr)
                        If objAction2.ActionType = GalvoTra.genmAction.gintNextAction Then
                            If CStr(objAction2.ExtProp.Value("LOOPGUID")) = strLoopGUID Then
                                lngFirstLoopAction = lngLoopRowNbr + 1
                                Exit For
                            End If
                        End If
                    Next lngLoopRowNbr
                End If
            End If
        End If

        '21WW11 Do not need to keep the stack pointer selected at this point
        Call mobjStack.ClearExecutionPointer()

        ' lngStartupActionRow becomes the last row the block must pass. When the selection splits
        ' a group and the row below starts an If, Loop or mouse-down group, that is the group's
        ' EndIf, Next or last mouse-button row; otherwise it is the next row.
        If SelectionContainsPartialIfAction_MoveDown() Or SelectionContainsPartialLoopAction_MoveDown() Or SelectionContainsPartialMouseButtonAction_MoveDown() Then

            If CurrentTask.Action(lngLastSelectedAction + 1).ActionType = GalvoTra.genmAction.gintIFCONDITIONACTION Then
                If CurrentTask.GetIfActionPositionIndices(lngLastSelectedAction + 1, lngStartupIfRow, lngStartupElseRow, lngStartupEndIfRow) Then
                    lngStartupActionRow = lngStartupEndIfRow
                End If

            ElseIf CurrentTask.Action(lngLastSelectedAction + 1).ActionType = GalvoTra.genmAction.gintLoopAction Then
                If CurrentTask.GetLoopActionPositionIndices(lngLastSelectedAction + 1, lngStartupLoopRow, lngStartupNextRow) Then
                    lngStartupActionRow = lngStartupNextRow
                End If

            ElseIf CurrentTask.Action(lngLastSelectedAction + 1).ActionType = GalvoTra.genmAction.gintMOUSE_DOWN_ACTION Then
                If CurrentTask.GetMouseButtonActionPositionIndices(lngLastSelectedAction + 1, lngStartupFirstMouseButtonAction, lngStartupLastMouseButtonAction) Then
                    lngStartupActionRow = lngStartupLastMouseButtonAction
                End If

            Else
                lngStartupActionRow = lngLastSelectedAction + 1

            End If
        Else
            ' With no split group, a mouse-down sequence below is entered by one row if the
            ' selection holds only actions allowed inside such a sequence; otherwise the whole
            ' sequence is skipped.
            If CurrentTask.Action(lngLastSelectedAction + 1).ActionType = GalvoTra.genmAction.gintMOUSE_DOWN_ACTION Then
                If CurrentTask.GetMouseButtonActionPositionIndices(lngLastSelectedAction + 1, lngStartupFirstMouseButtonAction, lngStartupLastMouseButtonAction) Then

                    If SelectionContainsActionsAllowedInMouseButtonSeq() Then
                        lngStartupActionRow = lngLastSelectedAction + 1
                    Else
                        lngStartupActionRow = lngStartupLastMouseButtonAction
                    End If
                End If
            Else
                lngStartupActionRow = lngLastSelectedAction + 1
            End If
        End If
        ' This is how far the block moves. Example: last selected row 6 and an If at 7 whose EndIf
        ' is at 11 gives 5.
        lngSelectedRows = lngStartupActionRow - lngLastSelectedAction

        'Pick up the highlighted actions as if we will do a menu copy
        DoCut_MultiSelect(True, True, False, False, False, False, True, False, False, True, Nothing)

        ' Cutting removes lngTotSelectedActions rows above the target, so its index drops by that
        ' count. Example: cutting rows 4 to 6 turns old row 11 into row 8.
        lngStartupActionRow = lngStartupActionRow - lngTotSelectedActions
        ' SELECTION_IGNORE moves the pointer to the paste point without changing the selection.
        CurrentTask.MoveTo(lngStartupActionRow, False, False, GalvoTra.genmActionSelection.gintSELECTION_IGNORE)

        'Paste the highlighted actions at the next row
        DoPaste_MultiSelect(True, False, False, False, Nothing, True)

        With CurrentTask
            ' Continuing the example (rows 4 to 6, moved by 5), rows 4 to 11 are refreshed, which
            ' covers both the vacated and the new positions. The selection is then extended over
            ' rows 9 to 11, where the block now sits.
            lngLastSelectedAction2 = lngLastSelectedAction + lngSelectedRows
            For lngActionRow = lngFirstSelectedAction To lngLastSelectedAction2
                .MoveTo(lngActionRow, False, False)
                .RefreshAction(lngActionRow)
            Next

            .RefreshHighlightForAllSelectedActions()
            '21WW11 Changed the last selected action to the new location
            .MoveTo(lngFirstSelectedAction + lngSelectedRows, True, False, GalvoTra.genmActionSelection.gintSELECTION_EXTEND)
            .MoveTo(lngLastSelectedAction2, True, False, GalvoTra.genmActionSelection.gintSELECTION_EXTEND)
        End With

        ' The stack is adjusted with the original range and the distance moved.
        mobjStack.AdjustActionPtrsAfterMoveDown(strTaskName, lngFirstSelectedAction, lngLastSelectedAction, lngTotSelectedActions, lngSelectedRows)

        ' This is read after the stack adjustment, so it is the stack top's updated row.
        If blnExecutionPtrSelected Then
            lngPreviousExecPtr = mobjStack.GetTopStackItem.ActionPointer
        Else
            lngPreviousExecPtr = mobjStack.GetTopStackItem.ActionPointer
        End If

        mobjStack.ShowExecutionPointer()
        ' The loop trackers are told about the jump from the computed start row to the current
        ' execution row.
        mobjLoopTrackers.HandleLoopJump(lngFirstLoopAction, lngPreviousExecPtr)

' A disallowed move, a normal finish and an error all end here, and the move-actions clipboard is
' emptied so the moved actions do not remain in it.
HandleExit:
        On Error Resume Next
        ClearClipboard(mobjClipboard_MoveActions)
        Exit Sub

' Unlike the other methods, this handler skips to HandleExit, so the first error ends the move
' after it is traced.
HandleErr:
        lngErr = Err.Number
        strErr = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strErr)
            End If
        End If
        GoTo HandleExit


    End Sub


End Class
