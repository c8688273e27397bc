''' <summary>
''' Keeps the run stack of a script project: an ordered collection of stack items, each holding a
''' task name and an action pointer. The top item is the task whose action runs next, and the lower
''' items are the tasks waiting beneath it. Playback advances the top pointer through
''' SetNextActionToExecute, which pops a finished task and steps the item below it on by one. The
''' editing routines shift the pointer of every item naming the edited task after lines are
''' inserted, pasted, moved or deleted, or after an IF gains or loses its else line. Nothing is
''' drawn here: the current line reaches the UI only through UpdateExecutionPointer,
''' SetActionSelection and StackChanged. ScriptProject and LoopTrackers must be assigned before use,
''' and every method apart from the constructor traps errors, logs them when tracing is on and
''' carries on with the next statement.
''' </summary>
<ComClass()> _
Public Class CStack

#Region "Class Variables"
    ''' <summary>
    ''' Optional trace sink; every error handler and the diagnostics log check it for Nothing and
    ''' IsTraceOn before writing, so leaving it unset only silences logging.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag
    ''' <summary>
    ''' Source of every task and action lookup, owner of the current task and of Task Editor redraw;
    ''' the methods dereference it without a Nothing check, so it has to be set before anything but
    ''' construction and the properties.
    ''' </summary>
    Private mobjScriptProject As CScriptProject 'support child merging
    ''' <summary>
    ''' Created in the constructor and exposed read-only; declared WithEvents so its pointer-change
    ''' notification can be relayed by the handler at the end of the class.
    ''' </summary>
    Private WithEvents mobjStackItems As CStackItems
    Private mobjSessionSettings As JalriRel.CSessionSettings
    ''' <summary>
    ''' Loop state kept per stack level; RemoveTopStackItem deletes the trackers of the level being
    ''' popped, and ClearStack and the startup resets delete them all.
    ''' </summary>
    Private mobjLoopTrackers As CLoopTrackers
    ''' <summary>
    ''' Picks the arrow kind in UpdateUIWithTopStackItem (ExecutionLine for StartupStack, InsertLine
    ''' for any other type, unless the task is an error task) and decides whether ClearStack wipes
    ''' the loop trackers; the constructor starts it at StartupStack.
    ''' </summary>
    Private mvenmStackType As GalvoTra.genmStackType
#End Region

#Region "Class Events"
    Public Event ClearActionHighlight(intActionPointer As Integer) '(31-Oct-16)
    Public Event FTError(strMsg As String, strMsgTitle As String, intErrNum As Integer, intFlags As Integer)
    ''' <summary>
    ''' Raised by HandleStackJump, and by SetNextAction when the stack already has items; the jump
    ''' itself is left to whoever handles the event.
    ''' </summary>
    Public Event HandleStackJumpEvent(blnUpdateUI As Boolean, blnShowInsertionHighlight As Boolean)
    Public Event UpdateExecutionPointer(venmArrowType As GalvoTra.genmExecutionArrowType, intActionPointer As Integer, blnCenterArrow As Boolean) '(3-Dec-15)
    ''' <summary>
    ''' Raised by ResetToTopOfCurrentTask unless its caller asks to keep the top level's loop
    ''' trackers.
    ''' </summary>
    Public Event RewindCurrentTaskOccurred()
    Public Event StackChanged()
    Public Event StackItemActionPtrChangedEvent()
    ''' <summary>
    ''' UpdateUIWithTopStackItem always raises this with a zero range, range selection off and all
    ''' three multi-select flags off, so only the move-to index carries a varying value.
    ''' </summary>
    Public Event SetActionSelection(blnClearAllSelectedActions As Boolean, blnApplyRangeSelection As Boolean, lngRangeSelection_StartActionIndex As Integer, lngRangeSelection_EndActionIndex As Integer, lngMoveToActionPtr As Integer, blnDeselectPrevCurrentAction As Boolean, venmActionSelection As GalvoTra.genmActionSelection, blnMultiSelectIfActionComponents As Boolean, blnMultiSelectLoopActionComponents As Boolean, blnMultiSelectMouseDownActionComponents As Boolean)
#End Region

#Region "Class Properties"
    Public Property Diagnostics() As EvlaRo.CDiag
        Set(Value As EvlaRo.CDiag)
            mobjDiagnostics = Value
        End Set
        Get
            Diagnostics = mobjDiagnostics
        End Get
    End Property

    Public Property LoopTrackers() As CLoopTrackers '(2-Nov-16)
        Set(Value As CLoopTrackers)
            mobjLoopTrackers = Value
        End Set
        Get
            LoopTrackers = mobjLoopTrackers
        End Get
    End Property

    Public Property ScriptProject() As CScriptProject 'support child merging
        Set(Value As CScriptProject)
            mobjScriptProject = Value
        End Set
        Get
            ScriptProject = mobjScriptProject
        End Get
    End Property

    Public Property SessionSettings() As JalriRel.CSessionSettings
        Set(Value As JalriRel.CSessionSettings)
            mobjSessionSettings = Value
        End Set
        Get
            SessionSettings = mobjSessionSettings
        End Get
    End Property

    Public ReadOnly Property StackItems() As CStackItems
        Get
            StackItems = mobjStackItems
        End Get
    End Property

    Public Property StackType() As GalvoTra.genmStackType '(18-Sep-15)
        Set(Value As GalvoTra.genmStackType)
            mvenmStackType = Value
        End Set
        Get
            StackType = mvenmStackType
        End Get
    End Property
#End Region

#Region "Class Methods"

    ''' <summary>
    ''' Starts with an empty item collection and the StartupStack type; any exception here is
    ''' swallowed without logging.
    ''' </summary>
    Public Sub New()

        Try
            mobjStackItems = New CStackItems
            mvenmStackType = GalvoTra.genmStackType.StartupStack '(18-Sep-15)
        Catch objException As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Pushes strTaskName at intActionPointer as the new top. The arrow is blanked before the push,
    ''' because afterwards ClearExecutionPointer could only reach the new top and the old task's
    ''' arrow would stay on screen.
    ''' </summary>
    Public Sub AddTopStackItem(strTaskName As String, intActionPointer As Integer, Optional blnUpdateUI As Boolean = True, Optional blnShowInsertionHighlight As Boolean = False)

        On Error GoTo CatchError

        'clear current highlight
        ClearExecutionPointer()

        mobjStackItems.AddStackItem(strTaskName, intActionPointer)

        ' The refresh forces SetCurrentTask and centres the arrow; callers that refresh the UI
        ' themselves pass blnUpdateUI False, as SetNextAction does.
        If blnUpdateUI = True Then UpdateUIWithTopStackItem(blnShowInsertionHighlight, True, True) '(17-Jan-18)(4-Sep-15)(24-Sep-15)

        RaiseEvent StackChanged() '(4-Sep-15)

        Exit Sub
' Shared handler: logs Err when tracing is on, then Resume Next restarts at the statement after
' the one that failed, so a failure does not abort the method and the steps after it, such as
' raising StackChanged, still run.
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Every item running strTaskName, top or background, is given the position
    ''' CalculateNewActionPtrAftDelete computes from its current pointer; a result of zero or less
    ''' is read as no new position and the old pointer is kept.
    ''' </summary>
    Public Sub AdjustActionPtrsAfterDelete(strTaskName As String, blnOverrideActionLock As Boolean)

        '****** This routine is only called from the ScriptProject after all the lines
        '****** have already been deleted, not as they are being deleted

        On Error GoTo CatchError

        Dim intNewActionPtr As Integer

        ' Several items can name the same task, and each is adjusted; names are compared after
        ' Trim and UCase, so 'Main ' matches 'MAIN'.
        For Each objActiveStackLevel As CStackItem In mobjStackItems
            With objActiveStackLevel
                If UCase(Trim(.TaskName)) = UCase(Trim(strTaskName)) Then
                    'Adjust for current stack item
                    intNewActionPtr = mobjScriptProject.CalculateNewActionPtrAftDelete(strTaskName, objActiveStackLevel.ActionPointer, blnOverrideActionLock)
                    If intNewActionPtr > 0 Then
                        objActiveStackLevel.ActionPointer = intNewActionPtr
                    End If
                End If
            End With
        Next '(13-Sep-05)

        ' From here on errors are ignored rather than logged, so StackChanged is raised even if
        ' the notification itself fails.
        On Error Resume Next

        RaiseEvent StackChanged()

        Exit Sub
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Moves pointers by exactly one line when an edit makes an IF gain or lose the else line at
    ''' intElseIndex. The COMPLEX extended property of the original and edited actions tells which
    ''' happened. When the flag is unchanged, neither branch runs and no pointer moves.
    ''' </summary>
    Public Sub AdjustActionPtrsAfterEditingIF(strTaskName As String, ByRef objOrigIfAction As CAction, ByRef objEditedIfAction As CAction, intElseIndex As Integer) '(8-Dec-11)

        On Error GoTo CatchError
        'if nothing was passed then exit
        If objOrigIfAction Is Nothing Or objEditedIfAction Is Nothing Then Exit Sub
        'if there is no else index then exit
        If intElseIndex <= 0 Then Exit Sub

        For Each objActiveStackLevel As CStackItem In mobjStackItems
            With objActiveStackLevel
                '(8-Dec-11)
                If UCase(Trim(.TaskName)) = UCase(Trim(strTaskName)) Then
                    'the task being edited is the one currently playing
                    If objActiveStackLevel Is mobjStackItems.GetTopStackItem() Then
                        ' COMPLEX going from True to False removes the else line; the top item
                        ' loses one only when the else lay strictly before it, so with the else at
                        ' 4 a pointer of 9 becomes 8 while a pointer of 4 stays 4.
                        If CBool(objOrigIfAction.ExtProp("COMPLEX")) = True And CBool(objEditedIfAction.ExtProp("COMPLEX")) = False Then
                            If intElseIndex > objActiveStackLevel.ActionPointer Then
                                'else is after the current actionptr - no adjust necessary
                            ElseIf intElseIndex = objActiveStackLevel.ActionPointer Then
                                'else is at the current actionptr - no adjust necessary
                            ElseIf intElseIndex < objActiveStackLevel.ActionPointer Then
                                'must account for shift in actionpointer
                                objActiveStackLevel.ActionPointer = objActiveStackLevel.ActionPointer - 1 'adjust for loss of else statement
                            End If
                        ElseIf CBool(objOrigIfAction.ExtProp("COMPLEX")) = False And CBool(objEditedIfAction.ExtProp("COMPLEX")) = True Then
                            ' COMPLEX going from False to True adds an else line; for the top item
                            ' an else at or before the pointer pushes it on, so with the else at 4
                            ' pointers of 4 and 9 become 5 and 10.
                            If intElseIndex > objActiveStackLevel.ActionPointer Then
                                'else is after the current actionptr - no adjust necessary
                            ElseIf intElseIndex = objActiveStackLevel.ActionPointer Then
                                'push the actionptr down since the else now separates the if line from the end if line
                                objActiveStackLevel.ActionPointer = objActiveStackLevel.ActionPointer + 1
                            ElseIf intElseIndex < objActiveStackLevel.ActionPointer Then
                                'push the actionptr down since there is now an else condition
                                objActiveStackLevel.ActionPointer = objActiveStackLevel.ActionPointer + 1
                            End If
                        End If
                        'the task being edited is NOT the one currently playing
                    Else
                        ' Background items follow the same removal rule as the top item: only an
                        ' else strictly before the pointer takes one off.
                        If CBool(objOrigIfAction.ExtProp("COMPLEX")) = True And CBool(objEditedIfAction.ExtProp("COMPLEX")) = False Then
                            If intElseIndex < objActiveStackLevel.ActionPointer Then
                                'subtract 1 from actionptr since the else condition no longer exists
                                objActiveStackLevel.ActionPointer = objActiveStackLevel.ActionPointer - 1 'adjust for loss of else statement
                            ElseIf intElseIndex = objActiveStackLevel.ActionPointer Then
                                'no adjust necessary
                            ElseIf intElseIndex > objActiveStackLevel.ActionPointer Then
                                'no adjust necessary
                            End If
                        ElseIf CBool(objOrigIfAction.ExtProp("COMPLEX")) = False And CBool(objEditedIfAction.ExtProp("COMPLEX")) = True Then
                            ' Unlike the top item, a background item whose pointer equals the new
                            ' else index keeps its value; with the else at 4, a pointer of 4 stays
                            ' 4 and a pointer of 6 becomes 7.
                            If intElseIndex = objActiveStackLevel.ActionPointer Then
                                'do nothing since the else is after the code and does not affect it
                            ElseIf intElseIndex > objActiveStackLevel.ActionPointer Then
                                'do nothing since the else is after the code and does not affect it
                            ElseIf intElseIndex < objActiveStackLevel.ActionPointer Then
                                'push the actionptr down since there is now an else condition
                                objActiveStackLevel.ActionPointer = objActiveStackLevel.ActionPointer + 1
                            End If
                        End If
                    End If
                End If
            End With
        Next '(8-Dec-11)

        On Error Resume Next

        RaiseEvent StackChanged()

        Exit Sub
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Shifts pointers after intTotInsertedActions lines are inserted at intInsertionPtr. The top
    ''' item moves when the insertion is at or before its pointer, a background item only when
    ''' strictly before it. With pointer 5 and three lines inserted at 5, the top becomes 8 while a
    ''' background item stays 5; inserting at 4 moves both to 8.
    ''' </summary>
    Public Sub AdjustActionPtrsAfterInsert(strTaskName As String, intInsertionPtr As Integer, intActionCountBefPaste As Integer, intTotInsertedActions As Integer)

        On Error GoTo CatchError

        For Each objActiveStackLevel As CStackItem In mobjStackItems
            With objActiveStackLevel
                If UCase(Trim(.TaskName)) = UCase(Trim(strTaskName)) Then
                    'Adjust for current stack item
                    If objActiveStackLevel Is mobjStackItems.GetTopStackItem() Then
                        If intInsertionPtr = .ActionPointer And intInsertionPtr = intActionCountBefPaste Then
                            .ActionPointer = .ActionPointer + intTotInsertedActions
                        ElseIf intInsertionPtr <= .ActionPointer Then
                            .ActionPointer = .ActionPointer + intTotInsertedActions
                        End If
                    Else
                        'background stack items
                        If intInsertionPtr < .ActionPointer Then
                            .ActionPointer = .ActionPointer + intTotInsertedActions
                        End If
                    End If
                End If
            End With
        Next '(3-Jun-13)

        On Error Resume Next

        RaiseEvent StackChanged()

        Exit Sub
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Shifts pointers after the block from the first to the last selected line, intTotMovedActions
    ''' lines long, is moved down by intTotActionPositionsBeingMovedDown places; only items naming
    ''' strTaskName are touched.
    ''' </summary>
    Public Sub AdjustActionPtrsAfterMoveDown(strTaskName As String, intOrigActionPtr_FirstActionInSelectedRange As Integer, intOrigActionPtr_LastActionInSelectedRange As Integer, intTotMovedActions As Integer, intTotActionPositionsBeingMovedDown As Integer)

        On Error GoTo CatchError

        For Each objActiveStackLevel As CStackItem In mobjStackItems
            With objActiveStackLevel
                If UCase(Trim(.TaskName)) = UCase(Trim(strTaskName)) Then
                    'Adjust for current stack item
                    If objActiveStackLevel Is mobjStackItems.GetTopStackItem() Then
                        ' Top item: a pointer inside the block travels with it, and a pointer on a
                        ' line the block jumps over moves back by the block size. For block 3..5
                        ' moved down 2, pointer 4 becomes 6, pointers 6 and 7 become 3 and 4, and
                        ' pointer 8 is untouched.
                        If .ActionPointer >= intOrigActionPtr_FirstActionInSelectedRange And .ActionPointer <= intOrigActionPtr_LastActionInSelectedRange Then
                            .ActionPointer = .ActionPointer + intTotActionPositionsBeingMovedDown
                        ElseIf .ActionPointer >= intOrigActionPtr_LastActionInSelectedRange + 1 And .ActionPointer <= intOrigActionPtr_LastActionInSelectedRange + intTotActionPositionsBeingMovedDown Then
                            .ActionPointer = .ActionPointer - intTotMovedActions
                        End If
                    Else
                        'Adjust for background stack items
                        If (.ActionPointer - 1) >= intOrigActionPtr_FirstActionInSelectedRange And _
                                (.ActionPointer - 1) <= intOrigActionPtr_LastActionInSelectedRange Then
                            ' Background items are tested on ActionPointer - 1. For block 3..5
                            ' moved down 2, pointers 4..6 move on by 2, and only pointer 7 (one
                            ' past last+1) moves back by 3 to 4; pointer 8 is left as is.
                            .ActionPointer = .ActionPointer + intTotActionPositionsBeingMovedDown
                        ElseIf (.ActionPointer - 1) = intOrigActionPtr_LastActionInSelectedRange + 1 Then
                            .ActionPointer = .ActionPointer - intTotMovedActions
                        End If
                    End If
                End If
            End With
        Next '(3-Jun-13)

        On Error Resume Next

        RaiseEvent StackChanged()

        Exit Sub
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Mirror of AdjustActionPtrsAfterMoveDown for a block moved up by
    ''' intTotActionPositionsBeingMovedUp places, again touching only items naming strTaskName.
    ''' </summary>
    Public Sub AdjustActionPtrsAfterMoveUp(strTaskName As String, intOrigActionPtr_FirstActionInSelectedRange As Integer, intOrigActionPtr_LastActionInSelectedRange As Integer, intTotMovedActions As Integer, intTotActionPositionsBeingMovedUp As Integer)

        On Error GoTo CatchError

        'For each active task in the stack
        For Each objActiveStackLevel As CStackItem In mobjStackItems
            With objActiveStackLevel
                If UCase(Trim(.TaskName)) = UCase(Trim(strTaskName)) Then
                    'Adjust for current stack item
                    If objActiveStackLevel Is mobjStackItems.GetTopStackItem() Then
                        ' Top item: for block 5..7 moved up 2, pointer 6 becomes 4, pointers 3 and
                        ' 4 (the lines jumped over) become 6 and 7, and pointers 2 and 8 are
                        ' untouched.
                        If .ActionPointer >= intOrigActionPtr_FirstActionInSelectedRange And .ActionPointer <= intOrigActionPtr_LastActionInSelectedRange Then
                            .ActionPointer = .ActionPointer - intTotActionPositionsBeingMovedUp
                        ElseIf .ActionPointer >= intOrigActionPtr_FirstActionInSelectedRange - intTotActionPositionsBeingMovedUp And .ActionPointer <= intOrigActionPtr_FirstActionInSelectedRange - 1 Then
                            .ActionPointer = .ActionPointer + intTotMovedActions
                        End If
                    Else
                        'update the execution point for a background stack item
                        If (.ActionPointer - 1) >= intOrigActionPtr_FirstActionInSelectedRange And (.ActionPointer - 1) <= intOrigActionPtr_LastActionInSelectedRange Then
                            ' Background: with ActionPointer - 1 inside block 5..7, pointers 6..8
                            ' move up by 2, and only a pointer equal to the block's first line, 5,
                            ' moves down by 3 to 8.
                            .ActionPointer = .ActionPointer - intTotActionPositionsBeingMovedUp
                        ElseIf .ActionPointer = intOrigActionPtr_FirstActionInSelectedRange Then
                            .ActionPointer = .ActionPointer + intTotMovedActions
                        End If
                    End If
                End If
            End With
        Next '(3-Jun-13)

        On Error Resume Next

        RaiseEvent StackChanged()

        Exit Sub
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Shifts pointers after intTotPastedActions lines are pasted at intInsertionPtr. The top item
    ''' moves when the paste lands strictly before its pointer, or exactly at it when that pointer
    ''' is also the task's last action before the paste. In a task of 10 actions with the pointer at
    ''' 10, pasting 2 at 10 gives 12; the same paste into a task of 20 actions leaves the pointer at
    ''' 10.
    ''' </summary>
    Public Sub AdjustActionPtrsAfterPaste(strTaskName As String, intInsertionPtr As Integer, intActionCountBefPaste As Integer, intTotPastedActions As Integer)

        On Error GoTo CatchError

        ' A background item moves only when the paste is before ActionPointer - 1: with pointer 6,
        ' a paste at 4 shifts it, while a paste at 5 or 6 does not.
        For Each objActiveStackLevel As CStackItem In mobjStackItems
            With objActiveStackLevel
                If UCase(Trim(.TaskName)) = UCase(Trim(strTaskName)) Then
                    'Adjust for current stack item
                    If objActiveStackLevel Is mobjStackItems.GetTopStackItem() Then
                        'the pointer is also moved when the paste is made at the last action of the task
                        If intInsertionPtr = .ActionPointer And intInsertionPtr = intActionCountBefPaste Then
                            .ActionPointer = .ActionPointer + intTotPastedActions
                        ElseIf intInsertionPtr < .ActionPointer Then
                            .ActionPointer = .ActionPointer + intTotPastedActions
                        End If
                    Else
                        'background stack items
                        If intInsertionPtr < .ActionPointer - 1 Then
                            .ActionPointer = .ActionPointer + intTotPastedActions
                        End If
                    End If
                End If
            End With
        Next '(3-Jun-13)

        On Error Resume Next

        RaiseEvent StackChanged()

        Exit Sub
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Raises the highlight clear for the project's current task pointer rather than the stack
    ''' top's, so the stack's contents play no part here.
    ''' </summary>
    Public Sub ClearCurrentActionHighlight()

        'this routine is used to ensure the Task Editor displays are cleared of
        'action highlights when Goto Step is used.

        On Error GoTo CatchError

        RaiseEvent ClearActionHighlight(mobjScriptProject.CurrentTask.ActionPointer) '(8-Jan-09)

        Exit Sub
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Blanks the arrow at the top item's pointer, but only when the editor's current task is the
    ''' top item's task; with an empty stack or no current task nothing is raised. The task names
    ''' are compared with a plain =, not the trimmed, case-insensitive test the Adjust routines use.
    ''' </summary>
    Public Sub ClearExecutionPointer()

        Dim objTopStackItem As CStackItem = Nothing
        Dim lngErrNumber As Integer
        Dim strErrDesc As String

        On Error GoTo CatchError

        objTopStackItem = mobjStackItems.GetTopStackItem()

        If IsNothing(objTopStackItem) = True Then
        Else
            If IsNothing(mobjScriptProject.CurrentTask) = False Then
                If mobjScriptProject.CurrentTask.TaskName = objTopStackItem.TaskName Then 'support merge child
                    RaiseEvent UpdateExecutionPointer(GalvoTra.genmExecutionArrowType.Blank, objTopStackItem.ActionPointer, False) '(3-Dec-15)
                End If
            End If
        End If

        On Error Resume Next

        If IsNothing(objTopStackItem) = True Then
        Else
            objTopStackItem = Nothing
        End If

        Exit Sub
CatchError:
        lngErrNumber = Err.Number
        strErrDesc = Err.Description
        'set as a warning so the trace will be displayed
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, , GalvoTra.genmTraceLineColor.Warning) ' (14-Dec-16)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' The arrow is blanked while the top item still exists, since after the clear there is no item
    ''' left to blank it from.
    ''' </summary>
    Public Sub ClearStack()

        On Error GoTo CatchError

        'clear pointer before deleting multiple stack items
        ClearExecutionPointer()

        mobjStackItems.ClearStack()

        ' Loop trackers are wiped only for a startup stack that has trackers assigned; a stack of
        ' any other type keeps them.
        If StackType = GalvoTra.genmStackType.StartupStack And mobjLoopTrackers IsNot Nothing Then '(18-Sep-15)(15-Mar-08)
            mobjLoopTrackers.DeleteAllLoopTrackers()
        End If

        On Error Resume Next

        RaiseEvent StackChanged()

        Exit Sub
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes one trace line per stack item between two divider lines, and only while tracing is
    ''' on. Levels count from 1 at the first enumerated item: with three items the lines read 1
    ''' (Stack BOTTOM), 2 and 3 (Stack TOP), while a single item is a plain 1. Each line then adds
    ''' the name of the action at that pointer and, when non-empty, its first detail caption.
    ''' </summary>
    Public Sub GenerateRunStackDiagnosticsLog(Optional intTraceIndent As Integer = 0)

        'stack items ordered from bottom to top with top being the current executing task

        Dim intStackLevel As Integer
        Dim strTmpLine As String = String.Empty
        Dim objActionDefs As CActionDefs = Nothing
        Dim strTmpActionName As String = String.Empty
        Dim strTmpDetail As String = String.Empty
        Dim objTmpAction As CAction = Nothing

        On Error GoTo CatchError

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then

            With mobjDiagnostics

                intStackLevel = 0
                objActionDefs = New CActionDefs

                .AddTraceDivider("-", intTraceIndent, 100)

                For Each objStackItem As CStackItem In mobjStackItems

                    intStackLevel = intStackLevel + 1

                    If mobjStackItems.StackCount > 1 Then 'more than main in the stack
                        If intStackLevel = 1 Then 'bottom task
                            strTmpLine = intStackLevel & " (Stack BOTTOM): Task('" & objStackItem.TaskName & "'), ActionPtr(" & objStackItem.ActionPointer & ")"
                        ElseIf intStackLevel = mobjStackItems.StackCount Then 'top task
                            strTmpLine = intStackLevel & " (Stack TOP): Task('" & objStackItem.TaskName & "'), ActionPtr(" & objStackItem.ActionPointer & ")"
                        Else 'active background task
                            strTmpLine = intStackLevel & ": Task('" & objStackItem.TaskName & "'), ActionPtr(" & objStackItem.ActionPointer & ")"
                        End If
                    Else 'only Main in the stack
                        strTmpLine = intStackLevel & ": Task('" & objStackItem.TaskName & "'), ActionPtr(" & objStackItem.ActionPointer & ")"
                    End If

                    objTmpAction = mobjScriptProject.Task(objStackItem.TaskName).Action(objStackItem.ActionPointer)

                    strTmpActionName = objActionDefs.RetrieveActionNameFromActionType(objTmpAction.ActionType)
                    strTmpLine = strTmpLine & " -> " & strTmpActionName

                    strTmpDetail = objTmpAction.GetDetailLineCaption(1)
                    If strTmpDetail <> "" Then
                        strTmpLine = strTmpLine & ": " & strTmpDetail
                    End If

                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, strTmpLine, intTraceIndent, , False, , True, False)

                Next

                .AddTraceDivider("-", intTraceIndent, 100)

            End With

        End If

        On Error Resume Next

        objActionDefs = Nothing
        objTmpAction = Nothing

        Exit Sub
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Preset to Nothing so that with an empty stack, where reading TaskName from Nothing fails and
    ''' Resume Next skips the assignment, the result is Nothing.
    ''' </summary>
    Public Function GetCurrentActionToExecute() As CAction

        On Error GoTo CatchError

        GetCurrentActionToExecute = Nothing
        Dim objStackItem As CStackItem = mobjStackItems.GetTopStackItem()

        'pick the action at the pointer of the task running at the top stack level
        GetCurrentActionToExecute = mobjScriptProject.Task(objStackItem.TaskName).Action(objStackItem.ActionPointer)
        objStackItem = Nothing

        Exit Function

CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Looks the top item's task up by name in the project on every call; SetNextActionToExecute
    ''' may call it twice for one found action.
    ''' </summary>
    Public Function GetCurrentTaskTypeToExecute() As GalvoTra.genmTaskType

        On Error GoTo CatchError

        Dim objStackItem As CStackItem = mobjStackItems.GetTopStackItem()

        'pick the task type of the task running at the top stack level
        Dim venmTaskType As GalvoTra.genmTaskType = mobjScriptProject.Task(objStackItem.TaskName).TaskType

        objStackItem = Nothing
        GetCurrentTaskTypeToExecute = venmTaskType

        Exit Function
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Wrapper that only adds error logging around the collection's own GetTopStackItem.
    ''' </summary>
    Public Function GetTopStackItem() As CStackItem
        On Error GoTo CatchError
        GetTopStackItem = mobjStackItems.GetTopStackItem()
        Exit Function
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Only raises HandleStackJumpEvent; the jump itself happens in the event's handlers.
    ''' </summary>
    Public Sub HandleStackJump(blnUpdateUI As Boolean, blnShowInsertionHighlight As Boolean)

        Dim lngErrNumber As Integer
        Dim strErrDesc As String

        On Error GoTo CatchError

        RaiseEvent HandleStackJumpEvent(blnUpdateUI, blnShowInsertionHighlight)

        On Error Resume Next

        Exit Sub
CatchError:
        lngErrNumber = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDesc, 0, , False, , True, False)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' If the lookup fails the assignment is skipped and the function returns Boolean's default,
    ''' False.
    ''' </summary>
    Public Function IsEmpty() As Boolean

        On Error GoTo CatchError

        IsEmpty = mobjStackItems.IsEmpty

        Exit Function
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Pops the top item. blnRaiseEvents, False by default, controls both the arrow blanking before
    ''' the pop and the UI refresh on the new top after it; StackChanged is raised either way.
    ''' </summary>
    Public Sub RemoveTopStackItem(Optional blnRaiseEvents As Boolean = False, Optional blnShowInsertionHighlight As Boolean = False) '(22-Jul-14)

        On Error GoTo CatchError

        Dim intStackCount As Integer

        If blnRaiseEvents Then ClearExecutionPointer()

        ' The count must be read before the pop, since it is the level being dropped: with three
        ' items, level 3's loop trackers are deleted and then the item at level 3 is removed.
        intStackCount = mobjStackItems.StackCount
        mobjLoopTrackers.DeleteAllLoopTrackersForStackLevel(intStackCount)

        'Remove Top StackItem
        mobjStackItems.RemoveTopStackItem()
        If blnRaiseEvents Then UpdateUIWithTopStackItem(blnShowInsertionHighlight, True, True) '(17-Jan-18)(24-Sep-15)

        On Error Resume Next

        RaiseEvent StackChanged()

        Exit Sub
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Rebuilds the stack as a single startup-task item whose pointer is the task's ActionCount,
    ''' its last action, then refreshes the UI. DeleteAllLoopTrackers runs here even when ClearStack
    ''' skipped it because the stack type is not StartupStack.
    ''' </summary>
    Public Sub ResetToBottomOfStartupTask(Optional blnShowInsertionHighlight As Boolean = False)

        On Error GoTo CatchError

        ClearStack()
        mobjLoopTrackers.DeleteAllLoopTrackers()
        mobjStackItems.AddStackItem(mobjScriptProject.StartupTask.TaskName, mobjScriptProject.StartupTask.ActionCount)
        UpdateUIWithTopStackItem(blnShowInsertionHighlight) '(17-Jan-18)(4-Sep-15)(24-Sep-15)

        On Error Resume Next

        RaiseEvent StackChanged() '(4-Sep-15)

        Exit Sub
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Same rebuild with the pointer on action 1; the refresh shows the insertion highlight and
    ''' centres the arrow.
    ''' </summary>
    Public Sub ResetToTopOfStartupTask()

        On Error GoTo CatchError

        ClearStack()
        mobjLoopTrackers.DeleteAllLoopTrackers()
        mobjStackItems.AddStackItem(mobjScriptProject.StartupTask.TaskName, 1)
        UpdateUIWithTopStackItem(True) '(17-Jan-18)

        On Error Resume Next

        RaiseEvent StackChanged()

        Exit Sub
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Rewinds only the top item to action 1, blanking its arrow first so the old line is cleared;
    ''' lower items keep their pointers. An empty stack skips the rewind, but the events below are
    ''' still raised.
    ''' </summary>
    Public Sub ResetToTopOfCurrentTask(Optional blnClearTopStackLevelLoopTrackers As Boolean = True)

        Dim objTopStackItem As CStackItem

        On Error GoTo CatchError

        objTopStackItem = mobjStackItems.GetTopStackItem()
        If IsNothing(objTopStackItem) = False Then

            'turn off pointer
            ClearExecutionPointer()

            objTopStackItem.ActionPointer = 1
            UpdateUIWithTopStackItem(True) '(17-Jan-18) '(24-Sep-15)
        End If

        On Error Resume Next

        If blnClearTopStackLevelLoopTrackers = True Then
            'let the loop trackers above the rewinding task's stack level be cleared
            RaiseEvent RewindCurrentTaskOccurred()
        End If

        RaiseEvent StackChanged()

        Exit Sub
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' When the stack is empty, the editor's current task is pushed at its own pointer without a
    ''' refresh, because the single UpdateUIWithTopStackItem call below refreshes either branch with
    ''' the insertion highlight and no centring. Redraw is restarted only when StopTaskEditorRedraw
    ''' reported through blnRedrawPaused that it paused it for this call.
    ''' </summary>
    Public Sub SetNextAction()

        '*** This is invoked when the user edits a line interactively in the Task Editor or does a Step To

        Dim blnRedrawPaused As Boolean
        Dim objCurrentTask As CTask

        On Error GoTo CatchError

        mobjScriptProject.StopTaskEditorRedraw(blnRedrawPaused)

        If mobjStackItems.IsEmpty = True Then
            'push the current task and line onto the stack
            objCurrentTask = mobjScriptProject.CurrentTask
            AddTopStackItem(objCurrentTask.TaskName, objCurrentTask.ActionPointer, False) '(17-Jan-18)
            objCurrentTask = Nothing
        Else
            RaiseEvent HandleStackJumpEvent(True, True)
        End If
        UpdateUIWithTopStackItem(True, False) '(17-Jan-18)
        On Error Resume Next

        If blnRedrawPaused Then
            mobjScriptProject.StartTaskEditorRedraw()
        End If

        RaiseEvent StackChanged()

        Exit Sub
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Steps the top item on by one and then searches downward for an action to run. When the top
    ''' task's lookup gives Nothing, that item is popped, the item below is stepped on by one and
    ''' the search repeats. Returns True once an action is found, False when the stack is or becomes
    ''' empty. Example: a child at pointer 3 goes to 4, Action(4) gives Nothing, the child is
    ''' popped, and the parent at 7 goes to 8 and returns True if action 8 exists.
    ''' </summary>
    Public Function SetNextActionToExecute(Optional blnShowInsertionHighlight As Boolean = False) As Boolean

        '*** This is only invoked in the Playback Engine, NOT the Task Editor ***

        Dim Topstackitem As CStackItem = Nothing
        Dim objCurrentAction As CAction = Nothing
        Dim lngErrNumber As Integer
        Dim strErrDesc As String

        On Error GoTo CatchError

        'From the Top StackItem set the stack pointer
        'to the next action in the task...
        SetNextActionToExecute = False
        Topstackitem = mobjStackItems.GetTopStackItem()

        ' With an empty stack no pointer changes, and the function returns False after raising
        ' StackChanged.
        If IsNothing(Topstackitem) Then
            'Do nothing...
        Else
            'Clear the current execution pointer and move the top stack item's
            'action pointer down by one...

            With Topstackitem
                ' The arrow is blanked before the increment so that it is removed from the line it
                ' was on, not the next one.
                ClearExecutionPointer()

                .ActionPointer = .ActionPointer + 1
            End With

            Dim blnActionFound As Boolean = False
            ' Each pass re-reads the top because the previous pass may have popped it, so a chain
            ' of finished tasks unwinds one level per pass.
            Do Until blnActionFound = True

                Topstackitem = mobjStackItems.GetTopStackItem()

                If IsNothing(Topstackitem) = True Then
                    GoTo ExitHere
                End If

                'the top StackItem's TaskName defines the task to get the action from
                With Topstackitem
                    objCurrentAction = mobjScriptProject.Task(.TaskName).Action(.ActionPointer)
                End With

                If IsNothing(objCurrentAction) = True Then
                    'End of task reached or invalid pointer,
                    'remove from stack and continue after the calling line
                    mobjStackItems.RemoveTopStackItem()

                    Topstackitem = mobjStackItems.GetTopStackItem()
                    If IsNothing(Topstackitem) = True Then
                        GoTo ExitHere
                    End If

                    With Topstackitem
                        .ActionPointer = .ActionPointer + 1
                    End With
                Else
                    'We found a valid action
                    blnActionFound = True

                    ' Temporary tasks refresh the UI only while a mouse sequence is being edited;
                    ' any other task type always refreshes, passing blnShowInsertionHighlight
                    ' through and leaving the arrow uncentred.
                    If GetCurrentTaskTypeToExecute() <> GalvoTra.genmTaskType.TemporaryTask Or (GetCurrentTaskTypeToExecute() = GalvoTra.genmTaskType.TemporaryTask And mobjSessionSettings.EditingMouseSequence = True) Then
                        'If not in error task or in the process of editing a macro then update the ui w/ the top stack item
                        UpdateUIWithTopStackItem(blnShowInsertionHighlight, True, False)
                    End If
                End If
            Loop
            SetNextActionToExecute = True
        End If

' Also reached by the GoTo when the stack runs out, which skips setting True, so StackChanged is
' still raised and the function returns False.
ExitHere:
        On Error Resume Next

        RaiseEvent StackChanged()

        If IsNothing(Topstackitem) = False Then Topstackitem = Nothing
        If IsNothing(objCurrentAction) = False Then objCurrentAction = Nothing

        Exit Function

CatchError:
        lngErrNumber = Err.Number
        strErrDesc = Err.Description
        'set as a warning so the trace will be displayed
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, , GalvoTra.genmTraceLineColor.Warning)
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Raises the arrow at the top item's pointer, uncentred, when the editor's current task is the
    ''' top task. The kind comes from that task: ErrorLine for an error task, InsertLine for a
    ''' temporary task, ExecutionLine otherwise. UpdateUIWithTopStackItem picks by StackType
    ''' instead. StackChanged fires even when no arrow was raised.
    ''' </summary>
    Public Sub ShowExecutionPointer()

        Dim objTopStackItem As CStackItem = Nothing
        Dim lngErrNumber As Integer
        Dim strErrDesc As String
        Dim venmArrowType As GalvoTra.genmExecutionArrowType

        On Error GoTo CatchError

        objTopStackItem = mobjStackItems.GetTopStackItem()

        If IsNothing(objTopStackItem) = True Then
        Else
            If mobjScriptProject.CurrentTask.TaskName = objTopStackItem.TaskName Then 'support merge child
                With mobjScriptProject.CurrentTask()
                    If .IsErrorTask = True Then
                        venmArrowType = GalvoTra.genmExecutionArrowType.ErrorLine
                    ElseIf .TaskType = GalvoTra.genmTaskType.TemporaryTask Then
                        venmArrowType = GalvoTra.genmExecutionArrowType.InsertLine
                    Else
                        venmArrowType = GalvoTra.genmExecutionArrowType.ExecutionLine
                    End If
                End With
                RaiseEvent UpdateExecutionPointer(venmArrowType, objTopStackItem.ActionPointer, False) '(3-Dec-15)
            End If
        End If

        On Error Resume Next

        RaiseEvent StackChanged()

        If IsNothing(objTopStackItem) = False Then objTopStackItem = Nothing
        Exit Sub
