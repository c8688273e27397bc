' These private methods save project objects into the Access project database at
' mstrFullScriptProjectPath through DAO: lookup lists, PDF connections, project properties, tasks,
' task groups and variables. Most of them first call CreateProjectTables unless told not to, open
' the database through mobjAccessDatabaseHelper, look for an existing row by its name key and
' either edit it or add a new one, then close what they opened. All share one error pattern: some
' DAO error numbers resume at the next statement, some jump straight to cleanup, and all others
' are traced through mobjDiagnostics and raised as the FTError event. WriteTaskGroup hands back
' the group ID through its ByRef argument, and that ID is the kind of value WriteTask takes as
' intTaskGroupID.
Imports System.Reflection

Imports GalvoTra

Partial Public Class CScriptProject
    ' ### ComClass ###

#Region "Writing Methods"

    ''' <summary>
    ''' Saves or updates the LookupLists row matched by list name. It then replaces the list's
    ''' column definitions in LookupListCols and writes every cell of RowsRecordset into
    ''' LookupListColValues, keyed by a 1-based row and column position. It returns False when the
    ''' list is Nothing, the tables cannot be created or the database cannot be opened.
    ''' </summary>
    Private Function WriteLookupList(ByRef objLookupList As JalriRel.CLookupList, Optional blnVerifyTables As Boolean = True) As Boolean
        Dim objDaoDatabase As DAO.Database = Nothing
        Dim objDaoLookupListsRS As DAO.Recordset = Nothing
        Dim objDaoValuesRs As DAO.Recordset = Nothing
        Dim strSql As String = String.Empty
        Dim blnCdbTablesExist As Boolean
        Dim lngErrNumber As Integer
        Dim strErrDesc As String

        On Error GoTo ErrorHandler

        WriteLookupList = False
        If objLookupList Is Nothing Then Exit Function

        'open database
        If blnVerifyTables Then
            ' Passing False skips this check. A False result from CreateProjectTables ends the
            ' function with result False before any database is opened.
            blnCdbTablesExist = CreateProjectTables(mstrFullScriptProjectPath)
            If Not blnCdbTablesExist Then Exit Function
        End If
        ' The database is opened for this call only and is closed again in CleanUp.
        objDaoDatabase = mobjAccessDatabaseHelper.OpenAccessDatabase(mstrFullScriptProjectPath,, False, "", True)
        If objDaoDatabase Is Nothing Then Exit Function

        With objLookupList
            Dim lngListID As Integer
            Dim lngListColumnID As Integer
            Dim i As Integer
            Dim j As Integer
            Dim lngRowCount As Integer
            Dim strValue As String = String.Empty

            'check if lookuplist exists
            strSql = "SELECT * FROM LookupLists WHERE ListName = '" & mobjAccessDatabaseHelper.FormatForSQL(objLookupList.Name) & "'"
            ' A dynaset recordset is used because the code edits or adds rows through it.
            objDaoLookupListsRS = objDaoDatabase.OpenRecordset(strSql, DAO.RecordsetTypeEnum.dbOpenDynaset)
            With objDaoLookupListsRS
                ' If a row with this name exists, the current (first) matching row is edited;
                ' otherwise a new one is added. Either way the same four fields are written.
                If mobjAccessDatabaseHelper.IsEmptyRecordset(objDaoLookupListsRS) Then
                    'lookuplist doesnt exists
                    .AddNew()
                Else
                    'lookuplist exists
                    .Edit()
                End If

                .Fields("LISTNAME").Value = objLookupList.Name
                .Fields("DESCRIPTION").Value = objLookupList.Description
                .Fields("LISTGUID").Value = objLookupList.GUID
                .Fields("LISTTYPE").Value = CInt(objLookupList.ListType)

                ' ListID is read before Update. After Update on an added record, DAO returns the
                ' current record to where it was before AddNew, so reading it afterwards would not
                ' give the new row.
                lngListID = .Fields("ListID").Value
                .Update()
                .Close()
            End With

            'Clear LookupListColValues
            strSql = "SELECT ListColumnID FROM LookupListCols WHERE ListID = " & lngListID
            ' The column-ID query is nested as a subquery, so this selects the values of every old
            ' column of this list. It must run before the LookupListCols rows are deleted below;
            ' otherwise the subquery would find no columns and the old values would stay behind.
            strSql = "SELECT * FROM LookupListColValues WHERE ListColumnID IN (" & strSql & ")"
            ' objDaoValuesRs stays open after the delete loop and is reused further down to add
            ' the new value rows.
            objDaoValuesRs = objDaoDatabase.OpenRecordset(strSql, DAO.RecordsetTypeEnum.dbOpenDynaset)
            With objDaoValuesRs
                ' On an empty recordset BOF and EOF are both true, so MoveFirst is skipped and the
                ' loop body never runs.
                If Not .BOF Then .MoveFirst()
                Do Until .EOF
                    .Delete()
                    .MoveNext()
                Loop
            End With

            'Neu Eintragen
            strSql = "SELECT * FROM LookupListCols WHERE ListID = " & lngListID
            ' The same variable is reused for the LookupListCols rows of this list. The
            ' LookupLists recordset was already closed above.
            objDaoLookupListsRS = objDaoDatabase.OpenRecordset(strSql, DAO.RecordsetTypeEnum.dbOpenDynaset)
            With objDaoLookupListsRS
                If Not .BOF Then .MoveFirst()
                ' All old column rows are deleted first. New ones are then added through this same
                ' recordset.
                Do Until .EOF
                    .Delete()
                    .MoveNext()
                Loop

                ' Columns is read 1-based, and i also selects field i - 1 of RowsRecordset. The
                ' order of Columns must therefore match the field order of the rows recordset; for
                ' example, column 2 takes its values from Fields(1).
                For i = 1 To objLookupList.Columns.Count
                    .AddNew()
                    .Fields("LISTID").Value = lngListID
                    .Fields("COLUMNNAME").Value = objLookupList.Columns.Column(i).ColumnName
                    .Fields("COLUMNORDER").Value = objLookupList.Columns.Column(i).ColumnOrder
                    .Fields("COLUMNWIDTHINTWIPS").Value = objLookupList.Columns.Column(i).ColumnWidthInTwips
                    .Fields("EXCEPTIONVALUE").Value = objLookupList.Columns.Column(i).ExceptionValue
                    .Fields("ISHIDDEN").Value = objLookupList.Columns.Column(i).IsHidden
                    ' The new column ID is read before Update for the same reason as ListID. The
                    ' value rows written below need it as their foreign key.
                    lngListColumnID = .Fields("ListColumnID").Value

                    .Update()

                    ' The row loop sits inside the column loop, so all rows are written once per
                    ' column. Three columns and four rows give twelve value rows.
                    If objLookupList.RowsRecordset IsNot Nothing Then
                        If Not mobjAccessDatabaseHelper.IsEmptyADORecordset(objLookupList.RowsRecordset) Then
                            ' The recordset is moved to its last row before RecordCount is read.
                            If Not objLookupList.RowsRecordset.EOF Then objLookupList.RowsRecordset.MoveLast()
                            lngRowCount = objLookupList.RowsRecordset.RecordCount
                            For j = 1 To lngRowCount
                                objDaoValuesRs.AddNew()

                                With objLookupList.RowsRecordset
                                    ' Each cell is found again from the first row. MoveFirst plus
                                    ' Move(j - 1) reaches row j, so j = 1 stays on the first row
                                    ' and j = 3 moves two rows on. The last row is reached with
                                    ' MoveLast instead.
                                    If j < lngRowCount Then
                                        If Not .BOF Then .MoveFirst()
                                        .Move(j - 1)
                                    Else
                                        .MoveLast()
                                    End If
                                    ' Fields is zero-based, hence i - 1 for the 1-based column
                                    ' index.
                                    strValue = CStr(.Fields(i - 1).Value)
                                End With

                                With objDaoValuesRs
                                    .Fields("TheValue").Value = strValue
                                    ' ValueRow and ValueColumn hold the 1-based positions j and i.
                                    .Fields("ValueRow").Value = j
                                    .Fields("ValueColumn").Value = i
                                    .Fields("ListColumnID").Value = lngListColumnID

                                    .Update()
                                End With
                            Next
                        End If
                    End If
                Next i

                .Close()
            End With

            ' Reached when both loops finish, or when the listed error numbers resumed past a
            ' failing statement.
            WriteLookupList = True
        End With

