Imports FTCollection
Imports MiraRex
Imports JalriRel
Imports EvlaRo
Imports FTEncryption
Imports GalvoTra
Imports CyleNo
Imports ZenveRel
Imports ZenviZa
Imports LansaVik
Imports ZallaVel
Imports FTTimer
Imports FTWin32
Partial Public Class CScriptProject

#Region " Events "

#End Region

#Region " Class-Level Variables "

#End Region

#Region " Instance Methods "

    Public Sub DoMoveUp_MultiSelect()

        Dim lngDestinationNewIndex As Integer
        Dim lngDestinationIndex As Integer
        Dim lngSrcStartActionIndex As Integer
        Dim lngNumActions As Integer
        Dim lngSrcDestDifference As Integer
        Dim lngLastSrcActionIndex As Integer
        Dim strTaskName As String = String.Empty
        Dim lngNewActionPtr As Integer
        Dim blnExecPtrSel As Boolean
        Dim lngStartingStackActionPtr As Integer
        Dim atnChecking As CAction
        Dim atnCurrent As CAction
        Dim strIFGuid As String
        Dim strLoopGuid As String
        Dim lngLoopIndex As Integer
        Dim intIfActStartPos As Integer
        Dim intIfElsePos As Integer
        Dim intIfEndIfPos As Integer
        Dim intLoopDoPos As Integer
        Dim intEndDoPos As Integer
        Dim intMouseDownPos As Integer
        Dim intMouseUpPos As Integer

        On Error GoTo Err

        If IsMoveUpAllowed() = False Then
            GoTo Bye
        End If

        'Remove end task from the multiselect list if it is in the list
        RemoveEndTaskFromMultiselectList()

        strTaskName = MyClass.CurrentTask.TaskName

        'Store the total number of selected actions, the
        'index of the first selected action, and the index of
        'the last selected action
        lngNumActions = MyClass.CurrentTask.GetTotalSelectedActionCount(True)
        lngSrcStartActionIndex = MyClass.CurrentTask.GetFirstSelectedAction(True, -1)
        lngLastSrcActionIndex = MyClass.CurrentTask.GetLastSelectedAction(True, -1)
        blnExecPtrSel = IsExecutionPtrSelected()

        'Now locate the item on the stack that pertains to this task so that the stack
        'pointer for this task can be adjusted accordingly
        If blnExecPtrSel = True Then
            ' With the execution pointer inside the selection, the action below the last selected
            ' one is used as the jump start passed to HandleLoopJump.
            lngStartingStackActionPtr = lngLastSrcActionIndex + 1
        Else 'Must find the action stack pointer
            lngStartingStackActionPtr = mobjStack.GetTopStackItem.ActionPointer

            'Must also move the starting stack pointer position up if it is resting in the middle of an
            'If..EndIf or Do..Loop sequence.
            If (SelectionContainsPartialIfAction_MoveUp(0) = True Or
                SelectionContainsPartialLoopAction_MoveUp(0) = True) Then
                'Move the action stack pointer up to the If..Then statement or Do statement
                'if that is the enclosing block statement.
                'First determine if the action right above the selected actions ends an If block
                'or a Do..Loop block
                atnChecking = MyClass.CurrentTask.Action(lngSrcStartActionIndex - 1)

                ' The search starts above the stack pointer and walks up to action 1, taking the
                ' first genmActIfStart with the same IFGUID. If none matches, the pointer stays
                ' where it was.
                If atnChecking.ActionType = genmAction.genmActIf Then
                    strIFGuid = CStr(atnChecking.ExtProp.Value("IFGUID"))

                    'Traverse the actions upward looking for the top of this If structure in the
                    'case of nested blocks
                    For lngLoopIndex = (lngStartingStackActionPtr - 1) To 1 Step -1
                        atnCurrent = MyClass.CurrentTask.Action(lngLoopIndex)

                        If atnCurrent.ActionType = genmAction.genmActIfStart Then
                            If CStr(atnCurrent.ExtProp.Value("IFGUID")) = strIFGuid Then
                                lngStartingStackActionPtr = lngLoopIndex
                                Exit For
                            End If
                        End If
                    Next
                ElseIf atnChecking.ActionType = genmAction.genmActLoop Then
                    ' Same search for the Do..Loop case, matching LOOPGUID on a genmActLoopStart.
                    strLoopGuid = CStr(atnChecking.ExtProp.Value("LOOPGUID"))

                    'Traverse the actions upward looking for the top of this loop structure
                    'in the case of nested loops
                    For lngLoopIndex = (lngStartingStackActionPtr - 1) To 1 Step -1
                        atnCurrent = MyClass.CurrentTask.Action(lngLoopIndex)

                        If atnCurrent.ActionType = genmAction.genmActLoopStart Then
                            If CStr(atnCurrent.ExtProp.Value("LOOPGUID")) = strLoopGuid Then
                                lngStartingStackActionPtr = lngLoopIndex
                                Exit For
                            End If
                        End If
                    Next
                End If

            End If

        End If

        ' The highlight stays hidden through the cut and insert. It is shown again only after the
        ' stack pointers are adjusted, so it is drawn at the adjusted position.
        mobjStack.ClearExecutionPointer()

        If SelectionContainsPartialIfAction_MoveUp(0) = True Or
            SelectionContainsPartialLoopAction_MoveUp(0) = True Or
            SelectionContainsPartialMouseButtonAction_MoveUp(0) = True Then

            'The If..EndIf, Do..Loop or Mouse Down..Mouse Up block right above the
            'selected actions is skipped as a whole, so the destination is the
            'beginning of that block.

            If MyClass.CurrentTask.Action(lngSrcStartActionIndex - 1).ActionType = genmAction.genmActIf Then

                If MyClass.CurrentTask.GetIfActionPositionIndices(lngSrcStartActionIndex - 1, intIfActStartPos, intIfElsePos, intIfEndIfPos) = True Then
                    lngDestinationIndex = intIfActStartPos
                End If

            ElseIf MyClass.CurrentTask.Action(lngSrcStartActionIndex - 1).ActionType = genmAction.genmActLoop Then

                If MyClass.CurrentTask.GetLoopActionPositionIndices(lngSrcStartActionIndex - 1, intLoopDoPos, intEndDoPos) = True Then
                    lngDestinationIndex = intLoopDoPos
                End If

            ElseIf MyClass.CurrentTask.Action(lngSrcStartActionIndex - 1).ActionType = genmAction.genmActMouseButtonUp Then
                'We need to pick the top of the Mouse Down action
                If MyClass.CurrentTask.GetMouseButtonActionPositionIndices(lngSrcStartActionIndex - 1, intMouseDownPos, intMouseUpPos) = True Then
                    lngDestinationIndex = intMouseDownPos
                End If
            Else
                lngDestinationIndex = lngSrcStartActionIndex - 1 'This is the destination of the actions to be cut
            End If

        Else
            ' A Mouse Down..Mouse Up pair directly above does not count as a partial selection
            ' here. The selection goes inside the pair only when all its actions are allowed in a
            ' mouse button sequence. Otherwise it goes above the Mouse Down.
            If MyClass.CurrentTask.Action(lngSrcStartActionIndex - 1).ActionType = genmAction.genmActMouseButtonUp Then
                'We need to see if the selection may be placed inside the mouse button sequence
                If MyClass.CurrentTask.GetMouseButtonActionPositionIndices(lngSrcStartActionIndex - 1, intMouseDownPos, intMouseUpPos) = True Then
                    If SelectionContainsActionsAllowedInMouseButtonSeq() = True Then
                        lngDestinationIndex = lngSrcStartActionIndex - 1
                    Else
                        'Move above the Mouse Down action
                        lngDestinationIndex = intMouseDownPos
                    End If
                End If
            Else
                lngDestinationIndex = lngSrcStartActionIndex - 1 'This is the destination of the actions to be cut
            End If
        End If

        ' How far the selection travels up. Example: a selection starting at 10 with an If..EndIf
        ' at 6..9 above it gives destination 6 and a difference of 4. A plain action above gives a
        ' difference of 1.
        lngSrcDestDifference = lngSrcStartActionIndex - lngDestinationIndex

        'Now do the cut
        DoCut_MultiSelect(True, True, False, False, False, False, True, False, False, True, Nothing)

        'Move to the destination position
        MyClass.CurrentTask.MoveTo(lngDestinationIndex, False, False, genmActionSelection.genmActSelNext)

        'Now insert the cut actions at the destination
        DoInsert_MultiSelect(True, False, False, False, True, Nothing, False)

        With MyClass.CurrentTask
            ' The moved actions now start at the destination, so this equals lngDestinationIndex.
            ' The loop runs to the old last selected index because the block pushed down must be
            ' refreshed too. Example: selection 10..12 moved above an If..EndIf at 6..9 ends at
            ' 6..8, the block ends at 9..12, and all of 6..12 are refreshed.
            lngDestinationNewIndex = lngSrcStartActionIndex - lngSrcDestDifference
            For lngLoopIndex = lngDestinationNewIndex To lngLastSrcActionIndex
                '*** IMPORTANT: Must unselect each action before you move it or you will get ghost actions
                .MoveTo(lngLoopIndex, False, False, genmActionSelection.genmActNone)
                .RefreshAction(lngLoopIndex)
            Next
            .RefreshAlternatingColors(lngDestinationNewIndex)
            .RefreshHighlightForAllSelectedActions(0, 0)

            'Now make sure all the actions you moved are selected
            .MoveTo(lngDestinationNewIndex, True, False, genmActionSelection.genmActAddLast)
            .MoveTo(lngDestinationNewIndex + lngNumActions - 1, True, False, genmActionSelection.genmActAddLast)

        End With

        'Now adjust the stack pointers for the task when the actions were moved up.
        mobjStack.AdjustActionPtrsAfterMoveUp(strTaskName, lngSrcStartActionIndex, lngLastSrcActionIndex, lngNumActions, lngSrcDestDifference)

        If blnExecPtrSel = True Then
            ' The execution pointer moved with the selection, so the new pointer is one above the
            ' selection's old first index.
            lngNewActionPtr = lngSrcStartActionIndex - 1
        Else
            lngNewActionPtr = mobjStack.GetTopStackItem.ActionPointer
        End If

        'Show the execution pointer again
        mobjStack.ShowExecutionPointer()

        'Since this is a move up situation, any jump will be linearly up and will not
        'start or end at the position of a Loop, or End Loop statement.
        mobjLoopTrackers.HandleLoopJump(lngStartingStackActionPtr, lngNewActionPtr, -1)

