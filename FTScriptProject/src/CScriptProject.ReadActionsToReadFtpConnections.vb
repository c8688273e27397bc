' Loads a script project's stored pieces from an open DAO database into this class's objects: a
' task's actions, emulator, Excel and FTP connections, and file templates with their details. Each
' reader opens one recordset, walks it from first row to EOF, builds one object per row and hands
' it to the matching collection field, which must already exist or the reader traces a notice and
' returns False. ReadFileTemplates calls ReadFileTemplateDetails for each template row, and
' ReadExtendedString rebuilds a long detail value split across several numbered rows. Each Boolean
' reader starts its result at False and sets True only after its loop finishes, so an early exit
' or a handler that jumps to the exit label returns False.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.IO
Imports DAO
Imports GalvoTra
Imports EvlaRo
Imports JalriRel
Imports LansaVik
Imports ZenviZa
Imports ZenveRel
Imports FTEncryption
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.Runtime.CompilerServices


Partial Public Class CScriptProject

#Region " Public Events "
#End Region

    ''' <summary>
    ''' Reads the top-level actions of one task, builds each one through ReadAction and appends it
    ''' to objTask, returning True once the whole recordset has been walked. A Nothing database or
    ''' task returns False at once, without tracing and without raising FTError.
    ''' </summary>
    Private Function ReadActions(ByRef objScriptProjectDB As DAO.Database, ByRef objTask As CTask) As Boolean
        Dim rsActions As DAO.Recordset = Nothing
        Dim strActions As String = String.Empty

        Dim objAction As CAction = Nothing

        On Error GoTo ReadActions_dbErr

        ReadActions = False

        If objScriptProjectDB Is Nothing Or objTask Is Nothing Then
            Exit Function
        End If

        Dim objActionDefs As New FTScriptProject.CActionDefs

        'check for the new subaction fields by checking for the existence of a field called IS_SEQUENCE_SUBACTION
        If mobjAccessDatabaseHelper.FieldExists(objScriptProjectDB, "Actions", "IS_SEQUENCE_SUBACTION") Then
            ' When the IS_SEQUENCE_SUBACTION column exists, rows flagged as subactions are left
            ' out so that only top-level actions reach the task. Databases without the column have
            ' no such rows, so every action of the task is read. Ordering by ACTION_ID makes
            ' AddAction receive the actions in stored order.
            strActions = "SELECT * FROM Actions WHERE TASK_ID = " & objTask.TaskId & " AND IS_SEQUENCE_SUBACTION = 0 ORDER BY ACTION_ID ASC"
        Else
            strActions = "SELECT * FROM Actions WHERE TASK_ID = " & objTask.TaskId & " ORDER BY ACTION_ID ASC"
        End If

        rsActions = objScriptProjectDB.OpenRecordset(strActions)

        With rsActions
            ' The emptiness check comes before MoveFirst because calling MoveFirst on an empty DAO
            ' recordset raises an error; with no rows the method still returns True and adds
            ' nothing to the task.
            If Not mobjAccessDatabaseHelper.IsEmptyRecordset(rsActions) Then
                .MoveFirst()
                Do While Not .EOF
                    ' ReadAction builds the action from the current row of rsActions. A Nothing
                    ' result means that row is skipped and the loop goes on to the next one.
                    objAction = ReadAction(objScriptProjectDB, rsActions)
                    If Not objAction Is Nothing Then
                        objTask.AddAction(objAction, True, True)
                    Else
                        objAction = Nothing
                    End If

                    ' MoveNext runs for every row, including skipped ones, so the loop always
                    ' reaches EOF.
                    .MoveNext()
                Loop
            End If
            .Close()
        End With

        ReadActions = True
' Both the normal path and the handler's exit resumes pass through here, so the recordset is
' released on every way out.
ReadActions_dbExit:
        objAction = Nothing
        If Not (rsActions Is Nothing) Then
            rsActions.Close()
            rsActions = Nothing
        End If

        On Error Resume Next
        Exit Function

' Errors 3420 and 94 resume at the statement after the one that failed, so that single step is
' skipped and the loop carries on. The three not-found codes leave quietly with False. Any other
' error is traced in red when tracing is on, reported through FTError, and then the method exits
' with False.
ReadActions_dbErr:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        Select Case intErrorNumber
            Case 3420
                'Object Not Set or invalid property
                Resume Next
            Case 94 'Invalid use of null
                Resume Next
            Case 3024, 3044, 3078 'Can't find (file/path/tabe)
                ReadActions = False
                Resume ReadActions_dbExit
            Case Else
                If Not (mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Error_Red)
                End If
                ' Err.Description is read again here instead of using strErrorDescription, so the
                ' raised text and the traced text come from the same Err state.
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, intErrorNumber, 48)
                Resume ReadActions_dbExit
        End Select

        Exit Function


    End Function
    ''' <summary>
    ''' Fills mobjEmulatorConnections with one CEmulatorConnection per row of the
    ''' EmulatorConnections table, in recordset order.
    ''' </summary>
    Private Function ReadEmulatorConnections(ByRef objScriptProjectDB As DAO.Database) As Boolean
        Dim rsEmulatorConnections As DAO.Recordset = Nothing
        Dim strEmulatorConnections As String = String.Empty

        Dim objEmulatorConnection As CEmulatorConnection = Nothing

        On Error GoTo ReadEmulatorConnections_dbErr

        ReadEmulatorConnections = False

        ' Without a target collection there is nowhere to put the rows, so the method traces a
        ' framed notice in blue and returns False before touching the database.
        If mobjEmulatorConnections Is Nothing Then
            If Not (mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.Error_Blue)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjEmulatorConnections Is Nothing -> Abort reading in Emulator Connections!", 0, 0, False, genmTraceLineColor.Error_Blue, True, False)
                mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.Error_Blue)
            End If
            Exit Function
        End If

        strEmulatorConnections = "SELECT * FROM EmulatorConnections"

        rsEmulatorConnections = objScriptProjectDB.OpenRecordset(strEmulatorConnections)

        With rsEmulatorConnections
            If Not mobjAccessDatabaseHelper.IsEmptyRecordset(rsEmulatorConnections) Then
                .MoveFirst()
                Do While Not .EOF
                    objEmulatorConnection = New CEmulatorConnection
                    ' Each connection gets the class's diagnostics object and the emulator
                    ' definitions from mobjTargetHllapi before its fields are filled in.
                    objEmulatorConnection.Diagnostics = mobjDiagnostics
                    objEmulatorConnection.EmulatorDefs = mobjTargetHllapi.EmulatorDefs
                    objEmulatorConnection.Letter = CStr(rsEmulatorConnections.Fields("Letter").Value)
                    ' The stored numbers are cast straight to the enums, so any value in the
                    ' column is accepted without a range check.
                    objEmulatorConnection.EmulatorType = CType(rsEmulatorConnections.Fields("EMULATORTYPE").Value, genmEmulatorType)
                    objEmulatorConnection.HostType = CType(rsEmulatorConnections.Fields("HOSTTYPE").Value, genmHostType)
                    objEmulatorConnection.ShortName = CStr(rsEmulatorConnections.Fields("SHORTNAME").Value)
                    ' Only Note has a DBNull guard and falls back to an empty string. A null or
                    ' failing read in the other columns goes to the handler, which skips that
                    ' assignment and leaves the property at its default.
                    If Not IsDBNull(rsEmulatorConnections.Fields("Note").Value) Then
                        objEmulatorConnection.Note = CStr(rsEmulatorConnections.Fields("Note").Value)
                    Else
                        objEmulatorConnection.Note = ""
                    End If
                    ' The collection keeps the reference. Setting the local to Nothing afterwards
                    ' only makes the next row start with a new object.
                    mobjEmulatorConnections.AddEmulatorConnectionByObject(objEmulatorConnection)
                    .MoveNext()
                    objEmulatorConnection = Nothing
                Loop
            End If
            .Close()
        End With

        ReadEmulatorConnections = True
ReadEmulatorConnections_dbExit:
        If Not (rsEmulatorConnections Is Nothing) Then
            rsEmulatorConnections.Close()
            rsEmulatorConnections = Nothing
        End If
        On Error Resume Next
        objEmulatorConnection = Nothing
        Exit Function

ReadEmulatorConnections_dbErr:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        Select Case intErrorNumber
            ' Error 3265 also resumes at the next statement, so a column missing from an older
            ' table skips just that property instead of ending the load.
            Case 3265 'Item not found in collection
                Resume Next
            Case 3420
                'Object Not Set or invalid property
                Resume Next
            Case 94 'Invalid use of null
                Resume Next
            Case 3024, 3044, 3078 'Can't find (file/path/tabe)
                ReadEmulatorConnections = False
                Resume ReadEmulatorConnections_dbExit
            Case Else
                If Not (mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Error_Red)
                End If
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, intErrorNumber, 48)
                Resume ReadEmulatorConnections_dbExit
        End Select

        Exit Function


    End Function
    ''' <summary>
    ''' Fills mobjExcelConnections from the ExcelConnections table, one CExcelConnection per row,
    ''' then pushes the book and sheet lists onward.
    ''' </summary>
    Private Function ReadExcelConnections(ByRef objScriptProjectDB As DAO.Database) As Boolean
        Dim rsExcelConnections As DAO.Recordset = Nothing
        Dim strExcelConnections As String = String.Empty

        Dim objExcelConnection As CExcelConnection = Nothing

        On Error GoTo ReadExcelConnections_dbErr

        ReadExcelConnections = False

        ' A missing collection stops the load with a blue trace notice and a False result, before
        ' any query is run.
        If mobjExcelConnections Is Nothing Then
            If Not (mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.Error_Blue)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjExcelConnections Is Nothing -> Abort reading in Excel Connections!", 0, 0, False, genmTraceLineColor.Error_Blue, True, False)
                mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.Error_Blue)
            End If
            Exit Function
        End If

        strExcelConnections = "SELECT * FROM ExcelConnections"

        rsExcelConnections = objScriptProjectDB.OpenRecordset(strExcelConnections)

        With rsExcelConnections
            If Not mobjAccessDatabaseHelper.IsEmptyRecordset(rsExcelConnections) Then
                .MoveFirst()
                Do While Not .EOF
                    objExcelConnection = New CExcelConnection
                    ' LETTER and WORKBOOKNAME have no DBNull guard. NOTE falls back to an empty
                    ' string when it is null.
                    objExcelConnection.Letter = CStr(rsExcelConnections.Fields("LETTER").Value)
                    objExcelConnection.WorkbookName = CStr(rsExcelConnections.Fields("WORKBOOKNAME").Value)
                    If Not IsDBNull(rsExcelConnections.Fields("NOTE").Value) Then
                        objExcelConnection.Note = CStr(rsExcelConnections.Fields("NOTE").Value)
                    Else
                        objExcelConnection.Note = ""
                    End If
                    mobjExcelConnections.AddExcelConnectionByObject(objExcelConnection)
                    .MoveNext()
                    objExcelConnection = Nothing
                Loop
            End If
            .Close()
        End With

        'transfer the lists of Books and Sheets to the Code Module level
        mobjExcelConnections.SynchExcelReferences()

        ReadExcelConnections = True
ReadExcelConnections_dbExit:
        If Not (rsExcelConnections Is Nothing) Then
            rsExcelConnections.Close()
            rsExcelConnections = Nothing
        End If
        On Error Resume Next
        objExcelConnection = Nothing
        Exit Function

ReadExcelConnections_dbErr:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        Select Case intErrorNumber
            Case 3265 'Item not found in collection
                Resume Next
            Case 3420
                'Object Not Set or invalid property
                Resume Next
            Case 94 'Invalid use of null
                Resume Next
            Case 3024, 3044, 3078 'Can't find (file/path/tabe)
                ReadExcelConnections = False
                Resume ReadExcelConnections_dbExit
            Case Else
                If Not (mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Error_Red)
                End If
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, intErrorNumber, 48)
                Resume ReadExcelConnections_dbExit
        End Select

        Exit Function


    End Function
    ''' <summary>
    ''' Rebuilds a detail value that is stored in chunks under PROPERTY_NAME values of the form
    ''' name_index, choosing the ActionDetails table by venmActionDetailType. It returns Nothing
    ''' when the first chunk is missing or its VALUE is null.
    ''' </summary>
    Private Function ReadExtendedString(ByRef objScriptProjectDB As DAO.Database, ByVal intActionID As Integer, ByVal venmActionDetailType As genmActionDetailType, ByVal strPropertyName As String, ByVal intIndex As Integer) As String

        Dim strSQL As String = ""
        Dim rsActionDetails As DAO.Recordset = Nothing

        On Error GoTo ReadExtendedString_dbErr

        ReadExtendedString = Nothing

        If objScriptProjectDB Is Nothing Then
            Exit Function
        End If

        'ReadActionDetail wants us to increment intIndex for each call
        'so the original value in strPropertyName becomes the first part of it rather than the whole part
        Dim strPropertyNamePlusIndex As String = strPropertyName & "_" & CStr(intIndex)

        'read a little recursively
        Select Case venmActionDetailType
            ' Each detail type has its own table, told apart by the suffix Bln, Dbl, Lng, Str or
            ' Img. The name goes through FormatForSQL before it is placed inside the quoted
            ' literal.
            Case genmActionDetailType.Boolean
                strSQL = "SELECT * FROM ActionDetails_Bln WHERE ACTION_ID = " & intActionID & " AND PROPERTY_NAME = '" & mobjAccessDatabaseHelper.FormatForSQL(strPropertyNamePlusIndex) & "'"
            Case genmActionDetailType.Double
                strSQL = "SELECT * FROM ActionDetails_Dbl WHERE ACTION_ID = " & intActionID & " AND PROPERTY_NAME = '" & mobjAccessDatabaseHelper.FormatForSQL(strPropertyNamePlusIndex) & "'"
            Case genmActionDetailType.Long
                strSQL = "SELECT * FROM ActionDetails_Lng WHERE ACTION_ID = " & intActionID & " AND PROPERTY_NAME = '" & mobjAccessDatabaseHelper.FormatForSQL(strPropertyNamePlusIndex) & "'"
            Case genmActionDetailType.String
                strSQL = "SELECT * FROM ActionDetails_Str WHERE ACTION_ID = " & intActionID & " AND PROPERTY_NAME = '" & mobjAccessDatabaseHelper.FormatForSQL(strPropertyNamePlusIndex) & "'"
            Case genmActionDetailType.Image
                strSQL = "SELECT * FROM ActionDetails_Img WHERE ACTION_ID = " & intActionID & " AND PROPERTY_NAME = '" & mobjAccessDatabaseHelper.FormatForSQL(strPropertyNamePlusIndex) & "'"
            Case Else
        End Select

        rsActionDetails = objScriptProjectDB.OpenRecordset(strSQL)

        Dim strString As String

        ' An empty recordset or a null VALUE leaves the result at Nothing. For a continuation
        ' call, that makes the caller's concatenation add nothing.
        If Not mobjAccessDatabaseHelper.IsEmptyRecordset(rsActionDetails) Then
            If Not IsDBNull(rsActionDetails.Fields("VALUE").Value) Then

                strString = CStr(rsActionDetails.Fields("VALUE").Value)

                ' A chunk of 255 or more characters counts as full, so the next index is read and
                ' appended. For example, chunks of 255 and 90 characters give a 345-character
                ' result, with the second call stopping because 90 is not above 254. A full last
                ' chunk with no following row returns just that chunk, because the next call
                ' yields Nothing.
                If Len(strString) > 254 Then
                    ReadExtendedString = strString & ReadExtendedString(objScriptProjectDB, intActionID, venmActionDetailType, strPropertyName, intIndex + 1)
                Else
                    ReadExtendedString = strString
                End If
            End If

        End If
