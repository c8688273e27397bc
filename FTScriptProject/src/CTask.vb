' Keeps an ordered, 1-based list of script actions for one task, along with a current-row pointer,
' BOF/EOF flags and task properties, and turns list edits and cursor moves into events that a grid
' view handles. The add and delete methods change the list and move the pointer. They then
' recompute BOF/EOF through SetBOFandEOFFlags, raise row events and set the CDirty tracker that
' the task shares with its actions. The Move methods share one sequence: deselect and unhighlight
' the old row, unbold it, change the pointer, apply the requested selection mode, then highlight,
' bold, announce and focus the new row. Paired actions (If/Else/EndIf, Loop/EndLoop,
' MouseDown/MouseUp) are linked by a GUID held in each action's extended properties, and the
' lookup and selection helpers find partners by scanning the whole task for that GUID. Most
' methods trap errors with On Error handlers that write to the optional CDiag trace and then
' either resume at the next statement or return the value already assigned.
Option Explicit On
Option Strict On

Imports FTCollection
Imports EvlaRo
Imports GalvoTra
Imports FTWin32
Imports JalriRel

''' <summary>
''' Exposed to COM through the ComClass attribute. Action storage, Count, Add, AddBefore, RemoveAt,
''' ItemExists and the item lookups come from CGeneric_Collection, and every row number this class
''' handles is 1-based, with 0 meaning no row.
''' </summary>
<ComClass()>
Public Class CTask
    Inherits CGeneric_Collection

    ''' <summary>
    ''' Change tracker shared with the actions: the Dirty setter pushes it to every current action
    ''' and AddAction assigns it to each new one, so an edit anywhere in the task sets the same
    ''' flag.
    ''' </summary>
    Private mobjDirty As CDirty
    ''' <summary>
    ''' Optional trace sink; each error handler checks it for Nothing and for IsTraceOn before
    ''' writing, so a task without diagnostics absorbs trapped errors with no record of them.
    ''' </summary>
    Private mobjDiagnostics As CDiag
    ''' <summary>
    ''' Created in the constructor and used by AssignNewLoopGUIDs to produce replacement loop GUIDs.
    ''' </summary>
    Private mobjFTWin32 As CWin32Helper

    ''' <summary>
    ''' Current row, 1-based; 0 means no current row, as after construction or Clear. The
    ''' ActionPointer setter stores any value unchecked, while the add, delete and Move methods
    ''' derive it from the row count.
    ''' </summary>
    Private mintActionPointer As Integer

    'Task properties
    Private mblnBOF As Boolean
    ''' <summary>
    ''' Both flags start True for an empty task. SetBOFandEOFFlags and the Move methods update them,
    ''' and MoveNext and MovePrevious set EOF or BOF when asked to step past the last or first row
    ''' instead of moving.
    ''' </summary>
    Private mblnEOF As Boolean
    Private mblnHidden As Boolean   'Is screen also hidden???
    Private mblnIsErrorTask As Boolean
    Private mstrTaskGUID As String
    Private mstrTaskName As String
    ''' <summary>
    ''' Task type enum value; -1 is the sentinel for no valid type, set by the constructor and by
    ''' the TaskType setter for values outside 0..2.
    ''' </summary>
    Private mvenmTaskType As genmTaskType
    Private mintTaskId As Integer
    Private mintGroupID As Integer
    Private mintIconId As Integer
    Private mintVersion As Integer
    Private mstrTaskDescription As String

    'Task events
    Public Event FTError(strMsg As String, strMsgTitle As String, intErrNum As Integer, intFlags As Integer)
    Public Event ActionPointerWillChange(intOldPtr As Integer)
    ''' <summary>
    ''' Raised with the new pointer value by AddAction, each Move method and ActionPointerChange.
    ''' </summary>
    Public Event ActionPointerChangeCompleted(intNewPtr As Integer)
    ''' <summary>
    ''' AddAction raises it with pointer - 1 and passes the caller's suppression flag through
    ''' unchanged.
    ''' </summary>
    Public Event ActionAdded(intInsertionPointer As Integer, blnSupressRowHighlight As Boolean) 'UI cmd
    ''' <summary>
    ''' DeleteAction and DeleteSpecificAction raise it with the 1-based number of the row that was
    ''' removed.
    ''' </summary>
    Public Event ActionDeleted(intActionPointer As Integer) 'UI cmd
    Public Event RefreshAlternatingColrs(intStartingActionPtr As Integer) 'UI cmd
    ''' <summary>
    ''' The Move methods raise UnBoldActionFontEvent for the old pointer row before raising this one
    ''' for the new row.
    ''' </summary>
    Public Event BoldActionFontEvent(intActionPtr As Integer) 'UI cmd
    ''' <summary>
    ''' Raised for a 1-based row by AddAction, the Move methods, the multiselect helpers,
    ''' RefreshHighlightForAllSelectedActions and the block selection setters.
    ''' </summary>
    Public Event HighlightActionEvent(intActionPtr As Integer) 'UI cmd
    Public Event RestoreOrigFlexGridStateEvent() 'UI cmd
    Public Event RefreshActionEvent(intActionPtr As Integer) 'UI cmd
    Public Event SetStartingActionPtrForShiftSelectionEvent(intActionPtr As Integer)
    Public Event UnBoldActionFontEvent(intActionPtr As Integer) 'UI cmd
    Public Event UnHighlightActionEvent(intActionPtr As Integer) 'UI cmd
    ''' <summary>
    ''' Raised last in every Move sequence, after ActionPointerChangeCompleted.
    ''' </summary>
    Public Event DrawFocusRectangle(intActionPtr As Integer) 'UI cmd
    Public Event LockFlexGrid() 'UI cmd

    ''' <summary>
    ''' Starts an empty task: BOF and EOF both True, pointer 0, type -1, version 1, icon 1 and a new
    ''' upper-case GUID string. Any exception during setup is caught and ignored, so the fields not
    ''' yet assigned keep their default values.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            mobjFTWin32 = New CWin32Helper()
            mstrTaskGUID = System.Guid.NewGuid().ToString().ToUpper()
            mblnBOF = True
            mblnEOF = True
            mstrTaskName = ""
            mvenmTaskType = CType(-1, genmTaskType)
            mblnHidden = False
            mintIconId = 1 'GDI counts from 0 but Access counts from 1 ???
            mintVersion = 1
            mintActionPointer = 0
            mblnIsErrorTask = False
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Re-announces the current pointer through ActionPointerChangeCompleted so that listeners can
    ''' sync to it without the pointer moving.
    ''' </summary>
    Public Sub ActionPointerChange()
        On Error GoTo Err_Handler 'Raise UI Event
        Dim intErrNum As Integer
        Dim strErrDesc As String
        RaiseEvent ActionPointerChangeCompleted(mintActionPointer)
        Exit Sub
Err_Handler:
        intErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & CStr(intErrNum) & " = '" & strErrDesc & "'")
            End If
        End If
        ' Resume Next continues after the RaiseEvent, which reaches Exit Sub, so a failing event
        ' handler is traced and then ignored.
        Resume Next
    End Sub


    ''' <summary>
    ''' Inserts objAction next to the current row and leaves the pointer on the new action. After an
    ''' insert-after the pointer advances; after an insert-before it keeps its number, which now
    ''' names the new action. Returns -1 on success and 0 for a Nothing or UNDEFINED action, because
    ''' Return Nothing in an Integer function yields 0. Example: Count 5, pointer 2, insert after:
    ''' the action becomes row 3 and the pointer 3. Insert before: it becomes row 2, the old row 2
    ''' moves to 3, and the pointer stays 2.
    ''' </summary>
    Public Function AddAction(ByRef objAction As CAction, Optional blnInsertAfter As Boolean = True, Optional blnSupressRowHighlight As Boolean = False) As Integer
        On Error GoTo Err_Handler

        If objAction Is Nothing Then Return Nothing   'do not add a null action!
        If objAction.ActionType = genmAction.genmActionUNDEFINED Then Return Nothing   'ignore attempts to add undefined action types
        ' The task's change tracker is attached before insertion, so the new action reports edits
        ' to the same CDirty object as the other actions.
        objAction.Dirty = mobjDirty
        ' The range test chooses between a positional insert and a plain append. Any pointer
        ' outside 1..Count, including 0 in an empty task, falls through to the append branch,
        ' which moves the pointer to the new last row.
        If mintActionPointer >= 1 And mintActionPointer <= MyBase.Count Then
            'Insert After action pointer
            If blnInsertAfter = True Then
                Call MyBase.Add(objAction, mintActionPointer)
                mintActionPointer += 1 'point to newly inserted action
            Else  'insert before current
                Call MyBase.AddBefore(objAction, mintActionPointer)
            End If
        Else
            ' Reached for an empty task, or for a pointer outside 1..Count. The action is appended
            ' and the pointer moved to it, the last row.
            Call MyBase.Add(objAction)
            mintActionPointer = MyBase.Count
        End If
        ' The success value is set before the events and the dirty flag. A later trapped error
        ' therefore still returns -1, because the handler ends the function without changing it.
        AddAction = -1 'means everything was OK in comparison to a version 1.0 database 

        'Must set BOF and EOF here in case we just inserted the first row into an empty task
        SetBOFandEOFFlags()

        ' Carries pointer - 1, which is the previous current row after an insert-after, or the row
        ' above the new action after an insert-before.
        RaiseEvent ActionAdded(mintActionPointer - 1, blnSupressRowHighlight)

        'Update flexgrid
        If blnSupressRowHighlight = False Then
            If blnInsertAfter = True Then 'Unhighlight prev current row before changing to the new current one
                RaiseEvent UnHighlightActionEvent(mintActionPointer - 1)
            Else 'Unhighlight the old line that now comes after the new row
                RaiseEvent UnHighlightActionEvent(mintActionPointer + 1)
            End If
            ' Highlight and announcement happen only when not suppressed. CopyFromTask passes
            ' False, so they fire for every copied action.
            RaiseEvent HighlightActionEvent(mintActionPointer)
            RaiseEvent ActionPointerChangeCompleted(mintActionPointer)
        End If

        ' The task is marked changed only after the insert succeeded, and only when a tracker is
        ' attached.
        If mobjDirty Is Nothing = False Then
            mobjDirty.Dirty = True
        End If

        Exit Function

' With no Resume, the function returns whatever value it holds after the trace: 0 if the error
' came before the success value was set, otherwise -1.
Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds one grid row to the multi-selection by setting its action's Selected flag and
    ''' highlighting that row. Nothing happens when there is no current row or when the row number
    ''' names no action.
    ''' </summary>
    Public Sub AddActionToMultiselectList(intActionPtr As Integer)
        'intActionPtr parameter Is required since a single action can consist of multiple lines in the flexgrid
        On Error GoTo Err_Handler
        Dim objAction As CAction
        If mintActionPointer <= 0 Then Exit Sub 'every action except for comments is dependent on an active action
        objAction = Me.Action(intActionPtr) 'MUST use the line number to select an action based on a Selected characteristic
        If objAction Is Nothing Then Exit Sub 'if an action was not found for this line move to the next line
        objAction.Selected = True
        RaiseEvent HighlightActionEvent(intActionPtr)
        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
    End Sub

    ''' <summary>
    ''' True only when every part of the If block containing intActionPtr is selected: the If and
    ''' EndIf for a block without an Else, or the If, Else and EndIf when an Else exists. A block
    ''' whose If or EndIf is not found returns False. So does any error, which jumps to Exit_Point
    ''' with False still assigned.
    ''' </summary>
    Public Function AllIfActionComponentsAreSelected(intActionPtr As Integer) As Boolean
        Dim intIfIdx As Integer
        Dim intElseIdx As Integer
        Dim intEndIfIdx As Integer

        On Error GoTo Err_Handler
        AllIfActionComponentsAreSelected = False

        If GetIfActionPositionIndices(intActionPtr, intIfIdx, intElseIdx, intEndIfIdx) = True Then
            ' Example: If at 2 and EndIf at 6 with no Else yields indices (2, 0, 6), and this
            ' branch then requires rows 2 and 6 to be selected.
            If intIfIdx > 0 And intElseIdx = 0 And intEndIfIdx > 0 Then
                If Me.Action(intIfIdx).Selected = True And Me.Action(intEndIfIdx).Selected = True Then
                    AllIfActionComponentsAreSelected = True
                End If
            ElseIf intIfIdx > 0 And intElseIdx > 0 And intEndIfIdx > 0 Then
                If Me.Action(intIfIdx).Selected = True And Me.Action(intElseIdx).Selected = True And Me.Action(intEndIfIdx).Selected = True Then
                    AllIfActionComponentsAreSelected = True
                End If
            End If
        End If
