' Builds and prunes the Access (DAO) database that stores a script project. CreateProjectTables
' opens a given file and adds the whole schema, one table at a time, through the shared
' mobjAccessDatabaseHelper. The two delete methods open the file named by
' mstrFullScriptProjectPath and remove Objects rows, along with the package tree linked through
' Object_Property_Str. Each method opens its own DAO.Database and closes it under an ExitProcedure
' label with errors suppressed, and reports errors through mobjDiagnostics tracing. The delete
' methods also raise FTError for unlisted error numbers and match rows on GUID text passed through
' mobjFTWin32.FormatForSQL.
Option Compare Binary
Option Explicit On
Option Strict On

Imports GalvoTra.GenmProperty
Imports GalvoTra.SubactionNavigationDirection
Imports GalvoTra.genmTraceLineColor
Imports ZenviZa
Imports ZenviZa.CFtpConnections

Partial Public Class CScriptProject
#Region "Member Declarations"
#End Region


	''' <summary>
	''' Returns True only when the file opened and every CreateTable call returned a TableDef. A
	''' Nothing TableDef marks failure, but the remaining tables are still attempted. Errors raised
	''' inside helper calls are traced and skipped, so they do not change the result. For example,
	''' if CreateTable for Tasks returns Nothing, Actions through PDFConnections are still created
	''' and the function returns False.
	''' </summary>
	Private Function CreateProjectTables(ByVal strFullPath As String) As Boolean
#Region "Variable Declarations"
		Dim WorkingDatabase As DAO.Database = Nothing
		' One TableDef variable is reassigned for every table, so each block's CreateField calls
		' must follow their own CreateTable call to land on the right table.
		Dim WorkingTableDef As DAO.TableDef = Nothing
#End Region

		On Error GoTo ErrorHandler

		' The function name is set False here, but the value actually returned is blnIsSuccess,
		' from the Return under ExitProcedure.
		CreateProjectTables = False	'Initialize function return value.

		' Starts True and is only ever cleared, by an unopened database or by a table that came
		' back as Nothing.
		Dim blnIsSuccess As Boolean = True

		With Me.mobjAccessDatabaseHelper
			' Passes True as the second argument, where the delete methods below pass False. If
			' this call raises, the handler resumes at the Nothing check, which then exits with
			' False.
			WorkingDatabase = .OpenAccessDatabase(strFullPath, True, False)
			If WorkingDatabase Is Nothing Then
				blnIsSuccess = False
				GoTo ExitProcedure
			End If

			' CreateTable receives the table name and the name of its key field. Key names chosen
			' here and below (GROUP_ID, TASK_ID, ACTION_ID, TEMPLATE_ID, LISTID, LISTCOLUMNID)
			' reappear as plain dbLong columns in tables created later.
			WorkingTableDef = .CreateTable(WorkingDatabase, "TaskGroups", "GROUP_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "GROUP_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "GROUP_VER", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "ICON_ID", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "SYSTEM", DAO.DataTypeEnum.dbBoolean)
			Else
				blnIsSuccess = False
			End If

			' Tasks links back to TaskGroups through its GROUP_ID column.
			WorkingTableDef = .CreateTable(WorkingDatabase, "Tasks", "TASK_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "GROUP_ID", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "TASK_NAME", DAO.DataTypeEnum.dbText, 255)
				'------------------------------------------------------------------------------------------
				'This is not used and should be depricated.  However, it has been in out releases since
				'the day one.  So, to ensure that an older project does not have problems, I will keep it.
				.CreateField(WorkingTableDef, "STARTUP", DAO.DataTypeEnum.dbBoolean)
				'------------------------------------------------------------------------------------------
				.CreateField(WorkingTableDef, "ISERRORTASK", DAO.DataTypeEnum.dbBoolean)
				.CreateField(WorkingTableDef, "ICON_ID", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "TASK_VER", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "TASK_DESCRIPTION", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "TASK_GUID", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "TASK_TYPE", DAO.DataTypeEnum.dbText, 2, True)
			Else
				blnIsSuccess = False
			End If

			' Actions rows carry TASK_ID, matching the Tasks key name. PARENT_SEQUENCE_ACTION_ID
			' refers back to this table's own ACTION_ID name.
			WorkingTableDef = .CreateTable(WorkingDatabase, "Actions", "ACTION_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "TASK_ID", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "ACTION_KEY", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "BREAKPOINT", DAO.DataTypeEnum.dbBoolean)
				.CreateField(WorkingTableDef, "ACTIONLOCKED", DAO.DataTypeEnum.dbBoolean)
				.CreateField(WorkingTableDef, "NOTES", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "SKIP", DAO.DataTypeEnum.dbBoolean)
				.CreateField(WorkingTableDef, "COLOR", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "LINE_NUM", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "PARENT_LINE_NUM", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "ACTION_VER", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "ACTION_VER_MINOR", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "ACTION_VER_REV", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "IS_SEQUENCE_SUBACTION", DAO.DataTypeEnum.dbBoolean)
				.CreateField(WorkingTableDef, "PARENT_SEQUENCE_ACTION_ID", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "SEQUENCE_SUBACTION_ORDER_NUM", DAO.DataTypeEnum.dbLong)
			Else
				blnIsSuccess = False
			End If

			' ActionDetails_Bln, _Dbl, _Lng, _Str and _Img share one layout (ACTION_ID,
			' PROPERTY_NAME, VALUE, EXTENDED) and differ only in the DAO type of VALUE, so each
			' detail goes in the table matching its value type.
			WorkingTableDef = .CreateTable(WorkingDatabase, "ActionDetails_Bln", "DETAIL_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "ACTION_ID", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbBoolean)
				.CreateField(WorkingTableDef, "EXTENDED", DAO.DataTypeEnum.dbBoolean)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "ActionDetails_Dbl", "DETAIL_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "ACTION_ID", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbDouble)
				.CreateField(WorkingTableDef, "EXTENDED", DAO.DataTypeEnum.dbBoolean)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "ActionDetails_Lng", "DETAIL_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "ACTION_ID", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "EXTENDED", DAO.DataTypeEnum.dbBoolean)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "ActionDetails_Str", "DETAIL_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "ACTION_ID", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "EXTENDED", DAO.DataTypeEnum.dbBoolean)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "ActionDetails_Img", "DETAIL_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "ACTION_ID", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbLongBinary, 255, True)
				.CreateField(WorkingTableDef, "EXTENDED", DAO.DataTypeEnum.dbBoolean)
			Else
				blnIsSuccess = False
			End If

			' The five Variables_ tables repeat that pattern for variables: the same VAR_NAME,
			' VAR_LOCK, VAR_DESC and VAR_NOTE columns, with VALUE typed as text, long, double,
			' date or boolean.
			WorkingTableDef = .CreateTable(WorkingDatabase, "Variables_Str", "AUTO_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "VAR_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "VAR_LOCK", DAO.DataTypeEnum.dbBoolean)
				.CreateField(WorkingTableDef, "VAR_DESC", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "VAR_NOTE", DAO.DataTypeEnum.dbText, 255, True)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "Variables_Lng", "AUTO_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "VAR_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbLong, 255)
				.CreateField(WorkingTableDef, "VAR_LOCK", DAO.DataTypeEnum.dbBoolean)
				.CreateField(WorkingTableDef, "VAR_DESC", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "VAR_NOTE", DAO.DataTypeEnum.dbText, 255, True)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "Variables_Dbl", "AUTO_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "VAR_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbDouble, 255)
				.CreateField(WorkingTableDef, "VAR_LOCK", DAO.DataTypeEnum.dbBoolean)
				.CreateField(WorkingTableDef, "VAR_DESC", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "VAR_NOTE", DAO.DataTypeEnum.dbText, 255, True)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "Variables_Date", "AUTO_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "VAR_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbDate, 255)
				.CreateField(WorkingTableDef, "VAR_LOCK", DAO.DataTypeEnum.dbBoolean)
				.CreateField(WorkingTableDef, "VAR_DESC", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "VAR_NOTE", DAO.DataTypeEnum.dbText, 255, True)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "Variables_Bln", "AUTO_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "VAR_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbBoolean)
				.CreateField(WorkingTableDef, "VAR_LOCK", DAO.DataTypeEnum.dbBoolean)
				.CreateField(WorkingTableDef, "VAR_DESC", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "VAR_NOTE", DAO.DataTypeEnum.dbText, 255, True)
			Else
				blnIsSuccess = False
			End If

			' Templates holds one row per template, and TemplateDetails refers to it through
			' TEMPLATE_ID, storing name/value text pairs.
			WorkingTableDef = .CreateTable(WorkingDatabase, "Templates", "TEMPLATE_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "TEMPLATE_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "TEMPLATE_TYPE", DAO.DataTypeEnum.dbText, 255)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "TemplateDetails", "AUTO_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "TEMPLATE_ID", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "DETAIL_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbText, 255)
			Else
				blnIsSuccess = False
			End If

			' ProjectProperties stores name/value text pairs with no owning id column.
			WorkingTableDef = .CreateTable(WorkingDatabase, "ProjectProperties", "AUTO_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbText, 255, True)
			Else
				blnIsSuccess = False
			End If

			' Objects holds a GUID with a numeric OBJECT_TYPE. DeleteFromObjectTable and the
			' package deletion below remove rows here by GUID.
			WorkingTableDef = .CreateTable(WorkingDatabase, "Objects", "AUTO_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "GUID", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "OBJECT_TYPE", DAO.DataTypeEnum.dbLong)
			Else
				blnIsSuccess = False
			End If

			' The six Object_Property_ tables key each property by the object's GUID text instead
			' of a numeric id, again one table per VALUE type. DeleteIntegrationPkgFromFile
			' searches the _Str table for parent links stored in VALUE.
			WorkingTableDef = .CreateTable(WorkingDatabase, "Object_Property_Str", "AUTO_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "GUID", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "EXTENDED", DAO.DataTypeEnum.dbBoolean)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "Object_Property_Lng", "AUTO_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "GUID", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbLong, 255)
				.CreateField(WorkingTableDef, "EXTENDED", DAO.DataTypeEnum.dbBoolean)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "Object_Property_Dbl", "AUTO_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "GUID", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbDouble, 255)
				.CreateField(WorkingTableDef, "EXTENDED", DAO.DataTypeEnum.dbBoolean)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "Object_Property_Date", "AUTO_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "GUID", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbDate, 255)
				.CreateField(WorkingTableDef, "EXTENDED", DAO.DataTypeEnum.dbBoolean)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "Object_Property_Bln", "AUTO_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "GUID", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbBoolean)
				.CreateField(WorkingTableDef, "EXTENDED", DAO.DataTypeEnum.dbBoolean)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "Object_Property_Img", "AUTO_ID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "GUID", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "VALUE", DAO.DataTypeEnum.dbLongBinary)
				.CreateField(WorkingTableDef, "EXTENDED", DAO.DataTypeEnum.dbBoolean)
			Else
				blnIsSuccess = False
			End If

			' LookupLists, LookupListCols and LookupListColValues form a three-level chain: a list
			' by LISTID, its columns by LISTCOLUMNID, and each cell placed by VALUEROW and
			' VALUECOLUMN.
			WorkingTableDef = .CreateTable(WorkingDatabase, "LookupLists", "LISTID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "LISTNAME", DAO.DataTypeEnum.dbText, 255)
				.CreateField(WorkingTableDef, "DESCRIPTION", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "LISTGUID", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "LISTTYPE", DAO.DataTypeEnum.dbLong)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "LookupListCols", "LISTCOLUMNID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "LISTID", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "COLUMNNAME", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "COLUMNORDER", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "EXCEPTIONVALUE", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "COLUMNWIDTHINTWIPS", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "ISHIDDEN", DAO.DataTypeEnum.dbBoolean)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "LookupListColValues", "LISTCOLUMNVALUEID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "LISTCOLUMNID", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "THEVALUE", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "VALUEROW", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "VALUECOLUMN", DAO.DataTypeEnum.dbLong)
			Else
				blnIsSuccess = False
			End If

			' The four connection tables each identify a connection by a LETTER text column
			' limited to 3 characters.
			WorkingTableDef = .CreateTable(WorkingDatabase, "ExcelConnections", "AUTOID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "LETTER", DAO.DataTypeEnum.dbText, 3, True)
				.CreateField(WorkingTableDef, "NOTE", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "WORKBOOKNAME", DAO.DataTypeEnum.dbText, 255, True)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "EmulatorConnections", "AUTOID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "EMULATORTYPE", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "HOSTTYPE", DAO.DataTypeEnum.dbLong)
				.CreateField(WorkingTableDef, "LETTER", DAO.DataTypeEnum.dbText, 3, True)
				.CreateField(WorkingTableDef, "NOTE", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "SHORTNAME", DAO.DataTypeEnum.dbText, 1, True)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "FtpConnections", "AUTOID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "LETTER", DAO.DataTypeEnum.dbText, 3, True)
				.CreateField(WorkingTableDef, "HOST", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "PORT", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "LOGINTYPE", DAO.DataTypeEnum.dbLong, 255, True)
				.CreateField(WorkingTableDef, "UNAME", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "PWORD", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "NOTE", DAO.DataTypeEnum.dbText, 255, True)
			Else
				blnIsSuccess = False
			End If

			WorkingTableDef = .CreateTable(WorkingDatabase, "PDFConnections", "AUTOID")

			If Not WorkingTableDef Is Nothing Then
				.CreateField(WorkingTableDef, "LETTER", DAO.DataTypeEnum.dbText, 3, True)
				.CreateField(WorkingTableDef, "PDFNAME", DAO.DataTypeEnum.dbText, 255, True)
				.CreateField(WorkingTableDef, "NOTE", DAO.DataTypeEnum.dbText, 255, True)
			Else
				blnIsSuccess = False
			End If

		End With

' Reached both by falling out of the With block and by the early GoTo. On Error Resume Next keeps
' a failing Close from jumping back into ErrorHandler.
ExitProcedure:
		On Error Resume Next
		If (WorkingDatabase IsNot Nothing) Then
			WorkingDatabase.Close()
			WorkingDatabase = Nothing
		End If

		WorkingTableDef = Nothing
		' Returning here also keeps execution from running on into ErrorHandler.
		Return blnIsSuccess

ErrorHandler:
		' Tracing happens only when a diagnostics object exists and tracing is on; otherwise the
		' error is dropped silently.
		If (Not mobjDiagnostics Is Nothing) Then
			If (mobjDiagnostics.IsTraceOn) Then
				mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Error = '" & Err.ToString & "'")
			End If
		End If

		' Resume Next continues at the statement after the one that failed, so a single failing
		' CreateField does not abandon the rest of the schema.
		Resume Next

	End Function

	''' <summary>
	''' Deletes every Objects row whose GUID equals strGUID. Returns True once at least one row was
	''' found and the loop finished; no match, an unopened file, or an error that jumps to
	''' ExitProcedure first leaves it False. Only the Objects table is touched; property rows for
	''' the same GUID are left alone.
	''' </summary>
	Private Function DeleteFromObjectTable(ByVal strGUID As String) As Boolean
#Region "Variable Declarations"
		Dim WorkingDatabase As DAO.Database = Nothing
		Dim WorkingRecordset As DAO.Recordset = Nothing
		Dim strSQL As String = String.Empty
		Dim lngErrorNumber As Integer
		Dim strErrorDescription As String
#End Region

		On Error GoTo ErrorHandler

		DeleteFromObjectTable = False

		' Opens the current project's file rather than a path argument, and exits with False if
		' opening fails.
		WorkingDatabase = Me.mobjAccessDatabaseHelper.OpenAccessDatabase(Me.mstrFullScriptProjectPath, False, False)
		If WorkingDatabase Is Nothing Then
			GoTo ExitProcedure
		End If

		' The GUID goes through mobjFTWin32.FormatForSQL before being placed between single quotes
		' in the WHERE clause.
		strSQL = "SELECT * FROM Objects WHERE GUID = '" & Me.mobjFTWin32.FormatForSQL(strGUID) & "'"
		WorkingRecordset = WorkingDatabase.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)

		' An empty result closes the recordset and exits with False. ExitProcedure then closes it
		' a second time, and On Error Resume Next absorbs any error from that.
		If Me.mobjAccessDatabaseHelper.IsEmptyRecordset(WorkingRecordset) Then
			WorkingRecordset.Close()
			GoTo ExitProcedure
		End If

		With WorkingRecordset
			' Delete removes the current row and MoveNext steps past it, so the loop ends at EOF
			' after the last match. With two matching rows, it runs two Delete/MoveNext pairs.
			.MoveFirst()
			Do Until (.EOF = True)
				.Delete()
				.MoveNext()
			Loop
		End With

		DeleteFromObjectTable = True

ExitProcedure:
		On Error Resume Next
		' The recordset is closed before the database, and each is set to Nothing afterwards.
		If (WorkingRecordset IsNot Nothing) Then
			WorkingRecordset.Close()
			WorkingRecordset = Nothing
		End If

		If (WorkingDatabase IsNot Nothing) Then
			WorkingDatabase.Close()
			WorkingDatabase = Nothing
		End If

		' Exit Function stops the fall-through into ErrorHandler.
		Exit Function

ErrorHandler:
		' The number and description are copied to locals before the Select so that the trace call
		' reports the original error.
		lngErrorNumber = Err.Number
		strErrorDescription = Err.Description
		' Codes 3021, 94 and 3420 are ignored and execution resumes at the next statement. Codes
		' 3024, 3044 and 3078 go straight to cleanup without tracing or raising an event. Any
		' other number falls through to tracing and FTError.
		Select Case lngErrorNumber
			Case 3021
				Resume Next
			Case 94 'Invalid use of Null
				Resume Next
			Case 3024, 3044, 3078
				'Could not find file ...
				'If the file is not there, then, we will never be able to open it.
				Resume ExitProcedure
			Case 3420
				Resume Next
			Case Else

		End Select

		If (Not mobjDiagnostics Is Nothing) Then
			If (mobjDiagnostics.IsTraceOn) Then
				mobjDiagnostics.AddTraceErr(Reflection.MethodInfo.GetCurrentMethod, lngErrorNumber, strErrorDescription)
			End If
		End If

		' FTError carries the description, the method name, the number and an exclamation
		' message-box style for whoever handles the event. The function then leaves through
		' cleanup with its result still False.
		RaiseEvent FTError(Err.Description, Reflection.MethodInfo.GetCurrentMethod.ToString, lngErrorNumber, MsgBoxStyle.Exclamation)

		GoTo ExitProcedure

	End Function

	''' <summary>
	''' Removes an integration package and the objects hanging off it from the project file. Buttons
	''' are found as Object_Property_Str rows whose PKG_BTN_PARENT_GUID value is the package GUID.
	''' For each button, rows whose PKG_MENUITEM_PARENT_GUID value is that button's GUID are found
	''' next. For a package P with buttons B1 and B2, where B1 has items M1 and M2, objects are
	''' removed in the order B1, M1, M2, B2, and finally P's Objects row.
	''' </summary>
	Private Function DeleteIntegrationPkgFromFile(ByVal strIntegrationPkgGUID As String) As Boolean