CatchError:
        lngErrNumber = Err.Number
        strErrDesc = Err.Description
        'set as a warning so the trace will be displayed
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, , GalvoTra.genmTraceLineColor.Warning)
        End If
        Resume Next
    End Sub

    Public Sub UpdateUIWithTopStackItem(Optional blnShowInsertionHighlight As Boolean = True, Optional blnCenterArrow As Boolean = True, Optional blnForceSetCurrentTask As Boolean = False)

        Dim blnRedrawPaused As Boolean
        Dim lngErrNumber As Integer
        Dim strErrDesc As String
        Dim venmArrowType As GalvoTra.genmExecutionArrowType

        On Error GoTo CatchError

        Dim objStackItem As CStackItem = mobjStackItems.GetTopStackItem()

        If IsNothing(objStackItem) = True Then
            'Do nothing
        Else
            'keep redrawing from occurring in the task editor when updating the action selection and action pointer
            mobjScriptProject.StopTaskEditorRedraw(blnRedrawPaused)

            With objStackItem

                ' Forcing, as AddTopStackItem and RemoveTopStackItem ask for, runs SetCurrentTask
                ' even when the names already match; the names are compared with a plain <>.
                If blnForceSetCurrentTask = True Or mobjScriptProject.CurrentTask.TaskName <> .TaskName Then
                    'set the current task to the task running this action line
                    mobjScriptProject.SetCurrentTask(.TaskName, True)
                End If

                'Auto deselect previous line and select current line
                If .ActionPointer = 1 Then
                    RaiseEvent SetActionSelection(True, False, 0, 0, .ActionPointer, True, GalvoTra.genmActionSelection.CurrAction, False, False, False)
                Else
                    RaiseEvent SetActionSelection(True, False, 0, 0, .ActionPointer - 1, True, GalvoTra.genmActionSelection.CurrAction, False, False, False)
                End If

                'Set the Execution Arrow
                If mobjScriptProject.Task(.TaskName).IsErrorTask = True Then
                    'the current task is the error merge child task
                    venmArrowType = GalvoTra.genmExecutionArrowType.ErrorLine
                ElseIf StackType = GalvoTra.genmStackType.StartupStack Then '(18-Sep-15)
                    venmArrowType = GalvoTra.genmExecutionArrowType.ExecutionLine
                Else
                    'the stack is a temp task
                    venmArrowType = GalvoTra.genmExecutionArrowType.InsertLine
                End If

                ' The arrow kind chosen above puts an error task first, then StackType:
                ' ExecutionLine on a startup stack, InsertLine on any other. blnCenterArrow is
                ' passed straight through.
                RaiseEvent UpdateExecutionPointer(venmArrowType, .ActionPointer, blnCenterArrow) '(17-Jan-18)(3-Dec-15)
            End With
        End If
        If blnRedrawPaused = True Then
            mobjScriptProject.StartTaskEditorRedraw()
        End If

        RaiseEvent StackChanged() '(17-Jan-18)(4-Sep-15)

        If IsNothing(objStackItem) = False Then objStackItem = Nothing
        Exit Sub
CatchError:
        lngErrNumber = Err.Number
        strErrDesc = Err.Description
        'set as a warning so the trace will be displayed
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, , GalvoTra.genmTraceLineColor.Warning)
        End If
        Resume Next
    End Sub
#End Region

#Region " mobjStackItems Events "
    ''' <summary>
    ''' Relays the collection's notification as this class's own StackItemActionPtrChangedEvent, so
    ''' listeners only need to subscribe to the stack.
    ''' </summary>
    Private Sub mobjStackItems_StackItemActionPtrChangedEvent() Handles mobjStackItems.StackItemActionPtrChangedEvent
        On Error GoTo CatchError

        RaiseEvent StackItemActionPtrChangedEvent()

        On Error Resume Next

        Exit Sub
CatchError:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, , False, , True, False)
        End If
        Resume Next
    End Sub
#End Region

End Class