Exit_Point:
        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        GoTo Exit_Point
    End Function

    ''' <summary>
    ''' Loop counterpart: True only when both the Loop and the EndLoop found through the row's
    ''' LOOPGUID are selected; a missing part or an error gives False.
    ''' </summary>
    Public Function AllLoopActionComponentsAreSelected(intActionPtr As Integer) As Boolean
        Dim intLoopIdx As Integer
        Dim intEndLoopIdx As Integer

        On Error GoTo Err_Handler
        AllLoopActionComponentsAreSelected = False
        If GetLoopActionPositionIndices(intActionPtr, intLoopIdx, intEndLoopIdx) = True Then
            If intLoopIdx > 0 And intEndLoopIdx > 0 Then
                If Me.Action(intLoopIdx).Selected = True And Me.Action(intEndLoopIdx).Selected = True Then
                    AllLoopActionComponentsAreSelected = True
                End If
            End If
        End If
Exit_Point:
        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        GoTo Exit_Point
    End Function

    ''' <summary>
    ''' Mouse counterpart: True only when the paired MouseDown and MouseUp found through
    ''' MOUSEBUTTONGUID are both selected.
    ''' </summary>
    Public Function AllMouseButtonActionComponentsAreSelected(intActionPtr As Integer) As Boolean
        Dim intMouseButtonDownIdx As Integer
        Dim intMouseButtonUpIdx As Integer

        On Error GoTo Err_Handler
        AllMouseButtonActionComponentsAreSelected = False

        If GetMouseButtonActionPositionIndices(intActionPtr, intMouseButtonDownIdx, intMouseButtonUpIdx) = True Then
            If intMouseButtonDownIdx > 0 And intMouseButtonUpIdx > 0 Then
                If Me.Action(intMouseButtonDownIdx).Selected = True And Me.Action(intMouseButtonUpIdx).Selected = True Then
                    AllMouseButtonActionComponentsAreSelected = True
                End If
            End If
        End If
Exit_Point:
        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        GoTo Exit_Point
    End Function

    ''' <summary>
    ''' True when no selected action is locked, including when nothing is selected at all. The first
    ''' selected locked action jumps to Exit_Point with False still assigned.
    ''' </summary>
    Public Function AllSelectedActionsAreUnLocked() As Boolean
        On Error GoTo Err_Handler
        AllSelectedActionsAreUnLocked = False
        Dim objAction As CAction

        For Each objAction In Me
            With objAction
                If .Selected Then
                    If .Locked Then
                        GoTo Exit_Point
                    End If
                End If
            End With
        Next

        AllSelectedActionsAreUnLocked = True
Exit_Point:
        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        ' Resume Next continues with the statement after the one that failed, so the scan carries
        ' on and the result can still become True.
        Resume Next
    End Function


    ''' <summary>
    ''' For each Loop action, replaces its LOOPGUID with a fresh one and gives the same new value to
    ''' the first later EndLoop that held the old one. Pairing follows the old GUID, not nesting
    ''' depth. Example: a Loop at row 2 and an EndLoop at row 7 that both hold G receive the same
    ''' new GUID, while other blocks keep their own.
    ''' </summary>
    Public Sub AssignNewLoopGUIDs()
        'Make sure the loops in the task now have unique GUIDs.
        'This is required whenever copying actions from one task to another.
        Dim objLoopAction As CAction = Nothing
        Dim objEndLoopAction As CAction = Nothing
        Dim strOldGUID As String = String.Empty
        Dim strNewGUID As String = String.Empty

        On Error GoTo Err_Handler

        Dim intErrNum As Integer
        Dim strErrDesc As String
        Dim intVal1 As Integer
        Dim intVal2 As Integer

        'Loop through the higher level Loop actions
        For intVal1 = 1 To Me.ActionCount - 1
            objLoopAction = Me.Action(intVal1)
            If objLoopAction.ActionType = genmAction.genmActionLOOP Then
                'Get its LoopGUID
                strOldGUID = CType(objLoopAction.ExtProp.Value("LOOPGUID"), String)
                'Get new GUID
                strNewGUID = mobjFTWin32.GenerateGUID(True)
                'replace the old GUID with the new one on this Loop action
                objLoopAction.ExtProp.SetValue("LOOPGUID", strNewGUID, True)
                'Look for a matching End Loop and replace its LoopGUID
                For intVal2 = intVal1 + 1 To Me.ActionCount
                    objEndLoopAction = Me.Action(intVal2)
                    If objEndLoopAction.ActionType = genmAction.genmActionENDLOOP Then
                        If CType(objEndLoopAction.ExtProp.Value("LOOPGUID"), String) = strOldGUID Then
                            'Replace the old GUID with the new one on this Loop action
                            objEndLoopAction.ExtProp.SetValue("LOOPGUID", strNewGUID, True)
                            ' Stopping at the first match means a later EndLoop that also holds
                            ' the old GUID is not rewritten by this Loop.
                            Exit For
                        End If
                    End If
                Next intVal2
            End If
        Next intVal1

        ' From here on errors are ignored, so releasing the local references cannot re-enter the
        ' handler.
        On Error Resume Next
        'destroy local actions references
        objLoopAction = Nothing
        objEndLoopAction = Nothing

        Exit Sub