#Region "Variable Declarations"
		Dim WorkingDatabase As DAO.Database = Nothing
		Dim WorkingRecordset1 As DAO.Recordset = Nothing
		Dim WorkingRecordset2 As DAO.Recordset = Nothing
		Dim strSQL As String = String.Empty
		' Holds the GUID of the button row currently visited in the outer loop.
		Dim strMenuItemGUID As String = String.Empty
		' Holds the GUID of the current row in the inner loop.
		Dim strTempGUID As String = String.Empty
		Dim lngErrorNumber As Integer
		Dim strErrorDescription As String
#End Region

		On Error GoTo ErrorHandler
		DeleteIntegrationPkgFromFile = False

		WorkingDatabase = Me.mobjAccessDatabaseHelper.OpenAccessDatabase(Me.mstrFullScriptProjectPath, False, False)
		If WorkingDatabase Is Nothing Then
			GoTo ExitProcedure
		End If

		'Delete all actions of package before deleting package object
		Me.mobjAccessDatabaseHelper.DeleteObjectProperties(Me.mstrFullScriptProjectPath, strIntegrationPkgGUID)

		' Finds the button link rows, whose GUID column is the button and whose VALUE holds the
		' package GUID. This query runs after the package's own properties were removed above.
		strSQL = "SELECT * FROM Object_Property_Str WHERE PROPERTY_NAME = 'PKG_BTN_PARENT_GUID' AND VALUE = '" & Me.mobjFTWin32.FormatForSQL(strIntegrationPkgGUID) & "'"
		WorkingRecordset1 = WorkingDatabase.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)

		' With no button rows the walk below is skipped and only the package's Objects row remains
		' to be deleted.
		If Me.mobjAccessDatabaseHelper.IsEmptyRecordset(WorkingRecordset1) Then
			WorkingRecordset1.Close()
			WorkingRecordset1 = Nothing
			GoTo DeletePackageObject
		End If

		'***(1)***
		With WorkingRecordset1
			.MoveFirst()
			Do Until (.EOF = True)
				' The button GUID is read before any helper call or Delete acts on this row.
				strMenuItemGUID = CType(.Fields.Item("GUID").Value, String)
				Me.mobjAccessDatabaseHelper.DeleteFromObjectTable(Me.mstrFullScriptProjectPath, strMenuItemGUID) 'delete package BUTTON object from database DAO file
				Me.mobjAccessDatabaseHelper.DeleteObjectProperties(Me.mstrFullScriptProjectPath, strMenuItemGUID) 'delete package BUTTON object properties from database DAO file
				Me.DeleteTargetAppInfoFromRecordset(strMenuItemGUID)	'Delete all TargetApp info for this button
				Me.DeletePkgActionsFromRecordset(strMenuItemGUID)		'delete package action objects from database DAO file

				'Package MENUITEM is button's parent
				strSQL = "SELECT * FROM Object_Property_Str WHERE PROPERTY_NAME = 'PKG_MENUITEM_PARENT_GUID' AND VALUE = '" & Me.mobjFTWin32.FormatForSQL(strMenuItemGUID) & "'"
				' Selects rows whose PKG_MENUITEM_PARENT_GUID VALUE is this button's GUID; each
				' row's GUID names an object tied to the button.
				WorkingRecordset2 = WorkingDatabase.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)

				If Me.mobjAccessDatabaseHelper.IsEmptyRecordset(WorkingRecordset2) Then
					' WorkingRecordset2 is closed but left assigned. The next button reassigns it,
					' and ExitProcedure closes it again with errors ignored.
					WorkingRecordset2.Close()
				Else
					'***(2)***
					With WorkingRecordset2
						.MoveFirst()
						Do Until (.EOF = True)
							strTempGUID = CType(.Fields.Item("GUID").Value, String)
							Me.mobjAccessDatabaseHelper.DeleteFromObjectTable(Me.mstrFullScriptProjectPath, strTempGUID) 'delete object from database DAO file
							Me.mobjAccessDatabaseHelper.DeleteObjectProperties(Me.mstrFullScriptProjectPath, strTempGUID) 'delete object properties from database DAO file
							Me.DeletePkgActionsFromRecordset(strTempGUID) 'delete package action objects from database DAO file
							' After the object's data is removed, its link row is deleted from
							' Object_Property_Str and the walk moves on.
							.Delete()
							.MoveNext()
						Loop
					End With
					WorkingRecordset2.Close()
				End If
				' The button's PKG_BTN_PARENT_GUID link row is deleted only after every row under
				' that button has been processed.
				WorkingRecordset1.Delete()
				WorkingRecordset1.MoveNext()
			Loop
		End With

