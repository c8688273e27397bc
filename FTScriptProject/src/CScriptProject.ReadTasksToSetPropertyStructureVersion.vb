' Loads a script project's tasks and variables from a DAO database into the in-memory task group
' and variable collection, and edits per-action settings such as breakpoints and connection
' letters. ReadTasks reads one group's Tasks rows, falls back to the STARTUP flag when TASK_TYPE
' is not usable, optionally calls ReadActions for each task, and adds each task to the group's
' collection. ReadVariables walks five typed variable tables in a fixed order and merges
' continuation rows through ConstructExtendedVariable. The setters touch the shared mobjDirty flag
' only when a value really changes. Errors go to On Error labels, where listed error numbers end
' the read quietly or are skipped, and other errors are traced and raised as FTError.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DAO
Imports GalvoTra
Imports FTCollection.CCollection
Imports MiraRex.MiraRex
Imports JalriRel.CProperties
Imports JalriRel.CScriptProjectCore


Partial Public Class CScriptProject

#Region "Class Private Variables"

#End Region

#Region "Class Public Variables"

    ''' <summary>
    ''' Raised only by SetActionBreakpoint, with the caller's action pointer and the new value, and
    ''' only when the action's Breakpoint value actually changes.
    ''' </summary>
    Public Event BreakpointChanged As BreakpointChangedEventHandler

#End Region