Err_Handler:
        intErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
            End If
        End If
        ' Resume Next continues after the failing statement, so one bad action does not stop the
        ' renumbering of the rest.
        Resume Next

    End Sub

    ''' <summary>
    ''' Forwards a bold request for one row to the grid through BoldActionFontEvent; the Move
    ''' methods raise the same event for each new current row.
    ''' </summary>
    Public Sub BoldActionFont(intActionPtr As Integer)
        On Error GoTo Err_Handler
        RaiseEvent BoldActionFontEvent(intActionPtr)
        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Empties the collection and resets the cursor to the empty state: pointer 0, BOF and EOF
    ''' True. No UI events are raised here, and the Diagnostics and Dirty references are kept, which
    ''' CopyFromTask relies on when it clears the destination.
    ''' </summary>
    Public Overrides Sub Clear()
        Try
            MyBase.Clear()
            mintActionPointer = 0
            mblnBOF = True
            mblnEOF = True
        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & ex.ToString() & "'")
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Clears Selected on every selected action and raises UnHighlightActionEvent for its row. The
    ''' counter runs beside the For Each because the enumerator yields actions, not positions, and
    ''' the event needs the 1-based row.
    ''' </summary>
    Public Sub ClearAllSelectedActions()
        On Error GoTo Err_Handler
        Dim objAction As CAction
        Dim intActionIndex As Integer
        intActionIndex = 0

        For Each objAction In Me
            intActionIndex += 1
            If objAction.Selected Then
                objAction.Selected = False

                'Error Unhighlighting may cause a deselect here
                'Since task is just being cleared, there is no need to unhighlight
                'unselected actions but if being called by user is taskscreen
                'Then be sure to leave call top UnHighlightAction line uncommented
                RaiseEvent UnHighlightActionEvent(intActionIndex)
            End If
        Next

        On Error Resume Next
        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        ' Resume Next lets the loop continue after a failing action or event handler, so the
        ' remaining rows are still deselected.
        Resume Next

    End Sub

    ''' <summary>
    ''' Replaces this task's actions with copies of the source's, optionally taking the source GUID
    ''' and task properties first. Properties are written straight into the member fields. The
    ''' destination is then cleared, and each source action is copied into a new CAction and added
    ''' through AddAction, which sets its tracker, raises add and highlight events and marks the
    ''' task dirty. Returns False when the source is Nothing or an error occurs, otherwise True.
    ''' </summary>
    Public Function CopyFromTask(ByRef objSourceTask As CTask, blnCopyTaskProperties As Boolean, blnCopyTaskGUID As Boolean) As Boolean
        Dim objAction As CAction
        Dim objSourceCAction As CAction

        On Error GoTo Err_Handler
        CopyFromTask = False

        If objSourceTask Is Nothing Then Return CopyFromTask     'no source task to copy from was passed in

        ' The GUID is copied only on request; otherwise the destination keeps its own identity.
        If blnCopyTaskGUID Then
            Me.mstrTaskGUID = objSourceTask.TaskGUID
        End If

        'copy task properties from incoming task without using loopholes in the object model
        If blnCopyTaskProperties Then
            With objSourceTask
                'Must USE the member vars since Me.xxx property values are disabled (not loaded from datbase)
                Me.mstrTaskName = .TaskName
                Me.mvenmTaskType = .TaskType
                Me.mintTaskId = .TaskId
                Me.mintGroupID = .GroupID
                Me.mintIconId = .IconID
                Me.mintVersion = .Version
                Me.mstrTaskDescription = .TaskDescription
                Me.mintActionPointer = .ActionPointer
                Me.mblnHidden = .Hidden
                Me.mblnIsErrorTask = .IsErrorTask
            End With
        End If

        'Clear Destination task
        Me.Clear()

        'Do NOT clear the destination's diagnostics property as it is already set!
        For Each objSourceCAction In objSourceTask
            'make a new action
            objAction = New CAction
            'assign diagnostics object before Copy()
            objAction.Diagnostics = mobjDiagnostics
            'make a copy of the source action
            objAction.Copy(objSourceCAction, True, True, False)

            'add the new action copy to this task
            Me.AddAction(objAction, True, False)

            'destroy local action reference
            objAction = Nothing

        Next objSourceCAction
        ' The adds above start with the pointer at 0 after Clear. The first one appends and points
        ' to row 1, and each later one inserts after the current row and advances, so source order
        ' is kept and the pointer ends on the last copy.
        CopyFromTask = True

Exit_Point:
        ' Errors while releasing references are ignored so the result already assigned is
        ' returned.
        On Error Resume Next
        'destroy references
        objAction = Nothing
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        ' Any trapped error, including one raised while copying a single action, makes the whole
        ' copy report failure, although actions added before the error stay in the task.
        CopyFromTask = False
        GoTo Exit_Point

    End Function

    ''' <summary>
    ''' Removes the current action and moves the pointer to the row above. Returns -1 after a
    ''' removal and 0 when the pointer names no row. Example: Count 3, pointer 1. Row 1 is removed
    ''' and the pointer drops to 0, so SetBOFandEOFFlags sets BOF. ActionDeleted reports row 1, then
    ''' the pointer is set back to 1 because rows remain, while BOF stays True.
    ''' </summary>
    Public Function DeleteAction() As Integer
        'deletes the current action in the task / workbook initially selected from the Tasks form
        'Be sure to include the deleted action number in the delete history list when called!
        On Error GoTo Err_Handler
        DeleteAction = 0

        If mintActionPointer >= 1 And mintActionPointer <= MyBase.Count Then
            Call MyBase.RemoveAt(mintActionPointer)
            mintActionPointer -= 1 'point to item before just deleted item

            'Must set BOF and EOF here in case we just deleted the last row above
            SetBOFandEOFFlags()

            DeleteAction = -1 'means everything was OK in comparison to a version 1.0 database 

            ' pointer + 1 recovers the number of the row that was just removed.
            RaiseEvent ActionDeleted(mintActionPointer + 1)

            ' Restores a current row when deleting row 1 left the pointer at 0 while actions
            ' remain; an emptied task keeps pointer 0.
            If MyBase.Count > 0 And mintActionPointer = 0 Then
                mintActionPointer = 1
            End If
            mobjDirty.Dirty = True
        End If
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
    End Function


    ''' <summary>
    ''' Returns the 1-based row of the first action whose GUID equals strActionGUID, or 0 when none
    ''' matches or the task is empty.
    ''' </summary>
    Public Function GetLineNoFromActionGUID(strActionGUID As String) As Integer
        Dim intActionCtr As Integer
        Dim objAction As CAction
        Dim intReturnValue As Integer = 0

        On Error GoTo Err_Handler
        For intActionCtr = 1 To MyBase.Count
            objAction = Me.Item(intActionCtr)
            If objAction.GUID = strActionGUID Then
                intReturnValue = intActionCtr
                Exit For
            End If
        Next


Exit_Point:
        On Error Resume Next
        ' Assigned at Exit_Point, which every path reaches, so the found row or 0 is returned even
        ' after a traced error.
        GetLineNoFromActionGUID = intReturnValue
        'destroy local references
        objAction = Nothing
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Removes the action at intActionPtr and keeps the pointer on the same action where it can. A
    ''' row at or after the pointer leaves the pointer unchanged; a row before it shifts the pointer
    ''' down by one. Example: pointer 5, deleting row 2 makes the pointer 4, which still names the
    ''' same action, while deleting row 7 leaves it at 5. Returns True after a removal and False for
    ''' an index outside 1..Count.
    ''' </summary>
    Public Function DeleteSpecificAction(intActionPtr As Integer) As Boolean
        On Error GoTo Err_Handler
        DeleteSpecificAction = False
        If intActionPtr >= 1 And intActionPtr <= MyBase.Count Then
            Call MyBase.RemoveAt(intActionPtr)
            'Adjust the action ptr ???
            If intActionPtr >= mintActionPointer Then
                SetBOFandEOFFlags()
                'NOTE: The removed action was below the pointer so do not adjust the pointer value
                RaiseEvent ActionDeleted(intActionPtr)
            Else
                mintActionPointer -= 1 'point to item before just deleted item 
                SetBOFandEOFFlags()
                RaiseEvent ActionDeleted(intActionPtr)
                ' Restores a current row when the pointer fell to 0 but actions remain.
                If MyBase.Count > 0 And mintActionPointer = 0 Then
                    mintActionPointer = 1
                End If
            End If
            mobjDirty.Dirty = True
            DeleteSpecificAction = True
        End If
        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
    End Function

    ''' <summary>
    ''' Unselects every action that is both selected and locked. No highlight events are raised, so
    ''' the grid is not updated from here.
    ''' </summary>
    Public Sub DeselectAllLockedActions()
        On Error GoTo Err_Handler
        For Each objAction As CAction In Me
            If objAction.Selected = True And objAction.Locked = True Then
                objAction.Selected = False
            End If
        Next
        On Error Resume Next
        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Sub


    'NOTE: If a matching else or if action exists this function returns valid index values for all three actions
    Public Function GetIfActionPositionIndices(intActionPtrIndex As Integer, ByRef intIfActionIndex As Integer, ByRef intElseActionIndex As Integer, ByRef intEndIfActionIndex As Integer) As Boolean
        ' Finds the If, Else and EndIf of the block containing intActionPtrIndex by matching the
        ' IFGUID extended property across the task in row order. The outputs are zeroed first, so
        ' a part that is not found reads 0, and the scan stops at the first matching EndIf.
        ' Returns True when at least one part is found, and False when the row is not an If
        ' component or has no IFGUID. Example: If at 3, Else at 5 and EndIf at 8 sharing one
        ' IFGUID, queried with row 5, gives (3, 5, 8).
        On Error GoTo Err_Handler
        GetIfActionPositionIndices = False
        intIfActionIndex = 0
        intElseActionIndex = 0
        intEndIfActionIndex = 0
        'Verify that this is an if, else or EndIF component at the requested index
        If Me.IsIfActionComponent(intActionPtrIndex) = False Then Exit Function
        'Grab the if guid that connects all components in a block
        'Make sure that the action already has the extended property set
        If Me.Item(intActionPtrIndex).ExtProp.PropertyExists("IFGUID") = True Then
            Dim strIfGUID As String = CType(Me.Item(intActionPtrIndex).ExtProp.Value("IFGUID"), String)
            'Cycle through all actions in the task to find the existing matching else action
            Dim intCount As Integer = 0
            For Each objAction As CAction In Me
                intCount += 1
                ' Every action is compared, whatever its type, but only the three block types are
                ' recorded.
                If CType(objAction.ExtProp.Value("IFGUID"), String) = strIfGUID Then
                    Select Case objAction.ActionType
                        Case genmAction.genmActionIF
                            intIfActionIndex = intCount
                        Case genmAction.genmActionELSE
                            intElseActionIndex = intCount
                        Case genmAction.genmActionENDIF
                            intEndIfActionIndex = intCount
                            Exit For
                    End Select
                End If
            Next objAction
            If intIfActionIndex > 0 Or intElseActionIndex > 0 Or intEndIfActionIndex > 0 Then GetIfActionPositionIndices = True 'at least one action matched
        End If

        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    'This function is used to get the else action component matching an if block
    Public Function GetIfActionsMatchingElsePosition(strIfGUID As String) As Integer
        ' Returns the row of the first Else whose IFGUID equals strIfGUID, or 0 when the block has
        ' no Else or the task is empty.
        On Error GoTo Err_Handler
        Dim objAction As CAction
        Dim intVal As Integer
        GetIfActionsMatchingElsePosition = 0
        For intVal = 1 To MyBase.Count
            objAction = Me.Item(intVal)
            If objAction.ActionType = genmAction.genmActionELSE Then
                If CType(objAction.ExtProp.Value("IFGUID"), String) = strIfGUID Then
                    GetIfActionsMatchingElsePosition = intVal
                    Exit For
                End If
            End If
        Next intVal
        On Error Resume Next
        objAction = Nothing
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    Public Function GetIfActionsMatchingEndIfPosition(strIfGUID As String) As Integer
        ' Returns the row of the first EndIf whose IFGUID equals strIfGUID, or 0 when none exists.
        On Error GoTo Err_Handler
        Dim objAction As CAction
        Dim intVal As Integer
        GetIfActionsMatchingEndIfPosition = 0
        For intVal = 1 To MyBase.Count
            objAction = Me.Item(intVal)
            If objAction.ActionType = genmAction.genmActionENDIF Then
                If CType(objAction.ExtProp.Value("IFGUID"), String) = strIfGUID Then
                    GetIfActionsMatchingEndIfPosition = intVal
                    Exit For
                End If
            End If
        Next intVal
        On Error Resume Next
        objAction = Nothing
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    'Gets the first non selected action after the passed in starting action ptr
    Public Function GetFirstNonSelectedAction(blnOverrideActionLock As Boolean, Optional ByVal intStartingActionPtr As Integer = -1) As Integer
        ' Scans forward from intStartingActionPtr; when it is omitted, the scan starts at the first
        ' action. Returns 0 when no stopping row is found or the
        ' start is outside 1..Count.
        On Error GoTo Err_Handler
        ' The result stays 0 unless a stopping row is found, so a fully selected range with no
        ' lock boundary returns 0.
        GetFirstNonSelectedAction = 0
        Dim intActionCtr As Integer
        If intStartingActionPtr = -1 Then intStartingActionPtr = 1
        If intStartingActionPtr >= 1 And intStartingActionPtr <= MyBase.Count Then
            For intActionCtr = intStartingActionPtr To MyBase.Count
                'Exit if action is NOT selected
                If Not Me.Item(intActionCtr).Selected Then
                    GetFirstNonSelectedAction = intActionCtr
                    Exit For
                End If
                'Overide Action Lock
                If blnOverrideActionLock = False Then
                    ' When locks are respected, a selected but locked row also ends the scan and
                    ' is treated as a boundary, like an unselected row. Example starting at row 2
                    ' with rows 2 and 3 selected and row 3 locked: with override False the result
                    ' is 3; with override True it is the first unselected row after row 3.
                    If Me.Item(intActionCtr).Selected = True And Me.Item(intActionCtr).Locked = True Then
                        GetFirstNonSelectedAction = intActionCtr
                        Exit For
                    End If
                End If
            Next intActionCtr
        End If
        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the first selected row at or after the start, or 0. With blnOverrideActionLock True
    ''' locks are ignored; with False, locked rows are passed over. Example: row 2 selected and
    ''' locked, row 4 selected: True returns 2, False returns 4.
    ''' </summary>
    Public Function GetFirstSelectedAction(blnOverrideActionLock As Boolean, Optional ByVal intStartingActionPtr As Integer = -1) As Integer
        'Note: If no param is passed in for the starting action index then return the first selected action in the entire task
        On Error GoTo Err_Handler
        GetFirstSelectedAction = 0
        Dim intActionCtr As Integer
        If intStartingActionPtr = -1 Then intStartingActionPtr = 1
        If intStartingActionPtr >= 1 And intStartingActionPtr <= MyBase.Count Then
            For intActionCtr = intStartingActionPtr To MyBase.Count
                ' The two tests exclude each other on blnOverrideActionLock, so only one of them
                ' can apply to a given row.
                If Me.Item(intActionCtr).Selected = True And blnOverrideActionLock = True Then
                    GetFirstSelectedAction = intActionCtr
                    Exit For
                End If
                If Me.Item(intActionCtr).Selected = True And Me.Item(intActionCtr).Locked = False And blnOverrideActionLock = False Then
                    GetFirstSelectedAction = intActionCtr
                    Exit For
                End If
            Next intActionCtr
        End If
        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    'Gets the last selected action before the passed in ending action ptr or at the task end
    Public Function GetLastSelectedAction(blnOverrideActionLock As Boolean, Optional ByVal intEndingActionPtr As Integer = -1) As Integer
        'Note: If no param is passed in for the ending action index then return the last selected action in the entire task
        On Error GoTo Err_Handler
        GetLastSelectedAction = 0
        Dim intActionCtr As Integer
        If intEndingActionPtr = -1 Then intEndingActionPtr = MyBase.Count
        If intEndingActionPtr >= 1 And intEndingActionPtr <= MyBase.Count Then
            For intActionCtr = intEndingActionPtr To 1 Step -1
                If Me.Item(intActionCtr).Selected = True And blnOverrideActionLock = True Then
                    GetLastSelectedAction = intActionCtr
                    Exit For
                End If
                If Me.Item(intActionCtr).Selected = True And Me.Item(intActionCtr).Locked = False And blnOverrideActionLock = False Then
                    GetLastSelectedAction = intActionCtr
                    Exit For
                End If
            Next intActionCtr
        End If
        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Finds the Loop and EndLoop that share the LOOPGUID of the given row, scanning in row order
    ''' and stopping at the first matching EndLoop. Unlike the If lookup it does not zero the ByRef
    ''' outputs, so a part that is not found keeps the caller's value; the helpers here pass new
    ''' locals, which start at 0. Returns True when either part is found.
    ''' </summary>
    Public Function GetLoopActionPositionIndices(intActionPtrIndex As Integer, ByRef intLoopActionIndex As Integer, Optional ByRef intEndLoopActionIndex As Integer = 0) As Boolean
        Dim strLoopGUID As String = String.Empty

        On Error GoTo Err_Handler
        GetLoopActionPositionIndices = False

        'Verify that this is a loop or end loop component at the requested index
        If Me.IsLoopActionComponent(intActionPtrIndex) = False Then Exit Function
        'Grab the loop guid that connects all components in a block
        'Make sure that the action already has the extended property set
        If Me.Action(intActionPtrIndex).ExtProp.PropertyExists("LOOPGUID") = True Then
            strLoopGUID = CType(Me.Action(intActionPtrIndex).ExtProp.Value("LOOPGUID"), String)
            'Cycle through all actions in the task to find the existing matching actions
            Dim intCount As Integer = 0
            For Each objAction As CAction In Me
                intCount += 1
                If CType(objAction.ExtProp.Value("LOOPGUID"), String) = strLoopGUID Then
                    Select Case objAction.ActionType
                        Case genmAction.genmActionLOOP
                            intLoopActionIndex = intCount
                        Case genmAction.genmActionENDLOOP
                            intEndLoopActionIndex = intCount
                            Exit For
                    End Select
                End If
            Next objAction
            If intLoopActionIndex > 0 Or intEndLoopActionIndex > 0 Then GetLoopActionPositionIndices = True 'at least one action matched
        End If

        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Row of the first Loop whose LOOPGUID equals strLoopGUID, counted beside the For Each, or 0
    ''' when there is none.
    ''' </summary>
    Public Function GetLoopActionsMatchingLoopPosition(strLoopGUID As String) As Integer
        'Determines the loop action index that matches the passed in LoopStartGUID
        Dim intActionIndex As Integer = 0
        Dim objAction As CAction

        On Error GoTo Err_Handler
        GetLoopActionsMatchingLoopPosition = 0

        For Each objAction In Me
            intActionIndex += 1
            If objAction.ActionType = genmAction.genmActionLOOP Then
                If CType(objAction.ExtProp.Value("LOOPGUID"), String) = strLoopGUID Then
                    GetLoopActionsMatchingLoopPosition = intActionIndex
                    Exit For
                End If
            End If
        Next objAction

        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Row of the first EndLoop whose LOOPGUID equals strLoopGUID, or 0 when there is none.
    ''' </summary>
    Public Function GetLoopActionsMatchingEndLoopPosition(strLoopGUID As String) As Integer
        'Determines the end loop action index that matches the passed in LoopStartGUID
        Dim intActionIndex As Integer = 0
        Dim objAction As CAction

        On Error GoTo Err_Handler
        GetLoopActionsMatchingEndLoopPosition = 0

        For Each objAction In Me
            intActionIndex += 1
            If objAction.ActionType = genmAction.genmActionENDLOOP Then
                If CType(objAction.ExtProp.Value("LOOPGUID"), String) = strLoopGUID Then
                    GetLoopActionsMatchingEndLoopPosition = intActionIndex
                    Exit For
                End If
            End If
        Next objAction

        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Same pattern as the loop lookup, using MOUSEBUTTONGUID to pair a MouseDown with its MouseUp.
    ''' The outputs are not zeroed here either, so callers pass variables that start at 0.
    ''' </summary>
    Public Function GetMouseButtonActionPositionIndices(intActionPtrIndex As Integer, ByRef intMouseDownActionIndex As Integer, Optional ByRef intMouseUpActionIndex As Integer = 0) As Boolean
        Dim strMouseButtonGUID As String = String.Empty

        On Error GoTo Err_Handler
        GetMouseButtonActionPositionIndices = False

        'Verify that this is a Mouse down or mouse up action at the requested index
        If Me.IsMouseButtonActionComponent(intActionPtrIndex) = False Then Exit Function
        'Grab the mouse button guid that connects both components (MouseDown & MouseUp)
        'Make sure that the action already has the extended property set
        If Me.Action(intActionPtrIndex).ExtProp.PropertyExists("MOUSEBUTTONGUID") = True Then
            strMouseButtonGUID = CType(Me.Action(intActionPtrIndex).ExtProp.Value("MOUSEBUTTONGUID"), String)
            'Cycle through all actions in the task to find the existing matching action
            Dim intCount As Integer = 0
            For Each objAction As CAction In Me
                intCount += 1
                If CType(objAction.ExtProp.Value("MOUSEBUTTONGUID"), String) = strMouseButtonGUID Then
                    Select Case objAction.ActionType
                        Case genmAction.genmActionMOUSEDOWN
                            intMouseDownActionIndex = intCount
                        Case genmAction.genmActionMOUSEUP
                            intMouseUpActionIndex = intCount
                            Exit For
                    End Select
                End If
            Next objAction
            If intMouseDownActionIndex > 0 Or intMouseUpActionIndex > 0 Then GetMouseButtonActionPositionIndices = True 'at least one action matched
        End If

        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Row of the first MouseDown whose MOUSEBUTTONGUID equals strMouseButtonGUID, or 0 when there
    ''' is none.
    ''' </summary>
    Public Function GetMouseButtonActionsMatchingMouseDownPosition(strMouseButtonGUID As String) As Integer
        'Determines the mouse down action index that matches the passed in strMouseButtonGUID
        Dim intActionIndex As Integer = 0
        Dim objAction As CAction

        On Error GoTo Err_Handler
        GetMouseButtonActionsMatchingMouseDownPosition = 0

        For Each objAction In Me
            intActionIndex += 1
            If objAction.ActionType = genmAction.genmActionMOUSEDOWN Then
                If CType(objAction.ExtProp.Value("MOUSEBUTTONGUID"), String) = strMouseButtonGUID Then
                    GetMouseButtonActionsMatchingMouseDownPosition = intActionIndex
                    Exit For
                End If
            End If
        Next objAction

        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Row of the first MouseUp whose MOUSEBUTTONGUID equals strMouseButtonGUID, or 0 when there is
    ''' none.
    ''' </summary>
    Public Function GetMouseButtonActionsMatchingMouseUpPosition(strMouseButtonGUID As String) As Integer
        'Determines the mouse up action index that matches the passed in strMouseButtonGUID
        Dim intActionIndex As Integer = 0
        Dim objAction As CAction

        On Error GoTo Err_Handler

        GetMouseButtonActionsMatchingMouseUpPosition = 0

        For Each objAction In Me
            intActionIndex += 1
            If objAction.ActionType = genmAction.genmActionMOUSEUP Then
                If CType(objAction.ExtProp.Value("MOUSEBUTTONGUID"), String) = strMouseButtonGUID Then
                    GetMouseButtonActionsMatchingMouseUpPosition = intActionIndex
                    Exit For
                End If
            End If
        Next objAction

        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Counts selected actions, leaving out locked ones unless blnOverrideActionLock is True.
    ''' Example: three actions selected, one of them locked: True gives 3, False gives 2. The two
    ''' tests exclude each other, so no row is counted twice.
    ''' </summary>
    Public Function GetTotalSelectedActionCount(blnOverrideActionLock As Boolean) As Integer
        On Error GoTo Err_Handler
        GetTotalSelectedActionCount = 0
        Dim intReturnValue As Integer = 0
        For Each objAction As CAction In Me
            If objAction.Selected = True And blnOverrideActionLock = True Then
                intReturnValue += 1
            End If
            If objAction.Selected = True And objAction.Locked = False And blnOverrideActionLock = False Then
                intReturnValue += 1
            End If
        Next
        GetTotalSelectedActionCount = intReturnValue
        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        ' Resume Next keeps the count going after a failing action, so the result covers every row
        ' that could be read.
        Resume Next
    End Function

    Friend Function GetUniqueNameForLabelAction(strOrigLabelName As String) As String
        'This function is to avoid a name overlap that can occur when a label action is copied.
        'If the new copy name already exists, then append COPY to it. (This is an odd situation,
        'because a PDF document cannot have two identically named label actions such as those that
        'may have been originally copied from within the PDF script. In this case, a user may have
        'simply copied a label action without adding the required name change).

        On Error GoTo Err_Handler
        Dim intVal As Integer
        Dim strReturnValue As String

        GetUniqueNameForLabelAction = ""
        intVal = 1
        strReturnValue = strOrigLabelName

        ' Example: if "Start" exists, the first pass tries "Copy of Start". If that exists too,
        ' the next tries "Copy(1) of Start", then "Copy(2) of Start", and so on until
        ' LabelNameExists returns False.
        While LabelNameExists(strReturnValue) = True
            If strReturnValue = strOrigLabelName Then
                'Must append the word COPY
                strReturnValue = "Copy of " & strOrigLabelName
            Else 'The name COPY was added previously but to an entirely different action
                ' The number is formatted before the increment, so numbering starts at 1.
                strReturnValue = "Copy(" & CStr(intVal) & ") of " & strOrigLabelName
                intVal += 1
            End If
        End While

        ' The explicit Return skips the handler. On a trapped error, the handler traces and the
        ' function returns the empty string assigned at the start.
        Return strReturnValue

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
    End Function

    ''' <summary>
    ''' Forwards a highlight request for one grid row through HighlightActionEvent without changing
    ''' the action's Selected flag.
    ''' </summary>
    Public Sub HighlightAction(intActionPtr As Integer)
        'intActionPtr param is required since a single action can consist of multiple lines in the flexgrid
        On Error GoTo Err_Handler
        RaiseEvent HighlightActionEvent(intActionPtr)
        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Sub


    ''' <summary>
    ''' True as soon as any selected action targets Excel; False when none does or when nothing is
    ''' selected.
    ''' </summary>
    Public Function IsExcelActionSelected() As Boolean
        On Error GoTo Err_Handler
        Dim blnOK As Boolean = False
        For Each objAction As CAction In Me
            If objAction.Selected Then
                Select Case objAction.TargetTechnology
                    Case genmTechnology.Excel
                        blnOK = True
                        Exit For
                End Select
            End If
        Next
        On Error Resume Next
        ' Assigned after the loop. An error inside the loop is traced and the scan resumes at the
        ' next statement, so this reports whatever was found.
        IsExcelActionSelected = blnOK

        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' True as soon as any selected action targets Ftp; False otherwise.
    ''' </summary>
    Public Function IsFtpActionSelected() As Boolean
        On Error GoTo Err_Handler
        Dim blnOK As Boolean = False

        For Each objAction As CAction In Me
            If objAction.Selected Then
                If objAction.TargetTechnology = genmTechnology.Ftp Then
                    blnOK = True
                    Exit For
                End If
            End If
        Next

        On Error Resume Next
        IsFtpActionSelected = blnOK

        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' True as soon as any selected action targets Hllapi. Errors are traced with their number and
    ''' description through AddTraceErr rather than AddTraceItem.
    ''' </summary>
    Public Function IsHllapiActionSelected() As Boolean
        On Error GoTo Err_Handler
        Dim blnOK As Boolean = False
        Dim intErrNum As Integer
        Dim strErrDesc As String
        For Each objAction As CAction In Me
            If objAction.Selected Then
                Select Case objAction.TargetTechnology
                    Case genmTechnology.Hllapi
                        blnOK = True
                        Exit For
                End Select
            End If
        Next
        On Error Resume Next
        IsHllapiActionSelected = blnOK
        Exit Function