' Reached by fall-through after the button loop, or directly when no buttons exist.
DeletePackageObject:
		'***(3)***
		Me.mobjAccessDatabaseHelper.DeleteFromObjectTable(Me.mstrFullScriptProjectPath, strIntegrationPkgGUID) 'delete package object from database DAO file

		' Reached after every button row, if any, has been walked.
		DeleteIntegrationPkgFromFile = True

' Closes the inner recordset, then the outer one, then the database. On Error Resume Next absorbs
' errors from objects already closed.
ExitProcedure:
		On Error Resume Next
		If (WorkingRecordset2 IsNot Nothing) Then
			WorkingRecordset2.Close()
			WorkingRecordset2 = Nothing
		End If
		If (WorkingRecordset1 IsNot Nothing) Then
			WorkingRecordset1.Close()
			WorkingRecordset1 = Nothing
		End If
		If (WorkingDatabase IsNot Nothing) Then
			WorkingDatabase.Close()
			WorkingDatabase = Nothing
		End If

		Exit Function

ErrorHandler:
		lngErrorNumber = Err.Number
		strErrorDescription = Err.Description
		' Same policy as DeleteFromObjectTable: 3021, 94 and 3420 resume at the next statement, so
		' the walk continues past them. Codes 3024, 3044 and 3078 exit untraced with the result
		' still False, since True is set only after DeletePackageObject.
		Select Case lngErrorNumber
			Case 3021
				Resume Next
			Case 94 'Invalid use of Null
				Resume Next
			Case 3024, 3044, 3078

				Resume ExitProcedure

			Case 3420
				Resume Next
			Case Else
		End Select

		If (Not mobjDiagnostics Is Nothing) Then
			If (mobjDiagnostics.IsTraceOn) Then
				mobjDiagnostics.AddTraceErr(Reflection.MethodInfo.GetCurrentMethod, lngErrorNumber, strErrorDescription)
			End If
		End If

		' Other errors are traced, raised through FTError, and end the walk with False. Rows
		' deleted before the error are not restored by this method.
		RaiseEvent FTError(Err.Description, Reflection.MethodInfo.GetCurrentMethod.ToString, lngErrorNumber, MsgBoxStyle.Exclamation)

		GoTo ExitProcedure

	End Function

End Class
