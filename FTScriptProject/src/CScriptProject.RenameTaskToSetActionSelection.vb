Option Strict Off

Imports JalriRel
Imports GalvoTra

Partial Public Class CScriptProject

#Region "Class Level Variables"

    '*****
    '*  Externally Exposed Property Variables
    '*****

#End Region

#Region "Helper Object Declarations"

#End Region

#Region "3-4-15 - Work variables"

#End Region

#Region "Events Declarations"

#End Region


#Region "*** NEW Interface Methods ***"

    ''' <summary>
    '''     Renames the specified Task in all occurrences throughout the ScriptProject.
    ''' </summary>
    ''' <param name="strNewTaskName">REQUIRED: The new name for the Task (string).</param>
    ''' <param name="strOrigTaskName">OPTIONAL: The Task being renamed (string).
    '''     If no value is supplied for 'strOrigTaskName' then the Current Task will
    '''     be renamed.</param>
    ''' <param name="bRaiseEvents">OPTIONAL: TRUE or FALSE; determines whether events
    '''     are raised to notify the calling routine about this carried-out task (boolean).</param>
    ''' <returns>Boolean.</returns>
    Public Function RenameTask(ByVal strNewTaskName As String, Optional ByVal strOrigTaskName As String = "", Optional ByVal bRaiseEvents As Boolean = False) As Boolean

        Dim lngErrNum As Integer
        Dim strErrText As String
        Dim objStackItem As CStackItem = Nothing
        Dim objTaskGroup As CTaskGroup = Nothing
        Dim objTask As CTask = Nothing
        Dim objAction As CAction = Nothing
        Dim blnResult As Boolean

        On Error GoTo ErrorHandler

        '*****
        '*  Set Return Value Initially to False (i.e. the routine has failed
        '*      in some way).
        '*****
        RenameTask = False

        '*****
        '*  If strOrigTaskName is blank then assume that the the name of the
        '*      CurrentTask is to be used, otherwise check that Task exists.
        '*****
        If Trim(strOrigTaskName) = vbNullString Then
            ' A blank or all-space name means the Current Task. The existence check below applies
            ' only to a name the caller supplied.
            strOrigTaskName = Me.CurrentTask.TaskName
        Else
            If Me.TaskExists(strOrigTaskName) = False Then
                RaiseEvent FTError("The Task to be renamed does NOT exist.", _
                  "Warning", _
                  0, _
                  vbOKOnly Or vbExclamation)
                Exit Function
            End If
        End If

        '*****
        '*  Ensure the new name for the Task has been specified.
        '*****
        If Trim(strNewTaskName) = vbNullString Then
            RaiseEvent FTError("Cannot specify a 'BLANK' name for the Task.", _
              "Warning", _
              0, _
              vbOKOnly Or vbExclamation)
            Exit Function
        End If

        ' BeforeRenameTask is raised only after both names pass validation and before any change.
        ' Listeners therefore never hear of a rename that is rejected here.
        If bRaiseEvents Then
            RaiseEvent BeforeRenameTask(strOrigTaskName, strNewTaskName)
        End If

        '*****
        '*  Rename the Task (this also performs a Task-level rename).
        '*****
        Task(strOrigTaskName, objTaskGroup)
        ' Task() is expected to fill objTaskGroup with the group that holds the Task. While it is
        ' Nothing, neither the rename nor any reference update takes place.
        If Not objTaskGroup Is Nothing Then

            blnResult = objTaskGroup.Tasks.RenameTask(strOrigTaskName, strNewTaskName, False)

            ' Stack items and Action references are updated only when the group reports a
            ' successful rename. A refused rename leaves every name reference untouched.
            If blnResult Then

                '*****
                '*  Perform any additional stack-level name amendments here
                '*****
                '*  Live Stack
                For Each objStackItem In mobjLiveStack.StackItems

                    ' Stack names are matched without regard to case or surrounding spaces. A
                    ' match is rewritten to the new name exactly as given.
                    If Trim(UCase(objStackItem.TaskName)) = (Trim(UCase(strOrigTaskName))) Then

                        objStackItem.SetTaskName(strNewTaskName)

                    End If

                Next objStackItem

                '*****
                '*  Test Stack
                For Each objStackItem In mobjTestStack.StackItems

                    If Trim(UCase(objStackItem.TaskName)) = (Trim(UCase(strOrigTaskName))) Then

                        objStackItem.SetTaskName(strNewTaskName)

                    End If

                Next objStackItem

                '*****
                '*  Update any Actions that refer to the renamed Task by name.
                '*****
                For Each objTaskGroup In mobjTaskGroups

                    For Each objTask In objTaskGroup.Tasks

                        For Each objAction In objTask

                            ' Only NewApp and NewAppMainframe Actions hold a Task name in their
                            ' TASKNAME property. All other Action types are left as they are.
                            Select Case objAction.ActionType

                                Case GalvoTra.genmAction.genmActionNewApp
                                    ' TASKNAME is matched without regard to case but, unlike the
                                    ' stack check, it is not trimmed.
                                    If CStr(objAction.ExtProp.Value("TASKNAME")).ToUpper = strOrigTaskName.ToUpper Then
                                        objAction.ExtProp.SetValue("TASKNAME", strNewTaskName, True)
                                    End If

                                Case GalvoTra.genmAction.genmActionNewAppMainframe

                                    If CStr(objAction.ExtProp.Value("TASKNAME")).ToUpper = strOrigTaskName.ToUpper Then
                                        objAction.ExtProp.SetValue("TASKNAME", strNewTaskName, True)
                                    End If

                            End Select

                        Next objAction

                    Next objTask

                Next objTaskGroup

            End If

        End If

        If blnResult Then
            RenameTask = True
            mobjDirty.Dirty = True
        End If

        ' AfterRenameTask receives the resolved original name, even when the caller passed none
        ' and the Current Task was used.
        If bRaiseEvents Then
            RaiseEvent AfterRenameTask(strOrigTaskName, strNewTaskName)
        End If

        On Error Resume Next

        '*****
        '*  Release all local object variables.
        '*****
        objStackItem = Nothing
        objTaskGroup = Nothing
        objTask = Nothing
        objAction = Nothing

        Exit Function