Err_Handler:
        intErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
            End If
        End If
        Resume Next
    End Function


    ''' <summary>
    ''' True when the row exists and holds an If, Else or EndIf. ItemExists is checked first, so an
    ''' out-of-range row returns False instead of raising.
    ''' </summary>
    Public Function IsIfActionComponent(intActionPtrIndex As Integer) As Boolean
        'Verfies that this action has an if, endif or else component at the requested index
        Dim objAction As CAction = Nothing
        On Error GoTo Err_Handler
        IsIfActionComponent = False
        'Make sure that the index exists in the collection
        If Me.ItemExists(intActionPtrIndex) = True Then
            objAction = Me.Action(intActionPtrIndex)
            If objAction.ActionType = genmAction.genmActionIF Or objAction.ActionType = genmAction.genmActionELSE Or objAction.ActionType = genmAction.genmActionENDIF Then
                IsIfActionComponent = True
            End If
        End If

Exit_Point:
        On Error Resume Next
        'destroy local references
        objAction = Nothing
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' True when the row exists and holds a Loop or EndLoop; a missing row returns False.
    ''' </summary>
    Public Function IsLoopActionComponent(intActionPtrIndex As Integer) As Boolean
        'Verfies that this action has an Loop or End Loop action component at the requested index
        Dim objAction As CAction = Nothing
        On Error GoTo Err_Handler
        IsLoopActionComponent = False

        'Make sure that the index exists in the collection
        If Me.ItemExists(intActionPtrIndex) = True Then
            objAction = Me.Action(intActionPtrIndex)
            If objAction.ActionType = genmAction.genmActionLOOP Or objAction.ActionType = genmAction.genmActionENDLOOP Then
                IsLoopActionComponent = True
            End If
        End If

Exit_Point:
        On Error Resume Next
        'destroy local references
        objAction = Nothing
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
    End Function

    ''' <summary>
    ''' True when the row exists and holds a MouseDown or MouseUp; a missing row returns False.
    ''' </summary>
    Public Function IsMouseButtonActionComponent(intActionPtrIndex As Integer) As Boolean
        'Verfies that this action has a mouse down or mouse up component at the requested index
        Dim objAction As CAction = Nothing

        On Error GoTo Err_Handler
        IsMouseButtonActionComponent = False

        'Make sure that the index exists in the collection
        If Me.ItemExists(intActionPtrIndex) = True Then
            objAction = Me.Action(intActionPtrIndex)
            If objAction.ActionType = genmAction.genmActionMOUSEDOWN Or objAction.ActionType = genmAction.genmActionMOUSEUP Then
                IsMouseButtonActionComponent = True
            End If
        End If