#Region "Private Methods"

    ''' <remarks>
    ''' called from:
    ''' CScriptProject: Read Project
    ''' </remarks>
    Private Function ReadTasks(ByRef objScriptProjectDB As DAO.Database, ByRef objTaskGroup As CTaskGroup, Optional ByVal blnReadActions As Boolean = True) As Boolean

        ' The result stays False unless the loop finishes, so an empty group also returns False
        ' even though nothing failed.
        ReadTasks = False

        Dim rsRecordset As DAO.Recordset = Nothing
        Dim strSQL As String = String.Empty

        Dim objNewTask As CTask = Nothing
        Dim blnErrorTaskValue As Boolean

        On Error GoTo hError

        ' A missing database or group jumps to hExit and returns False; hFinish then runs under
        ' Resume Next, so touching the missing group's Tasks there raises nothing.
        If objScriptProjectDB Is Nothing Or objTaskGroup Is Nothing Then
            GoTo hExit
        End If

        ' Limits the read to rows belonging to this group, matched on its TaskGroupId.
        strSQL = "SELECT * FROM Tasks WHERE GROUP_ID = " & objTaskGroup.TaskGroupId

        rsRecordset = objScriptProjectDB.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)

        With rsRecordset

            ' An empty result adds no tasks, and the still-open recordset is closed in hExit.
            If mobjAccessDatabaseHelper.IsEmptyRecordset(rsRecordset) Then
            Else
                .MoveFirst()
                Do While Not .EOF

                    objNewTask = New CTask
                    ' Every task receives the project's own mobjDirty object rather than a
                    ' separate one.
                    objNewTask.Dirty = mobjDirty
                    objNewTask.TaskId = .Fields("TASK_ID").Value
                    objNewTask.GroupID = .Fields("GROUP_ID").Value

                    If IsDBNull(.Fields("TASK_NAME").Value) Then
                        objNewTask.TaskName = ""
                    Else
                        objNewTask.TaskName = Trim(.Fields("TASK_NAME").Value)
                    End If

                    ' This routine converts a databse that has the TYPE_TYPE Field to the new structure.
                    ' True means startup, False a normal Task
                    Dim blnNumericValue As Boolean = True

                    ' blnNumericValue starts as "column exists" and is cleared only for a null or
                    ' non-numeric value; the range check can only set it. For example, a numeric
                    ' TASK_TYPE outside Startup..Cursor keeps it True and falls to Regular below.
                    blnNumericValue = mobjAccessDatabaseHelper.FieldExistsInRecordset(rsRecordset, "TASK_TYPE")
                    If blnNumericValue Then
                        If IsDBNull(.Fields("TASK_TYPE").Value) Then
                            blnNumericValue = False
                        Else
                            If IsNumeric(.Fields("TASK_TYPE").Value) Then
                                Dim intValue As Integer = .Fields("TASK_TYPE").Value
                                If intValue >= GalvoTra.genmTaskType.Startup And intValue <= GalvoTra.genmTaskType.Cursor Then
                                    blnNumericValue = True
                                End If
                            Else
                                blnNumericValue = False
                            End If
                        End If
                    End If

                    If Not blnNumericValue Then
                        ' Fallback for rows without a usable TASK_TYPE: a true STARTUP value makes
                        ' a startup task, anything else a regular task.
                        If .Fields("STARTUP").Value Then
                            objNewTask.TaskType = GalvoTra.genmTaskType.Startup
                        Else
                            objNewTask.TaskType = GalvoTra.genmTaskType.Regular
                        End If
                    Else
                        ' Worked cases: TASK_TYPE equal to Startup gives Startup, equal to Cursor
                        ' gives Cursor, and any other number, including out-of-range ones, gives
                        ' Regular.
                        If CInt(.Fields("TASK_TYPE").Value) = GalvoTra.genmTaskType.Startup Then
                            objNewTask.TaskType = GalvoTra.genmTaskType.Startup
                        Else

                            If CInt(.Fields("TASK_TYPE").Value) = GalvoTra.genmTaskType.Cursor Then
                                objNewTask.TaskType = GalvoTra.genmTaskType.Cursor
                            Else
                                objNewTask.TaskType = GalvoTra.genmTaskType.Regular
                            End If
                        End If
                    End If

                    ' Not present in older databases; prevents runtime errors
                    On Error GoTo hNoErrorTaskField
                    ' Preset to True before the probe; if reading ISERRORTASK fails,
                    ' hNoErrorTaskField sets it to False and resumes at the following statement,
                    ' so the check below sees whether the read worked.
                    blnErrorTaskValue = True
                    ' The result is discarded; this line only triggers an error when the column is
                    ' missing or holds a null, which CBool cannot convert, so both cases end with
                    ' IsErrorTask False.
                    IsDBNull(CBool(.Fields("ISERRORTASK").Value))

                    If Not blnErrorTaskValue Then

                        objNewTask.IsErrorTask = False

                    Else

                        If IsDBNull(CBool(.Fields("ISERRORTASK").Value)) Then
                            objNewTask.IsErrorTask = False
                        Else

                            ' Only a true field value marks the task as an error task; every other
                            ' path leaves it False.
                            If .Fields("ISERRORTASK").Value Then
                                objNewTask.IsErrorTask = True
                            Else
                                objNewTask.IsErrorTask = False
                            End If
                        End If

                    End If

                    objNewTask.IconID = .Fields("ICON_ID").Value
                    objNewTask.Version = .Fields("TASK_VER").Value

                    objNewTask.TaskDescription = .Fields("TASK_DESCRIPTION").Value
                    objNewTask.TaskGUID = .Fields("TASK_GUID").Value

                    ' With blnReadActions False the caller gets task headers only, and the trace
                    ' records which task's actions were skipped.
                    If blnReadActions Then
                        If Not IsNothing(mobjDiagnostics) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef Call to -> ReadActions(objScriptProjectDB, objNewTask)", 0, 0, False, genmTraceLineColor.Black, True, False)
                        Call ReadActions(objScriptProjectDB, objNewTask)
                        If Not IsNothing(mobjDiagnostics) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Call to -> ReadActions(objScriptProjectDB, objNewTask)", 0, 0, False, genmTraceLineColor.Black, True, False)
                    Else
                        If Not IsNothing(mobjDiagnostics) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "blnReadActions = False -> Do NOT read in the Task's Actions! -> Task Name = '" & objNewTask.TaskName & "'", 0, 0, False, genmTraceLineColor.Black, True, False)
                    End If

                    ' The task is added only after its actions are read, so the group's collection
                    ' receives a fully populated task.
                    objTaskGroup.Tasks.AddTaskObj(objNewTask, "", False)

                    ' Drops the local reference only; the task group's collection still holds the
                    ' task.
                    objNewTask = Nothing

                    .MoveNext()

                Loop

                ' Closed and cleared here so the cleanup in hExit does not close it a second time.
                .Close()
                rsRecordset = Nothing

                ' Reached only when at least one row existed and every row was processed.
                ReadTasks = True

            End If

        End With


