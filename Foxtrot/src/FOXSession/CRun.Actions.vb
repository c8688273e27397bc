' Carries out the general script actions of a run: DispatchGeneralAction switches on the action's
' kind and either handles it inline or passes it to a helper here, and each reads its settings
' from the action's properties through PropText, PropNumber, PropFlag and Translate. The result is
' three-way: True when the action is done, False when it failed (usually with strError or the
' run's action error set), and Nothing when the kind is not one handled here. Flow actions report
' back through intJumpTo, a line in the current task, and blnStackChanged, set when the call stack
' moved. The actions share session state: the open data engine, the project's variables, lookup
' lists and data-file templates, the run state, the stack and the loop trackers.
Option Explicit On

Imports System.IO
Imports System.Reflection

Namespace Global.FOXSession

    Partial Public Class CRun

        ''' <summary>The workstation's own lock (user32); the native stand-in answers it on this host.</summary>
        <Runtime.InteropServices.DllImport("user32.dll", SetLastError:=True)>
        Private Shared Function LockWorkStation() As Boolean
        End Function

        ''' <summary>Runs the data, lists, files, processes and workstation actions and the flow and loop actions not run in CRun.vb. Nothing when the kind is not one of them.</summary>
        Private Function DispatchGeneralAction(ByVal objAction As FTScriptProject.CAction, ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer,
                                              ByRef intJumpTo As Integer, ByRef blnStackChanged As Boolean, ByRef strError As String) As Boolean?
            ' One helper instance serves the file, trash, process and workstation cases below.
            Dim objHelper As FTWin32.CWin32Helper = mobjSession.FTWin32Helper

            ' Every handled case returns from inside this Select; only an unlisted kind falls
            ' through to the final Return Nothing.
            Select Case objAction.ActionType
                ' ---- Data ----
                Case FOXEnum.genmAction.actClearClipboard
                    ' Clearing always reports success; no error path is taken here.
                    Clipboard.Clear()
                    Return True
                Case FOXEnum.genmAction.actSetClipboard
                    Dim strValue As String = Translate(PropText(objAction, "VALUE"))
                    ' An empty translated value clears the clipboard rather than calling SetText,
                    ' which rejects an empty string.
                    If strValue = "" Then Clipboard.Clear() Else Clipboard.SetText(strValue)
                    Return True
                Case FOXEnum.genmAction.actCreateVariable
                    ' The result is whatever CreateVariable returns; no strError is passed, so a
                    ' False here carries no message from this method.
                    Return CreateVariable(objAction)
                Case FOXEnum.genmAction.actClearVariable, FOXEnum.genmAction.actDeleteVariable
                    ' Both kinds share one helper, which tells them apart by the action's type.
                    Return ClearOrDeleteVariables(objAction)
                Case FOXEnum.genmAction.actOpenData
                    Return OpenData(objAction, strError)
                Case FOXEnum.genmAction.actCloseData, FOXEnum.genmAction.actGoToRecord, FOXEnum.genmAction.actMarkRecord,
                     FOXEnum.genmAction.actUnmarkRecord, FOXEnum.genmAction.actSetField, FOXEnum.genmAction.actClearField
                    ' The record actions use the data engine without checking it themselves, so
                    ' this guard must run first. The failure goes to the run's action error as a
                    ' no-database error, not to strError.
                    If mobjSession.DataEng Is Nothing OrElse Not mobjSession.DataEng.IsOpen Then
                        mobjRunSettings.Error_Action.SetError(FOXEnum.genmActionErrorType.ftaErrType_NoDatabase, MethodBase.GetCurrentMethod(), "No data file is open.")
                        Return False
                    End If
                    ' RecordAction reads the current record pointer at its start, so every case
                    ' there works relative to the record current when the action began.
                    Return RecordAction(objAction, strError)
                Case FOXEnum.genmAction.actWriteDataFile, FOXEnum.genmAction.actClearDataFile
                    ' Both kinds take the same list of template names and stop at the first
                    ' failing one.
                    Return WriteOrClearDataFiles(objAction, strError)

                ' ---- Files & Folders ----
                Case FOXEnum.genmAction.actCopyFile, FOXEnum.genmAction.actMoveFile, FOXEnum.genmAction.actRenameFile, FOXEnum.genmAction.actFileExists,
                     FOXEnum.genmAction.actCopyFolder, FOXEnum.genmAction.actMoveFolder, FOXEnum.genmAction.actRenameFolder, FOXEnum.genmAction.actFolderExists,
                     FOXEnum.genmAction.actCreateFolder, FOXEnum.genmAction.actDeleteFile, FOXEnum.genmAction.actDeleteFolder
                    ' All eleven file and folder kinds go through one helper that reads FILENAME,
                    ' FILEDESTINATION and FILEOVERWRITE once.
                    Return FileAction(objAction, strError)

                Case FOXEnum.genmAction.actOpenFile, FOXEnum.genmAction.actOpenFolder
                    ' Open File reads FILETOOPEN and Open Folder reads FOLDER; both are translated
                    ' before use.
                    Dim strFile As String = Translate(PropText(objAction, If(objAction.ActionType = FOXEnum.genmAction.actOpenFile, "FILETOOPEN", "FOLDER")))
                    ' Either kind passes when the path exists as a file or as a folder, so Open
                    ' File given a folder path still goes on to Process.Start.
                    If Not File.Exists(strFile) AndAlso Not Directory.Exists(strFile) Then Return Missing(If(objAction.ActionType = FOXEnum.genmAction.actOpenFile, "file", "folder"), strFile, strError)
                    ' The path is handed to Process.Start as it stands; whatever program opens it
                    ' is left to the system.
                    Process.Start(strFile)
                    Return True

                Case FOXEnum.genmAction.actWaitForFile, FOXEnum.genmAction.actWaitForFolder
                    ' The wait itself polls in WaitForItem and can end early when the run is
                    ' stopped or paused.
                    Return WaitForItem(objAction, strError)

                Case FOXEnum.genmAction.actZip, FOXEnum.genmAction.actUnzip
                    ' Zip and Unzip share one helper that decides the direction from the action's
                    ' type.
                    Return ZipOrUnzip(objAction, strError)

                Case FOXEnum.genmAction.actDownloadFile
                    ' Without a session target there is nothing to run the download on, and
                    ' NoExecutor reports it.
                    If mobjSession.Target Is Nothing Then Return NoExecutor(objAction, strError)
                    ' The download is carried out by the target's FTP part, which fills strError
                    ' itself on failure.
                    Return mobjSession.Target.Target_FTP.Execute_DownloadFile(objAction, strError)

                Case FOXEnum.genmAction.actEmptyRecycleBin
                    ' The desktop's trash (the recycle bin of this host) under the user's data folder.
                    Dim strTrash As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Trash")
                    ' Each of the two subfolders is removed only when it exists; a missing one is
                    ' not an error. A failed delete reports the trash folder through Missing.
                    For Each strPart In {"files", "info"}
                        If objHelper.DirectoryExists(Path.Combine(strTrash, strPart)) AndAlso Not objHelper.DeleteFolder(Path.Combine(strTrash, strPart)) Then Return Missing("folder", strTrash, strError)
                    Next
                    ' An already empty trash, with neither subfolder present, also ends here with
                    ' True.
                    Return True

                ' ---- Lists ----
                Case FOXEnum.genmAction.actCreateList
                    ' CreateList builds the whole new list before replacing any list of the same
                    ' name.
                    Return CreateList(objAction, strError)
                Case FOXEnum.genmAction.actDeleteList, FOXEnum.genmAction.actSortList
                    ' The list name is translated, so it can come from a variable; the lookup is
                    ' by that name.
                    Dim strList As String = Translate(PropText(objAction, "LISTNAME"))
                    Dim objLists As JalriRel.CLookupLists = mobjSession.Project.LookupLists
                    ' Both kinds fail with a message when the list is absent rather than doing
                    ' nothing.
                    If Not objLists.LookupListExists(strList) Then
                        strError = "There is no list named " & strList
                        Return False
                    End If
                    If objAction.ActionType = FOXEnum.genmAction.actDeleteList Then
                        ' Delete returns True once the list was found; the result of
                        ' DeleteLookupList is not checked.
                        objLists.DeleteLookupList(strList)
                        Return True
                    End If
                    Dim strColumn As String = Translate(PropText(objAction, "COLUMN"))
                    ' The sort column must exist in that list before SortRecordSet is called.
                    If Not objLists.LookupList(strList).Columns.LookupListColExists(strColumn) Then
                        strError = "The list " & strList & " has no column named " & strColumn
                        Return False
                    End If
                    ' SORTMODE defaults to 1 and COMPARISONTYPE to 0 when unset or not numeric;
                    ' the sort's own result becomes the action's result.
                    Return objLists.LookupList(strList).SortRecordSet(strColumn, CType(PropNumber(objAction, "SORTMODE", 1), FOXEnum.genmSortListSortMode),
                                                                      CType(PropNumber(objAction, "COMPARISONTYPE", 0), FOXEnum.genmSortListComparisonType), PropFlag(objAction, "IGNORESPACES"))

                ' ---- Processes ----
                Case FOXEnum.genmAction.actStartProcess, FOXEnum.genmAction.actKillProcess
                    ' The same PROCESS property serves both kinds, translated before use.
                    Dim strProcess As String = Translate(PropText(objAction, "PROCESS"))
                    If objAction.ActionType = FOXEnum.genmAction.actKillProcess Then
                        ' A trailing ".exe" is dropped, in any case, before killing, so
                        ' "Notepad.EXE" becomes "Notepad"; starting uses the name as given.
                        If strProcess.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then strProcess = strProcess.Substring(0, strProcess.Length - 4)
                        If objHelper.KillProcess(strProcess) Then Return True
                    ElseIf objHelper.StartProcess(strProcess) Then
                        Return True
                    End If
                    ' Both kinds share this message, which ends with the process name after any
                    ' ".exe" was removed.
                    strError = "The process could not be " & If(objAction.ActionType = FOXEnum.genmAction.actKillProcess, "ended: ", "started: ") & strProcess
                    Return False

                ' ---- Workstation ----
                Case FOXEnum.genmAction.actLock
                    ' SetLastError on the declaration is what makes GetLastWin32Error below return
                    ' this call's code.
                    If Not LockWorkStation() Then
                        strError = "The workstation could not be locked (error " & Runtime.InteropServices.Marshal.GetLastWin32Error() & ")."
                        Return False
                    End If
                    ' Only after a successful lock, a LOCKTYPE of StopScript also stops the run;
                    ' any other value lets the script go on.
                    If PropNumber(objAction, "LOCKTYPE", 0) = FOXEnum.genmLockType.StopScript Then RunState = FOXEnum.genmRunState.genmRunStateStopped
                    Return True
                Case FOXEnum.genmAction.actLogOff, FOXEnum.genmAction.actReboot, FOXEnum.genmAction.actShutDown
                    ' A new shutdown helper is made for each action, with the session's
                    ' diagnostics attached.
                    Dim objShutdown As New JalriRel.CShutdown With {.Diagnostics = mobjSession.Diag}
                    Select Case objAction.ActionType
                        ' strError first holds only the verb of the failed step; the full sentence
                        ' is built after the Select, so a failed restart ends as "The workstation
                        ' could not be restarted."
                        Case FOXEnum.genmAction.actLogOff : If objShutdown.LogOff(PropFlag(objAction, "FORCE")) Then Return True Else strError = "logged off"
                        Case FOXEnum.genmAction.actReboot : If objShutdown.Reboot(PropFlag(objAction, "FORCE")) Then Return True Else strError = "restarted"
                        Case Else : If objShutdown.ShutDown(PropFlag(objAction, "FORCE")) Then Return True Else strError = "shut down"
                    End Select
                    ' This line is reached only when the chosen step returned False, because each
                    ' success returns at once.
                    strError = "The workstation could not be " & strError & "."
                    Return False
                Case FOXEnum.genmAction.actUnlock
                    ' This check comes before reading the password, so nothing is tried on a host
                    ' where unlocking is not runnable.
                    If Not objHelper.IsUnlockWorkstationRunnable() Then
                        strError = "The workstation cannot be unlocked here: the Foxtrot credential provider is not installed and registered."
                        Return False
                    End If
                    ' UNLOCK_DELAYTIME is in seconds and is used twice: passed to the unlock call
                    ' and then waited out here.
                    Dim intDelay As Integer = PropNumber(objAction, "UNLOCK_DELAYTIME", 0)
                    If Not New JalriRel.CUnlockWorkstation With {.Diagnostics = mobjSession.Diag}.UnlockWorkstation(
                            objHelper.GetComputerName(), objHelper.GetWindowsUserName(), Translate(PropText(objAction, "UNLOCK_PASSWORD")), intDelay) Then
                        strError = "The workstation could not be unlocked."
                        Return False
                    End If
                    ' The delay is pumped in milliseconds, so a delay of 5 waits 5000 ms; a delay
                    ' of 0 waits not at all.
                    Call PumpFor(intDelay * 1000)
                    Return True

                ' ---- Flow and loops ----
                Case FOXEnum.genmAction.actChangeSpeed
                    ' The text is trimmed and upper-cased first, so " fast" and "Full" both start
                    ' with "F" and select the top speed.
                    Dim strSpeed As String = Translate(PropText(objAction, "SPEED")).Trim.ToUpper
                    ' Any other text is read by Val and clamped to 0 through mintMAX_SPEED, so
                    ' "abc" and "-3" both give 0 and "7x" gives 7 when that is within range.
                    RunSpeed = If(strSpeed.StartsWith("F"), mintMAX_SPEED, Math.Max(0, Math.Min(mintMAX_SPEED, CInt(Val(strSpeed)))))
                    Return True
                Case FOXEnum.genmAction.actExitSequence
                    ' Leaves the mouse sequence's task, as Exit Task leaves a task.
                    mobjStack.RemoveTopStackItem(True)
                    If Not mobjStack.IsEmpty Then mobjStack.SetNextActionToExecute()
                    ' blnStackChanged tells the caller that the stack, not intJumpTo, decides what
                    ' runs next.
                    blnStackChanged = True
                    Return True
                Case FOXEnum.genmAction.actGoToLabel
                    ' Only the wanted name is translated; each label's own LABELNAME is compared
                    ' raw and without regard to case.
                    Dim strLabel As String = Translate(PropText(objAction, "LABELNAME"))
                    ' The search runs from the task's first action, so the first matching label
                    ' wins even when it lies before the current line.
                    For intIndex As Integer = 1 To objTask.ActionCount
                        If objTask.Action(intIndex).ActionType = FOXEnum.genmAction.actLabel AndAlso
                           String.Equals(PropText(objTask.Action(intIndex), "LABELNAME"), strLabel, StringComparison.OrdinalIgnoreCase) Then
                            ' The loop trackers are given the source and destination lines before
                            ' intJumpTo is set, and the jump lands on the label's own line.
                            mobjLoopTrackers.HandleLoopJump(intLine, intIndex)
                            intJumpTo = intIndex
                            Return True
                        End If
                    Next
                    ' A missing label is a failure with the task's name in the message, not a
                    ' no-op.
                    strError = "There is no label named " & strLabel & " in the task " & objTask.TaskName
                    Return False
                Case FOXEnum.genmAction.actGoToStart
                    ' Only a STARTLOCATION equal to CurrentTask restarts the current task; any
                    ' other value, including the default 0 when that is not CurrentTask, restarts
                    ' the startup task.
                    If PropNumber(objAction, "STARTLOCATION", 0) = FOXEnum.genmGoToStart_StartLocation.CurrentTask Then
                        mobjStack.ResetToTopOfCurrentTask()
                    Else
                        mobjStack.ResetToTopOfStartupTask()
                    End If
                    blnStackChanged = True
                    Return True
                Case FOXEnum.genmAction.actSkipToEnd
                    ' Skip To End moves the stack to the bottom of the startup task, and the
                    ' caller is told the stack changed.
                    mobjStack.ResetToBottomOfStartupTask()
                    blnStackChanged = True
                    Return True
                Case FOXEnum.genmAction.actStopTask
                    ' Stop Task only sets the run state; the action itself still returns True.
                    RunState = FOXEnum.genmRunState.genmRunStateStopped
                    Return True
                Case FOXEnum.genmAction.actGoToLoop, FOXEnum.genmAction.actPreviousLoop, FOXEnum.genmAction.actRepeatLoop
                    ' Go To Loop, Previous Loop and Repeat Loop all compute a new pass in GoToLoop
                    ' and may leave the loop instead.
                    Return GoToLoop(objAction, objTask, intLine, intJumpTo)
            End Select
            ' Nothing means the kind was not handled here, as distinct from False for a failed
            ' action.
            Return Nothing
        End Function