' Reached on success, when the move is not allowed, and after an error, so the move clipboard is
' cleared in every case. Errors are only traced and are never raised to the caller.
Bye:
        On Error Resume Next

        'Clear the clipboard (i.e. the Move Actions object variable).
        'This simulates clearing the Windows Clipboard after pressing a Cut button and
        'cutting a few actions, then pasting them somewhere in the project because it
        'needs to be cleared of the actions that were just moved.
        Me.ClearClipboard(mobjClipboard_MoveActions)
        Exit Sub

Err:
        Dim lngErrNum As Integer = Err.Number
        Dim strException As String = Err.Description

        If (mobjDiagnostics IsNot Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod,
                lngErrNum, strException, 0, genmTraceLineColor.genmTraceErrLnClr)
        End If

        GoTo Bye

    End Sub

    Public Sub DoPaste_MultiSelect(blnUseClipboardForMovingActions As Boolean, blnAdjustStackPtrsAfterPaste As Boolean,
        blnRefreshActionsAftPaste As Boolean, blnChangeMouseSeqGUIDs As Boolean, Optional ByRef objClipboard As CScriptProject = Nothing, Optional blnCopyGUID As Boolean = False)

        Dim atnCurrent As CAction = Nothing
        Dim atnNew As CAction = Nothing
        Dim strTaskName As String = String.Empty
        Dim lngActionCnt As Integer
        Dim blnSetExecPtr As Boolean
        Dim blnActionPtrResidesBelowLastAct As Boolean
        Dim intClipboardActionCount As Integer
        Dim strIfGUID As String = String.Empty
        Dim intIfStartPos As Integer
        Dim intElsePos As Integer
        Dim intEndIfPos As Integer
        Dim strLoopGUID As String = String.Empty
        Dim intLoopStartPos As Integer
        Dim intLoopEndPos As Integer
        Dim strBtnGUID As String = String.Empty
        Dim intMouseDownStartPos As Integer
        Dim intMouseDownEndPos As Integer


        On Error GoTo Err

        If (objClipboard Is Nothing) Then
            If (blnUseClipboardForMovingActions = True) Then
                'Assign the clip {script} object variable to be the
                'same as the mobjClipboard_MoveActions object.
                objClipboard = mobjClipboard_MoveActions
            Else
                'Assign the clip {script} object variable to be the
                'same as the mobjClipboard object.
                objClipboard = mobjClipboard
            End If
        End If

        'If the objClipboard has no actions on it, then exit the sub
        If objClipboard.StartupTask.ActionCount = 0 Then Exit Sub

        ' AddAction gets False only for the first pasted action, and only when the pointer sits on
        ' the last action of the task. Every later action is added with True.
        If MyClass.CurrentTask.ActionPointer = MyClass.CurrentTask.ActionCount Then
            blnActionPtrResidesBelowLastAct = False
        Else
            blnActionPtrResidesBelowLastAct = True
        End If

        'do the paste and add the actions after the current action pointer
        '-----------------------------------------------------------------
        With mobjStack

            strTaskName = MyClass.CurrentTask.TaskName
            ' lngActionCnt holds the action pointer before the paste, and intClipboardActionCount
            ' holds this task's action count before the paste. Both go to
            ' AdjustActionPtrsAfterPaste along with the clipboard's count. lngActionCnt is reused
            ' as the loop index further down.
            lngActionCnt = MyClass.CurrentTask.ActionPointer
            intClipboardActionCount = MyClass.CurrentTask.ActionCount
            blnSetExecPtr = False

            'check if we need to adjust the stack pointers for the current
            'task to account for inserted actions.
            If blnAdjustStackPtrsAfterPaste = True Then

                'See if stacking has been turned on
                If .IsEmpty = False Then
                    'See if this task is the one represented on the
                    'top of the stack. If so, then adjust the stack
                    'pointer for this action if necessary
                    If .GetTopStackItem.TaskName = MyClass.CurrentTask.TaskName Then
                        ' The execution highlight is cleared only when this task is on top of the
                        ' stack and the paste point is above the stack pointer. It is also cleared
                        ' when the paste point equals the stack pointer, but only if both are on
                        ' the last action. blnSetExecPtr makes ShowExecutionPointer restore the
                        ' highlight once the stack pointers are adjusted.
                        If (lngActionCnt = .GetTopStackItem.ActionPointer And
                            lngActionCnt = MyClass.CurrentTask.ActionCount) Then
                            blnSetExecPtr = True
                            'Clear the execution highlighting; it is turned back on after
                            'the paste and the stack pointer adjustment.
                            .ClearExecutionPointer()
                        ElseIf lngActionCnt < .GetTopStackItem.ActionPointer Then
                            blnSetExecPtr = True
                            'Clear the execution highlighting; it is turned back on after
                            'the paste and the stack pointer adjustment.
                            .ClearExecutionPointer()
                        End If
                    End If
                End If
            End If

            'ensure that any bold font formatting is set to False so that the text is back to the
            'normal font face and size
            MyClass.CurrentTask.UnBoldActionFont(MyClass.CurrentTask.ActionPointer)
            MyClass.CurrentTask.UnHighlightAction(MyClass.CurrentTask.ActionPointer)

            'First, parse the clipboard for all the unique If statement tags
            'and reassign the values to unique values. The same logic needs to
            'be done for Do..Loop tasks.
            If (blnUseClipboardForMovingActions = False) Then

                'Assign new GUIDS to If..EndIf and Do..Loop and Mouse Down
                'and Mouse Up actions.
                If (objClipboard.StartupTask.ActionCount > 0) Then
                    ' 1-based position of atnCurrent in the clipboard task. It is incremented
                    ' before use so it matches the indices the position lookups take.
                    Dim lngCBActPtr As Integer = 0
                    For Each atnCurrent In objClipboard.StartupTask
                        lngCBActPtr += 1

                        If (atnCurrent.ActionType = genmAction.genmActLabel) Then
                            'Make the label name unique in the current task
                            atnCurrent.ExtProp.SetValue("LABELNAME",
                                MyClass.CurrentTask.GetUniqueNameForLabelAction(CStr(atnCurrent.ExtProp.Value("LABELNAME"))), True)

                        ElseIf (atnCurrent.ActionType = genmAction.genmActIfStart) Then
                            'If..EndIf sequence. Determine the start and end positions of the If..EndIf
                            'sequence of actions based on the index of the beginning of the sequence:
                            With objClipboard.StartupTask
                                If (.GetIfActionPositionIndices(lngCBActPtr, intIfStartPos, intElsePos, intEndIfPos) = True) Then
                                    strIfGUID = mobjFTWin32.GenerateGUID(True, False)

                                    ' A zero position is not written, so only the parts of the
                                    ' block that were found are tagged.
                                    If (intIfStartPos > 0) Then .Action(intIfStartPos).ExtProp.SetValue("IFGUID", strIfGUID, True)
                                    If (intElsePos > 0) Then .Action(intElsePos).ExtProp.SetValue("IFGUID", strIfGUID, True)
                                    If (intEndIfPos > 0) Then .Action(intEndIfPos).ExtProp.SetValue("IFGUID", strIfGUID, True)

                                End If
                            End With

                        ElseIf (atnCurrent.ActionType = genmAction.genmActLoopStart) Then
                            'Determine the start and end positions of the Do..Loop
                            'sequence of actions based on the index of the beginning
                            'of the sequence:
                            With objClipboard.StartupTask
                                If (.GetLoopActionPositionIndices(lngCBActPtr, intLoopStartPos, intLoopEndPos) = True) Then
                                    strLoopGUID = mobjFTWin32.GenerateGUID(True, False)
                                    If (intLoopStartPos > 0) Then .Action(intLoopStartPos).ExtProp.SetValue("LOOPGUID", strLoopGUID, True)
                                    If (intLoopEndPos > 0) Then .Action(intLoopEndPos).ExtProp.SetValue("LOOPGUID", strLoopGUID, True)
                                End If
                            End With

                        ElseIf (atnCurrent.ActionType = genmAction.genmActionMOUSEDOWN) Then
                            With objClipboard.StartupTask
                                If (.GetMouseButtonActionPositionIndices(lngCBActPtr, intMouseDownStartPos, intMouseDownEndPos) = True) Then
                                    strBtnGUID = mobjFTWin32.GenerateGUID(True, False)
                                    If (intMouseDownStartPos > 0) Then .Action(intMouseDownStartPos).ExtProp.SetValue("MOUSEBUTTONGUID", strBtnGUID, True)
                                    If (intMouseDownEndPos > 0) Then .Action(intMouseDownEndPos).ExtProp.SetValue("MOUSEBUTTONGUID", strBtnGUID, True)
                                End If
                            End With
                        ElseIf (atnCurrent.ActionType = genmAction.genmActMouseButtonSequence) Then
                            ' Mouse sequence actions get a new ID only when blnChangeMouseSeqGUIDs
                            ' is set.
                            If (blnChangeMouseSeqGUIDs = True) Then
                                Me.AssignNewMouseSeqGUID(objClipboard, atnCurrent)
                            End If
                        End If
                    Next
                End If

            End If

            For Each atnCurrent In objClipboard.StartupTask
                ' Each clipboard entry is copied into a new CAction, and only the copy is added to
                ' the task. blnCopyGUID decides whether the action's own GUID is copied as well.
                atnNew = New CAction()
                atnNew.Diagnostics = mobjDiagnostics

                'make the copy and add it to the current task
                atnNew.Copy(atnCurrent, blnCopyGUID, True, False)
                MyClass.CurrentTask.AddAction(atnNew, blnActionPtrResidesBelowLastAct, True)

                blnActionPtrResidesBelowLastAct = True 'Allow insert every time after the first
            Next

            'Second, add the clipboard routine tasks for any Mouse Down Sequence
            'Actions that are copied or cut into the current task.
            AddClipboardMouseSeqTasksToProject(objClipboard)

            'Adjust the stack pointers after the paste if requested.
            If blnAdjustStackPtrsAfterPaste = True Then .AdjustActionPtrsAfterPaste(strTaskName, lngActionCnt, intClipboardActionCount, objClipboard.StartupTask.ActionCount)

            '************* Set the execution pointer for the currently executing Task ************
            If blnSetExecPtr = True Then .ShowExecutionPointer()

        End With

        With MyClass.CurrentTask
            If (blnRefreshActionsAftPaste = True) Then
                .RefreshAlternatingColors(lngActionCnt)
            End If

            'Do the multiselect
            .ClearAllSelectedActions()
            ' Selects the pasted range, which ends at the action pointer. Example: with the
            ' pointer at 9 after pasting 3 actions, actions 7, 8 and 9 are selected.
            For lngActionCnt = ((MyClass.CurrentTask.ActionPointer - objClipboard.StartupTask.ActionCount) + 1) To MyClass.CurrentTask.ActionPointer
                .AddActionToMultiselectList(lngActionCnt)
            Next
            If (blnRefreshActionsAftPaste = True) Then
                .MoveTo(MyClass.CurrentTask.ActionPointer, True, False, genmActionSelection.genmActAddLast)
            End If

        End With 'End of With MyClass.CurrentTask

        On Error Resume Next

        atnNew = Nothing
        atnCurrent = Nothing
        ' objClipboard is ByRef, so this also sets the caller's variable to Nothing. The early
        ' exit on an empty clipboard leaves it as it was.
        objClipboard = Nothing
        Exit Sub