' Shared exit for normal completion, the early return and handled errors; it closes the recordset
' if it is still open.
hExit:

        If Not rsRecordset Is Nothing Then
            rsRecordset.Close()
            rsRecordset = Nothing
        End If

        objNewTask = Nothing
        GoTo hFinish

' Handler used only by the ISERRORTASK probe: it records that the value could not be read and
' carries on at the statement after the failing one.
hNoErrorTaskField:

        On Error Resume Next
        blnErrorTaskValue = False
        Resume Next

' Runs on every exit path; if the group now has a startup task, that task is moved to its first
' action, and Resume Next covers a missing group or task.
hFinish:
        On Error Resume Next
        If Not objTaskGroup.Tasks.StartupTask Is Nothing Then
            objTaskGroup.Tasks.StartupTask.MoveFirst(True, True, genmActionSelection.None)
        End If

        Exit Function

hError:

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        ' Error numbers 3044, 3024 and 3078 end the read with False without raising; 3420 and 94
        ' are skipped by resuming at the next statement; any other error is traced and raised as
        ' FTError with a Script source before exiting.
        Select Case lngErrNumber
            Case 3044, 3024, 3078
                ReadTasks = False
                GoTo hExit
            Case 3420
                Resume Next
            Case 94
                Resume Next
            Case Else
                If Not IsNothing(mobjDiagnostics) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString(), (lngErrNumber), genmErrorSource.Script)
                GoTo hExit
        End Select

    End Function

#End Region