CleanUp:
        ' Errors are ignored here, so closing a recordset that was already closed above does not
        ' stop the rest of the cleanup.
        On Error Resume Next
        If objDaoLookupListsRS IsNot Nothing Then
            objDaoLookupListsRS.Close()
            objDaoLookupListsRS = Nothing
        End If
        If objDaoDatabase IsNot Nothing Then
            objDaoDatabase.Close()
            objDaoDatabase = Nothing
        End If
        Exit Function

ErrorHandler:
        ' Number and description are copied first so the trace call receives them.
        lngErrNumber = Err.Number
        strErrDesc = Err.Description
        ' Codes 94, 3021 and 3420 continue at the next statement. Codes 3024, 3044 and 3078 jump
        ' to cleanup without tracing or an event. Every other code is traced and reported.
        Select Case lngErrNumber
            Case 94
                Resume Next
            Case 3021
                Resume Next
            Case 3024, 3044, 3078
                GoTo CleanUp
            Case 3420
                Resume Next
            Case Else
                ' The trace entry is written only when a diagnostics object exists and its tracing
                ' is switched on.
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, strErrDesc)
                End If

                ' The error is reported to listeners through FTError with the method name, so the
                ' caller gets it as an event rather than as an exception.
                RaiseEvent FTError(Err.Description, MethodInfo.GetCurrentMethod.ToString, lngErrNumber, vbExclamation)
        End Select
        ' Control does not return to the failing line. The result keeps whatever it held, which is
        ' False unless the success assignment had already run.
        GoTo CleanUp
    End Function


    ''' <summary>
    ''' Saves or updates the PDFConnections row whose LETTER matches the connection's Letter,
    ''' writing Letter, Note and PdfName. It returns False for a Nothing connection, missing tables
    ''' or an unopened database.
    ''' </summary>
    Private Function WritePDFConnection(ByRef objPdfConnection As ZallaVel.CPdfConnection, Optional blnVerifyTables As Boolean = True) As Boolean
        Dim objDaoDatabase As DAO.Database = Nothing
        Dim objDaoProjColRs As DAO.Recordset = Nothing
        Dim strSql As String = String.Empty
        Dim strSql2 As String = String.Empty
        Dim blnCdbTablesExist As Boolean
        Dim lngErrNumber As Integer
        Dim strErrDesc As String

        On Error GoTo ErrorHandler

        WritePDFConnection = False
        If objPdfConnection Is Nothing Then Exit Function

        'open database
        If blnVerifyTables Then
            blnCdbTablesExist = CreateProjectTables(mstrFullScriptProjectPath)
            If Not blnCdbTablesExist Then Exit Function
        End If
        objDaoDatabase = mobjAccessDatabaseHelper.OpenAccessDatabase(mstrFullScriptProjectPath,, False, "", True)
        If objDaoDatabase Is Nothing Then Exit Function

        'check if PDF connection exists
        strSql = "SELECT * FROM PDFConnections WHERE LETTER='" & mobjAccessDatabaseHelper.FormatForSQL(objPdfConnection.Letter) & "'"
        objDaoProjColRs = objDaoDatabase.OpenRecordset(strSql, DAO.RecordsetTypeEnum.dbOpenDynaset)
        With objDaoProjColRs
            If mobjAccessDatabaseHelper.IsEmptyRecordset(objDaoProjColRs) Then
                'PDF connection doesnt exists
                .AddNew()
            Else
                'PDF connection exists
                .Edit()
            End If

            .Fields("LETTER").Value = objPdfConnection.Letter
            .Fields("NOTE").Value = objPdfConnection.Note
            .Fields("PDFNAME").Value = objPdfConnection.PdfName

            .Update()
            ' The recordset is closed here and again in CleanUp. The second close fails silently
            ' under On Error Resume Next.
            .Close()
        End With

        WritePDFConnection = True

CleanUp:
        On Error Resume Next
        If objDaoProjColRs IsNot Nothing Then
            objDaoProjColRs.Close()
            objDaoProjColRs = Nothing
        End If
        If objDaoDatabase IsNot Nothing Then
            objDaoDatabase.Close()
            objDaoDatabase = Nothing
        End If
        Exit Function

ErrorHandler:
        lngErrNumber = Err.Number
        strErrDesc = Err.Description
        Select Case lngErrNumber
            Case 94
                Resume Next
            Case 3021
                Resume Next
            Case 3024, 3044, 3078
                GoTo CleanUp
            Case 3420
                Resume Next
            Case Else
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, strErrDesc)
                End If

                RaiseEvent FTError(Err.Description, MethodInfo.GetCurrentMethod.ToString, lngErrNumber, vbExclamation)
        End Select
        GoTo CleanUp
    End Function

    ''' <summary>
    ''' Stores a property value in ProjectProperties as 255-character pieces in rows named Name,
    ''' Name_1, Name_2 and so on. All pieces stored earlier for the name are deleted first.
    ''' </summary>
    Private Function WriteProjectProperty(ByRef objProperty As JalriRel.CProperty, Optional bVerifyTables As Boolean = True) As Boolean
        Dim objDaoDatabase As DAO.Database = Nothing
        Dim objDaoRs As DAO.Recordset = Nothing
        Dim strSql As String = String.Empty
        Dim blnProjectPropertiesTableExists As Boolean
        Dim lngErrNumber As Integer
        Dim strErrDesc As String

        On Error GoTo ErrorHandler

        WriteProjectProperty = False

        'open database
        If bVerifyTables Then
            blnProjectPropertiesTableExists = CreateProjectTables(mstrFullScriptProjectPath)
            If Not blnProjectPropertiesTableExists Then Exit Function
        End If

        objDaoDatabase = mobjAccessDatabaseHelper.OpenAccessDatabase(mstrFullScriptProjectPath,, False, "", True)
        If objDaoDatabase Is Nothing Then Exit Function

        'check in how many pieces the value has to be splited
        Dim i As Integer
        ' Probes Name, then Name_1, Name_2 and onward, deleting each one found, and stops at the
        ' first name with no rows. If Name, Name_1 and Name_2 exist, three names are cleared and
        ' the scan ends at Name_3. A gap in the numbering ends the scan early.
        Do
            If i = 0 Then
                strSql = "SELECT * FROM ProjectProperties " &
                     "WHERE PROPERTY_NAME = '" & mobjAccessDatabaseHelper.FormatForSQL(objProperty.Name) & "'"
            Else
                strSql = "SELECT * FROM ProjectProperties " &
                     "WHERE PROPERTY_NAME = '" & mobjAccessDatabaseHelper.FormatForSQL(objProperty.Name & "_" & i) & "'"
            End If
            objDaoRs = Nothing
            ' When the loop ends, objDaoRs holds the empty recordset of the first missing name.
            ' That open recordset is the one the AddNew calls below use to insert the new pieces.
            objDaoRs = objDaoDatabase.OpenRecordset(strSql, DAO.RecordsetTypeEnum.dbOpenDynaset)

            If Not mobjAccessDatabaseHelper.IsEmptyRecordset(objDaoRs) Then
                'loesche alle vorhanden eintraege zu diesem prop
                Do While Not objDaoRs.EOF
                    With objDaoRs
                        .Delete()
                        .MoveNext()
                    End With
                Loop
                i = i + 1
            Else
                Exit Do
            End If
        Loop

        Dim strRest As String
        strRest = objProperty.Value
        ' i restarts at 0 so the first piece gets the bare property name.
        i = 0
        Do
            With objDaoRs
                .AddNew()

                ' i = 0 gives no suffix; later pieces get "_1", "_2" and so on, matching the names
                ' the delete loop probes.
                .Fields("PROPERTY_NAME").Value = objProperty.Name & CStr(IIf(i = 0, "", "_" & i))
                ' A 600-character value is stored as Name holding characters 1 to 255, Name_1
                ' holding 256 to 510, and Name_2 holding 511 to 600. An empty value still writes
                ' one row with an empty VALUE.
                If Len(strRest) <= 255 Then
                    .Fields("VALUE").Value = strRest
                    strRest = ""
                    .Update()
                Else
                    .Fields("VALUE").Value = Left(strRest, 255)
                    ' Keeps everything after the first 255 characters as the remainder for the
                    ' next row.
                    strRest = Right(strRest, Len(strRest) - 255)
                    .Update()
                End If
            End With

            ' A value of exactly 255 characters leaves an empty remainder here, so it is written
            ' as a single row.
            If strRest <> "" Then
                i = i + 1
            Else
                Exit Do
            End If
        Loop

        WriteProjectProperty = True

CleanUp:
        On Error Resume Next
        If objDaoRs IsNot Nothing Then
            objDaoRs.Close()
            objDaoRs = Nothing
        End If
        If objDaoDatabase IsNot Nothing Then
            objDaoDatabase.Close()
            objDaoDatabase = Nothing
        End If
        Exit Function

ErrorHandler:
        lngErrNumber = Err.Number
        strErrDesc = Err.Description
        Select Case lngErrNumber
            Case 94
                Resume Next
            Case 3021
                Resume Next
            Case 3024, 3044, 3078
                GoTo CleanUp
            Case 3420
                Resume Next
            Case Else
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, strErrDesc)
                End If

                RaiseEvent FTError(Err.Description, MethodInfo.GetCurrentMethod.ToString, lngErrNumber, vbExclamation)
        End Select
        GoTo CleanUp
    End Function


    ''' <summary>
    ''' Saves or updates the Tasks row matched by task name, storing the group ID and task fields.
    ''' It then passes the task's ID and the still-open database to WriteActions, and the function
    ''' returns whatever WriteActions returns.
    ''' </summary>
    Private Function WriteTask(ByRef objTask As CTask, intTaskGroupID As Integer,
                               Optional bVerifyTables As Boolean = True) As Boolean
        Dim objDaoDatabase As DAO.Database = Nothing
        Dim objDaoTaskRs As DAO.Recordset = Nothing
        Dim objDaoActionRs As DAO.Recordset = Nothing
        Dim objDaoArgumentRs As DAO.Recordset = Nothing
        Dim objDaoActionArgumentRs As DAO.Recordset = Nothing
        Dim objDaoTaskDescriptions As DAO.Recordset = Nothing
        Dim bCDBTablesExists As Boolean
        Dim lngTaskID As Integer
        Dim strSql As String = String.Empty
        Dim lngErrNumber As Integer
        Dim strErrDesc As String

        On Error GoTo ErrorHandler

        WriteTask = False

        ' Enter and exit traces pair up on the paths that end through CleanUp, where the exit
        ' trace is written.
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod)
        End If

        ' GoTo CleanUp is used rather than Exit Function so the exit trace is still written. The
        ' result stays False.
        If objTask Is Nothing Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "objTask Is Nothing -> Exit Function")
            End If
            GoTo CleanUp
        End If

        If bVerifyTables Then
            bCDBTablesExists = CreateProjectTables(mstrFullScriptProjectPath)
            If Not bCDBTablesExists Then Exit Function
        End If

        objDaoDatabase = mobjAccessDatabaseHelper.OpenAccessDatabase(mstrFullScriptProjectPath,, False, "", True)
        If objDaoDatabase Is Nothing Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "FAILED to Open Database (" & mstrFullScriptProjectPath & ") -> Exit Function!")
            End If
            GoTo CleanUp
        End If

        strSql = "SELECT * FROM Tasks WHERE TASK_NAME = '" & mobjAccessDatabaseHelper.FormatForSQL(objTask.TaskName) & "'"
        'OK, the recordset is ready, now take a look if there's
        'a record there
        objDaoTaskRs = objDaoDatabase.OpenRecordset(strSql, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Both branches write the same task fields. Only the add branch writes TASK_NAME, since in
        ' the edit branch that name is already the match key.
        With objDaoTaskRs
            'first check if an old file entry exists
            If Not mobjAccessDatabaseHelper.IsEmptyRecordset(objDaoTaskRs) Then
                'a very old program file entry already exists -> overwrite it
                .Edit()
                .Fields("GROUP_ID").Value = intTaskGroupID
                ' Startup is True only for tasks whose type is genmStart.
                .Fields("Startup").Value = CBool(IIf(objTask.TaskType = genmTaskType.genmStart,
                    True, False))
                .Fields("ICON_ID").Value = objTask.IconID
                .Fields("TASK_VER").Value = objTask.Version
                .Fields("TASK_DESCRIPTION").Value = objTask.TaskDescription
                .Fields("TASK_GUID").Value = objTask.TaskGUID
                ' The task type enum is stored as its text form.
                .Fields("TASK_TYPE").Value = CStr(objTask.TaskType)
                .Fields("ISERRORTASK").Value = objTask.IsErrorTask
                'now everything is in place, fire it to the
                'Table, let it sink in there
                .Update()
                ' After Update, the code moves back to the first matched row to read its TASK_ID.
                .MoveFirst()
                lngTaskID = .Fields("TASK_ID").Value
            Else
                'no existant record found for the given project
                'file description -> create a new one
                .AddNew()
                'write the project file entry
                lngTaskID = .Fields("TASK_ID").Value
                ' TASK_ID was read just above, right after AddNew and before Update, because after
                ' Update the current record no longer points at the added row.
                .Fields("GROUP_ID").Value = intTaskGroupID
                .Fields("TASK_NAME").Value = objTask.TaskName
                .Fields("Startup").Value = CBool(IIf(objTask.TaskType = genmTaskType.genmStart,
                    True, False))
                .Fields("ICON_ID").Value = objTask.IconID
                .Fields("TASK_VER").Value = objTask.Version
                .Fields("TASK_DESCRIPTION").Value = objTask.TaskDescription
                .Fields("TASK_GUID").Value = objTask.TaskGUID
                .Fields("TASK_TYPE").Value = CStr(objTask.TaskType)
                .Fields("ISERRORTASK").Value = objTask.IsErrorTask
                'now everything is in place, fire it to the
                'Table, let it sink in there
                .Update()
            End If
            .Close()
        End With

        ' The open database is passed on so WriteActions writes through the same connection. The
        ' database is closed in CleanUp only after WriteActions returns.
        WriteTask = WriteActions(objTask, lngTaskID, objDaoDatabase)

CleanUp:
        On Error Resume Next
        If objDaoActionRs IsNot Nothing Then
            objDaoActionRs.Close()
            objDaoActionRs = Nothing
        End If
        If objDaoArgumentRs IsNot Nothing Then
            objDaoArgumentRs.Close()
            objDaoArgumentRs = Nothing
        End If
        If objDaoActionArgumentRs IsNot Nothing Then
            objDaoActionArgumentRs.Close()
            objDaoActionArgumentRs = Nothing
        End If
        If objDaoTaskDescriptions IsNot Nothing Then
            objDaoTaskDescriptions.Close()
            objDaoTaskDescriptions = Nothing
        End If
        ' The Tasks recordset was already closed above. Closing it again here fails silently under
        ' On Error Resume Next.
        If objDaoTaskRs IsNot Nothing Then
            objDaoTaskRs.Close()
            objDaoTaskRs = Nothing
        End If
        If objDaoDatabase IsNot Nothing Then
            objDaoDatabase.Close()
            objDaoDatabase = Nothing
        End If

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod)
        End If
        Exit Function