Exit_Point:
        On Error Resume Next
        'destroy local references
        objAction = Nothing
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
    End Function

    ''' <summary>
    ''' True as soon as any selected action targets Pdf; False otherwise.
    ''' </summary>
    Public Function IsPdfActionSelected() As Boolean
        On Error GoTo Err_Handler
        Dim blnOK As Boolean = False

        For Each objAction As CAction In Me
            If objAction.Selected Then
                Select Case objAction.TargetTechnology
                    Case genmTechnology.Pdf
                        blnOK = True
                        Exit For
                End Select
            End If
        Next

        On Error Resume Next
        IsPdfActionSelected = blnOK

        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' True when any Label action's LABELNAME extended property equals strLabelName;
    ''' GetUniqueNameForLabelAction uses it to test candidate names.
    ''' </summary>
    Public Function LabelNameExists(strLabelName As String) As Boolean
        On Error GoTo Err_Handler
        LabelNameExists = False
        For Each objAction As CAction In Me
            If objAction.ActionType = genmAction.genmActionLabel Then
                If CType(objAction.ExtProp.Value("LABELNAME"), String) = strLabelName Then
                    LabelNameExists = True
                    Exit For
                End If
            End If
        Next
        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
    End Function

    ''' <summary>
    ''' Makes row 1 current. When requested, the old row is deselected and unhighlighted; it is then
    ''' unbolded. The new row gets its selection from venmSelected, and BOF and EOF are cleared.
    ''' With events on, the new row is highlighted or unhighlighted to match its Selected state,
    ''' then bolded, announced and given the focus rectangle. An empty task only resets to pointer 0
    ''' with both flags True.
    ''' </summary>
    Public Sub MoveFirst(Optional blnRaiseEvents As Boolean = True, Optional blnDeselectPrevCurrentAction As Boolean = True, Optional venmSelected As genmActionSelection = genmActionSelection.SelectInstruction)
        On Error GoTo Err_Handler

        If MyBase.Count = 0 Then
            mintActionPointer = 0
            mblnBOF = True
            mblnEOF = True
        Else
            If blnDeselectPrevCurrentAction Then
                ' Guards against an old pointer that names no action, such as 0 before any move.
                ' Action then returns Nothing and the deselect is skipped, although the
                ' unhighlight event still carries that pointer.
                If Me.Action(mintActionPointer) Is Nothing = False Then
                    Me.Action(mintActionPointer).Selected = False
                End If
                If blnRaiseEvents Then 'For UI use
                    RaiseEvent UnHighlightActionEvent(mintActionPointer)
                End If
            End If

            If blnRaiseEvents Then 'For UI use
                RaiseEvent UnBoldActionFontEvent(mintActionPointer)
            End If
            mintActionPointer = 1

            'Only set selection value if current line is not nothing
            If Me.Action(mintActionPointer) Is Nothing = False Then
                ' SelectInstruction selects, UnSelectAction deselects and ToggleSelection flips
                ' the current state; any other value leaves Selected unchanged.
                Select Case venmSelected
                    Case genmActionSelection.SelectInstruction
                        Me.Action(mintActionPointer).Selected = True
                    Case genmActionSelection.UnSelectAction
                        Me.Action(mintActionPointer).Selected = False
                    Case genmActionSelection.ToggleSelection
                        If Me.Action(mintActionPointer).Selected = True Then
                            Me.Action(mintActionPointer).Selected = False
                        Else
                            Me.Action(mintActionPointer).Selected = True
                        End If
                End Select
            End If
            mblnBOF = False
            mblnEOF = False
            ' The highlight follows the Selected flag just set, so a toggle that turned selection
            ' off shows as unhighlighted.
            If blnRaiseEvents = True Then
                If Me.Action(mintActionPointer) Is Nothing = False Then
                    If Me.Action(mintActionPointer).Selected = True Then
                        RaiseEvent HighlightActionEvent(mintActionPointer)
                    Else
                        RaiseEvent UnHighlightActionEvent(mintActionPointer)
                    End If
                End If
                If blnRaiseEvents Then 'For UI use
                    RaiseEvent BoldActionFontEvent(mintActionPointer)
                End If
                RaiseEvent ActionPointerChangeCompleted(mintActionPointer)
                RaiseEvent DrawFocusRectangle(mintActionPointer)
            End If
        End If
        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same sequence as MoveFirst, with the last row (pointer = Count) as the target.
    ''' </summary>
    Public Sub MoveLast(Optional blnRaiseEvents As Boolean = True, Optional blnDeselectPrevCurrentAction As Boolean = True, Optional venmSelected As genmActionSelection = genmActionSelection.SelectInstruction)
        On Error GoTo Err_Handler

        If MyBase.Count = 0 Then
            mintActionPointer = 0
            mblnBOF = True
            mblnEOF = True
        Else
            If blnDeselectPrevCurrentAction Then
                If Me.Action(mintActionPointer) Is Nothing = False Then
                    Me.Action(mintActionPointer).Selected = False
                End If
                If blnRaiseEvents Then 'For UI use
                    RaiseEvent UnHighlightActionEvent(mintActionPointer)
                End If
            End If

            If blnRaiseEvents Then 'For UI use
                RaiseEvent UnBoldActionFontEvent(mintActionPointer)
            End If
            mintActionPointer = MyBase.Count
            'Only set selection value if current line is not nothing

            If Me.Action(mintActionPointer) Is Nothing = False Then
                Select Case venmSelected
                    Case genmActionSelection.SelectInstruction
                        Me.Action(mintActionPointer).Selected = True
                    Case genmActionSelection.UnSelectAction
                        Me.Action(mintActionPointer).Selected = False
                    Case genmActionSelection.ToggleSelection
                        If Me.Action(mintActionPointer).Selected = True Then
                            Me.Action(mintActionPointer).Selected = False
                        Else
                            Me.Action(mintActionPointer).Selected = True
                        End If
                End Select
            End If
            mblnBOF = False
            mblnEOF = False
            If blnRaiseEvents = True Then
                If Me.Action(mintActionPointer) Is Nothing = False Then
                    If Me.Action(mintActionPointer).Selected = True Then
                        RaiseEvent HighlightActionEvent(mintActionPointer)
                    Else
                        RaiseEvent UnHighlightActionEvent(mintActionPointer)
                    End If
                End If
                If blnRaiseEvents Then 'For UI use
                    RaiseEvent BoldActionFontEvent(mintActionPointer)
                End If
                RaiseEvent ActionPointerChangeCompleted(mintActionPointer)
                RaiseEvent DrawFocusRectangle(mintActionPointer)
            End If
        End If

        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Advances one row using the MoveFirst sequence. At the last row the pointer stays where it is
    ''' and EOF is set, while that same row is reselected and announced again. Example: Count 4,
    ''' pointer 4 gives EOF True with the pointer still 4. BOF is not changed here, so it keeps any
    ''' earlier value.
    ''' </summary>
    Public Sub MoveNext(Optional blnRaiseEvents As Boolean = True, Optional blnDeselectPrevCurrentAction As Boolean = True, Optional venmSelected As genmActionSelection = genmActionSelection.SelectInstruction)
        On Error GoTo Err_Handler

        If MyBase.Count = 0 Then
            mintActionPointer = 0
            mblnBOF = True
            mblnEOF = True
        Else
            If blnDeselectPrevCurrentAction Then
                If Me.Action(mintActionPointer) Is Nothing = False Then 'If the last line in flexgrid was edited
                    Me.Action(mintActionPointer).Selected = False
                End If
                If blnRaiseEvents Then 'For UI use
                    RaiseEvent UnHighlightActionEvent(mintActionPointer)
                End If
            End If

            If blnRaiseEvents Then 'For UI use
                RaiseEvent UnBoldActionFontEvent(mintActionPointer)
            End If
            ' Comparing with Count keeps the pointer on a real row; EOF records the attempt to
            ' move past the end.
            If mintActionPointer = MyBase.Count Then
                mblnEOF = True
            Else
                mintActionPointer += 1
            End If
            'Only set selection value if current line is not nothing
            If Me.Action(mintActionPointer) Is Nothing = False Then
                Select Case venmSelected
                    Case genmActionSelection.SelectInstruction
                        Me.Action(mintActionPointer).Selected = True
                    Case genmActionSelection.UnSelectAction
                        Me.Action(mintActionPointer).Selected = False
                    Case genmActionSelection.ToggleSelection
                        If Me.Action(mintActionPointer).Selected = True Then
                            Me.Action(mintActionPointer).Selected = False
                        Else
                            Me.Action(mintActionPointer).Selected = True
                        End If
                End Select
            End If
            If blnRaiseEvents = True Then
                If Me.Action(mintActionPointer) Is Nothing = False Then 'If the last line in flexgrid was edited
                    If Me.Action(mintActionPointer).Selected = True Then
                        RaiseEvent HighlightActionEvent(mintActionPointer)
                    Else
                        RaiseEvent UnHighlightActionEvent(mintActionPointer)
                    End If
                End If
                If blnRaiseEvents Then 'For UI use
                    RaiseEvent BoldActionFontEvent(mintActionPointer)
                End If
                RaiseEvent ActionPointerChangeCompleted(mintActionPointer)
                RaiseEvent DrawFocusRectangle(mintActionPointer)
            End If
        End If
        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Steps back one row using the MoveFirst sequence. At row 1 the pointer stays where it is and
    ''' BOF is set instead, with EOF left as it was.
    ''' </summary>
    Public Sub MovePrevious(Optional blnRaiseEvents As Boolean = True, Optional blnDeselectPrevCurrentAction As Boolean = True, Optional venmSelected As genmActionSelection = genmActionSelection.SelectInstruction)
        On Error GoTo Err_Handler

        If MyBase.Count = 0 Then
            mintActionPointer = 0
            mblnBOF = True
            mblnEOF = True
        Else
            If blnDeselectPrevCurrentAction Then
                If Me.Action(mintActionPointer) Is Nothing = False Then
                    Me.Action(mintActionPointer).Selected = False
                End If
                If blnRaiseEvents Then 'For UI use
                    RaiseEvent UnHighlightActionEvent(mintActionPointer)
                End If
            End If

            If blnRaiseEvents Then 'For UI use
                RaiseEvent UnBoldActionFontEvent(mintActionPointer)
            End If
            ' Mirror of the end-of-list test in MoveNext: row 1 cannot step back, so only the flag
            ' changes.
            If mintActionPointer = 1 Then
                mblnBOF = True
            Else
                mintActionPointer -= 1
            End If
            'Only set selection value if current line is not nothing
            If Me.Action(mintActionPointer) Is Nothing = False Then
                Select Case venmSelected
                    Case genmActionSelection.SelectInstruction
                        Me.Action(mintActionPointer).Selected = True
                    Case genmActionSelection.UnSelectAction
                        Me.Action(mintActionPointer).Selected = False
                    Case genmActionSelection.ToggleSelection
                        If Me.Action(mintActionPointer).Selected = True Then
                            Me.Action(mintActionPointer).Selected = False
                        Else
                            Me.Action(mintActionPointer).Selected = True
                        End If
                End Select
            End If
            If blnRaiseEvents = True Then
                If Me.Action(mintActionPointer) Is Nothing = False Then
                    If Me.Action(mintActionPointer).Selected = True Then
                        RaiseEvent HighlightActionEvent(mintActionPointer)
                    Else
                        RaiseEvent UnHighlightActionEvent(mintActionPointer)
                    End If
                End If
                If blnRaiseEvents Then 'For UI use
                    RaiseEvent BoldActionFontEvent(mintActionPointer)
                End If
                RaiseEvent ActionPointerChangeCompleted(mintActionPointer)
                RaiseEvent DrawFocusRectangle(mintActionPointer)
            End If
        End If
        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves to intActionIndex after clamping it to 1..Count. It reuses MoveFirst, MoveLast,
    ''' MovePrevious or MoveNext when the target is the first, last, previous or next row, and
    ''' otherwise runs the same sequence inline. Returns False only for an empty task. Example:
    ''' Count 10, pointer 4: MoveTo(0) clamps to 1 and calls MoveFirst, MoveTo(5) calls MoveNext,
    ''' and MoveTo(7) takes the inline path.
    ''' </summary>
    Public Function MoveTo(intActionIndex As Integer, Optional blnRaiseEvents As Boolean = True, Optional blnDeselectPrevCurrentAction As Boolean = True, Optional venmSelected As genmActionSelection = genmActionSelection.SelectInstruction) As Boolean
        On Error GoTo Err_Handler

        If MyBase.Count = 0 Then
            mintActionPointer = 0
            mblnBOF = True
            mblnEOF = True
            MoveTo = False
        Else
            'First check the index being entered
            If intActionIndex < 1 Then
                'Move to the first line
                intActionIndex = 1
            ElseIf intActionIndex > MyBase.Count Then
                'Move to the last line
                intActionIndex = MyBase.Count
            End If

            'Shortcut the following
            If intActionIndex = 1 Then
                'Move to the first line
                Call MoveFirst(blnRaiseEvents, blnDeselectPrevCurrentAction, venmSelected)
            ElseIf intActionIndex = MyBase.Count Then
                'Move to the last line
                Call MoveLast(blnRaiseEvents, blnDeselectPrevCurrentAction, venmSelected)
            ElseIf intActionIndex = mintActionPointer - 1 Then
                'Move to the previous line
                Call MovePrevious(blnRaiseEvents, blnDeselectPrevCurrentAction, venmSelected)
            ElseIf intActionIndex = mintActionPointer + 1 Then
                'Move to the next line
                Call MoveNext(blnRaiseEvents, blnDeselectPrevCurrentAction, venmSelected)
            Else
                'Deselect previous instruction if required
                If blnDeselectPrevCurrentAction Then
                    ' The inline path also handles a target equal to the current row: that row is
                    ' deselected and then given its selection again from venmSelected.
                    If Me.Action(mintActionPointer) Is Nothing = False Then
                        Me.Action(mintActionPointer).Selected = False
                    End If
                    If blnRaiseEvents Then 'For UI use
                        RaiseEvent UnHighlightActionEvent(mintActionPointer)
                    End If
                End If

                If blnRaiseEvents Then 'For UI use
                    RaiseEvent UnBoldActionFontEvent(mintActionPointer)
                End If
                mintActionPointer = intActionIndex 'move to entered action index value
                'Only set selection value if current line is not nothing
                If Me.Action(mintActionPointer) Is Nothing = False Then
                    Select Case venmSelected
                        Case genmActionSelection.SelectInstruction
                            Me.Action(mintActionPointer).Selected = True
                        Case genmActionSelection.UnSelectAction
                            Me.Action(mintActionPointer).Selected = False
                        Case genmActionSelection.ToggleSelection
                            If Me.Action(mintActionPointer).Selected = True Then
                                Me.Action(mintActionPointer).Selected = False
                            Else
                                Me.Action(mintActionPointer).Selected = True
                            End If
                    End Select
                End If
                mblnBOF = False
                mblnEOF = False
                If blnRaiseEvents = True Then
                    If Me.Action(mintActionPointer) Is Nothing = False Then
                        If Me.Action(mintActionPointer).Selected = True Then
                            RaiseEvent HighlightActionEvent(mintActionPointer)
                        Else
                            RaiseEvent UnHighlightActionEvent(mintActionPointer)
                        End If
                    End If
                    If blnRaiseEvents Then 'For UI use
                        RaiseEvent BoldActionFontEvent(mintActionPointer)
                    End If
                    RaiseEvent ActionPointerChangeCompleted(mintActionPointer)
                    RaiseEvent DrawFocusRectangle(mintActionPointer)
                End If
            End If
            ' Also set after the delegated moves; their outcome is not checked.
            MoveTo = True
        End If

        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
    End Function

    ''' <summary>
    ''' Asks the grid to redraw one row through RefreshActionEvent; the action itself is not
    ''' changed.
    ''' </summary>
    Public Sub RefreshAction(intActionPtr As Integer)
        On Error GoTo Err_Handler
        RaiseEvent RefreshActionEvent(intActionPtr)
        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Passes the starting row through RefreshAlternatingColrs unchanged.
    ''' </summary>
    Public Sub RefreshAlternatingColors(intStartingActionPtr As Integer)
        On Error GoTo Err_Handler
        RaiseEvent RefreshAlternatingColrs(intStartingActionPtr)
        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Raises HighlightActionEvent for each selected row in the given range, or across the whole
    ''' task when the range is incomplete or invalid. Example with Count 10: (3, 5) checks rows 3 to
    ''' 5, while (0, 0), the default, and (5, 3) both scan all ten rows.
    ''' </summary>
    Public Sub RefreshHighlightForAllSelectedActions(Optional intStartingActionPtr As Integer = 0, Optional intEndingActionPtr As Integer = 0)
        'Default args indicates that the entire task should be searched
        On Error GoTo Err_Handler
        Dim intIndex As Integer

        'Use the counting for loop if a valid set of values for Starting and ending activities were passed in
        If intStartingActionPtr >= 1 And intStartingActionPtr <= MyBase.Count And intEndingActionPtr >= intStartingActionPtr And intEndingActionPtr <= MyBase.Count Then
            For intIndex = intStartingActionPtr To intEndingActionPtr
                If Me.Action(intIndex).Selected = True Then
                    RaiseEvent HighlightActionEvent(intIndex)
                End If
            Next
        Else
            intIndex = 0
            'Use the FOR-EACH loop if default args are being used
            For Each objAction As CAction In Me
                ' Row numbers are counted beside the For Each so the events carry 1-based
                ' positions.
                intIndex += 1
                If objAction.Selected = True Then
                    RaiseEvent HighlightActionEvent(intIndex)
                End If
            Next
        End If

        On Error Resume Next
        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Counterpart of AddActionToMultiselectList: clears the row's Selected flag and unhighlights
    ''' it. Nothing happens without a current row or when the row names no action.
    ''' </summary>
    Public Sub RemoveActionFromMultiselectList(intActionPtr As Integer)
        'intActionPtr parameter is required since a single action can consist of multiple lines in the flexgrid
        On Error GoTo Err_Handler
        Dim objAction As CAction = Nothing
        If mintActionPointer <= 0 Then Exit Sub 'every action except for comments is dependent on an active action
        objAction = Me.Action(intActionPtr) 'MUST use the line number to select an action based on a Selected characteristic
        If objAction Is Nothing = True Then GoTo Exit_Point 'if an action was not found for this line move to the next line
        objAction.Selected = False
        RaiseEvent UnHighlightActionEvent(intActionPtr)