' The recordset is closed under Resume Next, so a failing Close cannot send control back into the
' handler.
ReadExtendedString_dbExit:
        On Error Resume Next
        If Not (rsActionDetails Is Nothing) Then
            rsActionDetails.Close()
            rsActionDetails = Nothing
        End If

        Exit Function

' Unlike the other readers, this handler only traces in blue and raises no FTError. The caller
' gets whatever result was set before the error, which is Nothing if the failure came before the
' assignment.
ReadExtendedString_dbErr:
        If Not (mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.Error_Blue, True, False)
        End If
        GoTo ReadExtendedString_dbExit
        Exit Function
    End Function
    ''' <summary>
    ''' Loads every row of the Templates table into mobjFileTemplates, reading each template's
    ''' details before the template is added.
    ''' </summary>
    Private Function ReadFileTemplates(ByRef objScriptProjectDB As DAO.Database) As Boolean
        Dim rsFileTemplates As DAO.Recordset = Nothing
        Dim strFileTemplates As String = String.Empty

        Dim objFileTemplate As CFileTemplate = Nothing

        On Error GoTo ReadFileTemplates_dbErr

        ReadFileTemplates = False

        If mobjFileTemplates Is Nothing Then
            If Not (mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.Error_Blue)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjFileTemplates Is Nothing -> Abort reading in File Templates!", 0, 0, False, genmTraceLineColor.Error_Blue, True, False)
                mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.Error_Blue)
            End If
            Exit Function
        End If

        strFileTemplates = "SELECT * FROM Templates"

        rsFileTemplates = objScriptProjectDB.OpenRecordset(strFileTemplates)

        With rsFileTemplates
            If Not mobjAccessDatabaseHelper.IsEmptyRecordset(rsFileTemplates) Then
                .MoveFirst()
                Do While Not .EOF
                    objFileTemplate = New CFileTemplate
                    ' A null TEMPLATE_NAME becomes an empty string, while TEMPLATE_ID goes through
                    ' CInt without a null guard.
                    If Not IsDBNull(rsFileTemplates.Fields("TEMPLATE_NAME").Value) Then
                        objFileTemplate.Name = CStr(rsFileTemplates.Fields("TEMPLATE_NAME").Value)
                    Else
                        objFileTemplate.Name = ""
                    End If
                    objFileTemplate.id = CInt(rsFileTemplates.Fields("TEMPLATE_ID").Value)
                    ' A TEMPLATE_TYPE of exactly "LOG" turns on AddCustomMessage. The same test is
                    ' passed on as the upgrade flag, so only LOG templates get their ITEMS and
                    ' HEADERTEXT rewritten.
                    If CStr(rsFileTemplates.Fields("TEMPLATE_TYPE").Value) = "LOG" Then
                        objFileTemplate.AddCustomMessage = True
                    Else
                        objFileTemplate.AddCustomMessage = False
                    End If
                    ' A template is added only when its details were read successfully. If
                    ' ReadFileTemplateDetails returns False, for example after a not-found error
                    ' in its query, that template is dropped and the loop moves on to the next
                    ' row.
                    If ReadFileTemplateDetails(objScriptProjectDB, objFileTemplate, CStr(rsFileTemplates.Fields("TEMPLATE_TYPE").Value) = "LOG") Then
                        mobjFileTemplates.AddFileTemplateByObject(objFileTemplate)
                    End If
                    .MoveNext()
                    objFileTemplate = Nothing
                Loop
            End If
            .Close()
        End With


        ReadFileTemplates = True
