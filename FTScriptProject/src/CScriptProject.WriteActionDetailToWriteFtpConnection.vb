' Persists script-project objects into the project's Access database through DAO recordsets.
' Action details and file-template details are stored as name/value rows. Text longer than 255
' characters is split across extra rows whose names carry a _2, _3 suffix. The connection and
' template writers each open the database at mstrFullScriptProjectPath, optionally run
' CreateProjectTables first, then either add a new row or edit the one matching their key, and
' finally close their recordsets before the database. WriteActions instead works on a database its
' caller opened and hands each action, and each action inside a sequence, to WriteAction. Every
' method starts by setting its result to False and only sets it to True after its writes complete.
Option Strict Off
Option Explicit On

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
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Reflection
Imports System.Runtime.CompilerServices
Partial Public Class CScriptProject

#Region "Members"

#End Region

#Region "Ecents"

#End Region

    ''' <summary>
    ''' Appends one row to the action-details recordset the caller opened, storing the value in
    ''' VALUE according to its runtime type. Strings over 255 characters are chunked by recursion: a
    ''' 600-character value for "NAME" writes "NAME" with characters 1–255, then "NAME_2" with
    ''' 256–510, then "NAME_3" with the last 90. Returns False without adding a row when the
    ''' recordset or the value is Nothing.
    ''' </summary>
    Private Function WriteActionDetail(ByRef rsActionDetails As DAO.Recordset, ByVal intActionID As Integer, ByVal strPropertyName As String, ByRef objValue As Object, Optional ByVal blnExtendedProperty As Boolean = False, Optional ByVal intIndex As Integer = 1) As Boolean

		On Error GoTo ErrorHandler

		Dim intLen As Integer
		Dim blnPartialValueExceedsColWidth As Boolean = False
		Dim strPropertyIndexName As String

		' Stays False on both early exits and on the error path, so callers can tell a skipped or
		' failed write from a completed one.
		WriteActionDetail = False

		If rsActionDetails Is Nothing Then
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "rsActionDetails Is Nothing -> Exit Function")
			End If
			Exit Function
		End If

		If objValue Is Nothing Then
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "objValue Is Nothing -> Exit Function")
			End If
			Exit Function
		End If

		' Only continuation rows get a suffix; the first chunk keeps the plain property name.
		strPropertyIndexName = strPropertyName
		If intIndex > 1 Then strPropertyIndexName = strPropertyIndexName & "_" & intIndex

		With rsActionDetails
			.AddNew()
			.Fields("ACTION_ID").Value = intActionID
			.Fields("PROPERTY_NAME").Value = strPropertyIndexName



			' The full .NET type name of the boxed value picks the conversion, so a value boxed as
			' Int64 or Decimal falls through to Case Else rather than matching a numeric case.
			Select Case objValue.GetType.FullName
				Case "System.Boolean"
					.Fields("VALUE").Value = CBool(objValue)
				Case "System.Double"
					.Fields("VALUE").Value = CDbl(objValue)
				Case "System.Int16"
					.Fields("VALUE").Value = CShort(objValue)
				Case "System.Int32"
					.Fields("VALUE").Value = CInt(objValue)
				Case "System.Single"
					.Fields("VALUE").Value = CSng(objValue)
				Case "System.String"
					' A string of exactly 255 characters fits in one row. An empty string leaves
					' VALUE unassigned, but the row is still added with its name and Extended
					' flag.
					intLen = Len(CStr(objValue))
					If intLen > 0 Then
						If intLen <= 255 Then
							.Fields("VALUE").Value = CStr(objValue)
						Else
							' The flag is only acted on after Update, so the continuation row is
							' added once this row is committed.
							blnPartialValueExceedsColWidth = True
							.Fields("VALUE").Value = Left(CStr(objValue), 255)
						End If
					End If
				Case "System.DateTime"
					.Fields("VALUE").Value = CDate(objValue)
				Case "System.Byte"
					.Fields("VALUE").Value = CByte(objValue)
				' COM objects are assigned to the field as they are, without conversion.
				Case "System.__OleObject"
					.Fields("VALUE").Value = objValue
				' For any other type VALUE is not assigned and, with tracing on, the value is
				' logged. The row is still added and the function still returns True.
				Case Else
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Failed to WRITE Action Detail Value -> Value Data Type is UNSUPPORTED -> strPropertyName = '" & strPropertyName & "' -> intActionID = " & intActionID & " -> objValue.GetType.FullName = '" & objValue.GetType.FullName & "' -> objValue = '" & CStr(objValue) & "'")
					End If
			End Select

			' The Extended flag is passed through the recursion, so continuation rows carry the
			' same flag as the first chunk.
			.Fields("Extended").Value = blnExtendedProperty

			.Update()

		End With

		' The base name, not the suffixed one, is passed with intIndex + 1, so names run NAME_2,
		' NAME_3 rather than growing to NAME_2_3. Mid from position 256 takes everything after the
		' chunk just stored. The recursive call's own result is not checked.
		If blnPartialValueExceedsColWidth Then WriteActionDetail(rsActionDetails, intActionID, strPropertyName, Mid(CStr(objValue), 256), blnExtendedProperty, intIndex + 1)

		WriteActionDetail = True

		Exit Function
ErrorHandler:
		Dim intErrNumber As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		' Error 94 resumes at the next statement. Any other error is only traced; no FTError is
		' raised here, and the function returns False.
		Select Case intErrNumber
			Case 94 'Invalid Use Of Null
				Resume Next
		End Select
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intErrNumber, strErrDescription)
		End If

	End Function

	''' <summary>
	''' Rewrites all actions of a task into the Actions table of a database that the caller opened
	''' and still owns; only the recordset is closed here. Top-level actions are written with no
	''' parent. Each sequence action is written right after its parent, with the parent's ActionID
	''' and a 1-based position.
	''' </summary>
	Private Function WriteActions(ByRef objTask As CTask,
																ByVal intTaskID As Integer,
																ByRef objScriptProjectDB As DAO.Database) As Boolean

		Dim rsActions As DAO.Recordset = Nothing

		On Error GoTo ErrorHandler

		WriteActions = False
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod)
		End If
		' Either missing input goes straight to cleanup with the result still False; the trace
		' names the first one found missing.
		If objTask Is Nothing Or objScriptProjectDB Is Nothing Then
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					If objTask Is Nothing Then : mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "objTask Is Nothing -> Exit Function")
					ElseIf objScriptProjectDB Is Nothing Then : mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "objScriptProjectDB Is Nothing -> Exit Function")
					End If
				End If
			End If
			GoTo ExitHere
		End If

		'DELETE ALL TASK ACTIONS & PARAMETERS FROM FILE
		DeleteTaskActionsFromFile("", intTaskID)


		' A dynaset on the whole Actions table, so WriteAction can append rows. It is opened after
		' DeleteTaskActionsFromFile has been called for the same task ID.
		rsActions = objScriptProjectDB.OpenRecordset("Actions", DAO.RecordsetTypeEnum.dbOpenDynaset)
		If rsActions Is Nothing Then
			'ERROR
			GoTo ExitHere
		End If

		With rsActions
			For Each objAction As CAction In objTask
				' False, 0, 0 mark a top-level action: not in a sequence, no parent ID and no
				' position.
				WriteAction(objAction, intTaskID, rsActions, objScriptProjectDB, False, 0, 0)
				'WRITE SEQUENCE ACTIONS
				If Not objAction.ActionType = eActionType.atSequence Then GoTo NormalNextAction
				' The position counter restarts for each sequence action, so its first child is
				' written with 1, the second with 2.
				Dim intSeq = 0
				For Each objSeqAction As CAction In objAction.SequenceActions
					intSeq += 1
					' The parent's ActionID is read after the parent's own WriteAction call has
					' returned.
					WriteAction(objSeqAction, intTaskID, rsActions, objScriptProjectDB, True, objAction.ActionID, intSeq)
				Next 'SEQUENCE ACTION
NormalNextAction:
			Next 'TASK ACTION
			' The second Close in the cleanup runs under On Error Resume Next, so closing an
			' already closed recordset there raises nothing.
			.Close()
		End With

		WriteActions = True

ExitHere:
		' Cleanup is reached on success, on invalid input and from the error handler. It must
		' therefore tolerate a recordset that is Nothing or already closed.
		On Error Resume Next 'Clean up!
		If Not rsActions Is Nothing Then
			rsActions.Close()
			rsActions = Nothing
		End If
		If mobjDiagnostics Is Nothing Then Exit Function
		If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod)
		Exit Function


ErrorHandler:
		Dim intErrNumber As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		' Codes 94, 3021 and 3420 resume at the next statement, so the loop keeps writing. Codes
		' 3024, 3044 and 3078 leave through cleanup with False and raise no event. Any other code
		' is traced, raised as FTError, and then also leaves through cleanup.
		Select Case intErrNumber
			Case 94 'Invalid Use Of Null
				Resume Next
			Case 3021	'No Current Record
				Resume Next
			Case 3024	'Cannot Find File
				GoTo ExitHere
			Case 3044	'Path Not Valid
				GoTo ExitHere
			Case 3078	'Cannot Find Input Table
				GoTo ExitHere
			Case 3420	'Object Invalid Or No Longer
				Resume Next
		End Select
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intErrNumber, strErrDescription)
		End If
		RaiseEvent FTError(Err.Description, MethodInfo.GetCurrentMethod.ToString, intErrNumber, FTErrorSource.esCtrl)
		GoTo ExitHere

	End Function

	''' <summary>
	''' Upserts one emulator connection keyed by its Letter: the matching EmulatorConnections row is
	''' edited, otherwise a new row is added. Opens and closes its own database at
	''' mstrFullScriptProjectPath. Pass blnVerifyTables as False to skip the CreateProjectTables
	''' call.
	''' </summary>
	Private Function WriteEmulatorConnection(ByRef objEmulatorConnection As CEmulatorConnection, Optional ByVal blnVerifyTables As Boolean = True) As Boolean

		Dim objScriptProjectDB As DAO.Database = Nothing
		Dim rsEmulatorConnections As DAO.Recordset = Nothing
		Dim strSQL As String

		On Error GoTo ErrorHandler

		WriteEmulatorConnection = False

		If objEmulatorConnection Is Nothing Then Exit Function

		If blnVerifyTables Then
			' If table creation reports failure, the function returns False before anything is
			' opened, so no cleanup is needed.
			If Not CreateProjectTables(mstrFullScriptProjectPath) Then Exit Function
		End If

		objScriptProjectDB = mobjAccessDatabaseHelper.OpenAccessDatabase(mstrFullScriptProjectPath)
		If objScriptProjectDB Is Nothing Then
			'ERROR
			GoTo ExitHere
		End If

		' Single quotes in the letter are doubled, so a letter such as O'X stays inside the SQL
		' string literal.
		strSQL = "SELECT * FROM EmulatorConnections WHERE Letter = '" & Replace(objEmulatorConnection.Letter, "'", "''") & "'"
		rsEmulatorConnections = objScriptProjectDB.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)
		With rsEmulatorConnections
			' When the helper reports no match, a new row is added; otherwise the current record,
			' the first match, is edited.
			If mobjAccessDatabaseHelper.IsEmptyRecordset(rsEmulatorConnections) Then .AddNew() Else .Edit()
			' The enum properties are stored as their integer values.
			.Fields("EMULATORTYPE").Value = CInt(objEmulatorConnection.EmulatorType)
			.Fields("HOSTTYPE").Value = CInt(objEmulatorConnection.HostType)
			.Fields("SHORTNAME").Value = objEmulatorConnection.ShortName
			.Fields("LETTER").Value = objEmulatorConnection.Letter
			.Fields("NOTE").Value = objEmulatorConnection.Note
			.Update()
			.Close()
		End With

		WriteEmulatorConnection = True

' The recordset is closed before the database that owns it.
ExitHere:
		On Error Resume Next 'Clean up!
		If Not rsEmulatorConnections Is Nothing Then
			rsEmulatorConnections.Close()
			rsEmulatorConnections = Nothing
		End If

		If Not objScriptProjectDB Is Nothing Then
			objScriptProjectDB.Close()
			objScriptProjectDB = Nothing
		End If

		Exit Function
ErrorHandler:
		Dim intErrNumber As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		' This handler follows the same scheme as in WriteActions. Resumed codes continue the
		' write, path and table codes return False quietly, and anything else is traced and raised
		' as FTError.
		Select Case intErrNumber
			Case 94 'Invalid Use Of Null
				Resume Next
			Case 3021	'No Current Record
				Resume Next
			Case 3024	'Cannot Find File
				GoTo ExitHere
			Case 3044	'Path Not Valid
				GoTo ExitHere
			Case 3078	'Cannot Find Input Table
				GoTo ExitHere
			Case 3420	'Object Invalid Or No Longer
				Resume Next
		End Select
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intErrNumber, strErrDescription)
		End If
		RaiseEvent FTError(Err.Description, MethodInfo.GetCurrentMethod.ToString, intErrNumber, FTErrorSource.esCtrl)

		GoTo ExitHere

	End Function

	''' <summary>
	''' Uses the same upsert pattern as WriteEmulatorConnection, keyed by LETTER in ExcelConnections
	''' and storing the note and workbook name.
	''' </summary>
	Private Function WriteExcelConnection(ByRef objExcelConnection As CExcelConnection, Optional ByVal blnVerifyTables As Boolean = True) As Boolean

		Dim objScriptProjectDB As DAO.Database = Nothing
		Dim rsExcelConnections As DAO.Recordset = Nothing
		Dim strSQL As String = String.Empty

		On Error GoTo ErrorHandler

		WriteExcelConnection = False

		If objExcelConnection Is Nothing Then Exit Function

		If blnVerifyTables Then
			If Not CreateProjectTables(mstrFullScriptProjectPath) Then Exit Function
		End If

		objScriptProjectDB = mobjAccessDatabaseHelper.OpenAccessDatabase(mstrFullScriptProjectPath)
		If objScriptProjectDB Is Nothing Then
			'ERROR
			GoTo ExitHere
		End If

		' Quotes are doubled for the SQL literal, as in the other connection writers.
		strSQL = "SELECT * FROM ExcelConnections WHERE LETTER='" & Replace(objExcelConnection.Letter, "'", "''") & "'"
		rsExcelConnections = objScriptProjectDB.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)
		With rsExcelConnections
			' If several rows share the letter, only the first is edited.
			If mobjAccessDatabaseHelper.IsEmptyRecordset(rsExcelConnections) Then .AddNew() Else .Edit()
			.Fields("LETTER").Value = objExcelConnection.Letter
			.Fields("NOTE").Value = objExcelConnection.Note
			.Fields("WORKBOOKNAME").Value = objExcelConnection.WorkbookName
			.Update()
			.Close()
		End With

		WriteExcelConnection = True

ExitHere:
		On Error Resume Next 'Clean up!
		If Not rsExcelConnections Is Nothing Then
			rsExcelConnections.Close()
			rsExcelConnections = Nothing
		End If
		If Not objScriptProjectDB Is Nothing Then
			objScriptProjectDB.Close()
			objScriptProjectDB = Nothing
		End If

		Exit Function
ErrorHandler:
		Dim intErrNumber As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		Select Case intErrNumber
			Case 94 'Invalid Use Of Null
				Resume Next
			Case 3021	'No Current Record
				Resume Next
			Case 3024	'Cannot Find File
				GoTo ExitHere
			Case 3044	'Path Not Valid
				GoTo ExitHere
			Case 3078	'Cannot Find Input Table
				GoTo ExitHere
			Case 3420	'Object Invalid Or No Longer
				Resume Next
		End Select
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intErrNumber, strErrDescription)
		End If
		RaiseEvent FTError(Err.Description, MethodInfo.GetCurrentMethod.ToString, intErrNumber, FTErrorSource.esCtrl)

		GoTo ExitHere
	End Function

	''' <summary>
	''' Saves a file template as one Templates row, matched by template name, plus name/value rows
	''' in TemplateDetails. The database and both recordsets are opened and closed here.
	''' </summary>
	Private Function WriteFileTemplate(ByRef objFileTemplate As CFileTemplate, Optional ByVal blnVerifyTables As Boolean = True) As Boolean

		Dim objScriptProjectDB As DAO.Database = Nothing
		Dim rsFileTemplates As DAO.Recordset = Nothing
		Dim rsFileTemplateDetails As DAO.Recordset = Nothing
		Dim strSQL As String = String.Empty

		On Error GoTo ErrorHandler

		WriteFileTemplate = False

		If objFileTemplate Is Nothing Then Exit Function

		If blnVerifyTables Then
			If Not CreateProjectTables(mstrFullScriptProjectPath) Then Exit Function
		End If

		objScriptProjectDB = mobjAccessDatabaseHelper.OpenAccessDatabase(mstrFullScriptProjectPath)
		If objScriptProjectDB Is Nothing Then
			'ERROR
			GoTo ExitHere
		End If

		strSQL = "SELECT * FROM Templates WHERE TEMPLATE_NAME = '" & Replace(objFileTemplate.Name, "'", "''") & "'"
		rsFileTemplates = objScriptProjectDB.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)
		' Opened on the whole details table so that WriteFileTemplateDetails can append to it.
		rsFileTemplateDetails = objScriptProjectDB.OpenRecordset("TemplateDetails", DAO.RecordsetTypeEnum.dbOpenDynaset)
		With rsFileTemplates
			' A new Templates row is added when no row matches the name; otherwise the first
			' matching row is edited and its old detail rows are removed.
			If mobjAccessDatabaseHelper.IsEmptyRecordset(rsFileTemplates) Then
				.AddNew()
			Else
				' The old details must be deleted before the new ones are appended; otherwise
				' re-saving a template would leave two rows for each detail name. The ID is
				' supplied as a query parameter rather than built into the SQL text.
				With objScriptProjectDB.CreateQueryDef("", "DELETE FROM TemplateDetails WHERE TEMPLATE_ID = [prmTemplateID]")
					' TEMPLATE_ID is read from the matched row before .Edit is called.
					.Parameters("prmTemplateID").Value = rsFileTemplates.Fields("TEMPLATE_ID").Value
					.Execute()
				End With
				.Edit()
			End If
			.Fields("TEMPLATE_NAME").Value = objFileTemplate.Name
			' Templates written by this method are always typed "FILE".
			.Fields("TEMPLATE_TYPE").Value = "FILE"
				' The details are written before .Update, so TEMPLATE_ID is read from the pending
				' row. ADDCUSTOMMESSAGE is stored as the text "-1" or "0".
				WriteFileTemplateDetails(rsFileTemplateDetails, .Fields("TEMPLATE_ID").Value, "ADDCUSTOMMESSAGE", IIf(objFileTemplate.AddCustomMessage, "-1", "0"))
				WriteFileTemplateDetails(rsFileTemplateDetails, .Fields("TEMPLATE_ID").Value, "DELIMITER", objFileTemplate.Delimiter)
				' Only the description passes through FormatForSQL before it is stored.
				WriteFileTemplateDetails(rsFileTemplateDetails, .Fields("TEMPLATE_ID").Value, "DESCRIPTION", mobjAccessDatabaseHelper.FormatForSQL(objFileTemplate.Description))
				' Header is stored in its CStr string form.
				WriteFileTemplateDetails(rsFileTemplateDetails, .Fields("TEMPLATE_ID").Value, "HEADER", CStr(objFileTemplate.Header))
				WriteFileTemplateDetails(rsFileTemplateDetails, .Fields("TEMPLATE_ID").Value, "HEADERTEXT", objFileTemplate.HeaderText)
				WriteFileTemplateDetails(rsFileTemplateDetails, .Fields("TEMPLATE_ID").Value, "ITEMS", objFileTemplate.LogItems)
				WriteFileTemplateDetails(rsFileTemplateDetails, .Fields("TEMPLATE_ID").Value, "LOCATION", objFileTemplate.Location)


				' The detail calls' results are not checked, so the template row is committed
				' whatever they return.
				.Update()
				.Close()
			End With

		WriteFileTemplate = True

ExitHere:
		' Both recordsets are closed before the database.
		On Error Resume Next 'Clean up!
		If Not rsFileTemplateDetails Is Nothing Then
			rsFileTemplateDetails.Close()
			rsFileTemplateDetails = Nothing
		End If
		If Not rsFileTemplates Is Nothing Then
			rsFileTemplates.Close()
			rsFileTemplates = Nothing
		End If
		If Not objScriptProjectDB Is Nothing Then
			objScriptProjectDB.Close()
			objScriptProjectDB = Nothing
		End If

		Exit Function
ErrorHandler:
		Dim intErrNumber As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		Select Case intErrNumber
			Case 94 'Invalid Use Of Null
				Resume Next
			Case 3021	'No Current Record
				Resume Next
			Case 3024	'Cannot Find File
				GoTo ExitHere
			Case 3044	'Path Not Valid
				GoTo ExitHere
			Case 3078	'Cannot Find Input Table
				GoTo ExitHere
			Case 3420	'Object Invalid Or No Longer
				Resume Next
		End Select
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intErrNumber, strErrDescription)
		End If
		RaiseEvent FTError(Err.Description, MethodInfo.GetCurrentMethod.ToString, intErrNumber, FTErrorSource.esCtrl)

		GoTo ExitHere

	End Function
#Region "WRITE - SCRIPTPROJECT - COMMANDBUTTON"

	''' <summary>
	''' Writes template details with the same 255-character chunking as WriteActionDetail, but for
	''' string values only. A 300-character HEADERTEXT gives a row "HEADERTEXT" with 255 characters
	''' and a row "HEADERTEXT_2" with 45. Unlike WriteActionDetail, any error other than 94 also
	''' raises FTError.
	''' </summary>
	Private Function WriteFileTemplateDetails(ByRef rsLogDetails As DAO.Recordset, ByVal intLogID As Integer, ByVal strDetailName As String, ByVal strValue As String, Optional ByVal intIndex As Integer = 1) As Boolean

		Dim blnPartialValueExceedsColWidth As Boolean

		On Error GoTo ErrorHandler

		Dim intLen As Integer

		WriteFileTemplateDetails = False

		Dim strDetailIndexName As String

		' A missing recordset returns False without any trace.
		If rsLogDetails Is Nothing Then
			Exit Function
		End If

		strDetailIndexName = strDetailName
		If intIndex > 1 Then strDetailIndexName = strDetailIndexName & "_" & intIndex

		With rsLogDetails
			.AddNew()
			.Fields("TEMPLATE_ID").Value = intLogID
			.Fields("DETAIL_NAME").Value = strDetailIndexName

			intLen = Len(strValue)
			' Len returns 0 for both an empty string and Nothing, so either case adds a row with
			' VALUE left unassigned.
			If intLen > 0 Then
				If intLen <= 255 Then
					.Fields("VALUE").Value = strValue
				Else
					blnPartialValueExceedsColWidth = True
					.Fields("VALUE").Value = Left(CStr(strValue), 255)
				End If
			End If

			.Update()
		End With

		' The unsuffixed name is passed with intIndex + 1, so the continuation rows are named
		' DETAIL_2, DETAIL_3 and so on.
		If blnPartialValueExceedsColWidth Then WriteFileTemplateDetails(rsLogDetails, intLogID, strDetailName, Mid(CStr(strValue), 256), intIndex + 1)

		WriteFileTemplateDetails = True

' Success and error paths both end here. The error path returns False because the result was never
' set to True.
ExitHere:
		On Error Resume Next
		Exit Function
ErrorHandler:
		Dim intErrNumber As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		Select Case intErrNumber
			Case 94 'Invalid Use Of Null
				Resume Next
		End Select
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intErrNumber, strErrDescription)
		End If
		RaiseEvent FTError(Err.Description, MethodInfo.GetCurrentMethod.ToString, intErrNumber, FTErrorSource.esCtrl)

		GoTo ExitHere

	End Function

	''' <summary>
	''' Upserts an FTP connection keyed by LETTER in FtpConnections. The database is opened and
	''' closed here, as in the other connection writers.
	''' </summary>
	Private Function WriteFtpConnection(ByRef objFtpConnection As CFtpConnection, Optional ByVal blnVerifyTables As Boolean = True) As Boolean

		Dim objScriptProjectDB As DAO.Database = Nothing
		Dim rsFtpConnections As DAO.Recordset = Nothing
		Dim objEncryption As CEncryption = Nothing
		Dim strSQL As String = String.Empty

		On Error GoTo ErrorHandler

		WriteFtpConnection = False

		If objFtpConnection Is Nothing Then Exit Function

		If blnVerifyTables Then
			If Not CreateProjectTables(mstrFullScriptProjectPath) Then Exit Function
		End If

		objScriptProjectDB = mobjAccessDatabaseHelper.OpenAccessDatabase(mstrFullScriptProjectPath)
		If objScriptProjectDB Is Nothing Then
			'ERROR
			GoTo ExitHere
		End If

		strSQL = "SELECT * FROM FtpConnections WHERE LETTER='" & Replace(objFtpConnection.Letter, "'", "''") & "'"
		rsFtpConnections = objScriptProjectDB.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)
		With rsFtpConnections
			If mobjAccessDatabaseHelper.IsEmptyRecordset(rsFtpConnections) Then .AddNew() Else .Edit()
			.Fields("LETTER").Value = objFtpConnection.Letter
			.Fields("HOST").Value = objFtpConnection.Host
			.Fields("PORT").Value = objFtpConnection.Port
			' LoginType is stored as the text of its integer value; for example, enum value 2 is
			' stored as "2".
			.Fields("LOGINTYPE").Value = CStr(CInt(objFtpConnection.LoginType))
			.Fields("UNAME").Value = objFtpConnection.Username
			objEncryption = New CEncryption
			' Only the password goes through CEncryption.Encrypt; the user name and host are
			' stored as given.
			.Fields("PWORD").Value = objEncryption.Encrypt(objFtpConnection.Password)
			.Fields("NOTE").Value = objFtpConnection.Note
			.Update()
			.Close()
		End With

		WriteFtpConnection = True

ExitHere:
		On Error Resume Next 'Clean up!
		' The encryption object is released first, so it is dropped on every exit path, including
		' the error path.
		objEncryption = Nothing
		If Not rsFtpConnections Is Nothing Then
			rsFtpConnections.Close()
			rsFtpConnections = Nothing
		End If
		If Not objScriptProjectDB Is Nothing Then
			objScriptProjectDB.Close()
			objScriptProjectDB = Nothing
		End If

		Exit Function
ErrorHandler:
		Dim intErrNumber As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		Select Case intErrNumber
			Case 94 'Invalid Use Of Null
				Resume Next
			Case 3021	'No Current Record
				Resume Next
			Case 3024	'Cannot Find File
				GoTo ExitHere
			Case 3044	'Path Not Valid
				GoTo ExitHere
			Case 3078	'Cannot Find Input Table
				GoTo ExitHere
			Case 3420	'Object Invalid Or No Longer
				Resume Next
		End Select
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intErrNumber, strErrDescription)
		End If
		RaiseEvent FTError(Err.Description, MethodInfo.GetCurrentMethod.ToString, intErrNumber, FTErrorSource.esCtrl)

		GoTo ExitHere
	End Function

#End Region


End Class