#Region "Data"
        Private Function CreateVariable(ByVal objAction As FTScriptProject.CAction) As Boolean
            ' The name is passed through VariableName while the value is translated; the
            ' description is stored untranslated.
            Dim strName As String = VariableName(PropText(objAction, "VARIABLENAME"))
            ' VARIABLETYPE defaults to the string type when unset or not numeric.
            Dim venmType As FOXEnum.genmVariableDataType = CType(PropNumber(objAction, "VARIABLETYPE", FOXEnum.genmVariableDataType.Str), FOXEnum.genmVariableDataType)
            Dim strValue As String = Translate(PropText(objAction, "VARIABLEVALUE"))
            With mobjSession.Project.Variables
                If .VariableExists(strName) Then
                    ' An existing variable is kept unchanged, and True returned, unless
                    ' REPLACEVARIABLE is set; replacing deletes it and adds it afresh.
                    If Not PropFlag(objAction, "REPLACEVARIABLE") Then Return True
                    .DeleteVariable(strName)
                End If
                Return .AddVariableByName(strName, venmType, strValue, PropText(objAction, "VARIABLEDESCRIPTION"))
            End With
        End Function

        ''' <summary>Clear Variable / Delete Variable: all variables, the ones named (VARIABLE_1, VARIABLE_2 ...) or all but those.</summary>
        Private Function ClearOrDeleteVariables(ByVal objAction As FTScriptProject.CAction) As Boolean
            ' Delete Variable reads DELETEVARIABLETYPE and Clear Variable reads CLEARVARIABLETYPE;
            ' both default to 1.
            Dim blnDelete As Boolean = objAction.ActionType = FOXEnum.genmAction.actDeleteVariable
            Dim intType As Integer = PropNumber(objAction, If(blnDelete, "DELETEVARIABLETYPE", "CLEARVARIABLETYPE"), 1)
            Dim lstNamed As New List(Of String)
            Dim lstTargets As New List(Of String)
            ' The names are read from VARIABLE_1 upward and stop at the first missing number, so
            ' VARIABLE_1 and VARIABLE_3 yield only the first. They are upper-cased so matching
            ' ignores case.
            Do While objAction.ExtProp.PropertyExists("VARIABLE_" & (lstNamed.Count + 1))
                lstNamed.Add(VariableName(PropText(objAction, "VARIABLE_" & (lstNamed.Count + 1))).ToUpper)
            Loop
            With mobjSession.Project.Variables
                ' The targets are gathered before acting because deleting inside this index loop
                ' would shrink the collection under the fixed upper bound.
                For intIndex As Integer = 1 To .Count
                    Dim strName As String = .Variable(intIndex).Name
                    ' 1: all; 2: the ones named; 3: all but those.
                    If intType = 1 OrElse (intType = 2) = lstNamed.Contains(strName.ToUpper) Then lstTargets.Add(strName)
                Next
                For Each strName In lstTargets
                    If blnDelete Then .DeleteVariable(strName) Else .ClearVariable(strName)
                Next
            End With
            ' The method reports success even when no variable matched.
            Return True
        End Function

        ''' <summary>Opens the action's data file as the data source, as the items view's "open data" does (a named table, or the only one).</summary>
        Private Function OpenData(ByVal objAction As FTScriptProject.CAction, ByRef strError As String) As Boolean
            ' The importer shares the session's data engine, so a successful open leaves the data
            ' file open on mobjSession.DataEng for the record actions.
            Dim objImport As New FOXControls.CImport With {.Session = mobjSession, .DataEng = mobjSession.DataEng, .CurrentUser = mobjSession.CurrentUser, .Diag = mobjSession.Diag}
            ' The handler must be attached before OpenDatabase, because errors come back only
            ' through this event.
            AddHandler objImport.SessionError, AddressOf Import_SessionError
            ' The message is reset so a message left from an earlier open is not reported for this
            ' one.
            mstrImportError = String.Empty
            Try
                ' A Return inside Try still runs the Finally block, so the handler is removed on
                ' success, failure and exception alike.
                If objImport.OpenDatabase(Translate(PropText(objAction, "SOURCEPATH")), mobjSession.MainForm, Translate(PropText(objAction, "TABLENAME"))) Then Return True
            Finally
                RemoveHandler objImport.SessionError, AddressOf Import_SessionError
            End Try
            ' strError gets the last event message, which stays empty if OpenDatabase failed
            ' without raising one.
            strError = mstrImportError
            Return False
        End Function

        ''' <summary>
        ''' Filled by Import_SessionError only while OpenData has the handler attached.
        ''' </summary>
        Private mstrImportError As String

        ''' <summary>
        ''' Only the message is kept, and a later event overwrites an earlier one; the title, number
        ''' and flags are ignored.
        ''' </summary>
        Private Sub Import_SessionError(ByVal strMsg As String, ByRef strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)
            mstrImportError = strMsg
        End Sub

        ''' <summary>The record actions on the open data source: close, go to, mark, unmark, set and clear fields.</summary>
        Private Function RecordAction(ByVal objAction As FTScriptProject.CAction, ByRef strError As String) As Boolean
            Dim objData As JalriRel.CEngine_Database = mobjSession.DataEng
            ' The pointer is read once, before any move, so every case works from the record that
            ' was current when the action began.
            Dim intCurrent As Integer = objData.CurRecPtr
            Dim intStart As Integer
            Dim intEnd As Integer

            Select Case objAction.ActionType
                Case FOXEnum.genmAction.actCloseData
                    ' The path is read before the database is closed so the file can still be
                    ' deleted afterwards.
                    Dim strFile As String = objData.DatabasePath
                    ' The current record is marked before closing, since afterwards there is no
                    ' open data to mark.
                    If PropFlag(objAction, "MARKCURRENTRECORD") Then objData.MarkRecords(intCurrent)
                    objData.CloseDatabase(True)
                    If PropFlag(objAction, "DELETEFILE") Then mobjSession.FTWin32Helper.DeleteFile(strFile)
                    Return True

                Case FOXEnum.genmAction.actGoToRecord
                    ' First, Last and Specific keep a step of 0, so the loop below runs once and
                    ' the record is checked only for range.
                    Dim intStep As Integer = 0
                    Dim blnSkip As Boolean = PropFlag(objAction, "SKIPRECORD")
                    Dim blnWantMarked As Boolean = Not PropFlag(objAction, "SKIPRECORDMARKED")
                    If PropFlag(objAction, "MARKRECORD") Then objData.MarkRecords(intCurrent)
                    ' RECORD defaults to 3; that and any value other than the four named ones step
                    ' forward from the current record.
                    Select Case CType(PropNumber(objAction, "RECORD", 3), FOXEnum.genmGoToRecRecord)
                        Case FOXEnum.genmGoToRecRecord.FirstRec : intStart = 1
                        Case FOXEnum.genmGoToRecRecord.LastRec : intStart = objData.RecordCount
                        ' A specific record is read by Val, so "abc" gives 0 and fails the range
                        ' check below.
                        Case FOXEnum.genmGoToRecRecord.SpecificRec : intStart = CInt(Val(Translate(PropText(objAction, "SPECIFICRECORD"))))
                        Case FOXEnum.genmGoToRecRecord.PrevRec : intStart = intCurrent : intStep = -1
                        Case Else : intStart = intCurrent : intStep = 1
                    End Select
                    Do
                        ' Adding a step of 0 leaves a First, Last or Specific target unchanged.
                        intStart += intStep
                        If intStart < 1 OrElse intStart > objData.RecordCount Then
                            ' With 6 records and record 5 current, Next with a non-matching record
                            ' 6 steps to 7 and reports "There is no record after record 5 to go
                            ' to."; Specific "0" reports "There is no record 0 to go to."
                            strError = "There is no record " & If(intStep = 0, CStr(intStart), If(intStep > 0, "after ", "before ") & "record " & intCurrent) & " to go to."
                            Return False
                        End If
                        objData.MoveTo(intStart, True, False)
                    Loop While intStep <> 0 AndAlso blnSkip AndAlso IsRecordTurnedOff() <> blnWantMarked
                    Return True

                Case FOXEnum.genmAction.actMarkRecord, FOXEnum.genmAction.actUnmarkRecord
                    ' The prefix both selects the START and END range properties and decides
                    ' between marking and unmarking below.
                    Dim strPrefix As String = If(objAction.ActionType = FOXEnum.genmAction.actMarkRecord, "MARKRECORD", "UNMARKRECORD")
                    ' TARGETRECORD defaults to All Records, which goes to Case Else with start 0
                    ' and end 0.
                    Select Case CType(PropNumber(objAction, "TARGETRECORD", FOXEnum.genmTargetRecord.AllRecords), FOXEnum.genmTargetRecord)
                        Case FOXEnum.genmTargetRecord.CurrentRecord : intStart = intCurrent
                        Case FOXEnum.genmTargetRecord.PreviousRecord : intStart = intCurrent - 1
                        ' Previous and Next are not checked against the current record here; the
                        ' range test below rejects a result past either end.
                        Case FOXEnum.genmTargetRecord.NextRecord : intStart = intCurrent + 1
                        Case FOXEnum.genmTargetRecord.SpecificRecord : intStart = CInt(Val(Translate(PropText(objAction, "SPECIFICRECORD"))))
                        Case FOXEnum.genmTargetRecord.RecordRange
                            intStart = CInt(Val(Translate(PropText(objAction, strPrefix & "STARTRECORD"))))
                            intEnd = CInt(Val(Translate(PropText(objAction, strPrefix & "ENDRECORD"))))
                        Case Else : intStart = 0
                    End Select
                    ' intEnd is 0 except for a range, so only a range end beyond the record count
                    ' can trip the second test.
                    If intStart < 0 OrElse intStart > objData.RecordCount OrElse intEnd > objData.RecordCount Then
                        strError = "There is no record " & If(intEnd > objData.RecordCount, intEnd, intStart) & "."
                        Return False
                    End If
                    ' Zero also arrives from Previous on record 1 or a specific value of 0; it
                    ' passes only when the target is All Records.
                    If intStart = 0 AndAlso CType(PropNumber(objAction, "TARGETRECORD", 4), FOXEnum.genmTargetRecord) <> FOXEnum.genmTargetRecord.AllRecords Then
                        strError = "There is no record 0."
                        Return False
                    End If
                    If strPrefix = "MARKRECORD" Then objData.MarkRecords(intStart, intEnd) Else objData.UnmarkRecords(intStart, intEnd)
                    ' The current record is restored after marking; Math.Max keeps the target at 1
                    ' or above when the pointer was 0.
                    objData.MoveTo(Math.Max(1, intCurrent), True, False)
                    Return True

                Case FOXEnum.genmAction.actSetField
                    Dim strField As String = VariableName(PropText(objAction, "FIELD"), "[!")
                    ' A missing field sets the run's action error with the field name and leaves
                    ' strError unset.
                    If Not objData.FieldExists(strField) Then
                        mobjRunSettings.Error_Action.SetError(FOXEnum.genmActionErrorType.FieldNotExist, MethodBase.GetCurrentMethod(), strField)
                        Return False
                    End If
                    ' The value is translated before being stored, and the result of SetFieldVal
                    ' is the action's result.
                    Return objData.SetFieldVal(strField, Translate(PropText(objAction, "VALUE")), True)

                Case Else ' Clear Field
                    Dim lstNamed As New List(Of String)
                    ' Field names are read from FIELD_1 upward until the first missing number and
                    ' upper-cased for case-insensitive matching.
                    Do While objAction.ExtProp.PropertyExists("FIELD_" & (lstNamed.Count + 1))
                        lstNamed.Add(VariableName(PropText(objAction, "FIELD_" & (lstNamed.Count + 1)), "[!").ToUpper)
                    Loop
                    ' TARGETFIELD defaults to 1; any value other than All or Specific Records
                    ' clears only the current record.
                    Select Case CType(PropNumber(objAction, "TARGETFIELD", 1), FOXEnum.genmClearFieldTargetRecord)
                        Case FOXEnum.genmClearFieldTargetRecord.genmClearFieldTargetRecord_ALL : intStart = 1 : intEnd = objData.RecordCount
                        Case FOXEnum.genmClearFieldTargetRecord.genmClearFieldTargetRecord_SPECIFIC_RECORDS
                            ' The specific start and end are read by Val and passed on without a
                            ' range check here.
                            intStart = CInt(Val(Translate(PropText(objAction, "STARTRECORD"))))
                            intEnd = CInt(Val(Translate(PropText(objAction, "ENDRECORD"))))
                        Case Else : intStart = intCurrent : intEnd = intCurrent
                    End Select
                    Dim intType As Integer = PropNumber(objAction, "FIELDTYPE", 1)
                    ' Field indexes run from 0, unlike the record numbers, which start at 1.
                    For intIndex As Integer = 0 To objData.FieldCount - 1
                        Dim strField As String = objData.FieldName(intIndex)
                        ' The data source's own fields (record number, on/off, log text) are not the user's.
                        If {"ADDED", "RECORDNMBR", "LOGTEXT"}.Contains(strField.ToUpper) Then Continue For
                        ' 1: all fields; 2: the ones named; 3: all but those.
                        If intType = 1 OrElse (intType = 2) = lstNamed.Contains(strField.ToUpper) Then objData.ClearField(strField, intStart, intEnd)
                    Next
                    ' As for marking, the record that was current is moved to again, with a floor
                    ' of 1.
                    objData.MoveTo(Math.Max(1, intCurrent), True, False)
                    Return True
            End Select
        End Function

        ''' <summary>Write Data File / Clear Data File: each of the botflow's data files named (TEMPLATENAMES, joined by ||).</summary>
        Private Function WriteOrClearDataFiles(ByVal objAction As FTScriptProject.CAction, ByRef strError As String) As Boolean
            ' Empty entries are dropped and names are trimmed for the lookup, so "A || B" gives
            ' the templates A and B; the error message shows the untrimmed name.
            For Each strName In PropText(objAction, "TEMPLATENAMES").Split({"||"}, StringSplitOptions.RemoveEmptyEntries)
                Dim objTemplate As JalriRel.CFileTemplate = mobjSession.Project.FileTemplates(strName.Trim)
                If objTemplate Is Nothing Then
                    strError = "There is no data file named " & strName
                    Return False
                End If
                ' The session core is set on each template before it is cleared or written.
                objTemplate.Core = mobjSession.Core
                If objAction.ActionType = FOXEnum.genmAction.actClearDataFile Then
                    If Not objTemplate.Clear() Then strError = "Unable to clear the data file."
                ElseIf Not objTemplate.WriteEntry("", Translate(PropText(objAction, "MESSAGETYPE")), Translate(PropText(objAction, "CUSTOMMESSAGE")), strError) Then
                    If strError = "" Then strError = "Unable to write to the data file."
                End If
                ' A non-empty strError after a step ends the loop with False; templates handled
                ' before that step keep their changes.
                If strError <> "" Then Return False
            Next
            Return True
        End Function
#End Region

#Region "Files and folders"
        ''' <summary>The actions on a file or folder (FILENAME), to a destination (FILEDESTINATION, FILEOVERWRITE) where they have one.</summary>
        Private Function FileAction(ByVal objAction As FTScriptProject.CAction, ByRef strError As String) As Boolean
            Dim objHelper As FTWin32.CWin32Helper = mobjSession.FTWin32Helper
            ' All three properties are read for every kind, even those that use no destination.
            Dim strFile As String = Translate(PropText(objAction, "FILENAME"))
            Dim strDestination As String = Translate(PropText(objAction, "FILEDESTINATION"))
            Dim blnOverwrite As Boolean = PropFlag(objAction, "FILEOVERWRITE")

            Select Case objAction.ActionType
                Case FOXEnum.genmAction.actCopyFile, FOXEnum.genmAction.actMoveFile, FOXEnum.genmAction.actRenameFile, FOXEnum.genmAction.actFileExists
                    ' The file kinds all require the source to exist first, so File Exists returns
                    ' True only past this check and False with a message otherwise.
                    If Not objHelper.FileExists(strFile, True, False) Then Return Missing("file", strFile, strError)
                    Select Case objAction.ActionType
                        Case FOXEnum.genmAction.actCopyFile
                            ' DestinationPath places the file inside the destination when that
                            ' names a folder.
                            strDestination = DestinationPath(strFile, strDestination)
                            If objHelper.CopyFile(strFile, strDestination, blnOverwrite) Then Return True
                        Case FOXEnum.genmAction.actMoveFile
                            strDestination = DestinationPath(strFile, strDestination)
                            ' File.Move fails when the destination exists, so with overwrite the
                            ' old file is deleted first; without overwrite an existing destination
                            ' falls through to the error below.
                            If blnOverwrite OrElse Not File.Exists(strDestination) Then
                                If blnOverwrite Then objHelper.DeleteFile(strDestination)
                                File.Move(strFile, strDestination)
                                Return True
                            End If
                        Case FOXEnum.genmAction.actRenameFile
                            ' Only the file-name part of the destination is used, so
                            ' "C:\x\new.txt" renames the file to "new.txt" where it is.
                            strDestination = Path.GetFileName(strDestination)
                            If objHelper.RenameFile(strFile, strDestination) Then Return True
                        Case Else
                            Return True
                    End Select
                    ' This message names the destination, not the source, for a failed copy, move
                    ' or rename.
                    strError = "The file could not be written:" & vbCrLf & vbCrLf & strDestination
                    Return False

                Case FOXEnum.genmAction.actCopyFolder, FOXEnum.genmAction.actMoveFolder, FOXEnum.genmAction.actRenameFolder, FOXEnum.genmAction.actFolderExists
                    ' The folder kinds all require the source folder to exist; Folder Exists
                    ' matches no case below and so returns True after this check.
                    If Not objHelper.DirectoryExists(strFile) Then Return Missing("folder", strFile, strError)
                    Select Case objAction.ActionType
                        Case FOXEnum.genmAction.actCopyFolder
                            ' These FileSystem calls report failure by throwing, not by a return
                            ' value, so an error here leaves this method as an exception.
                            FileIO.FileSystem.CopyDirectory(strFile, DestinationPath(strFile, strDestination), blnOverwrite)
                        Case FOXEnum.genmAction.actMoveFolder
                            FileIO.FileSystem.MoveDirectory(strFile, DestinationPath(strFile, strDestination), blnOverwrite)
                        Case FOXEnum.genmAction.actRenameFolder
                            ' Trailing separators are trimmed before taking the last segment, so
                            ' "D:\new\" renames the folder to "new".
                            FileIO.FileSystem.RenameDirectory(strFile, Path.GetFileName(strDestination.TrimEnd("/"c, "\"c)))
                    End Select
                    Return True

                Case FOXEnum.genmAction.actCreateFolder
                    ' The helper may fill strError itself; the generic message is used only when
                    ' it did not.
                    If objHelper.CreateFolderPath(strFile, strError) Then Return True
                    If strError = "" Then strError = "The folder could not be created:" & vbCrLf & vbCrLf & strFile
                    Return False

                Case FOXEnum.genmAction.actDeleteFile, FOXEnum.genmAction.actDeleteFolder
                    ' Each test pairs the kind with its helper, so only the matching delete runs
                    ' and a failed one falls to the shared message.
                    If objAction.ActionType = FOXEnum.genmAction.actDeleteFile AndAlso objHelper.DeleteFile(strFile) Then Return True
                    If objAction.ActionType = FOXEnum.genmAction.actDeleteFolder AndAlso objHelper.DeleteFolder(strFile) Then Return True
                    strError = "The item could not be deleted:" & vbCrLf & vbCrLf & strFile
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' Always returns False, so callers can return its result directly after it sets strError.
        ''' </summary>
        Private Shared Function Missing(ByVal strKind As String, ByVal strPath As String, ByRef strError As String) As Boolean
            strError = "The specified " & strKind & " does not exist or is inaccessible:" & vbCrLf & vbCrLf & strPath
            Return False
        End Function

        ''' <summary>Where an item goes: into the destination when that is a folder (or ends in a separator), else to the destination itself.</summary>
        Private Shared Function DestinationPath(ByVal strSource As String, ByVal strDestination As String) As String
            ' A destination that exists as a folder or ends in either separator is treated as a
            ' folder even when it does not exist yet.
            If Directory.Exists(strDestination) OrElse strDestination.EndsWith("/") OrElse strDestination.EndsWith("\") Then
                ' The source is trimmed so a folder source like "C:\a\data\" yields "data":
                ' destination "D:\out\" gives "D:\out\data", while "D:\out\new.txt", not a folder,
                ' is returned as it is.
                Return Path.Combine(strDestination, Path.GetFileName(strSource.TrimEnd("/"c, "\"c)))
            End If
            Return strDestination
        End Function

        ''' <summary>Waits (TIMING: none, 3 seconds, CUSTOMWAITTIME seconds or for ever) for a file or folder to appear or disappear (WAITTYPE).</summary>
        Private Function WaitForItem(ByVal objAction As FTScriptProject.CAction, ByRef strError As String) As Boolean
            Dim blnFile As Boolean = objAction.ActionType = FOXEnum.genmAction.actWaitForFile
            Dim strPath As String = Translate(PropText(objAction, If(blnFile, "TARGETFILEPATH", "TARGETFOLDER")))
            ' WAITTYPE defaults to 1; every value except WaitToDisappear waits for the item to
            ' appear.
            Dim blnAppear As Boolean = PropNumber(objAction, "WAITTYPE", 1) <> FOXEnum.genmWaitForFileWaitType.WaitToDisappear
            Dim dblSeconds As Double
            ' TIMING defaults to StandardWait, which with any unlisted value takes the 3-second
            ' Case Else.
            Select Case CType(PropNumber(objAction, "TIMING", FOXEnum.genmTiming.StandardWait), FOXEnum.genmTiming)
                Case FOXEnum.genmTiming.NoWait : dblSeconds = 0
                ' Val reads the custom time, so "2.5" waits two and a half seconds and non-numeric
                ' text gives 0.
                Case FOXEnum.genmTiming.CustomWait : dblSeconds = Val(Translate(PropText(objAction, "CUSTOMWAITTIME")))
                ' Double.MaxValue is never reached by the elapsed time, so this waits until the
                ' item changes or the run is stopped or paused.
                Case FOXEnum.genmTiming.WaitIndefinitely : dblSeconds = Double.MaxValue
                Case Else : dblSeconds = 3
            End Select
            Dim objClock As Stopwatch = Stopwatch.StartNew()
            ' The condition is tested before any timeout check, so an item already in the wanted
            ' state returns True at once, even with no wait; with no wait and the wrong state the
            ' first check times out.
            Do Until If(blnFile, File.Exists(strPath), Directory.Exists(strPath)) = blnAppear
                If objClock.Elapsed.TotalSeconds >= dblSeconds Then
                    strError = "Timed out waiting for the " & If(blnFile, "file", "folder") & " to " & If(blnAppear, "appear:", "disappear:") & vbCrLf & vbCrLf & strPath
                    Return False
                End If
                ' The loop polls about every 100 ms through PumpFor.
                Call PumpFor(100)
                ' A stop or pause ends the wait with True, not with a timeout error.
                If RunState = FOXEnum.genmRunState.genmRunStateStopped OrElse RunState = FOXEnum.genmRunState.genmRunState_Pause Then Return True
            Loop
            Return True
        End Function

        ''' <summary>Zip: a file or a folder (UNCOMPRESSEDPATH) into ZIPFILENAME; Unzip: ZIPFILENAME into the folder UNCOMPRESSEDPATH.</summary>
        Private Function ZipOrUnzip(ByVal objAction As FTScriptProject.CAction, ByRef strError As String) As Boolean
            Dim objHelper As FTWin32.CWin32Helper = mobjSession.FTWin32Helper
            Dim strZip As String = Translate(PropText(objAction, "ZIPFILENAME"))
            Dim strPath As String = Translate(PropText(objAction, "UNCOMPRESSEDPATH"))
            ' DUPLICATESMODE defaults to Replace; overwriting is on only when ZIPOVERWRITEMODE
            ' equals Overwrite, and its default is 0.
            Dim venmDuplicates As FOXEnum.genmZipDuplicatesMode = CType(PropNumber(objAction, "DUPLICATESMODE", FOXEnum.genmZipDuplicatesMode.Replace), FOXEnum.genmZipDuplicatesMode)
            Dim blnOverwrite As Boolean = PropNumber(objAction, "ZIPOVERWRITEMODE", 0) = FOXEnum.genmZipOverwriteMode.Overwrite
            Dim venmResult As FOXEnum.genmZipUnzipErrorCode

            If objAction.ActionType = FOXEnum.genmAction.actUnzip Then
                ' Unzip needs the zip file to exist; the target folder is passed to the helper
                ' unchecked.
                If Not objHelper.FileExists(strZip, True, False) Then Return Missing("file", strZip, strError)
                venmResult = CType(objHelper.UnzipAllFiles(strZip, strPath, venmDuplicates), FOXEnum.genmZipUnzipErrorCode)
            ElseIf objHelper.DirectoryExists(strPath) Then
                ' A folder is zipped by its path with the separator at its end.
                venmResult = CType(objHelper.ZipDirectory(strZip, strPath.TrimEnd("/"c, "\"c) & Path.DirectorySeparatorChar, blnOverwrite, venmDuplicates), FOXEnum.genmZipUnzipErrorCode)
            ElseIf objHelper.FileExists(strPath, True, False) Then
                venmResult = CType(objHelper.ZipFile(strZip, strPath, blnOverwrite, venmDuplicates), FOXEnum.genmZipUnzipErrorCode)
            Else
                ' A path that is neither a folder nor a file fails before any zip call is made.
                Return Missing("file or folder", strPath, strError)
            End If
            ' The helper's number is cast to the error-code enum; anything but Success fails with
            ' that code's name, or its number when it has no name, in the message.
            If venmResult = FOXEnum.genmZipUnzipErrorCode.Success Then Return True
            strError = If(objAction.ActionType = FOXEnum.genmAction.actUnzip, "Unzip", "Zip") & " failed (" & venmResult.ToString & "): " & strZip
            Return False
        End Function
#End Region

#Region "Lists"
        ''' <summary>Makes a list (replacing one of that name) of files and folders, or of a CSV, fixed-width or text file's lines.</summary>
        Private Function CreateList(ByVal objAction As FTScriptProject.CAction, ByRef strError As String) As Boolean
            ' The new list stays outside the project until the end, so any failure before that
            ' leaves an existing list of the same name untouched.
            Dim objList As New JalriRel.CLookupList With {.Name = Translate(PropText(objAction, "LISTNAME")),
                                                          .ListType = CType(PropNumber(objAction, "LISTTYPE", FOXEnum.genmListType.FilesFolders), FOXEnum.genmListType)}
            Dim lstColumns As New List(Of String)
            Dim lstRows As New List(Of String())
            Dim strFile As String

            Select Case objList.ListType
                Case FOXEnum.genmListType.FilesFolders
                    Dim strFolder As String = Translate(PropText(objAction, "PARENTFOLDER"))
                    Dim objItems As New JalriRel.CFileFolderItems
                    If Not mobjSession.FTWin32Helper.DirectoryExists(strFolder) Then Return Missing("folder", strFolder, strError)
                    ' The subfolder depth is passed only when LIMITSUBFOLDERDEPTH is set, and the
                    ' file filter only when FILTERFILES is set; otherwise 0 and "" are passed. A
                    ' failure returns False with strError as the call left it.
                    If Not New JalriRel.CGeneric_FilesFolders With {.Diagnostics = mobjSession.Diag}.GetFileFolderItemList(strFolder, objItems,
                            CType(PropNumber(objAction, "ITEMSTORETRIEVE", FOXEnum.genmFileFolderItemListType.FilesOnly), FOXEnum.genmFileFolderItemListType), strError,
                            PropFlag(objAction, "INCLUDESUBFOLDERS"), If(PropFlag(objAction, "LIMITSUBFOLDERDEPTH"), PropNumber(objAction, "SUBFOLDERDEPTH", 0), 0),
                            PropFlag(objAction, "INCLUDEHIDDENITEMS"), PropFlag(objAction, "INCLUDESYSTEMITEMS"),
                            If(PropFlag(objAction, "FILTERFILES"), Translate(PropText(objAction, "FILEFILTER")), ""), PropFlag(objAction, "IGNOREINACCESSIBLEFOLDERS")) Then Return False
                    ' The columns the "Current Item" special items read.
                    lstColumns.AddRange({"Item No", "Name", "Full Path"})
                    For intIndex As Integer = 1 To objItems.Count
                        ' Item numbers run from 1 in the order the items came back, and the name
                        ' is the bare name joined to the extension.
                        lstRows.Add({CStr(intIndex), objItems.File(intIndex).FileNameOnly & objItems.File(intIndex).FileExt, objItems.File(intIndex).FullPath})
                    Next
                Case FOXEnum.genmListType.CSVFile
                    strFile = Translate(PropText(objAction, "CSVFILEPATH"))
                    If Not File.Exists(strFile) Then Return Missing("file", strFile, strError)
                    ' The first line names the columns.
                    Using objParser As New FileIO.TextFieldParser(strFile) With {.Delimiters = {","}, .HasFieldsEnclosedInQuotes = True}
                        ' An empty file gives a list with no columns and no rows; quoted fields
                        ' may contain commas.
                        If Not objParser.EndOfData Then lstColumns.AddRange(objParser.ReadFields())
                        Do Until objParser.EndOfData
                            lstRows.Add(objParser.ReadFields())
                        Loop
                    End Using
                Case Else
                    ' A text or fixed-width file: one row a line.
                    strFile = Translate(PropText(objAction, If(objList.ListType = FOXEnum.genmListType.TextFile, "TEXTFILEPATH", "FIXEDWIDTHFILEPATH")))
                    If Not File.Exists(strFile) Then Return Missing("file", strFile, strError)
                    lstColumns.Add("Text")
                    ' Fixed-width lines are not split into fields; each whole line is one value in
                    ' the "Text" column.
                    lstRows.AddRange(File.ReadAllLines(strFile).Select(Function(s) New String() {s}))
            End Select

            For intColumn As Integer = 1 To lstColumns.Count
                ' Columns are added with orders from 1 in the order they were gathered.
                objList.Columns.AddLookupListColByObject(New JalriRel.CLookupListCol With {.ColumnName = lstColumns(intColumn - 1), .ColumnOrder = intColumn})
            Next
            ' The record set is sized before any value is stored, with rows and columns both
            ' counted from 1.
            objList.InitializeRecordset(lstColumns.Count, lstRows.Count)
            For intRow As Integer = 1 To lstRows.Count
                ' A row with more fields than there are columns is cut to fit, and a shorter row
                ' leaves its remaining cells unset.
                For intColumn As Integer = 1 To Math.Min(lstColumns.Count, lstRows(intRow - 1).Length)
                    objList.StoreValue(intRow, intColumn, lstRows(intRow - 1)(intColumn - 1))
                Next
            Next
            With mobjSession.Project.LookupLists
                ' The old list is deleted only now, just before adding the new one, whose add
                ' result is the action's result.
                If .LookupListExists(objList.Name) Then .DeleteLookupList(objList.Name)
                Return .AddLookupListByObject(objList)
            End With
        End Function
#End Region

#Region "Loops"
        ''' <summary>Go To Loop / Previous Loop / Repeat Loop: the enclosing loop goes on at another pass (past its last pass: after the loop).</summary>
        Private Function GoToLoop(ByVal objAction As FTScriptProject.CAction, ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer, ByRef intJumpTo As Integer) As Boolean
            Dim intStart As Integer = EnclosingLoopStart(objTask, intLine)
            ' With no enclosing loop, or no tracker for it, the action does nothing and still
            ' returns True.
            If intStart = 0 Then Return True
            Dim objTracker As FTScriptProject.CLoopTracker = TrackerFor(objTask.Action(intStart))
            If objTracker Is Nothing Then Return True
            ' A zero or negative increment is taken as 1, so the arithmetic below always moves by
            ' a positive step.
            Dim intStep As Integer = If(objTracker.Increment > 0, objTracker.Increment, 1)
            ' LOOPGOTOVALUE is read by Val, so non-numeric text gives 0 and a jump of 0 passes.
            Dim intValue As Integer = CInt(Val(Translate(PropText(objAction, "LOOPGOTOVALUE"))))
            Dim intPass As Integer = objTracker.Iteration

            ' Repeat Loop changes no pass in this Select, so it runs the current pass again.
            Select Case objAction.ActionType
                Case FOXEnum.genmAction.actPreviousLoop : intPass -= intStep
                Case FOXEnum.genmAction.actGoToLoop
                    Select Case CType(PropNumber(objAction, "LOOPGOTOTYPE", 0), FOXEnum.genmLoopGoToType)
                        Case FOXEnum.genmLoopGoToType.First : intPass = objTracker.Start
                        Case FOXEnum.genmLoopGoToType.Last : intPass = objTracker.TotalIterations
                        Case FOXEnum.genmLoopGoToType.Previous : intPass -= intStep
                        Case FOXEnum.genmLoopGoToType.Next : intPass += intStep
                        Case FOXEnum.genmLoopGoToType.JumpForward : intPass += intValue * intStep
                        Case FOXEnum.genmLoopGoToType.JumpBack : intPass -= intValue * intStep
                        Case FOXEnum.genmLoopGoToType.Specific : intPass = intValue
                    End Select
            End Select
            ' A pass beyond the last, unless the loop is infinite, leaves the loop through
            ' ExitLoop: at pass 9 of 10 with a step of 2, Next gives 11 and exits.
            If Not objTracker.IsInfinite AndAlso intPass > objTracker.TotalIterations Then
                Call ExitLoop(objTask, intLine, intJumpTo)
                Return True
            End If
            ' The pass is floored at the loop's start, so from pass 5 with start 1 and step 2,
            ' Jump Back by 3 gives -1 and becomes 1.
            objTracker.Iteration = Math.Max(objTracker.Start, intPass)
            ' Execution resumes at the first action inside the loop, not at the loop's own action.
            intJumpTo = intStart + 1
            Return True
        End Function
#End Region

#Region "Properties"
        Private Shared Function PropNumber(ByVal objAction As FTScriptProject.CAction, ByVal strName As String, ByVal intDefault As Integer) As Integer
            ' The property is read as text, with the default as the fallback value, before the
            ' numeric test.
            Dim strValue As String = CStr(PropValue(objAction, strName, intDefault))
            ' Text that is not numeric gives the default; "2.6" passes IsNumeric, and CInt rounds
            ' its Val result to 3.
            Return If(IsNumeric(strValue), CInt(Val(strValue)), intDefault)
        End Function
#End Region

    End Class

End Namespace