Err:
        Dim lngErrNum As Integer = Err.Number
        Dim strException As String = Err.Description

        If (mobjDiagnostics IsNot Nothing) AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod,
            lngErrNum, strException, 0, genmTraceLineColor.genmTraceErrLnClr)
        ' Resume Next keeps this handler active and continues with the statement after the failing
        ' one. A failure part way through is traced and the rest of the paste still runs.
        Resume Next

    End Sub

    Public Sub EditSequence(objMouseSeqActionToEdit As CAction, intMouseSeqLineToHighlight As Integer)
        RaiseEvent EditSequenceEvent(objMouseSeqActionToEdit, intMouseSeqLineToHighlight)
    End Sub

    Public Sub EnableAllActions()

        Dim blnCanBeModified As Boolean
        Dim blnProjectChanged As Boolean
        Dim blnChangesMade As Boolean

        On Error GoTo Err

        blnChangesMade = False
        blnProjectChanged = False

        Dim objTaskGrp As CTaskGroup

        ' blnProjectChanged collects the result across all task groups, since blnChangesMade only
        ' holds the last group's result. The project is marked dirty and the event is raised at
        ' most once.
        For Each objTaskGrp In mobjTaskGroups

            blnChangesMade = objTaskGrp.Tasks.EnableAllActions(blnCanBeModified)

            If blnChangesMade = True Then
                blnProjectChanged = True
            End If
        Next objTaskGrp

        If blnProjectChanged = True Then

            'Mark the project as being dirty
            mobjDirty.Dirty = True

            RaiseEvent EnableAllActionsEvent()
        End If

        ' blnCanBeModified is passed to every group's EnableAllActions and is not reset between
        ' groups. The warning appears when it is True after the last group.
        If blnCanBeModified = True Then
            MsgBox("Some Actions could not be modified because they are locked.", MsgBoxStyle.Exclamation, "Warning")
        End If

        On Error Resume Next
        Exit Sub