#Region "ReadVariablesFrom Database (MDB)"
    ''' <remarks>
    ''' called from:
    ''' CScriptProject: Read Project
    ''' </remarks>
    Private Function ReadVariables(ByRef objScriptProjectDB As DAO.Database) As Boolean
        ' Set to True only after all five tables are read; an early abort or a handled error
        ' leaves it False.
        ReadVariables = False

        Dim strSQL As String = String.Empty
        Dim strFrom As String = String.Empty
        Dim rsRecordset As DAO.Recordset = Nothing
        Dim objNewVar As JalriRel.CVariable = Nothing
        Dim strVarNameNext As String = String.Empty

        On Error GoTo hError

        ' With no collection to fill, the read stops at once, and hExit then skips
        ' TriggerLoadComplete because the collection is missing.
        If mobjVariables Is Nothing Then

            If Not IsNothing(mobjDiagnostics) Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.Black)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjVariables Is Nothing -> Abort reading in Variables!", 0, 0, False, genmTraceLineColor.Black, True, False)
                    mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.Black)
                End If
            End If

            GoTo hExit

        End If

        ' The tables are read in the order Str, Lng, Dbl, Date, Bln; the same index picks the data
        ' type below, so both Select Case blocks must stay in step.
        For i As Integer = 1 To 5

            Select Case i
                Case 1
                    strFrom = "Variables_Str"
                Case 2
                    strFrom = "Variables_Lng"
                Case 3
                    strFrom = "Variables_Dbl"
                Case 4
                    strFrom = "Variables_Date"
                Case 5
                    strFrom = "Variables_Bln"
            End Select

            strSQL = "SELECT * FROM " & strFrom

            rsRecordset = objScriptProjectDB.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)

            With rsRecordset

                ' An empty table is skipped and the next table is opened.
                If mobjAccessDatabaseHelper.IsEmptyRecordset(rsRecordset) Then
                Else
                    .MoveFirst()
                    Do While Not .EOF

                        objNewVar = New JalriRel.CVariable
                        Select Case i
                            Case 1
                                objNewVar.DataType = genmVariableDataType.Text
                            Case 2
                                objNewVar.DataType = genmVariableDataType.Numeric
                            Case 3
                                objNewVar.DataType = genmVariableDataType.Double
                            Case 4
                                objNewVar.DataType = genmVariableDataType.DateVar
                            Case 5
                                objNewVar.DataType = genmVariableDataType.Boolean
                        End Select

                        If IsDBNull(.Fields("VAR_NAME").Value) Then
                            objNewVar.Name = ""
                        Else
                            objNewVar.Name = .Fields("VAR_NAME").Value
                        End If

                        If IsDBNull(.Fields("VAR_DESC").Value) Then
                            objNewVar.Description = ""
                        Else
                            objNewVar.Description = .Fields("VAR_DESC").Value
                        End If

                        If IsDBNull(.Fields("VAR_NOTE").Value) Then
                            objNewVar.Note = ""
                        Else
                            objNewVar.Note = .Fields("VAR_NOTE").Value
                        End If

                        If IsDBNull(.Fields("VALUE").Value) Then
                            ' A null value is stored as an empty string whatever the variable's
                            ' data type.
                            objNewVar.SetValue("", True)
                        Else
                            objNewVar.SetValue(.Fields("VALUE").Value, True)
                        End If

                        ' The cursor moves before the variable is stored so the following row can
                        ' be checked as a continuation; this is the loop's only MoveNext on the
                        ' ordinary path.
                        .MoveNext()

                        If Not .EOF Then
                            If IsDBNull(.Fields("VAR_NAME").Value) Then
                                strVarNameNext = ""
                            Else
                                strVarNameNext = DirectCast(.Fields("VAR_NAME").Value, String)
                            End If
                            ' When the next row continues the current variable, the same open
                            ' recordset is handed to ConstructExtendedVariable, so the position it
                            ' leaves the cursor at is where this loop resumes.
                            If Me.IsPartOfExtendedVariable(strVarNameNext) Then
                                If Not IsNothing(mobjDiagnostics) Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Variable '" & strVarNameNext & "' has an extended value to be added to '" & objNewVar.Name & "'.", 0, 0, False, genmTraceLineColor.Black, True, False)
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef call to ConstructExtendedVariable() '" & objNewVar.Name & "' has " & "[" & Len(objNewVar.Value) & "]" & " chars.", 0, 0, False, genmTraceLineColor.Black, True, False)
                                    End If
                                End If

                                Me.ConstructExtendedVariable(rsRecordset, objNewVar.Name, objNewVar, 1)

                                ' After the merge the cursor may have reached the end of the
                                ' table, so the next name is read only while rows remain, and only
                                ' for tracing.
                                If Not .EOF Then
                                    If IsDBNull(.Fields("VAR_NAME").Value) Then
                                        strVarNameNext = ""
                                    Else
                                        strVarNameNext = DirectCast(.Fields("VAR_NAME").Value, String)
                                    End If
                                    If Not IsNothing(mobjDiagnostics) Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft call to ConstructExtendedVariable() '" & objNewVar.Name & "' the next varaible in the database is '" & strVarNameNext & "'.", 0, 0, False, genmTraceLineColor.Black, True, False)
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft call to ConstructExtendedVariable() '" & objNewVar.Name & "' has " & "[" & Len(objNewVar.Value) & "]" & " chars.", 0, 0, False, genmTraceLineColor.Black, True, False)
                                        End If
                                    End If
                                Else
                                    If Not IsNothing(mobjDiagnostics) Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This is the last record in the " & objNewVar.DataType.ToString() & " table of the database.", 0, 0, False, genmTraceLineColor.Black, True, False)
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft call to ConstructExtendedVariable() '" & objNewVar.Name & "] has " & "[" & Len(objNewVar.Value) & "]" & " chars.", 0, 0, False, genmTraceLineColor.Black, True, False)
                                        End If
                                    End If
                                End If

                                ' The merged variable is added once, carrying its combined value.
                                mobjVariables.AddVariableByObject(objNewVar)

                            Else
                                If Not IsNothing(mobjDiagnostics) Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "'" & objNewVar.Name & "' will be directly added to the collection, the value has " & "[" & Len(objNewVar.Value) & "]" & " chars.", 0, 0, False, genmTraceLineColor.Black, True, False)
                                    End If
                                End If
                                ' The next row is a separate variable, so this one is added
                                ' unchanged.
                                mobjVariables.AddVariableByObject(objNewVar)
                            End If
                        Else
                            If Not IsNothing(mobjDiagnostics) Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This is the last record in the " & objNewVar.DataType.ToString() & " table of the database.", 0, 0, False, genmTraceLineColor.Black, True, False)
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "'" & objNewVar.Name & "' will be directly added to the collection, the value has " & "[" & Len(objNewVar.Value) & "]" & " chars.", 0, 0, False, genmTraceLineColor.Black, True, False)
                                End If
                            End If
                            ' This was the table's last row, so nothing can follow it and the
                            ' variable is added as is.
                            mobjVariables.AddVariableByObject(objNewVar)
                        End If

                        ' Clears the local reference; the collection keeps the variable.
                        objNewVar = Nothing

                    Loop

                End If

            End With

            ' Each table's recordset is closed before the next one is opened, so at most one is
            ' open at a time.
            If Not rsRecordset Is Nothing Then
                rsRecordset.Close()
                rsRecordset = Nothing
            End If
        Next i

        ReadVariables = True