Exit_Point:
        On Error Resume Next
        objAction = Nothing
        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        GoTo Exit_Point
    End Sub

    ''' <summary>
    ''' Forwards a request to restore the grid's original state through
    ''' RestoreOrigFlexGridStateEvent; no task data changes.
    ''' </summary>
    Public Sub RestoreOrigFlexGridState()
        On Error GoTo Err_Handler
        RaiseEvent RestoreOrigFlexGridStateEvent()
        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' True when the selected rows form one unbroken run. The first and last selected rows are
    ''' found with locks ignored, then every row between them must be selected. Example: rows 3, 4
    ''' and 6 selected gives the range 3..6, which contains unselected row 5, so the result is
    ''' False. With no selection the result is also False.
    ''' </summary>
    Public Function SelectedActionsAreContiguous() As Boolean
        Dim intVal As Integer
        Dim intFirstIdx As Integer
        Dim intLastIdx As Integer
        Dim objAction As CAction = Nothing

        On Error GoTo Err_Handler

        SelectedActionsAreContiguous = False

        intFirstIdx = GetFirstSelectedAction(True)
        intLastIdx = GetLastSelectedAction(True)
        If intFirstIdx = 0 Or intLastIdx = 0 Then GoTo Exit_Point 'no components are selected

        For intVal = intFirstIdx To intLastIdx
            objAction = Me.Item(intVal)
            If Not objAction.Selected Then
                GoTo Exit_Point 'there is a gap between the selected range makinng the selected actions not contiguous
            End If
        Next intVal
        SelectedActionsAreContiguous = True