ReadFileTemplates_dbExit:
        If Not (rsFileTemplates Is Nothing) Then
            rsFileTemplates.Close()
            rsFileTemplates = Nothing
        End If
        On Error Resume Next
        objFileTemplate = Nothing
        Exit Function

ReadFileTemplates_dbErr:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        Select Case intErrorNumber
            Case 3265 'Item not found in collection
                Resume Next
            Case 3420
                'Object Not Set or invalid property
                Resume Next
            Case 94 'Invalid use of null
                Resume Next
            Case 3024, 3044, 3078 'Can't find (file/path/table)
                ReadFileTemplates = False
                Resume ReadFileTemplates_dbExit
            Case Else
                If Not (mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Error_Red)
                End If
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, intErrorNumber, 48)
                Resume ReadFileTemplates_dbExit
        End Select

        Exit Function

    End Function
    ''' <summary>
    ''' Feeds every TemplateDetails row of one template into InitialLogDetail and then calls
    ''' RebuildLogDetail. When blnUpgradeOldLogTemplate is set, the ITEMS and HEADERTEXT rows are
    ''' first widened with the six standard special items.
    ''' </summary>
    Private Function ReadFileTemplateDetails(ByRef objScriptProjectDB As DAO.Database, ByRef objFileTemplate As CFileTemplate, Optional ByVal blnUpgradeOldLogTemplate As Boolean = False) As Boolean
        Dim rsFileTemplateDetails As DAO.Recordset = Nothing
        Dim strFileTemplateDetails As String = String.Empty
        Dim strValue As String = String.Empty

        Dim objSpecialItem As CSpecialItem = Nothing
        Dim objSpecialItems As CSpecialItems = Nothing

        On Error GoTo ReadFileTemplateDetails_dbErr

        ReadFileTemplateDetails = False

        ' A Nothing template cannot give the id the query needs, so the method traces a notice and
        ' returns False, which makes ReadFileTemplates skip it.
        If objFileTemplate Is Nothing Then
            If Not (mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.Error_Blue)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objFileTemplate Is Nothing -> Abort reading in File Template!", 0, 0, False, genmTraceLineColor.Error_Blue, True, False)
                mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.Error_Blue)
            End If
            Exit Function
        End If

        With objFileTemplate
            strFileTemplateDetails = "SELECT * FROM TemplateDetails WHERE TEMPLATE_ID = " & .id
        End With

        rsFileTemplateDetails = objScriptProjectDB.OpenRecordset(strFileTemplateDetails)

        With rsFileTemplateDetails
            ' The BOF test plays the role of the emptiness check: with no rows, EOF is already
            ' true and the loop body never runs, so only RebuildLogDetail is called.
            If Not .BOF Then .MoveFirst()
            Do Until .EOF
                ' During an upgrade, ITEMS becomes the tokens of Scriptline, Actionname,
                ' ProcessDT, Logitem, Message and ObjectName joined by "||", followed by the
                ' stored VALUE. For example, a stored value X gives T1||T2||T3||T4||T5||T6||X.
                If CStr(rsFileTemplateDetails.Fields("DETAIL_NAME").Value) = "ITEMS" And CBool(blnUpgradeOldLogTemplate) = True Then
                    objSpecialItems = New CSpecialItems
                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.Scriptline)
                    strValue = objSpecialItem.Token
                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.Actionname)
                    strValue &= "||" & objSpecialItem.Token
                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.ProcessDT)
                    strValue &= "||" & objSpecialItem.Token
                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.Logitem)
                    strValue &= "||" & objSpecialItem.Token
                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.Message)
                    strValue &= "||" & objSpecialItem.Token
                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.ObjectName)
                    strValue &= "||" & objSpecialItem.Token
                    strValue &= "||" & CStr(rsFileTemplateDetails.Fields("VALUE").Value)
                    objFileTemplate.InitialLogDetail(CStr(rsFileTemplateDetails.Fields("DETAIL_NAME").Value), strValue)

                ElseIf CStr(rsFileTemplateDetails.Fields("DETAIL_NAME").Value) = "HEADERTEXT" And CBool(blnUpgradeOldLogTemplate) = True Then
                    objSpecialItems = New CSpecialItems
                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.Scriptline)
                    strValue = objSpecialItem.Name
                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.Actionname)
                    strValue &= "||" & objSpecialItem.Name
                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.ProcessDT)
                    strValue &= "||" & objSpecialItem.Name
                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.Logitem)
                    strValue &= "||" & objSpecialItem.Name
                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.Message)
                    strValue &= "||" & objSpecialItem.Name
                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.ObjectName)
                    strValue &= "||" & objSpecialItem.Name
                    strValue &= "||" & CStr(rsFileTemplateDetails.Fields("VALUE").Value)
                    objFileTemplate.InitialLogDetail(CStr(rsFileTemplateDetails.Fields("DETAIL_NAME").Value), strValue)

                Else
                    ' Every other detail, and every detail when the flag is off, is passed on as
                    ' stored, with no DBNull guard on VALUE.
                    objFileTemplate.InitialLogDetail(CStr(rsFileTemplateDetails.Fields("DETAIL_NAME").Value), CStr(rsFileTemplateDetails.Fields("VALUE").Value))

                End If

                .MoveNext()
            Loop
        End With

        ' RebuildLogDetail runs only after all rows have been handed over, and it receives the
        ' same upgrade flag.
        objFileTemplate.RebuildLogDetail(CBool(blnUpgradeOldLogTemplate))

        ReadFileTemplateDetails = True
ReadFileTemplateDetails_dbExit:
        If Not (rsFileTemplateDetails Is Nothing) Then
            rsFileTemplateDetails.Close()
            rsFileTemplateDetails = Nothing
        End If
        On Error Resume Next
        objSpecialItem = Nothing
        objSpecialItems = Nothing
        Exit Function

ReadFileTemplateDetails_dbErr:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        Select Case intErrorNumber
            Case 3420
                'Object Not Set or invalid property
                Resume Next
            Case 94 'Invalid use of null
                Resume Next
            Case 3024, 3044, 3078 'Can't find (file/path/tabe)
                ReadFileTemplateDetails = False
                Resume ReadFileTemplateDetails_dbExit
            Case Else
                If Not (mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Error_Red)
                End If
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, intErrorNumber, 48)
                Resume ReadFileTemplateDetails_dbExit
        End Select

        Exit Function

    End Function
    ''' <summary>
    ''' Fills mobjFtpConnections from the FtpConnections table, one CFtpConnection per row, with the
    ''' stored password decrypted before it is set.
    ''' </summary>
    Private Function ReadFtpConnections(ByRef objScriptProjectDB As DAO.Database) As Boolean
        Dim rsFtpConnections As DAO.Recordset = Nothing
        Dim strFtpConnections As String = String.Empty

        Dim objFtpConnection As CFtpConnection = Nothing
        Dim objEncryption As CEncryption = Nothing

        On Error GoTo ReadFtpConnections_dbErr

        ReadFtpConnections = False

        ' A missing collection ends the load with a blue trace notice and False, before the table
        ' is opened.
        If mobjFtpConnections Is Nothing Then
            If Not (mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.Error_Blue)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjFtpConnections Is Nothing -> Abort reading in FTP Connections!", 0, 0, False, genmTraceLineColor.Error_Blue, True, False)
                mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.Error_Blue)
            End If
            Exit Function
        End If

        strFtpConnections = "SELECT * FROM FtpConnections"

        rsFtpConnections = objScriptProjectDB.OpenRecordset(strFtpConnections)

        With rsFtpConnections
            If Not mobjAccessDatabaseHelper.IsEmptyRecordset(rsFtpConnections) Then
                .MoveFirst()
                Do While Not .EOF
                    objFtpConnection = New CFtpConnection
                    objFtpConnection.Letter = CStr(rsFtpConnections.Fields("Letter").Value)
                    If Not IsDBNull(rsFtpConnections.Fields("Host").Value) Then
                        objFtpConnection.Host = CStr(rsFtpConnections.Fields("Host").Value)
                    Else
                        objFtpConnection.Host = ""
                    End If
                    If Not IsDBNull(rsFtpConnections.Fields("Port").Value) Then
                        ' Port is kept as text, and a null value becomes an empty string rather
                        ' than a number.
                        objFtpConnection.Port = CStr(rsFtpConnections.Fields("Port").Value)
                    Else
                        objFtpConnection.Port = ""
                    End If
                    ' LoginType is cast straight to genmFtpLoginType without a null guard.
                    objFtpConnection.LoginType = CType(rsFtpConnections.Fields("LoginType").Value, genmFtpLoginType)
                    If Not IsDBNull(rsFtpConnections.Fields("Uname").Value) Then
                        objFtpConnection.Username = CStr(rsFtpConnections.Fields("Uname").Value)
                    Else
                        objFtpConnection.Username = ""
                    End If
                    ' The Pword column holds encrypted text, which CEncryption.Decrypt turns back
                    ' into the password stored on the connection. A new CEncryption is made for
                    ' each row that has a password, and a null password becomes an empty string.
                    If Not IsDBNull(rsFtpConnections.Fields("Pword").Value) Then
                        objEncryption = New CEncryption
                        objFtpConnection.Password = objEncryption.Decrypt(CStr(rsFtpConnections.Fields("Pword").Value))
                    Else
                        objFtpConnection.Password = ""
                    End If
                    If Not IsDBNull(rsFtpConnections.Fields("Note").Value) Then
                        objFtpConnection.Note = CStr(rsFtpConnections.Fields("Note").Value)
                    Else
                        objFtpConnection.Note = ""
                    End If
                    ' The connection is handed to the collection, and the local variable is
                    ' cleared after MoveNext so the next row builds a new object.
                    mobjFtpConnections.AddFtpConnectionByObject(objFtpConnection)
                    .MoveNext()
                    objFtpConnection = Nothing
                Loop
            End If
            .Close()
        End With

        ReadFtpConnections = True
ReadFtpConnections_dbExit:
        If Not (rsFtpConnections Is Nothing) Then
            rsFtpConnections.Close()
            rsFtpConnections = Nothing
        End If
        On Error Resume Next
        ' Clearing objEncryption here drops the last instance made in the loop, and this happens
        ' on the error path as well.
        objEncryption = Nothing
        objFtpConnection = Nothing
        Exit Function

ReadFtpConnections_dbErr:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        Select Case intErrorNumber
            Case 3265 'Item not found in collection
                Resume Next
            Case 3420
                'Object Not Set or invalid property
                Resume Next
            Case 94 'Invalid use of null
                Resume Next
            Case 3024, 3044, 3078 'Can't find (file/path/tabe)
                ReadFtpConnections = False
                Resume ReadFtpConnections_dbExit
            Case Else
                If Not (mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Error_Red)
                End If
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, intErrorNumber, 48)
                Resume ReadFtpConnections_dbExit
        End Select

        Exit Function
    End Function

End Class
