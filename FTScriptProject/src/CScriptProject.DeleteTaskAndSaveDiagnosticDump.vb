' Adds two operations to the script project: removing a task along with the nested tasks its
' end-sequence actions point to, and writing a diagnostic report of the project to a file.
' DeleteTask refuses to delete the startup task, or an error task the test stack is running. It
' may ask for confirmation and resets the stack when the task is on the live stack. It then
' removes the task from the task group that holds it and moves the current task back to the
' startup task if needed. The dump routine gathers project details into its own CDiag instance and
' writes that instance out. Both routines log errors to the shared mobjDiagnostics trace when
' tracing is on.
Imports JalriRel
Imports EvlaRo
Imports GalvoTra
Imports FTEncryption
Imports LansaVik
Imports CyleNo
Imports ZenveRel
Imports ZallaVel
Imports ZenviZa
Imports MiraRex

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Text.RegularExpressions


Partial Public Class CScriptProject

#Region " Declarations "

    '// Note:
    '// -----
    '// Following definitions are necessary for the handling of script project properties.

#End Region

#Region " CTask Functions, Properties, Methods and Events "

    ' *****************************************************************************************************************************
    ' ***                                                   CTask Functionality                                                 ***
    ' *****************************************************************************************************************************
#Region "  CTask Functions, Properties, Methods and Events  "

    ''' <summary>Deletes the specified task from the script project and removes it from the task drop-down.</summary>
    ''' <param name="strTaskName">A String containing the name of the task to be deleted.</param>
    ''' <param name="bShowConfirmationPrompt">A Boolean; whether or not to show a confirmation prompt before deleting the task.</param>
    ''' <param name="bRaiseEvents">A Boolean; whether or not to raise the BeforeDeleteTask or AfterDeleteTask event.</param>
    ''' <returns>A Boolean indicating success (True) or failure (False).</returns>
    Public Function DeleteTask(Optional ByVal strTaskName As String = "", Optional ByVal bShowConfirmationPrompt As Boolean = False, Optional ByVal bRaiseEvents As Boolean = False) As Boolean

        Dim objTask As CTask = Nothing
        Dim objTaskGroup As CTaskGroup = Nothing
        Dim lngActionIndex As Integer
        Dim objTaskGroupNested As CTaskGroup = Nothing
        Dim objTaskLoop As CTask = Nothing
        Dim objActionEndSequence As CAction = Nothing
        Dim enuMsgBoxResult As MsgBoxResult
        ' Set when the task being removed is the current one, so that after deletion the startup
        ' task can be made current.
        Dim blnCurrentTaskSelected As Boolean = False

        On Error GoTo PROC_ERR
        ' The result stays False on every early exit and only becomes True after the removal loop
        ' has run.
        DeleteTask = False
        blnCurrentTaskSelected = False

        ' A blank name means the current task. Later comparisons trim and upper-case names, so "
        ' main " and "MAIN" refer to the same task.
        If Trim(strTaskName) = "" Then
            strTaskName = CurrentTask.TaskName
            blnCurrentTaskSelected = True
        Else
            ' A named task that TaskExists rejects ends the call with False and no prompt.
            If TaskExists(strTaskName) = False Then
                Exit Function
            End If
            ' Naming the current task explicitly is treated the same as passing a blank name,
            ' ignoring case and surrounding spaces.
            If Not CurrentTask Is Nothing AndAlso Trim(UCase(CurrentTask.TaskName)) = Trim(UCase(strTaskName)) Then blnCurrentTaskSelected = True
        End If

        ' The startup task is never removed here; the user is told to choose another first, and
        ' False is returned.
        If Trim(UCase(StartupTask.TaskName)) = Trim(UCase(strTaskName)) Then
            MsgBox("You are attempting to delete '" & strTaskName & "' which is currently set as the Startup Task." &
                    vbCrLf & vbCrLf & "You must assign a new Startup Task before this one can be deleted.", MsgBoxStyle.Exclamation, "Warning")
            Exit Function
        End If

        ' The error task can be removed unless the test stack is active and its top item names a
        ' task whose IsErrorTask is True. This name comparison is exact, not trimmed or
        ' upper-cased.
        If Not ErrorTask Is Nothing Then '// so if no error task, then just go to the next if
            If strTaskName = ErrorTask.TaskName Then
                If mobjStack.StackType = genmStackType.stmTestScript Then
                    Dim strTestStackTopTask As String
                    strTestStackTopTask = mobjTestStack.GetTopStackItem.TaskName

                    If Task(strTestStackTopTask, Nothing).IsErrorTask = True Then
                        MsgBox("Unable to delete the Error Task while it is in use." & vbCrLf &
                            "To ensure the Error Task is not in use, simply rewind the script.", MsgBoxStyle.Exclamation, "Warning")
                        GoTo PROC_EXIT
                    End If
                End If
            End If
        End If

        ' If any live stack item refers to this task, the user must confirm even when
        ' bShowConfirmationPrompt is False. Yes resets execution and jumps to DELETE_TASK, which
        ' skips the second prompt.
        For Each objStackItem As CStackItem In mobjLiveStack.StackItems
            If Trim(UCase(objStackItem.TaskName)) = Trim(UCase(strTaskName)) Then
                enuMsgBoxResult = MsgBox("Are you sure you would like to delete the '" & strTaskName & "' task?" & vbCrLf & vbCrLf _
                                    & "(Note:  Deleting this task will reset the flow of your script.)", _
                                    MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Warning")

                If enuMsgBoxResult = MsgBoxResult.No Then
                    GoTo PROC_EXIT
                Else
                    ' In test-script mode the test stack is emptied and the run settings are
                    ' switched to the empty stack type before the reset to the top of the startup
                    ' task.
                    If mobjStack.StackType = genmStackType.stmTestScript Then
                        mobjTestStack.ClearStack()
                        mobjRunSettings.SetStackType(genmStackType.stmEmpty, "")
                    End If
                    mobjStack.ResetToTopOfStartupTask()
                    GoTo DELETE_TASK '// Live Mode: Deleting a task will cause the test to stop.
                End If
            End If
        Next

        ' Reached only when no live stack item matched. No at either prompt exits with False.
        If bShowConfirmationPrompt = True Then
            enuMsgBoxResult = MsgBox("Are you sure you would like to delete the '" & strTaskName & "' task?", _
                                    MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Warning")

            If enuMsgBoxResult = MsgBoxResult.No Then
                GoTo PROC_EXIT
            End If
        End If

' BeforeDeleteTask fires before any nested task is removed, so handlers still see the whole
' project.
DELETE_TASK:
        '// Snip task out of linked list of task groups
        If bRaiseEvents = True Then
            RaiseEvent BeforeDeleteTask(strTaskName)
        End If

        ' Groups are searched in order, and the loop stops at the first group whose Tasks
        ' collection returns the task, so at most one group loses a task.
        For Each objTaskGroup In mobjTaskGroups
            objTask = objTaskGroup.Tasks.Task(strTaskName)
            If objTask Is Nothing Then
                '// Task Group doesn't contain Task
            Else
                '// it's in here...
                '// Loop through the action items to see if there are any
                '// Nested Scripts inside this task. If they are present,
                '// find the related Nested Task and delete it as well.
                If objTask.TaskType <> genmTaskType.sttFile Then
                    For lngActionIndex = 1 To objTask.ActionCount
                        objActionEndSequence = objTask.Action(lngActionIndex)
                        ' File-type tasks are not scanned. Each stcEndSequence action holds its
                        ' nested task's GUID in the SEQGUID extended property; appending "" turns
                        ' a missing value into an empty string. The matching task is deleted by a
                        ' recursive call with no prompt and no events, which also removes that
                        ' task's own nested tasks.
                        If objActionEndSequence.ActionType = genmAction.stcEndSequence Then 'Found the Nested Script
                            'Look for the Nested Task within all Task Groups
                            For Each objTaskGroupNested In mobjTaskGroups
                                'Look for the Nested Task within the current Task Group
                                For Each objTaskLoop In objTaskGroupNested.Tasks
                                    'Looks for the Nested Task
                                    If (objTaskLoop.TaskGUID = CStr(objActionEndSequence.ExtProp.Value("SEQGUID") & "")) Then
                                        'Deletes the Nested Task
                                        DeleteTask(objTaskLoop.TaskName, False, False)
                                        ' Only the first task with a matching GUID is deleted; the
                                        ' jump leaves both search loops and moves on to the next
                                        ' action.
                                        GoTo NESTED_TASK_DELETED
                                    End If
                                Next
                            Next
                        End If
NESTED_TASK_DELETED:
                    Next
                End If

                ' The task itself is removed after its nested tasks, and bRaiseEvents is passed on
                ' to the collection's own delete.
                objTaskGroup.Tasks.DeleteTask(strTaskName, bRaiseEvents)
                Exit For
            End If
        Next

        DeleteTask = True '// Task was found and deleted

        If bRaiseEvents = True Then
            RaiseEvent AfterDeleteTask(strTaskName)
        End If

        ' The startup task cannot be the one just deleted because of the earlier check, so it is a
        ' valid new current task; the execution pointer is then redrawn.
        If blnCurrentTaskSelected = True Then
            SetCurrentTask(StartupTask.TaskName, bRaiseEvents)
            mobjStack.ShowExecutionPointer()
        End If

PROC_EXIT:

        ' Clean-up runs on every exit path, including after an error, and ignores errors of its
        ' own.
        On Error Resume Next
        objTask = Nothing
        objTaskGroup = Nothing
        objActionEndSequence = Nothing
        objTaskLoop = Nothing
        objTaskGroupNested = Nothing
        Exit Function

PROC_ERR:

        Dim lngErrNumber As Integer
        Dim strErrDescription As String

        ' The error number and text are copied before the diagnostics calls below, which could
        ' otherwise change Err.
        lngErrNumber = Err.Number
        strErrDescription = Err.Description

        ' Errors are logged only when a diagnostics object exists and its tracing is on; otherwise
        ' they are dropped.
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, genmTraceLineColor.tlcRed)
            End If
        End If

        ' Execution continues at PROC_EXIT, so a failed deletion returns False.
        DeleteTask = False
        Resume PROC_EXIT

    End Function

#End Region

#End Region

#Region " DiagnosticDump Functionality "

    ' *****************************************************************************************************************************
    ' ***                                               DiagnosticDump Functionality                                            ***
    ' *****************************************************************************************************************************
#Region "  DiagnosticDump Functions, Properties, Methods and Events  "

    ''' <summary>
    ''' Writes a project report to strFullPath. Details are collected into a new CDiag instance,
    ''' which is then written out with the chosen line prefixes. All detail sections are included by
    ''' default, and all prefixes are excluded.
    ''' </summary>
    Public Sub DiagnosticDump_SaveScriptProjectDetails(ByVal strFullPath As String, Optional ByVal blnIncludeLineNumber As Boolean = False, Optional ByVal blnIncludeTimeStamp As Boolean = False, _
                                                       Optional ByVal blnIncludeModuleName As Boolean = False, Optional ByVal blnIncludeProcedureName As Boolean = False, _
                                                       Optional ByVal blnIncludeTaskDetails As Boolean = True, Optional ByVal blnIncludeActionDetails As Boolean = True, _
                                                       Optional ByVal blnIncludeIntegrationPkgDetails As Boolean = True, Optional ByVal blnIncludeConnectionDetails As Boolean = True, _
                                                       Optional ByVal blnIncludeFileTemplateDetails As Boolean = True, Optional ByVal blnIncludeVariableDetails As Boolean = True, _
                                                       Optional ByVal blnIncludeLookupListDetails As Boolean = True)

        On Error GoTo PROC_ERR

        Dim objDiagnosticDump As CDiag
        objDiagnosticDump = New CDiag

        ' Tracing and Virtual are switched on before any details are added; using a private
        ' instance keeps the dump apart from the shared mobjDiagnostics trace.
        objDiagnosticDump.IsTraceOn = True
        objDiagnosticDump.Virtual = True

        ' The flags are passed in the order DiagnosticDump_ScriptProjectDetails expects, which
        ' puts connection details before integration package details, unlike this method's own
        ' parameter list.
        DiagnosticDump_ScriptProjectDetails("", blnIncludeTaskDetails, blnIncludeActionDetails, _
                                            blnIncludeConnectionDetails, blnIncludeIntegrationPkgDetails, blnIncludeFileTemplateDetails, _
                                            blnIncludeVariableDetails, blnIncludeLookupListDetails, Nothing, _
                                            objDiagnosticDump, False, "", 0)

        ' The four Boolean switches control the prefixes written on each line; the content was
        ' fixed by the call above.
        objDiagnosticDump.WriteDiagnosticTrace(strFullPath, blnIncludeLineNumber, blnIncludeTimeStamp, blnIncludeModuleName, blnIncludeProcedureName)

PROC_EXIT:

        On Error Resume Next

        objDiagnosticDump = Nothing
        Exit Sub

PROC_ERR:

        Dim lngErrNumber As Integer
        Dim strErrDescription As String

        lngErrNumber = Err.Number
        strErrDescription = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, genmTraceLineColor.tlcRed)
            End If
        End If

        ' Resume Next continues with the statement after the one that failed, so a failure while
        ' collecting details still goes on to the file write.
        Resume Next

    End Sub

#End Region

#End Region

End Class