Exit_Point:
        On Error Resume Next
        objAction = Nothing
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Sets Selected on the If, the optional Else and the EndIf of the block containing
    ''' intActionPtr, then optionally raises highlight events for all three rows. When the block has
    ''' no Else, the Else highlight event is still raised, with row 0. Returns True when any part of
    ''' the block was found.
    ''' </summary>
    Public Function SetIfActionComponentsSelectedValue(intActionPtr As Integer, blnSelectedValue As Boolean, blnHighlightActions As Boolean) As Boolean
        Dim intIfIdx As Integer
        Dim intElseIdx As Integer
        Dim intEndIfIdx As Integer

        On Error GoTo Err_Handler
        SetIfActionComponentsSelectedValue = False

        If GetIfActionPositionIndices(intActionPtr, intIfIdx, intElseIdx, intEndIfIdx) = True Then
            Me.Action(intIfIdx).Selected = blnSelectedValue 'IF component
            If intElseIdx > 0 Then Me.Action(intElseIdx).Selected = blnSelectedValue 'ELSE component
            Me.Action(intEndIfIdx).Selected = blnSelectedValue 'ENDIF component
            If blnHighlightActions = True Then
                RaiseEvent HighlightActionEvent(intIfIdx)
                RaiseEvent HighlightActionEvent(intElseIdx)
                RaiseEvent HighlightActionEvent(intEndIfIdx)
            End If
            SetIfActionComponentsSelectedValue = True
        End If
        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Loop counterpart: applies blnSelectedValue to the Loop and EndLoop sharing the row's
    ''' LOOPGUID and optionally highlights both rows.
    ''' </summary>
    Public Function SetLoopActionComponentsSelectedValue(intActionPtr As Integer, blnSelectedValue As Boolean, blnHighlightActions As Boolean) As Boolean
        Dim intLoopIdx As Integer
        Dim intEndLoopIdx As Integer

        On Error GoTo Err_Handler
        SetLoopActionComponentsSelectedValue = False

        If GetLoopActionPositionIndices(intActionPtr, intLoopIdx, intEndLoopIdx) Then
            Me.Action(intLoopIdx).Selected = blnSelectedValue 'Loop component
            Me.Action(intEndLoopIdx).Selected = blnSelectedValue 'End Loop component
            If blnHighlightActions = True Then
                RaiseEvent HighlightActionEvent(intLoopIdx)
                RaiseEvent HighlightActionEvent(intEndLoopIdx)
            End If
            SetLoopActionComponentsSelectedValue = True
        End If
        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Mouse counterpart: applies blnSelectedValue to the paired MouseDown and MouseUp and
    ''' optionally highlights both rows.
    ''' </summary>
    Public Function SetMouseButtonActionComponentsSelectedValue(intActionPtr As Integer, blnSelectedValue As Boolean, blnHighlightActions As Boolean) As Boolean
        Dim intMouseDownIdx As Integer
        Dim intMouseUpIdx As Integer

        On Error GoTo Err_Handler
        SetMouseButtonActionComponentsSelectedValue = False

        If GetMouseButtonActionPositionIndices(intActionPtr, intMouseDownIdx, intMouseUpIdx) = True Then
            Me.Action(intMouseDownIdx).Selected = blnSelectedValue 'MouseDown component
            Me.Action(intMouseUpIdx).Selected = blnSelectedValue 'MouseUp component
            If blnHighlightActions = True Then
                RaiseEvent HighlightActionEvent(intMouseDownIdx)
                RaiseEvent HighlightActionEvent(intMouseUpIdx)
            End If
            SetMouseButtonActionComponentsSelectedValue = True
        End If
        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function


    ''' <summary>
    ''' Raises the shift-selection anchor event only for a row within 1..Count; any other value is
    ''' ignored.
    ''' </summary>
    Public Sub SetStartingActionPtrForShiftSelection(intActionPtr As Integer)
        On Error GoTo Err_Handler
        If intActionPtr > 0 And intActionPtr <= MyBase.Count Then
            RaiseEvent SetStartingActionPtrForShiftSelectionEvent(intActionPtr)
        End If

        On Error Resume Next
        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next

    End Sub

    Public Function TaskIncludesActionType(venmActionType As genmAction) As Boolean
        On Error GoTo Err_Handler
        'Indicates whether the task contains at least one instance of the requested ActionType. Typically used to determine if an
        'endif or endloop action exists and users  need to be warned before deleting previously stored variables

        Dim objAction As CAction
        ' False is the default, so an empty task reports that it contains no action of any type.
        TaskIncludesActionType = False 'Default

        For Each objAction In Me
            If objAction.ActionType = venmActionType Then
                TaskIncludesActionType = True
                Exit For
            End If
        Next

        On Error Resume Next
        Exit Function

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Forwards an unbold request for one row through UnBoldActionFontEvent.
    ''' </summary>
    Public Sub UnBoldActionFont(intActionPtr As Integer)
        On Error GoTo Err_Handler
        RaiseEvent UnBoldActionFontEvent(intActionPtr)
        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Forwards an unhighlight request for one row without changing the action's Selected flag.
    ''' </summary>
    Public Sub UnHighlightAction(intActionPtr As Integer)
        On Error GoTo Err_Handler
        RaiseEvent UnHighlightActionEvent(intActionPtr)
        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
        Resume Next
    End Sub


    'private use only
    Private Sub SetBOFandEOFFlags()
        ' Derives BOF and EOF from the row count and the pointer: an empty task gives both True, a
        ' pointer below 1 gives BOF, a pointer above Count gives EOF, and any other pointer gives
        ' both False. Example: Count 3 with pointer 0 gives BOF True and EOF False, and pointer 4
        ' gives EOF True.
        On Error GoTo Err_Handler
        If MyBase.Count = 0 Then
            mblnBOF = True
            mblnEOF = True
            Exit Sub
        End If

        If mintActionPointer < 1 Then
            mblnBOF = True
            mblnEOF = False
        Else
            If mintActionPointer > MyBase.Count Then
                mblnBOF = False
                mblnEOF = True
            Else
                mblnBOF = False
                mblnEOF = False
            End If
        End If
        Exit Sub