Err:
        Dim lngErrNum As Integer = Err.Number
        Dim strException As String = Err.Description

        If (mobjDiagnostics IsNot Nothing) AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod,
            lngErrNum, strException, 0, genmTraceLineColor.genmTraceErrLnClr)
        ' Resume Next lets a failing statement be traced and skipped, so the remaining groups are
        ' still processed.
        Resume Next


    End Sub

    Public Function EndTaskIsOnlySelectedAction() As Boolean

        On Error GoTo Err

        EndTaskIsOnlySelectedAction = False

        ' And evaluates both sides. The result is True only when exactly one action is selected
        ' and the last action of the task is selected. On any error the result stays False.
        If MyClass.CurrentTask.GetTotalSelectedActionCount(True) = 1 And MyClass.CurrentTask.Action(MyClass.CurrentTask.ActionCount).Selected Then
            EndTaskIsOnlySelectedAction = True
        End If

Bye:
        On Error Resume Next
        Exit Function

Err:
        Dim lngErrNum As Integer = Err.Number
        Dim strException As String = Err.Description

        If (mobjDiagnostics IsNot Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod,
                lngErrNum, strException, 0, genmTraceLineColor.genmTraceErrLnClr)
        End If

        GoTo Bye

    End Function

    Public Function GetExtPropEnumValueAsString(ByRef objExtProperties As CProperties, strPropertyName As String) As String

        Dim lngErrNum As Integer
        Dim strException As String


        On Error GoTo Err

        ' Set first, so a missing property collection, an absent or unlisted property name, or any
        ' error all return an empty string.
        GetExtPropEnumValueAsString = ""
        If objExtProperties Is Nothing Then
            GoTo Bye
        End If

        If objExtProperties.PropertyExists(strPropertyName) = False Then
            GoTo Bye
        End If

        Select Case strPropertyName
            Case "TIMING"
                ' DirectCast unboxes only a value stored with the enum's own underlying type.
                ' ToString gives the member name, or the number for a value the enum does not
                ' define.
                GetExtPropEnumValueAsString = DirectCast(objExtProperties.Value("TIMING"), genmTiming).ToString

            Case "ERRORHANDLING"
                GetExtPropEnumValueAsString = DirectCast(objExtProperties.Value("ERRORHANDLING"), genmActionErrorHandlingOptions).ToString

            Case "TARGETFIELD"
                GetExtPropEnumValueAsString = DirectCast(objExtProperties.Value("TARGETFIELD"), genmClearFieldTargetRecord).ToString

            Case "CLEARINPUTINHIBIT"
                GetExtPropEnumValueAsString = DirectCast(objExtProperties.Value("CLEARINPUTINHIBIT"), genmClearInputInhibitSettings).ToString

            Case "UNIT"
                GetExtPropEnumValueAsString = DirectCast(objExtProperties.Value("UNIT"), genmDelayUnitsOfTime).ToString

            Case "ELEM_CAPTION_VALIDATION"
                GetExtPropEnumValueAsString = DirectCast(objExtProperties.Value("ELEM_CAPTION_VALIDATION"), genmElemCaptionValidation).ToString

            Case "ELEM_ID_VALIDATION"
                GetExtPropEnumValueAsString = DirectCast(objExtProperties.Value("ELEM_ID_VALIDATION"), genmElemIDValidation).ToString

            Case "ELEM_NAME_VALIDATION"
                GetExtPropEnumValueAsString = DirectCast(objExtProperties.Value("ELEM_NAME_VALIDATION"), genmElemNameValidation).ToString

            Case "MENUTYPE"
                GetExtPropEnumValueAsString = DirectCast(objExtProperties.Value("MENUTYPE"), genmMenuType).ToString

            Case "CAPITALIZE"
                GetExtPropEnumValueAsString = DirectCast(objExtProperties.Value("CAPITALIZE"), genmCaseAdjustment).ToString

            Case "TRIM"
                GetExtPropEnumValueAsString = DirectCast(objExtProperties.Value("TRIM"), genmTrim).ToString

            Case "BEHAVIOR"
                GetExtPropEnumValueAsString = DirectCast(objExtProperties.Value("BEHAVIOR"), genmSendBehavior).ToString

            Case "KEYBOARD"
                GetExtPropEnumValueAsString = DirectCast(objExtProperties.Value("KEYBOARD"), genmSendKeyboard).ToString

            Case "KEYBOARDOVERRIDE"
                GetExtPropEnumValueAsString = DirectCast(objExtProperties.Value("KEYBOARDOVERRIDE"), genmSendKeyboardOverride).ToString

            Case "HLLAPI_ADDRESS_TYPE"
                GetExtPropEnumValueAsString = DirectCast(objExtProperties.Value("HLLAPI_ADDRESS_TYPE"), genmEmulatorAddressType).ToString

            Case "CTRLKEYTYPE"
                ' These four convert through CInt first, so any value that converts to Integer,
                ' such as a numeric string, is accepted.
                GetExtPropEnumValueAsString = CType(CInt(objExtProperties.Value("CTRLKEYTYPE")), genmCtrlKeyType).ToString

            Case "CURSORWAITTYPE"
                GetExtPropEnumValueAsString = CType(CInt(objExtProperties.Value("CURSORWAITTYPE")), genmWaitForCursorWaitType).ToString

            Case "ZOOMAMOUNT"
                ' Both zoom properties use genmZoomBrowser.
                GetExtPropEnumValueAsString = CType(CInt(objExtProperties.Value("ZOOMAMOUNT")), genmZoomBrowser).ToString

            Case "ZOOMSELECTION"
                GetExtPropEnumValueAsString = CType(CInt(objExtProperties.Value("ZOOMSELECTION")), genmZoomBrowser).ToString

            Case Else
                GetExtPropEnumValueAsString = ""
        End Select