' Cleanup also runs after an abort or a handled error, so TriggerLoadComplete fires whenever the
' collection exists, even if loading stopped early.
hExit:

        If Not rsRecordset Is Nothing Then
            rsRecordset.Close()
            rsRecordset = Nothing
        End If
        On Error Resume Next
        objNewVar = Nothing
        If Not mobjVariables Is Nothing Then
            mobjVariables.TriggerLoadComplete()
        End If

        Exit Function

hError:

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        ' Same handling as ReadTasks, except that 3265 is also skipped by resuming at the next
        ' statement.
        Select Case lngErrNumber
            Case 3044, 3024, 3078
                ReadVariables = False
                GoTo hExit
            Case 3265
                Resume Next
            Case 3420
                Resume Next
            Case 94
                Resume Next
            Case Else
                If Not IsNothing(mobjDiagnostics) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString(), (lngErrNumber), genmErrorSource.Script)
                GoTo hExit
        End Select

    End Function

#End Region

#Region "Action Settings"

    ''' <summary>
    ''' Returns True when a valid SetTrue, SetFalse or Toggle request is applied, even if the value
    ''' was already set. A missing action returns False silently, and a cursor task shows a message
    ''' and returns False. Example: Toggle on an action whose Breakpoint is True sets False, raises
    ''' BreakpointChanged(intActionPtr, False) and marks the project dirty.
    ''' </summary>
    Public Function SetActionBreakpoint(ByRef objAction As CAction, ByVal intActionPtr As Integer, ByVal venmActionBlnValue As GalvoTra.genmActionBlnValue) As Boolean

        On Error GoTo hError

        Dim blnSuccess As Boolean = False

        If objAction Is Nothing Then
        ElseIf CurrentTask.TaskType = GalvoTra.genmTaskType.Cursor Then
            MsgBox("Breakpoints cannot be used in a mouse sequence.", MsgBoxStyle.Exclamation, "Breakpoint")
        Else
            Dim blnNewValue As Boolean
            Select Case venmActionBlnValue
                Case GalvoTra.genmActionBlnValue.SetTrue
                    blnNewValue = True
                Case GalvoTra.genmActionBlnValue.SetFalse
                    blnNewValue = False
                Case GalvoTra.genmActionBlnValue.Toggle
                    blnNewValue = Not objAction.Breakpoint
                Case Else
                    ' An unlisted request value leaves the action untouched and returns False.
                    GoTo hExit
            End Select

            ' Only a real change raises the event and marks the project dirty; an unchanged value
            ' still counts as success.
            If objAction.Breakpoint <> blnNewValue Then
                objAction.Breakpoint = blnNewValue
                RaiseEvent BreakpointChanged(intActionPtr, blnNewValue)
                mobjDirty.Dirty = True
            End If

            blnSuccess = True
        End If

hExit:

        On Error Resume Next
        SetActionBreakpoint = blnSuccess

        Exit Function