Err_Handler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString() & "'")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the action at a 1-based row, or Nothing when ItemExists fails, so callers test for
    ''' Nothing instead of catching an error.
    ''' </summary>
    Public ReadOnly Property [Action](intActionIndex As Integer) As CAction
        Get
            If MyBase.ItemExists(intActionIndex) = True Then
                Return CType(MyBase.ItemByIndex(intActionIndex), CAction)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Keyed lookup through the base collection's keys; returns Nothing when the key is absent.
    ''' </summary>
    Public ReadOnly Property [Action](strKey As String) As CAction
        Get
            If MyBase.ItemExists(strKey) = True Then
                Return CType(MyBase.ItemByKey(strKey), CAction)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same value as Count; both read the base collection's count.
    ''' </summary>
    Public ReadOnly Property ActionCount() As Integer
        'Retrieve a count of how many actions are in the task
        Get
            Return MyBase.Count
        End Get
    End Property

    ''' <summary>
    ''' Stores the value as given, with no range check, and BOF and EOF are not recomputed.
    ''' CopyFromTask reads it from the source task.
    ''' </summary>
    Public Property ActionPointer() As Integer
        Get
            Return mintActionPointer
        End Get
        Set(value As Integer)
            mintActionPointer = value
        End Set
    End Property

    Public ReadOnly Property BOF() As Boolean
        Get
            Return mblnBOF
        End Get
    End Property

    ''' <summary>
    ''' Overrides the base Count only to return the base value.
    ''' </summary>
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count
        End Get
    End Property

    ''' <summary>
    ''' Action at the pointer, or Nothing when the pointer names no row, for example 0 in an empty
    ''' task.
    ''' </summary>
    Public ReadOnly Property CurrentAction() As CAction
        Get
            If MyBase.ItemExists(mintActionPointer) = True Then
                Return CType(MyBase.ItemByIndex(mintActionPointer), CAction)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Setting it also gives the same object to every action already in the task; CopyFromTask
    ''' assigns it to each copy before calling Copy.
    ''' </summary>
    Public Property Diagnostics() As CDiag
        Get
            Diagnostics = Me.mobjDiagnostics
        End Get
        Set(value As CDiag)
            Me.mobjDiagnostics = value
            For Each objAction As CAction In Me
                objAction.Diagnostics = value
            Next objAction
        End Set
    End Property

    ''' <summary>
    ''' Setting it replaces the tracker on every current action; AddAction assigns it to actions
    ''' added later.
    ''' </summary>
    Public Property Dirty() As CDirty
        Get
            Dirty = Me.mobjDirty
        End Get
        Set(value As CDirty)
            Me.mobjDirty = value
            For Each objAction As CAction In Me
                objAction.Dirty = value
            Next
        End Set
    End Property

    Public ReadOnly Property EOF() As Boolean
        Get
            Return mblnEOF
        End Get
    End Property

    Public Property GroupID() As Integer
        Get
            Return mintGroupID
        End Get
        Set(value As Integer)
            mintGroupID = value
        End Set
    End Property

    Public Property Hidden() As Boolean
        Get
            Return mblnHidden
        End Get
        Set(value As Boolean)
            mblnHidden = value
        End Set
    End Property

    Public Property IconID() As Integer
        Get
            Return mintIconId
        End Get
        Set(value As Integer)
            mintIconId = value
        End Set
    End Property

    Public Property IsErrorTask() As Boolean
        Get
            Return mblnIsErrorTask
        End Get
        Set(value As Boolean)
            mblnIsErrorTask = value
        End Set
    End Property

    ''' <summary>
    ''' Default property, so task(3) returns row 3; returns Nothing for a row that does not exist,
    ''' the same as Action(Integer).
    ''' </summary>
    Default Public ReadOnly Property Item(intPositionIndex As Integer) As CAction
        Get
            If MyBase.ItemExists(intPositionIndex) = True Then
                Return CType(MyBase.ItemByIndex(intPositionIndex), CAction)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Property TaskGUID() As String
        Get
            Return mstrTaskGUID
        End Get
        Set(value As String)
            mstrTaskGUID = value
        End Set
    End Property

    Public Property TaskDescription() As String
        Get
            Return mstrTaskDescription
        End Get
        Set(value As String)
            mstrTaskDescription = value
        End Set
    End Property

    Public Property TaskName() As String
        Get
            Return mstrTaskName
        End Get
        Set(value As String)
            mstrTaskName = value
        End Set
    End Property

    Public Property TaskType() As genmTaskType
        Get
            Return mvenmTaskType
        End Get
        Set(value As genmTaskType)
            ' Only 0, 1 and 2 are kept; anything else, for example 5 or -3, becomes the -1
            ' sentinel.
            If value < 0 Or value > 2 Then
                mvenmTaskType = CType(-1, genmTaskType)
            Else
                mvenmTaskType = value
            End If
        End Set
    End Property

    Public Property TaskId() As Integer
        Get
            Return mintTaskId
        End Get
        Set(value As Integer)
            mintTaskId = value
        End Set
    End Property

    Public Property Version() As Integer
        Get
            Return mintVersion
        End Get
        Set(value As Integer)
            mintVersion = value
        End Set
    End Property


End Class