Bye:
        On Error Resume Next
        Exit Function

Err:
        lngErrNum = Err.Number
        strException = Err.Description

        If (mobjDiagnostics IsNot Nothing) AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
            "Error " & lngErrNum & ": " & "'" & strException,
            0, 0, False, genmTraceLineColor.genmTraceNormalLnClr, True, False)
        GoTo Bye


    End Function

    Public Function IsActionAllowed(venmActionType As genmAction, blnIsActionInErrorTask As Boolean) As Boolean

        Dim blnIsActionAllowedInTask As Boolean
        Dim objActDef As CActionDef = Nothing
        ' A new CActionDefs is built on every call.
        Dim objActionDefs As CActionDefs = New CActionDefs

        On Error GoTo Err

        ' genmActNone, a type with no action definition, and any error all return False.
        ' blnIsActionInErrorTask decides which of the two definition flags is checked.
        blnIsActionAllowedInTask = False

        If venmActionType <> genmAction.genmActNone Then
            objActDef = objActionDefs.GetActionDefFromActionType(venmActionType)

            If Not objActDef Is Nothing Then
                'Allow the action to be performed
                If blnIsActionInErrorTask = True And objActDef.AllowInErrorTask = True Then
                    blnIsActionAllowedInTask = True
                ElseIf blnIsActionInErrorTask = False And objActDef.AllowOutsideErrorTask = True Then
                    blnIsActionAllowedInTask = True
                End If
            End If
        End If

Bye:
        On Error Resume Next
        IsActionAllowed = blnIsActionAllowedInTask
        objActDef = Nothing
        objActionDefs = Nothing
        Exit Function
Err:
        Dim lngErrNum As Integer = Err.Number
        Dim strException As String = Err.Description

        If (mobjDiagnostics IsNot Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strException, 0, genmTraceLineColor.genmTraceErrLnClr)
        End If

        GoTo Bye

    End Function

#End Region


End Class