' Errors are only traced, and execution resumes at the next statement, so the result depends on
' whether blnSuccess was reached.
hError:

        If Not IsNothing(mobjDiagnostics) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString() & "'", 0, 0, False, genmTraceLineColor.Black, True, False)
        Resume Next

    End Function

    ''' <summary>
    ''' Acts only on Hllapi actions, storing the new ID in the HLLAPI_LETTER extended property;
    ''' actions of other technologies are left alone.
    ''' </summary>
    Private Sub SetActionEmulatorConnectionID(ByRef objAction As CAction, ByVal strNewEmulatorConnectionID As String)

        On Error GoTo hError

        Dim strCurrentID As String

        If objAction.TargetTechnology = GalvoTra.genmTechnology.Hllapi Then
            strCurrentID = objAction.ExtProp.Value("HLLAPI_LETTER")
            ' A plain string compare: an equal ID writes nothing and leaves the dirty flag as it
            ' was.
            If strCurrentID <> strNewEmulatorConnectionID Then
                objAction.ExtProp.SetValue("HLLAPI_LETTER", strNewEmulatorConnectionID, True)
                mobjDirty.Dirty = True
            End If
        End If

        Exit Sub

hError:

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not IsNothing(mobjDiagnostics) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        ' Errors are traced and skipped, so a failure leaves the action unchanged without
        ' informing the caller.
        Resume Next

    End Sub

    ''' <summary>
    ''' Same pattern as the emulator setter, but for Ftp actions and the FTP_LETTER property.
    ''' </summary>
    Private Sub SetActionFtpConnectionID(ByRef objAction As CAction, ByVal strNewFtpConnectionID As String)

        On Error GoTo hError

        Dim strCurrentID As String

        If objAction.TargetTechnology = GalvoTra.genmTechnology.Ftp Then
            strCurrentID = objAction.ExtProp.Value("FTP_LETTER")
            If strCurrentID <> strNewFtpConnectionID Then
                objAction.ExtProp.SetValue("FTP_LETTER", strNewFtpConnectionID, True)
                mobjDirty.Dirty = True
            End If
        End If

        Exit Sub

hError:

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not IsNothing(mobjDiagnostics) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        ' Errors are traced and skipped; the caller gets no result to check.
        Resume Next

    End Sub

    ''' <summary>
    ''' Same pattern for Pdf actions and the PDF_LETTER property.
    ''' </summary>
    Private Sub SetActionPdfConnectionID(ByRef objAction As CAction, ByVal strConnectionID As String)

        On Error GoTo hError

        Dim strCurrentID As String

        If objAction.TargetTechnology = GalvoTra.genmTechnology.Pdf Then
            strCurrentID = objAction.ExtProp.Value("PDF_LETTER")
            If strCurrentID <> strConnectionID Then
                objAction.ExtProp.SetValue("PDF_LETTER", strConnectionID, True)
                mobjDirty.Dirty = True
            End If
        End If

        Exit Sub

hError:

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not IsNothing(mobjDiagnostics) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        ' Errors are traced and skipped, just as in the other connection setters.
        Resume Next

    End Sub

    ''' <summary>
    ''' Same pattern for Excel actions and the EXCELLETTER property, but errors are traced as a
    ''' plain item rather than as an error.
    ''' </summary>
    Private Sub SetActionWorkbookID(ByRef objAction As CAction, ByVal strNewWorkbookID As String)

        On Error GoTo hError

        If objAction.TargetTechnology = GalvoTra.genmTechnology.Excel Then
            Dim strCurrentID As String = objAction.ExtProp.Value("EXCELLETTER")
            If strCurrentID <> strNewWorkbookID Then
                objAction.ExtProp.SetValue("EXCELLETTER", strNewWorkbookID, True)
                mobjDirty.Dirty = True
            End If
        End If

        Exit Sub

hError:

        If Not IsNothing(mobjDiagnostics) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString() & "'", 0, 0, False, genmTraceLineColor.Black, True, False)
        Resume Next

    End Sub

    ''' <summary>
    ''' Stamps the project properties with the running version as Major.Minor.Revision; for example
    ''' 4, 2 and 17 give "4.2.17".
    ''' </summary>
    Private Sub SetPropertyStructureVersion()

        On Error GoTo hError

        mobjProjectProperties.SetValue("PROPERTYSTRUCTUREVERSION", mobjFTWin32.VersionMajor & "." & mobjFTWin32.VersionMinor & "." & mobjFTWin32.VersionRevision, False)

        On Error Resume Next

        Exit Sub

' Errors are read and then dropped without a trace, so a failed stamp leaves the property as it
' was.
hError:

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        Resume Next

    End Sub

#End Region

End Class