ErrorHandler:
        lngErrNumber = Err.Number
        strErrDesc = Err.Description
        Select Case lngErrNumber
            Case 94
                Resume Next
            Case 3021
                Resume Next
            Case 3024, 3044, 3078
                GoTo CleanUp
            Case 3420
                Resume Next
            Case Else
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, strErrDesc)
                End If

                RaiseEvent FTError(Err.Description, MethodInfo.GetCurrentMethod.ToString, lngErrNumber, vbExclamation)
        End Select
        GoTo CleanUp
    End Function

    ''' <summary>
    ''' Saves or updates the TaskGroups row matched by group name and returns its GROUP_ID through
    ''' the ByRef intTaskGroupID. On the early-exit paths the argument keeps the value the caller
    ''' passed in.
    ''' </summary>
    Private Function WriteTaskGroup(ByRef objTaskGroup As CTaskGroup, ByRef intTaskGroupID As Integer,
                                    Optional bVerifyTables As Boolean = True) As Boolean
        Dim objDaoDatabase As DAO.Database = Nothing
        Dim objDaoRs As DAO.Recordset = Nothing
        Dim blnProjectFilesTableExists As Boolean
        Dim strSql As String = String.Empty
        Dim lngErrNumber As Integer
        Dim strErrDesc As String

        On Error GoTo ErrorHandler

        WriteTaskGroup = False

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod)
        End If

        If objTaskGroup Is Nothing Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "objTaskGroup Is Nothing -> Exit Function")
            End If
            GoTo CleanUp
        End If

        If bVerifyTables Then
            blnProjectFilesTableExists = CreateProjectTables(mstrFullScriptProjectPath)
            If Not blnProjectFilesTableExists Then Exit Function
        End If

        objDaoDatabase = mobjAccessDatabaseHelper.OpenAccessDatabase(mstrFullScriptProjectPath,, False, "", True)
        If objDaoDatabase Is Nothing Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "FAILED to Open Database (" & mstrFullScriptProjectPath & ") -> Exit Function!")
            End If
            GoTo CleanUp
        End If

        strSql = "SELECT * FROM TaskGroups WHERE GROUP_NAME = '" & mobjAccessDatabaseHelper.FormatForSQL(objTaskGroup.TaskGroupName) & "'"
        'OK, the recordset is ready, now take a look if there's
        'a record there
        objDaoRs = objDaoDatabase.OpenRecordset(strSql, DAO.RecordsetTypeEnum.dbOpenDynaset)
        With objDaoRs

            'first check if an old file entry exists
            If Not mobjAccessDatabaseHelper.IsEmptyRecordset(objDaoRs) Then
                'a very old program file entry already exists -> overwrite it
                .Edit()

                ' In the edit branch GROUP_NAME is left as it is because it is the match key. Only
                ' System, ICON_ID and GROUP_VER change.
                .Fields("System").Value = objTaskGroup.SystemGroup
                .Fields("ICON_ID").Value = objTaskGroup.IconID
                .Fields("GROUP_VER").Value = objTaskGroup.Version
                'now everything is in place, fire it to the
                'Table, let it sink in there
                .Update()
                .MoveFirst()
                ' The ID is read from the first matched row after the update.
                intTaskGroupID = CType(.Fields("GROUP_ID").Value, Integer)
            Else
                'no existant record found for the given project
                'file description -> create a new one
                .AddNew()
                'write the project file entry
                intTaskGroupID = CType(.Fields("GROUP_ID").Value, Integer)
                ' GROUP_ID was read just above, right after AddNew, before Update moves the
                ' current record away from the new row.
                .Fields("GROUP_NAME").Value = objTaskGroup.TaskGroupName
                .Fields("System").Value = objTaskGroup.SystemGroup
                .Fields("ICON_ID").Value = objTaskGroup.IconID
                .Fields("GROUP_VER").Value = objTaskGroup.Version
                'now everything is in place, fire it to the
                'Table, let it sink in there
                .Update()
            End If

            .Close()
        End With

        ' The result is True only after the row has been written. A failure that goes through the
        ' handler's cleanup branch leaves it False.
        WriteTaskGroup = True

CleanUp:
        On Error Resume Next
        If objDaoRs IsNot Nothing Then
            objDaoRs.Close()
            objDaoRs = Nothing
        End If

        If objDaoDatabase IsNot Nothing Then
            objDaoDatabase.Close()
            objDaoDatabase = Nothing
        End If

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod)
        End If
        Exit Function

ErrorHandler:
        lngErrNumber = Err.Number
        strErrDesc = Err.Description
        Select Case lngErrNumber
            Case 94
                Resume Next
            Case 3021
                Resume Next
            Case 3024, 3044, 3078
                GoTo CleanUp
            Case 3420
                Resume Next
            Case Else
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, strErrDesc)
                End If

                RaiseEvent FTError(Err.Description, MethodInfo.GetCurrentMethod.ToString, lngErrNumber, vbExclamation)
        End Select
        GoTo CleanUp
    End Function


    ''' <summary>
    ''' Writes a variable into one of five tables chosen by its data type, keyed by VAR_NAME. String
    ''' variables are written through WriteVariableString unless the privacy setting forbids saving
    ''' values.
    ''' </summary>
    Private Function WriteVariable(ByRef objVariable As JalriRel.CVariable, Optional blnVerifyTables As Boolean = True) As Boolean

        Dim objDaoDatabase As DAO.Database = Nothing
        Dim objDaoProjColRs As DAO.Recordset = Nothing

        Dim strSql As String = String.Empty
        Dim strDaoTableName As String = String.Empty

        Dim blnCdbTablesExist As Boolean
        Dim lngErrNumber As Integer
        Dim strErrDesc As String

        On Error GoTo ErrorHandler

        WriteVariable = False
        If objVariable Is Nothing Then Exit Function

        'open database
        If blnVerifyTables Then
            blnCdbTablesExist = CreateProjectTables(mstrFullScriptProjectPath)
            If Not blnCdbTablesExist Then Exit Function
        End If

        ' Only when saving variable values is allowed do string variables take this separate path
        ' through WriteVariableString. With the privacy setting on, strings fall through to the
        ' generic path below and store ValueCleared.
        If objVariable.DataType = GalvoTra.genmVariableDataType.tbCDBString And mblnLastPrivacySetting_DoNotSaveVars = False Then
            If objDaoProjColRs IsNot Nothing Then
                objDaoProjColRs = Nothing
            End If
            If objDaoDatabase IsNot Nothing Then
                objDaoDatabase = Nothing
            End If

            ' The result mirrors WriteVariableString. Exit Function skips CleanUp, which is
            ' harmless because nothing has been opened yet on this path.
            If WriteVariableString("Variables_Str", objVariable.Value, objVariable.Name, objVariable.Description, objVariable.Note, 1) Then
                WriteVariable = True
            Else
                WriteVariable = False
            End If
            Exit Function
        End If

        objDaoDatabase = mobjAccessDatabaseHelper.OpenAccessDatabase(mstrFullScriptProjectPath,, False, "", True)
        If objDaoDatabase Is Nothing Then Exit Function

        ' A data type outside these five cases leaves strDaoTableName empty. The query built below
        ' then fails, and that failure is handled in ErrorHandler.
        Select Case objVariable.DataType
            Case GalvoTra.genmVariableDataType.tbCDBString
                strDaoTableName = "Variables_Str"
            Case GalvoTra.genmVariableDataType.tbCDBLong
                strDaoTableName = "Variables_Lng"
            Case GalvoTra.genmVariableDataType.tbCDBDouble
                strDaoTableName = "Variables_Dbl"
            Case GalvoTra.genmVariableDataType.tbCDBDate
                strDaoTableName = "Variables_Date"
            Case GalvoTra.genmVariableDataType.tbCDBBoolean
                strDaoTableName = "Variables_Bln"
        End Select

        'check if variable exists
        strSql = "SELECT * FROM " & strDaoTableName & " WHERE VAR_NAME = '" & mobjAccessDatabaseHelper.FormatForSQL(objVariable.Name) & "'"
        objDaoProjColRs = objDaoDatabase.OpenRecordset(strSql, DAO.RecordsetTypeEnum.dbOpenDynaset)
        With objDaoProjColRs
            ' Note that the branches here are the reverse of the other methods: the existing row
            ' is edited when the recordset is not empty.
            If Not mobjAccessDatabaseHelper.IsEmptyRecordset(objDaoProjColRs) Then
                'variable exists
                .Edit()
            Else
                'variable doesnt exists
                .AddNew()
            End If

            .Fields("VAR_NAME").Value = objVariable.Name
            .Fields("VAR_DESC").Value = objVariable.Description
            .Fields("VAR_NOTE").Value = objVariable.Note

            ' When the privacy setting is on, ValueCleared is stored instead of the real value,
            ' while name, description and note are still saved.
            If mblnLastPrivacySetting_DoNotSaveVars Then
                .Fields("VALUE").Value = objVariable.ValueCleared
            Else
                .Fields("VALUE").Value = objVariable.Value
            End If

            ' VAR_LOCK is reset to False on every write, whether the row was added or edited.
            .Fields("VAR_LOCK").Value = False

            .Update()
            .Close()
        End With

        WriteVariable = True

CleanUp:
        On Error Resume Next
        If objDaoProjColRs IsNot Nothing Then
            objDaoProjColRs.Close()
            objDaoProjColRs = Nothing
        End If
        If objDaoDatabase IsNot Nothing Then
            objDaoDatabase.Close()
            objDaoDatabase = Nothing
        End If
        Exit Function

ErrorHandler:
        lngErrNumber = Err.Number
        strErrDesc = Err.Description
        Select Case lngErrNumber
            Case 94
                Resume Next
            Case 3021
                Resume Next
            Case 3024, 3044, 3078
                GoTo CleanUp
            Case 3420
                Resume Next
            Case Else
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, strErrDesc)
                End If

                RaiseEvent FTError(Err.Description, MethodInfo.GetCurrentMethod.ToString, lngErrNumber, vbExclamation)
        End Select
        GoTo CleanUp
    End Function

#End Region

End Class