ErrorHandler:

        ' Resume Next continues with the statement after the one that failed, so no error reaches
        ' the caller. A trace entry is written only when diagnostics exist and tracing is on.
        lngErrNum = Err.Number
        strErrText = Err.Description

        '****
        '*Create a trace message for any errors reported to the dialog.
        '****
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), _
                  lngErrNum, strErrText, 0, genmTraceLineColor.genmTraceWarning)
            End If
        End If

        Resume Next

    End Function

    Public Sub ResetRunOnceStatus(Optional ByVal blnResetALLRunOnceActions As Boolean = False)

        On Error GoTo ErrorHandler

        Exit Sub

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrText As String = Err.Description

        '****
        '*Create a trace message for any errors reported to the dialog.
        '****
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), _
                  lngErrNum, strErrText, 0, genmTraceLineColor.genmTraceWarning)
            End If
        End If

        Resume Next

    End Sub

    ''' <summary>
    '''     If the startup Task has been temporarily changed (e.g. for the purpose of testing a 
    '''     Component) then attempt to restore the original startup Task. If the original startup
    '''     Task no longer exists (i.e. has been deleted since the startup Task was temporarily
    '''     changed), then simply leave the current startup Task as it is.
    ''' </summary>
    Public Sub RestoreOriginalStartupTask(ByVal blnRaiseEvents As Boolean)

        On Error GoTo ErrorHandler

        ' This acts only while the temporary-startup flag is set. Otherwise the current startup
        ' Task is kept.
        If mblnTempStartupTask Then
            '*****
            '*  Note: Below we have to pass the value of mblnTempStartupTask so that
            '*      in the SetStartupTask method use of the value of mblnTempStartupTask
            '*      is buypassed otherwise the original setting will NOT be set (i.e. the
            '*      MsgBox for temporary amendment of the original startup Task would be
            '*      replicated here.)
            '*****
            SetStartupTask(mstrOrigStartupTaskName, blnRaiseEvents, True, False, False)
        End If

        Exit Sub

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrText As String = Err.Description

        '****
        '*Create a trace message for any errors reported to the dialog.
        '****
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), _
                  lngErrNum, strErrText, 0, genmTraceLineColor.genmTraceWarning)
            End If
        End If

        Resume Next

    End Sub

    ''' <summary>
    '''     Returns the name of the Task with the specified GUID (string) by 
    '''     enumerating through the Tasks collection.
    ''' </summary>
    ''' <param name="strTaskGUID"></param>
    ''' <returns></returns>
    Public Function RetrieveTaskNameFromTaskGUID(ByVal strTaskGUID As String) As String

        Dim objTaskGroup As CTaskGroup
        Dim objTask As CTask
        Dim strTaskName As String

        On Error GoTo ErrorHandler

        ' The result stays vbNullString when no Task has the given GUID.
        strTaskName = vbNullString

        ' For all Tasks...
        For Each objTaskGroup In mobjTaskGroups

            For Each objTask In objTaskGroup.Tasks

                ' GUIDs are compared without regard to case. The Exit For below leaves only the
                ' Task loop, so later groups are still scanned, and a later match would replace
                ' this name.
                If UCase(objTask.TaskGUID) = UCase(strTaskGUID) Then

                    '*****
                    '*  Return the name of the matching Task.
                    '*****
                    strTaskName = objTask.TaskName
                    '*****
                    '*  Exit out of the For to optimise.
                    '*****
                    Exit For

                End If

            Next objTask

        Next objTaskGroup

        '*****
        '*  Release all local OBJECT variables.
        '*****
        objTaskGroup = Nothing
        objTask = Nothing

        RetrieveTaskNameFromTaskGUID = strTaskName

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrText As String = Err.Description

        '****
        '*Create a trace message for any errors reported to the dialog.
        '****
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), _
                  lngErrNum, strErrText, 0, genmTraceLineColor.genmTraceWarning)
            End If
        End If

        Resume Next

    End Function

    ''' <summary>
    '''     Returns TRUE if none of the selected Actions in the Current Task is
    '''     disallowed in a MouseButton sequence.
    ''' </summary>
    ''' <returns></returns>
    Public Function SelectionContainsActionsAllowedInMouseButtonSeq() As Boolean

        Dim lngIdx As Integer
        Dim objActionDefs As CActionDefs
        Dim blnContainsInvalidActionType As Boolean
        Dim lngErrNum As Integer
        Dim strErrText As String

        On Error GoTo ErrorHandler

        ' The result is True when no selected Action is disallowed, and that includes the case
        ' where nothing is selected.
        objActionDefs = New CActionDefs
        blnContainsInvalidActionType = False

        ' For all Actions in the Current Task ...
        With Me.CurrentTask

            For lngIdx = 1 To (.ActionCount - 1)

                With .Action(lngIdx)

                    If .Selected Then

                        '*****
                        '*  Flag the selection as invalid as soon as an Action type is
                        '*      found that is not allowed in a MouseButton sequence.
                        '*****
                        If objActionDefs(.ActionType).AllowInMouseButton = False Then

                            ' The first disallowed Action settles the result, so the rest of the
                            ' selection is not checked.
                            blnContainsInvalidActionType = True
                            Exit For

                        End If

                    End If

                End With

            Next lngIdx

        End With

' CleanUp is reached both normally and from the error handler. The result comes from the flag, so
' an error raised before any disallowed Action is found gives True.
CleanUp:

        On Error Resume Next

        objActionDefs = Nothing

        If blnContainsInvalidActionType = False Then
            SelectionContainsActionsAllowedInMouseButtonSeq = True
            Exit Function
        Else
            SelectionContainsActionsAllowedInMouseButtonSeq = False
            Exit Function
        End If

ErrorHandler:

        lngErrNum = Err.Number
        strErrText = Err.Description

        '****
        '*Create a trace message for any errors reported to the dialog.
        '****
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), _
                  lngErrNum, strErrText, 0, genmTraceLineColor.genmTraceWarning)
            End If
        End If

        GoTo CleanUp

    End Function


    ''' <summary>
    '''     Checks the current selection to see if it contains a partial IF 
    '''     Action (i.e. the selection contains the top If Action and goes
    '''     down to either an EndIf or an Else Action but doesn't contain the
    '''     lower Action). This is part of the total IF Action MoveDown
    '''     checking procedure.
    ''' </summary>
    ''' <returns>Boolean.</returns>
    Public Function SelectionContainsPartialIfAction_MoveDown( _
      Optional ByRef intBottomBoundingActionPtr As Integer = Nothing) As Boolean

        Dim lngIdx As Integer
        Dim lngInnerIdx As Integer
        Dim lngStartIfIdx As Integer
        Dim lngElseIdx As Integer
        Dim lngEndIfIdx As Integer
        Dim lngErrNum As Integer
        Dim strErrText As String

        On Error GoTo ErrorHandler

        '*****
        '*  Set Result Initially to FALSE (assume there are no partial IF structures
        '*      in the selection and then attempt to prove otherwise).
        '*****
        SelectionContainsPartialIfAction_MoveDown = False

        '*****
        '*  For all the Actions in the Current Task ... (Note: We iterate BACKWARDS
        '*      through the list of Actions)
        '*  NOTE: We start the iteration at the LAST Action in the list, NOT to
        '*      the end of the list in case the selection is the last Action in the list.
        '*      Note ALSO that the iteration goes backwards through the list
        '*      from the end of the list to the first Action in the Task.
        '*****
        With Me.CurrentTask

            ' Scanning from the bottom means the first partial component found is the lowest
            ' selected one. The Exit For after it lets only that one set the bound.
            For lngIdx = (.ActionCount - 1) To 1 Step -1

                With .Action(lngIdx)

                    '*****
                    '*  If the Action is selected then process it ...
                    '*****
                    If .Selected Then

                        '*****
                        '*  Check if the Action is a member of a conditional structure so that checking
                        '*      of the inter-Actions structure can commence.
                        '*****
                        If Me.CurrentTask.IsIfActionComponent(lngIdx) Then

                            ' A structure that is wholly selected moves as one block, so it sets
                            ' nothing and the scan goes on. Only a partly selected structure stops
                            ' the scan.
                            If Me.CurrentTask.AllIfActionComponentsAreSelected(lngIdx) Then
                                '*****
                                '*  If the If structure (from the supplied Action pointer) is completely within
                                '*      the selection then assume OKAY to Move Down.
                                '*****
                            Else

                                SelectionContainsPartialIfAction_MoveDown = True
                                ' This is the default lower bound when no better one is found. The
                                ' Case branches below may narrow it.
                                intBottomBoundingActionPtr = Me.CurrentTask.ActionCount - 1

                                '*****
                                '*  If the Actions selected is only partially an If structure then
                                '*      determine what and where the correct position to place the
                                '*      lowerbound marker is.
                                '*****
                                Select Case Me.CurrentTask.Action(lngIdx).ActionType
                                    Case GalvoTra.genmAction.genmActionIF
                                        '*****
                                        '*  Set the lowerbound pointer to the Else Action of the
                                        '*      structure or, failing that, to its EndIf Action.
                                        '*****
                                        If Me.CurrentTask.GetIfActionPositionIndices(lngIdx, lngStartIfIdx, lngElseIdx, lngEndIfIdx) Then
                                            ' Select Case False runs the first Case whose test is
                                            ' False. So this takes the Else position when it is
                                            ' above 0, and otherwise the EndIf position when that
                                            ' is above 0. Example: Else 0 and EndIf 12 give a
                                            ' bound of 12. If both are 0, the bound stays at
                                            ' ActionCount - 1.
                                            Select Case False
                                                Case (lngElseIdx <= 0)
                                                    intBottomBoundingActionPtr = lngElseIdx
                                                Case (lngEndIfIdx <= 0)
                                                    intBottomBoundingActionPtr = lngEndIfIdx
                                            End Select
                                        End If

                                    Case GalvoTra.genmAction.genmActionElse

                                        If Me.CurrentTask.GetIfActionPositionIndices(lngIdx, lngStartIfIdx, lngElseIdx, lngEndIfIdx) Then

                                            intBottomBoundingActionPtr = lngEndIfIdx

                                        End If

                                    Case GalvoTra.genmAction.genmActionEndIf
                                        '*****
                                        '*  Search downwards for the next Else or EndIf Action, skipping
                                        '*      over any complete inner If structures.
                                        '*****
                                        For lngInnerIdx = (lngIdx + 1) To (Me.CurrentTask.ActionCount - 1)

                                            If Me.CurrentTask.Action(lngInnerIdx).ActionType = GalvoTra.genmAction.genmActionElse Or _
                                                Me.CurrentTask.Action(lngInnerIdx).ActionType = GalvoTra.genmAction.genmActionEndIf Then

                                                intBottomBoundingActionPtr = lngInnerIdx
                                                Exit For

                                            ElseIf Me.CurrentTask.Action(lngInnerIdx).ActionType = GalvoTra.genmAction.genmActionIF Then

                                                If Me.CurrentTask.GetIfActionPositionIndices(lngInnerIdx, lngStartIfIdx, lngElseIdx, lngEndIfIdx) Then

                                                    ' Setting the counter to the nested EndIf makes Next
                                                    ' resume just below it. The Else and EndIf of a
                                                    ' complete inner If are then never taken as the
                                                    ' bound. Example: an inner If at 6 ending at 10
                                                    ' resumes the scan at 11.
                                                    lngInnerIdx = lngEndIfIdx

                                                End If

                                            End If

                                        Next lngInnerIdx

                                End Select
                                ' This leaves the outer position loop, because the inner search
                                ' loop has already ended. The method then returns True with the
                                ' bound set.
                                Exit For

                            End If

                        End If

                    End If

                End With

            Next lngIdx

        End With

        On Error Resume Next

        Exit Function

ErrorHandler:


        lngErrNum = Err.Number
        strErrText = Err.Description

        '****
        '*Create a trace message for any errors reported to the dialog.
        '****
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), _
                  lngErrNum, strErrText, 0, genmTraceLineColor.genmTraceWarning)
            End If
        End If

        On Error Resume Next

        Exit Function

    End Function

    ''' <summary>
    '''     Checks the current selection to see if it contains a partial IF 
    '''     Action (i.e. the selection contains the bottom EndIf Action and 
    '''     goes up to either an If or an Else Action but doesn't contain 
    '''     the upper Action). This is part of the total IF Action MoveUp
    '''     checking procedure.
    ''' </summary>
    ''' <returns>Boolean.</returns>
    Public Function SelectionContainsPartialIfAction_MoveUp( _
      Optional ByRef intTopBoundingActionPtr As Integer = Nothing) As Boolean

        Dim lngInnerIdx As Integer
        Dim lngInnerStartIfIdx As Integer
        Dim lngInnerElseIdx As Integer
        Dim lngInnerEndIfIdx As Integer
        Dim objAction As CAction = Nothing
        Dim lngErrNum As Integer
        Dim strErrText As String
        Dim lngActionIdx As Integer

        On Error GoTo ErrorHandler

        '*****
        '*  Set Result Initially to FALSE (assume there are no partial IF structures
        '*      in the selection and then attempt to prove otherwise).
        '*****
        SelectionContainsPartialIfAction_MoveUp = False

        '*****
        '*  For all the Actions in the Current Task ...
        '*****
        With Me.CurrentTask

            lngActionIdx = 0

            ' Enumerating forwards means the first partial component found is the highest selected
            ' one. The Exit For after it lets only that one set the bound.
            For Each objAction In Me.CurrentTask

                ' The counter is incremented before use, so the first enumerated Action gets
                ' position 1. This matches the 1-based Action(index) positions used by the
                ' structure checks, and relies on the enumeration following index order.
                lngActionIdx = lngActionIdx + 1

                With objAction

                    If .Selected Then

                        If Me.CurrentTask.IsIfActionComponent(lngActionIdx) Then

                            If Me.CurrentTask.AllIfActionComponentsAreSelected(lngActionIdx) Then
                                '*****
                                '*  The whole If structure is selected, so it is OKAY to Move Up.
                                '*****
                            Else

                                SelectionContainsPartialIfAction_MoveUp = True
                                ' This is the default upper bound. It stays 0 when no bounding
                                ' Action is found above the selection.
                                intTopBoundingActionPtr = 0

                                Select Case objAction.ActionType

                                    Case GalvoTra.genmAction.genmActionIF

                                        '*****
                                        '*  Search upwards for the previous Else or If Action, skipping
                                        '*      over any complete inner If structures.
                                        '*****
                                        For lngInnerIdx = (lngActionIdx - 1) To 1 Step -1

                                            If Me.CurrentTask.Action(lngInnerIdx).ActionType = GalvoTra.genmAction.genmActionElse _
                                            Or Me.CurrentTask.Action(lngInnerIdx).ActionType = GalvoTra.genmAction.genmActionIF Then

                                                intTopBoundingActionPtr = lngInnerIdx
                                                Exit For

                                            ElseIf Me.CurrentTask.Action(lngInnerIdx).ActionType = GalvoTra.genmAction.genmActionEndIf Then

                                                If Me.CurrentTask.GetIfActionPositionIndices( _
                                                  lngInnerIdx, _
                                                  lngInnerStartIfIdx, _
                                                  lngInnerElseIdx, _
                                                  lngInnerEndIfIdx) Then

                                                    ' Setting the counter to the nested If makes the
                                                    ' Step -1 Next resume just above it. The If and Else
                                                    ' of a complete inner structure are then never taken
                                                    ' as the bound. Example: an inner EndIf at 9 whose
                                                    ' If is at 4 resumes the scan at 3.
                                                    lngInnerIdx = lngInnerStartIfIdx

                                                End If

                                            End If

                                        Next lngInnerIdx

                                    Case GalvoTra.genmAction.genmActionElse

                                        '*****
                                        '*  Set the upperbound pointer to the If Action of the structure.
                                        '*****
                                        If Me.CurrentTask.GetIfActionPositionIndices( _
                                          lngActionIdx, _
                                          lngInnerStartIfIdx, _
                                          lngInnerElseIdx, _
                                          lngInnerEndIfIdx) Then

                                            intTopBoundingActionPtr = lngInnerStartIfIdx

                                        End If

                                    Case GalvoTra.genmAction.genmActionEndIf

                                        '*****
                                        '*  Set the upperbound pointer to the Else Action of the
                                        '*      structure or, failing that, to its If Action.
                                        '*****
                                        If Me.CurrentTask.GetIfActionPositionIndices( _
                                          lngActionIdx, _
                                          lngInnerStartIfIdx, _
                                          lngInnerElseIdx, _
                                          lngInnerEndIfIdx) Then

                                            ' Select Case False takes the Else position when it is
                                            ' above 0, and otherwise the If position when that is
                                            ' above 0. Example: Else 0 and If 4 give a bound of 4.
                                            ' If both are 0, the bound stays at 0.
                                            Select Case False

                                                Case (lngInnerElseIdx <= 0)

                                                    intTopBoundingActionPtr = lngInnerElseIdx

                                                Case (lngInnerStartIfIdx <= 0)

                                                    intTopBoundingActionPtr = lngInnerStartIfIdx

                                            End Select

                                        End If

                                End Select
                                Exit For

                            End If

                        End If

                    End If

                End With

            Next objAction

        End With

        On Error Resume Next

        Exit Function


ErrorHandler:

        lngErrNum = Err.Number
        strErrText = Err.Description

        '****
        '*Create a trace message for any errors reported to the dialog.
        '****
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), _
                  lngErrNum, strErrText, 0, genmTraceLineColor.genmTraceWarning)
            End If
        End If

        On Error Resume Next

        Exit Function

    End Function

    ''' <summary>
    '''     Checks the current selection to see if it contains a partial Loop structure 
    '''     Action (i.e. the selection contains the top Loop Action and goes
    '''     down to the ExitLoop Action but doesn't contain the lower Action).
    '''     This is part of the total Loop MoveDown checking procedure.
    ''' </summary>
    ''' <param name="intBottomBoundingActionPtr"></param>
    ''' <returns></returns>
    Public Function SelectionContainsPartialLoopAction_MoveDown( _
      Optional ByRef intBottomBoundingActionPtr As Integer = Nothing) As Boolean

        Dim lngIdx As Integer
        Dim lngInnerIdx As Integer
        Dim lngStartLoopIdx As Integer
        Dim lngEndLoopIdx As Integer
        Dim lngErrNum As Integer
        Dim strErrText As String

        On Error GoTo ErrorHandler

        '*****
        '*  Set Result Initially to FALSE (assume there are no partial Loop structures
        '*      in the selection and then attempt to prove otherwise).
        '*****
        SelectionContainsPartialLoopAction_MoveDown = False

        '*****
        '*  For all the Actions in the Current Task ... (Note: We iterate BACKWARDS
        '*      through the list of Actions)
        '*  NOTE: We start the iteration at the LAST Action in the list, NOT to
        '*      the end of the list in case the selection is the last Action in the list.
        '*      Note ALSO that the iteration goes backwards through the list
        '*      from the end of the list to the first Action in the Task.
        '*****
        With Me.CurrentTask

            ' Scanning from the bottom means the first partial component found is the lowest
            ' selected one. Only that one sets the bound.
            For lngIdx = (.ActionCount - 1) To 1 Step -1

                With .Action(lngIdx)

                    '*****
                    '*  If the Action is selected then process it ...
                    '*****
                    If .Selected Then

                        '*****
                        '*  Check if the Action is a member of a Loop structure so that checking
                        '*      of the inter-Actions structure can commence.
                        '*****
                        If Me.CurrentTask.IsLoopActionComponent(lngIdx) Then

                            If Me.CurrentTask.AllLoopActionComponentsAreSelected(lngIdx) Then
                                '*****
                                '*  If the Loop structure (from the supplied Action pointer) is completely within
                                '*      the selection then assume OKAY to Move Down.
                                '*****
                            Else

                                SelectionContainsPartialLoopAction_MoveDown = True
                                ' Only Loop and ExitLoop get a narrower bound below. Any other
                                ' Loop component type keeps ActionCount - 1.
                                intBottomBoundingActionPtr = Me.CurrentTask.ActionCount - 1

                                '*****
                                '*  If the Actions selected is only partially a Loop structure then
                                '*      determine what and where the correct position to place the
                                '*      lowerbound marker is.
                                '*****
                                Select Case Me.CurrentTask.Action(lngIdx).ActionType
                                    Case GalvoTra.genmAction.genmActionLoop
                                        '*****
                                        '*  Set the lowerbound pointer to the end of the Loop structure.
                                        '*****
                                        If Me.CurrentTask.GetLoopActionPositionIndices(lngIdx, lngStartLoopIdx, lngEndLoopIdx) Then
                                            ' The end position is taken only when it is above 0.
                                            ' Otherwise the bound keeps its default of ActionCount
                                            ' - 1.
                                            Select Case False
                                                Case (lngEndLoopIdx <= 0)
                                                    intBottomBoundingActionPtr = lngEndLoopIdx
                                            End Select
                                        End If

                                    Case GalvoTra.genmAction.genmActionExitLoop

                                        '*****
                                        '*  Search downwards for the next ExitLoop Action, skipping
                                        '*      over any complete inner Loop structures.
                                        '*****
                                        For lngInnerIdx = (lngIdx + 1) To (Me.CurrentTask.ActionCount - 1)

                                            If Me.CurrentTask.Action(lngInnerIdx).ActionType = GalvoTra.genmAction.genmActionExitLoop Then

                                                intBottomBoundingActionPtr = lngInnerIdx
                                                Exit For

                                            ElseIf Me.CurrentTask.Action(lngInnerIdx).ActionType = GalvoTra.genmAction.genmActionLoop Then

                                                If Me.CurrentTask.GetLoopActionPositionIndices(lngInnerIdx, lngStartLoopIdx, lngEndLoopIdx) Then

                                                    ' Setting the counter to the nested structure's end
                                                    ' makes Next resume just below it. An ExitLoop
                                                    ' inside a complete inner Loop is then not taken as
                                                    ' the bound.
                                                    lngInnerIdx = lngEndLoopIdx

                                                End If

                                            End If

                                        Next lngInnerIdx

                                End Select
                                Exit For

                            End If

                        End If

                    End If

                End With

            Next lngIdx

        End With

        On Error Resume Next

        Exit Function

ErrorHandler:

        lngErrNum = Err.Number
        strErrText = Err.Description

        '****
        '*Create a trace message for any errors reported to the dialog.
        '****
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), _
                  lngErrNum, strErrText, 0, genmTraceLineColor.genmTraceWarning)
            End If
        End If

        On Error Resume Next

        Exit Function

    End Function

    ''' <summary>
    '''     Checks the current selection to see if it contains a partial Loop structure 
    '''     Action (i.e. the selection contains the bottom ExitLoop Action and 
    '''     goes up to the top Loop Action but doesn't contain the upper Action).
    '''     This is part of the total Loop MoveUp checking procedure.
    ''' </summary>
    ''' <param name="intTopBoundingActionPtr"></param>
    ''' <returns></returns>
    Public Function SelectionContainsPartialLoopAction_MoveUp( _
      Optional ByRef intTopBoundingActionPtr As Integer = Nothing) As Boolean

        Dim lngInnerIdx As Integer
        Dim lngInnerStartLoopIdx As Integer
        Dim lngInnerEndLoopIdx As Integer
        Dim objAction As CAction = Nothing
        Dim lngErrNum As Integer
        Dim strErrText As String
        Dim lngActionIdx As Integer

        On Error GoTo ErrorHandler

        '*****
        '*  Set Result Initially to FALSE (assume there are no partial Loop structures
        '*      in the selection and then attempt to prove otherwise).
        '*****
        SelectionContainsPartialLoopAction_MoveUp = False

        '*****
        '*  For all the Actions in the Current Task ...
        '*****
        With Me.CurrentTask

            lngActionIdx = 0

            ' Enumerating forwards means the first partial component found is the highest selected
            ' one. Only that one sets the bound.
            For Each objAction In Me.CurrentTask

                ' The counter is incremented before use, so the first enumerated Action gets
                ' position 1. It relies on the enumeration following the same order as
                ' Action(index).
                lngActionIdx = lngActionIdx + 1

                With objAction

                    If .Selected Then

                        If Me.CurrentTask.IsLoopActionComponent(lngActionIdx) Then

                            If Me.CurrentTask.AllLoopActionComponentsAreSelected(lngActionIdx) Then
                                '*****
                                '*  The whole Loop structure is selected, so it is OKAY to Move Up.
                                '*****
                            Else

                                SelectionContainsPartialLoopAction_MoveUp = True
                                ' Only ExitLoop and Loop get a narrower bound below. Any other
                                ' Loop component type keeps 0.
                                intTopBoundingActionPtr = 0

                                Select Case objAction.ActionType

                                    Case GalvoTra.genmAction.genmActionExitLoop

                                        '*****
                                        '*  Set the upperbound pointer to the start of the Loop structure.
                                        '*****
                                        If Me.CurrentTask.GetLoopActionPositionIndices( _
                                          lngActionIdx, _
                                          lngInnerStartLoopIdx, _
                                          lngInnerEndLoopIdx) Then

                                            Select Case False

                                                ' The start position is taken only when it is above
                                                ' 0. Otherwise the bound keeps its default of 0.
                                                Case (lngInnerStartLoopIdx <= 0)

                                                    intTopBoundingActionPtr = lngInnerStartLoopIdx

                                            End Select

                                        End If

                                    Case GalvoTra.genmAction.genmActionLoop

                                        '*****
                                        '*  Search upwards for the previous Loop Action, skipping
                                        '*      over any complete inner Loop structures.
                                        '*****
                                        For lngInnerIdx = (lngActionIdx - 1) To 1 Step -1

                                            If Me.CurrentTask.Action(lngInnerIdx).ActionType = GalvoTra.genmAction.genmActionLoop Then

                                                intTopBoundingActionPtr = lngInnerIdx
                                                Exit For

                                            ElseIf Me.CurrentTask.Action(lngInnerIdx).ActionType = GalvoTra.genmAction.genmActionExitLoop Then

                                                If Me.CurrentTask.GetLoopActionPositionIndices( _
                                                  lngInnerIdx, _
                                                  lngInnerStartLoopIdx, _
                                                  lngInnerEndLoopIdx) Then

                                                    ' Setting the counter to the nested Loop start makes
                                                    ' the Step -1 Next resume just above it. A Loop
                                                    ' nested inside the span is then not taken as the
                                                    ' bound.
                                                    lngInnerIdx = lngInnerStartLoopIdx

                                                End If

                                            End If

                                        Next lngInnerIdx

                                End Select
                                Exit For

                            End If

                        End If

                    End If

                End With

            Next objAction

        End With

        On Error Resume Next

        Exit Function


ErrorHandler:

        lngErrNum = Err.Number
        strErrText = Err.Description

        '****
        '*Create a trace message for any errors reported to the dialog.
        '****
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), _
                  lngErrNum, strErrText, 0, genmTraceLineColor.genmTraceWarning)
            End If
        End If

        On Error Resume Next

        Exit Function

    End Function

    ''' <summary>
    '''     Checks the current selection to see if it contains a partial MouseButton structure 
    '''     Action (i.e. the selection contains the top MouseButtonDown Action and goes
    '''     down to the MouseButtonUp but doesn't contain the lower Action).
    '''     This is part of the total MouseButton MoveDown checking procedure.
    ''' </summary>
    ''' <param name="intBottomBoundingActionPtr"></param>
    ''' <returns>Boolean.</returns>
    Public Function SelectionContainsPartialMouseButtonAction_MoveDown( _
      Optional ByRef intBottomBoundingActionPtr As Integer = Nothing) As Boolean

        Dim lngIdx As Integer
        Dim lngInnerIdx As Integer
        Dim lngStartLoopIdx As Integer
        Dim lngEndLoopIdx As Integer
        Dim lngErrNum As Integer
        Dim strErrText As String

        On Error GoTo ErrorHandler

        '*****
        '*  Set Result Initially to FALSE (assume there are no partial MouseButton structures
        '*      in the selection and then attempt to prove otherwise).
        '*****
        SelectionContainsPartialMouseButtonAction_MoveDown = False

        '*****
        '*  For all the Actions in the Current Task ... (Note: We iterate BACKWARDS
        '*      through the list of Actions)
        '*  NOTE: We start the iteration at the LAST Action in the list, NOT to
        '*      the end of the list in case the selection is the last Action in the list.
        '*      Note ALSO that the iteration goes backwards through the list
        '*      from the end of the list to the first Action in the Task.
        '*****
        With Me.CurrentTask

            ' Scanning from the bottom means the first partial component found is the lowest
            ' selected one. Only that one sets the bound.
            For lngIdx = (.ActionCount - 1) To 1 Step -1

                With .Action(lngIdx)

                    '*****
                    '*  If the Action is selected then process it ...
                    '*****
                    If .Selected Then

                        '*****
                        '*  Check if the Action is a member of a MouseButton structure so that checking
                        '*      of the inter-Actions structure can commence.
                        '*****
                        If Me.CurrentTask.IsMouseButtonActionComponent(lngIdx) Then

                            If Me.CurrentTask.AllMouseButtonActionComponentsAreSelected(lngIdx) Then
                                '*****
                                '*  If the MouseButton structure (from the supplied Action pointer) is completely
                                '*      within the selection then assume OKAY to Move Down.
                                '*****
                            Else

                                SelectionContainsPartialMouseButtonAction_MoveDown = True
                                intBottomBoundingActionPtr = Me.CurrentTask.ActionCount - 1

                                '*****
                                '*  If the Actions selected is only partially a MouseButton structure then
                                '*      determine what and where the correct position to place the
                                '*      lowerbound marker is.
                                '*****
                                Select Case Me.CurrentTask.Action(lngIdx).ActionType
                                    Case GalvoTra.genmAction.genmActionMouseButtonDown
                                        '*****
                                        '*  Set the lowerbound pointer to the end of the MouseButton structure.
                                        '*****
                                        If Me.CurrentTask.GetMouseButtonActionPositionIndices(lngIdx, lngStartLoopIdx, lngEndLoopIdx) Then
                                            ' The end position is taken only when it is above 0.
                                            ' Otherwise the bound keeps its default of ActionCount
                                            ' - 1.
                                            Select Case False
                                                Case (lngEndLoopIdx <= 0)
                                                    intBottomBoundingActionPtr = lngEndLoopIdx
                                            End Select
                                        End If

                                    Case GalvoTra.genmAction.genmActionMouseButtonUp

                                        For lngInnerIdx = (lngIdx + 1) To (Me.CurrentTask.ActionCount - 1)

                                            If Me.CurrentTask.Action(lngInnerIdx).ActionType = GalvoTra.genmAction.genmActionMouseButtonUp Then

                                                intBottomBoundingActionPtr = lngInnerIdx
                                                Exit For

                                            ElseIf Me.CurrentTask.Action(lngInnerIdx).ActionType = GalvoTra.genmAction.genmActionMouseButtonDown Then

                                                If Me.CurrentTask.GetMouseButtonActionPositionIndices(lngInnerIdx, lngStartLoopIdx, lngEndLoopIdx) Then

                                                    lngInnerIdx = lngEndLoopIdx

                                                End If

                                            End If

                                        Next lngInnerIdx

                                End Select
                                Exit For

                            End If

                        End If

                    End If

                End With

            Next lngIdx

        End With

        On Error Resume Next

        Exit Function

ErrorHandler:

        lngErrNum = Err.Number
        strErrText = Err.Description

        '****
        '*Create a trace message for any errors reported to the dialog.
        '****
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), _
                  lngErrNum, strErrText, 0, genmTraceLineColor.genmTraceWarning)
            End If
        End If

        On Error Resume Next

        Exit Function

    End Function

    ''' <summary>
    '''     Checks the current selection to see if it contains a partial MouseButton structure 
    '''     Action (i.e. the selection contains the bottom MouseButtonUp Action and 
    '''     goes up to the top MouseButtonDown Action but doesn't contain the upper Action).
    '''     This is part of the total MouseButton MoveUp checking procedure.
    ''' </summary>
    ''' <param name="intTopBoundingActionPtr"></param>
    ''' <returns></returns>
    Public Function SelectionContainsPartialMouseButtonAction_MoveUp( _
      Optional ByRef intTopBoundingActionPtr As Integer = Nothing) As Boolean

        Dim lngInnerIdx As Integer
        Dim lngInnerStartLoopIdx As Integer
        Dim lngInnerEndLoopIdx As Integer
        Dim objAction As CAction = Nothing
        Dim lngErrNum As Integer
        Dim strErrText As String
        Dim lngActionIdx As Integer

        On Error GoTo ErrorHandler

        '*****
        '*  Set Result Initially to FALSE (assume there are no partial MouseButton structures
        '*      in the selection and then attempt to prove otherwise).
        '*****
        SelectionContainsPartialMouseButtonAction_MoveUp = False

        '*****
        '*  For all the Actions in the Current Task ...
        '*****
        With Me.CurrentTask

            lngActionIdx = 0

            ' Enumerating forwards means the first partial component found is the highest selected
            ' one. Only that one sets the bound.
            For Each objAction In Me.CurrentTask

                ' The counter is incremented before use, so the first enumerated Action gets
                ' position 1. It relies on the enumeration following the same order as
                ' Action(index).
                lngActionIdx = lngActionIdx + 1

                With objAction

                    If .Selected Then

                        If Me.CurrentTask.IsMouseButtonActionComponent(lngActionIdx) Then

                            If Me.CurrentTask.AllMouseButtonActionComponentsAreSelected(lngActionIdx) Then
                                '*****
                                '*  The whole MouseButton structure is selected, so it is OKAY to Move Up.
                                '*****
                            Else

                                SelectionContainsPartialMouseButtonAction_MoveUp = True
                                intTopBoundingActionPtr = 0

                                Select Case objAction.ActionType

                                    Case GalvoTra.genmAction.genmActionMouseButtonDown

                                        For lngInnerIdx = (lngActionIdx - 1) To 1 Step -1

                                            If Me.CurrentTask.Action(lngInnerIdx).ActionType = GalvoTra.genmAction.genmActionMouseButtonDown Then

                                                intTopBoundingActionPtr = lngInnerIdx
                                                Exit For

                                            ElseIf Me.CurrentTask.Action(lngInnerIdx).ActionType = GalvoTra.genmAction.genmActionMouseButtonUp Then

                                                If Me.CurrentTask.GetMouseButtonActionPositionIndices( _
                                                  lngInnerIdx, _
                                                  lngInnerStartLoopIdx, _
                                                  lngInnerEndLoopIdx) Then

                                                    ' Setting the counter to the nested structure's
                                                    ' start makes the Step -1 Next resume just above it.
                                                    ' A complete inner MouseButton pair is then not
                                                    ' taken as the bound.
                                                    lngInnerIdx = lngInnerStartLoopIdx

                                                End If

                                            End If

                                        Next lngInnerIdx

                                    Case GalvoTra.genmAction.genmActionMouseButtonUp

                                        If Me.CurrentTask.GetMouseButtonActionPositionIndices( _
                                          lngActionIdx, _
                                          lngInnerStartLoopIdx, _
                                          lngInnerEndLoopIdx) Then

                                            Select Case False

                                                Case (lngInnerStartLoopIdx <= 0)

                                                    intTopBoundingActionPtr = lngInnerStartLoopIdx

                                            End Select

                                        End If

                                End Select
                                Exit For

                            End If

                        End If

                    End If

                End With

            Next objAction

        End With

        On Error Resume Next

        Exit Function


ErrorHandler:

        lngErrNum = Err.Number
        strErrText = Err.Description

        '****
        '*Create a trace message for any errors reported to the dialog.
        '****
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), _
                  lngErrNum, strErrText, 0, genmTraceLineColor.genmTraceWarning)
            End If
        End If

        On Error Resume Next

        Exit Function

    End Function

    ''' <summary>
    ''' Sets, clears or toggles the lock on one Action. When the matching ByRef flag is True and the
    ''' Action is part of an If or Loop structure, the change widens to every component of that
    ''' structure. The flag is then cleared, so a caller that reuses the same flag variables for
    ''' each selected Action changes a structure once, and later calls touch only their single
    ''' Action.
    ''' </summary>
    Public Sub SetActionLock( _
      ByRef objAction As CAction, _
      ByVal intActionPtr As Integer, _
      ByVal venmActionBlnValue As genmActionBlnValue, _
      ByRef blnHandleIfActionComponents As Boolean, _
      ByRef blnHandleLoopActionComponents As Boolean)

        Dim blnLocked As Boolean
        Dim lngLoopStartIdx As Integer
        Dim lngLoopExitIdx As Integer
        Dim lngLoopEndIdx As Integer
        Dim lngErrNum As Integer
        Dim strErrText As String

        On Error GoTo ErrorHandler

        '*****
        '*  Set the LOCK value for the Action(s) depending
        '*  on the 'Toggle' value.
        '*****
        If objAction Is Nothing Then
            ' A missing Action ends the call before anything is changed, including the multiselect
            ' list.
            Exit Sub
        End If

        '*****
        '*  Remove the end task merely because the Action is selected and has
        '*  the focus.  This is done simply to prevent user error.
        '*****
        Me.RemoveEndTaskFromMultiselectList()

        Select Case venmActionBlnValue
            Case genmActionBlnValue.genmBVTrue
                blnLocked = True
            Case genmActionBlnValue.genmBVFalse
                blnLocked = False
            Case genmActionBlnValue.genmBVToggle
                ' The toggle is worked out once from the given Action only, and every structure
                ' component then gets that same value. Example: toggling from a locked If whose
                ' Else is unlocked unlocks the If, the Else and the EndIf.
                blnLocked = Not objAction.Locked
            ' An unknown value leaves every lock unchanged. The end task has already been removed
            ' from the multiselect list by this point.
            Case Else
                Exit Sub
        End Select

        With Me.CurrentTask

            '*****
            '*  Check if the Action(s) to be locked/unlocked
            '*  constitute an If structure.
            '*****
            If .GetIfActionPositionIndices( _
              intActionPtr, _
              lngLoopStartIdx, _
              lngLoopExitIdx, _
              lngLoopEndIdx) Then

                '*****
                '*  If so then set the LOCK for all the If Action(s) involved.
                '*****
                If blnHandleIfActionComponents Then

                    ' Each component changes only when its value differs. So LockChanged and the
                    ' dirty flag fire only for Actions whose lock really changed.
                    If .Action(lngLoopStartIdx).Locked <> blnLocked Then
                        .Action(lngLoopStartIdx).Locked = blnLocked
                        RaiseEvent LockChanged(lngLoopStartIdx, blnLocked)
                        mobjDirty.Dirty = True
                    End If

                    If .Action(lngLoopExitIdx).Locked <> blnLocked Then
                        .Action(lngLoopExitIdx).Locked = blnLocked
                        RaiseEvent LockChanged(lngLoopExitIdx, blnLocked)
                        mobjDirty.Dirty = True
                    End If

                    If .Action(lngLoopEndIdx).Locked <> blnLocked Then
                        .Action(lngLoopEndIdx).Locked = blnLocked
                        RaiseEvent LockChanged(lngLoopEndIdx, blnLocked)
                        mobjDirty.Dirty = True
                    End If

                    ' Clearing the ByRef flag tells the caller this If structure is done, so later
                    ' calls for its other components do not repeat the whole structure.
                    blnHandleIfActionComponents = False

                Else

                    ' With structure handling off, only the given Action changes, even though it
                    ' belongs to an If structure.
                    If objAction.Locked <> blnLocked Then
                        objAction.Locked = blnLocked
                        RaiseEvent LockChanged(intActionPtr, blnLocked)
                        mobjDirty.Dirty = True
                    End If

                End If

                '*****
                '*  Check if the Action(s) to be locked/unlocked
                '*  constitute a Loop structure.
                '*****
            ElseIf .GetLoopActionPositionIndices( _
              intActionPtr, _
              lngLoopStartIdx, _
              lngLoopEndIdx) Then

                '*****
                '*  If so then set the LOCK for all the Loop Action(s) involved.
                '*****
                If blnHandleLoopActionComponents Then

                    If .Action(lngLoopStartIdx).Locked <> blnLocked Then
                        .Action(lngLoopStartIdx).Locked = blnLocked
                        RaiseEvent LockChanged(lngLoopStartIdx, blnLocked)
                        mobjDirty.Dirty = True
                    End If

                    If .Action(lngLoopEndIdx).Locked <> blnLocked Then
                        .Action(lngLoopEndIdx).Locked = blnLocked
                        RaiseEvent LockChanged(lngLoopEndIdx, blnLocked)
                        mobjDirty.Dirty = True
                    End If

                    ' Clearing the ByRef flag tells the caller this Loop structure is done, so
                    ' later calls for its other components do not repeat the whole structure.
                    blnHandleLoopActionComponents = False

                Else

                    ' With structure handling off, only the given Action changes, even though it
                    ' belongs to a Loop structure.
                    If objAction.Locked <> blnLocked Then
                        objAction.Locked = blnLocked
                        RaiseEvent LockChanged(intActionPtr, blnLocked)
                        mobjDirty.Dirty = True
                    End If

                End If

            Else

                '*****
                '*  Lock the single Action chosen.
                '*****
                If objAction.Locked <> blnLocked Then
                    objAction.Locked = blnLocked
                    RaiseEvent LockChanged(intActionPtr, blnLocked)
                    mobjDirty.Dirty = True
                End If

            End If

        End With

        On Error Resume Next

        Exit Sub

ErrorHandler:

        lngErrNum = Err.Number
        strErrText = Err.Description

        '****
        '*Create a trace message for any errors reported to the dialog.
        '****
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), _
                  lngErrNum, strErrText, 0, genmTraceLineColor.genmTraceWarning)
            End If
        End If

        Resume Next

    End Sub

    Public Sub SetActionSelection( _
            ByVal blnClearAllSelectedActions As Boolean, _
            ByVal blnApplyRangeSelection As Boolean, _
            ByVal intRangeSelection_StartActionIndex As Integer, _
            ByVal intRangeSelection_EndActionIndex As Integer, _
            ByVal intMoveToActionPtr As Integer, _
            ByVal blnDeselectPrevCurrentAction As Boolean, _
            ByVal venmActionSelection As genmActionSelection, _
            ByVal blnMultiSelectIfActionComponents As Boolean, _
            ByVal blnMultiSelectLoopActionComponents As Boolean)

        Dim lngErrNum As Integer
        Dim strErrText As String

        On Error GoTo ErrorHandler

        ' The arguments are forwarded unchanged. The selection itself is changed by whatever
        ' handles this event, not by this class.
        RaiseEvent SetActionSelectionEvent(blnClearAllSelectedActions, blnApplyRangeSelection, intRangeSelection_StartActionIndex, intRangeSelection_EndActionIndex, intMoveToActionPtr, blnDeselectPrevCurrentAction, venmActionSelection, blnMultiSelectIfActionComponents, blnMultiSelectLoopActionComponents)

        Exit Sub

ErrorHandler:

        lngErrNum = Err.Number
        strErrText = Err.Description

        '****
        '*Create a trace message for any errors reported to the dialog.
        '****
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), _
                  lngErrNum, strErrText, 0, genmTraceLineColor.genmTraceWarning)
            End If
        End If

        Resume Next

    End Sub

#End Region

End Class
