Option Strict Off
Option Explicit On

Imports DAO
Imports GalvoTra
Imports System.Windows.Forms

Partial Public Class CEngine_Database

	Public Function ConvertODBC(ByVal strShortDSN As String, ByVal DBQ As String, ByVal DFPath As String, ByVal inFileName As String, ByVal OutFile As String) As Boolean
		'******************************************************************************
		'Description:  Create a local database file from an ODBC data source
		'Assumptions:	ADDED(1), LOGTEXT(30) and RECORDNMBR(8) fields will be appended
		'               to the file if they do not exist.
		'Effects:
		'Inputs:       inFileName  - table to be converted
		'              OutFile     - output file
		'Returns:      True if successful,
		'              False otherwise
		'******************************************************************************
		Dim mobjDestinations As DAO.Database
		Dim mobjSource As DAO.Database
		Dim mobjDSource As DAO.Recordset
		Dim mobjDDest As DAO.Recordset
		Dim mobjTable As DAO.TableDef
		Dim mobjnewField As DAO.Field
		Dim objField As DAO.Field
		Dim strMyString As String
		Dim intNumFields As Integer
		Dim intRecordCnt As Integer
		Dim blnAddedFlag As Boolean
		Dim blnLogTextFlag As Boolean
		Dim blnRecordNmbrFlag As Boolean
		Dim strOutFileDir, strOutFileName, strOutFileExt As String
		Dim lngErrNumber As Integer
		Dim strErrDescription As String

		strOutFileDir = String.Empty
		strOutFileName = String.Empty
		strOutFileExt = String.Empty

		On Error GoTo ErrorHandler

		ConvertODBC = False

		'Open the ODBC data source.

		mobjSource = mobjDBEngine.CreateWorkspace("new", "admin",
		 "", DAO.WorkspaceTypeEnum.dbUseODBC).OpenDatabase("Test",
		 DAO.DriverPromptEnum.dbDriverCompleteRequired, False, "ODBC;DSN=" & _
		 strShortDSN & ";" & "DBQ=" & DBQ & ";DefaultDir=" & _
		 DFPath & " " & ";" & "DriverId=25;FIL=" & strShortDSN & ";" &
		 "MaxBufferSize=2048;PageTimeout=5;" & "UID=admin;")
		mobjDSource = mobjSource.OpenRecordset(inFileName,
		 DAO.RecordsetTypeEnum.dbOpenDynaset)
		If mobjDSource Is Nothing Then
			RaiseEvent FTError("ODBC error: Failure to connect to" & DFPath, System.Reflection.MethodBase.GetCurrentMethod.ToString, 0, 0)
			mobjSource = Nothing
			mobjDSource = Nothing
			Exit Function
		End If
		mobjTable = New DAO.TableDef
		intNumFields = mobjDSource.Fields.Count
		blnAddedFlag = False
		blnLogTextFlag = False
		blnRecordNmbrFlag = False
		Call mobjFTWin32.GetPathElements(OutFile, strOutFileDir, strOutFileName,
		 strOutFileExt)

		mobjTable.Name = strOutFileName

		'Build the output table based on the fields in the source file
		For intCntr As Integer = 0 To intNumFields - 1
			mobjnewField = New DAO.Field

			objField = mobjDSource.Fields(intCntr)
			mobjnewField.Name = mobjFTWin32.LegalizeName(objField.Name)
			mobjnewField.Type = LegalizeFieldType(genmDataSourceType.genmDataSourceDbase, objField.Type)
			' Widths are capped at 255. Example: a source field of size 300 becomes 255.
			mobjnewField.Size = Math.Min(objField.Size, 255)

			' The check uses the source name before LegalizeName and ignores case, so "added" also
			' counts as present.
			If UCase(objField.Name) = "ADDED" Then
				blnAddedFlag = True
			End If

			If UCase(objField.Name) = "LOGTEXT" Then
				blnLogTextFlag = True
			End If

			If UCase(objField.Name) = "RECORDNMBR" Then
				blnRecordNmbrFlag = True
			End If

			objField = Nothing
			mobjTable.Fields.Append(mobjnewField)
			If Not mobjnewField Is Nothing Then
				mobjnewField = Nothing
			End If
		Next

		'Add the ADDED field if needed

		If Not blnAddedFlag Then
			mobjnewField = New DAO.Field
			mobjnewField.Name = "Added"
			mobjnewField.Size = 1
			mobjnewField.Type = DAO.DataTypeEnum.dbText
			mobjTable.Fields.Append(mobjnewField)
			If Not mobjnewField Is Nothing Then
				mobjnewField = Nothing
			End If
		End If

		'Add the LOGTEXT field if needed

		If Not blnLogTextFlag Then
			mobjnewField = New DAO.Field
			mobjnewField.Name = "Logtext"
			mobjnewField.Size = 30
			mobjnewField.Type = DAO.DataTypeEnum.dbText
			mobjTable.Fields.Append(mobjnewField)
			If Not mobjnewField Is Nothing Then
				mobjnewField = Nothing
			End If
		End If

		'Add the RECORDNMBR field if needed

		If Not blnRecordNmbrFlag Then
			mobjnewField = New DAO.Field
			mobjnewField.Name = "Recordnmbr"
			mobjnewField.Size = 8
			mobjnewField.Type = DAO.DataTypeEnum.dbText
			mobjTable.Fields.Append(mobjnewField)
			If Not mobjnewField Is Nothing Then
				mobjnewField = Nothing
			End If

		End If

		' The dBASE III connection opens the output directory as the database, and the table name
		' is the file name without its extension.
		strMyString = Trim(strOutFileDir)

		mobjDestinations = mobjDBEngine.CreateWorkspace("new1", "admin",
		 "", DAO.WorkspaceTypeEnum.dbUseJet).OpenDatabase(strMyString,
		 False, False, "dBASE III;")
		mobjDestinations.TableDefs.Append(mobjTable)
		If Not mobjTable Is Nothing Then
			mobjTable = Nothing
		End If
		mobjDDest = mobjDestinations.OpenRecordset(strOutFileName,
		 DAO.RecordsetTypeEnum.dbOpenDynaset, 0, DAO.LockTypeEnum.dbPessimistic)

		'Now convert entire file
		mobjDSource.MoveFirst()
		'start with the first record in
		'the database
		intRecordCnt = 1
		With mobjDSource
			While Not .EOF     'Loop until end of file
				mobjDDest.AddNew()
				' Only the first intNumFields columns are filled from the source. The tracking
				' columns were appended after them, so indexes line up.
				For CntrField As Integer = 0 To intNumFields - 1
					Call LegalizeFieldValue(.Fields(CntrField),
					 mobjDDest.Fields(CntrField))
				Next CntrField
				' RECORDNMBR is a text column of width 8 holding the 1-based position in source
				' order. Example: the third record gets "3".
				mobjDDest.Fields("RECORDNMBR").Value = CStr(intRecordCnt)
				mobjDDest.Update(1, False)
				intRecordCnt = intRecordCnt + 1
				.MoveNext()
			End While
		End With

		mobjDSource.Close()
		'Close the data access object and database, free the storage used
		'by them by setting the object variable to Nothing
		mobjSource.Close()
		mobjSource = Nothing
		mobjDSource = Nothing
		mobjDDest.Close()
		mobjDestinations.Close()
		mobjDestinations = Nothing
		mobjDDest = Nothing

		ConvertODBC = True
		Exit Function

' The handler closes and releases the objects and reports the error number through
' FTError.
ErrorHandler:
		lngErrNumber = Err.Number
		strErrDescription = Err.Description
		On Error Resume Next

		If Not mobjTable Is Nothing Then
			mobjTable = Nothing
		End If

		If Not mobjSource Is Nothing Then
			mobjSource.Close()
			mobjSource = Nothing
		End If

		If Not mobjDSource Is Nothing Then
			mobjDSource.Close()
			mobjDSource = Nothing
		End If

		If Not mobjDestinations Is Nothing Then
			mobjDestinations.Close()
			mobjDestinations = Nothing
		End If

		If Not mobjDDest Is Nothing Then
			mobjDDest.Close()
			mobjDDest = Nothing
		End If

		ConvertODBC = False
		RaiseEvent FTError(strErrDescription, System.Reflection.MethodBase.GetCurrentMethod.ToString, lngErrNumber, 0)

	End Function

	Public Function ConvertSpreadsheet(ByVal SourcePath As String, _
	 ByVal SheetName As String, ByVal strOutputFileName As String, _
	 ByVal Connect As String, ByVal TrimFields As Boolean, _
	 ByVal strOutputPath As String) As Boolean
		'************************************************************************
		'Name:			ConvertSpreadsheet
		'Description:	Converts a spreadsheet to DB III for import by the main
		'				conversion program.
		'Parameters:
		'   Input:      SourcePath - file to be converted into dbIII
		'Calls:			Kill
		'Assumptions:	The directory exists to process the spreadsheet
		'************************************************************************
		Dim intX As Integer
		Dim intLoop As Integer
		Dim intFieldLength As Integer
		Dim blnAddedFlag As Boolean
		Dim blnLogTextFlag As Boolean
		Dim blnRecordNmbrFlag As Boolean
		Dim strRecordNumber As String
		Dim strFieldName As String
		Dim intNumRecords As Integer
		Dim dbExample As DAO.Database
		Dim wsExample As DAO.Workspace
		Dim rsExample2 As DAO.Recordset
		Dim arrobjNewFields() As DAO.Field
		Dim tdfSource As DAO.TableDef
		Dim tdfExample As DAO.TableDef
		Dim intNumFields As Integer
		Dim intCount As Integer
		Dim mdbSourceFile As DAO.Database
		Dim rstSourceFile As DAO.Recordset
		Dim wrkspDBEngine As DAO.Workspace
		Dim msgOverwrite As GalvoTra.genmMsgBoxResult
		Dim lngErrorNumber As Integer
		Dim strErrorDescription As String
		Dim strDir As String
		Dim strFilename As String
		Dim strExt As String
		Dim strMsg As String

		strDir = String.Empty
		strFilename = String.Empty
		strExt = String.Empty

		On Error GoTo ErrorHandler

		mobjFTWin32.GetPathElements(SourcePath, strDir, strFilename,
		 strExt)

		strMsg = "Initializing - "

		ConvertSpreadsheet = False 'error condition - if succeeds assign true

		SheetName = Trim(SheetName)
		strOutputFileName = Trim(strOutputFileName)

		'Create a temporary workspace and database name
		wrkspDBEngine = mobjDBEngine.CreateWorkspace("Temp", "ADMIN")

		'Open a connection to the source file.
		mdbSourceFile = wrkspDBEngine.OpenDatabase(SourcePath, False, False,
		 Connect)

		'Open the table
		rstSourceFile = mdbSourceFile.OpenRecordset(SheetName, DAO.RecordsetTypeEnum.dbOpenDynaset)
		tdfSource = mdbSourceFile.TableDefs(SheetName)
		'Create a temporary workspace with an attached database for the 
		'output file.
		wsExample = mobjDBEngine.CreateWorkspace("Temp", "ADMIN")
		' The output database is opened through wrkspDBEngine, the same workspace as the source.
		' wsExample is only closed at the end.
		dbExample = wrkspDBEngine.OpenDatabase(strOutputPath, False, False, "dBASE III;")

		intNumFields = tdfSource.Fields.Count
		' ReDim creates intNumFields + 1 elements, indexes 0 through intNumFields, and each gets a
		' new Field.
		ReDim arrobjNewFields(intNumFields)
		For intCount = 0 To intNumFields
			arrobjNewFields(intCount) = New DAO.Field
		Next

		tdfExample = New DAO.TableDef

		'Check to see if the import file already exists.  
		For intX = 0 To dbExample.TableDefs.Count - 1
			' Existing tables are matched case-insensitively on only the first 8 characters of the
			' output name. Example: output name "CustomerList" matches a table named "CUSTOMER".
			If UCase(dbExample.TableDefs(intX).Name) = Left(
			 UCase(strOutputFileName), 8) Then
				RaiseEvent FTQuery(("'" & strOutputFileName & "' already exists. Do you want to replace it?"), "Import Spreadsheet", msgOverwrite, genmMsgBoxResult.genmMsgBoxResultYes)
				If msgOverwrite = genmMsgBoxResult.genmMsgBoxResultYes Then
					' Deleting the existing .DBF lets the TableDefs.Append below create the table
					' again. Only the first matching table is handled.
					Kill(mobjFTWin32.FinishPath(strOutputPath, dbExample.TableDefs(intX).Name & ".DBF"))
					Exit For
				Else
					' Any answer other than Yes leaves the existing file untouched and returns
					' False.
					rstSourceFile.Close()
					mdbSourceFile.Close()
					dbExample.Close()
					Exit Function
				End If
			End If
		Next intX

		tdfExample.Name = strOutputFileName

		If TrimFields Then
			'Do an initial pass if we want to minimize the field sizes
			rstSourceFile.MoveLast(0)
			rstSourceFile.MoveFirst()

			' The progress range covers one step per record in the sizing pass, one per field,
			' plus one. Example: 50 records and 4 fields give a maximum of 55.
			RaiseEvent WaitMsgLoad("Defining fields.", 1,
				 rstSourceFile.RecordCount + intNumFields + 1, True, True)
		Else
			RaiseEvent WaitMsgLoad("Defining fields.", 1,
				 intNumFields + 1, True, True)
		End If
		Application.DoEvents()

		' These flags are the reverse of those in ConvertODBC: True here means the column must
		' still be added.
		blnRecordNmbrFlag = True
		blnAddedFlag = True
		blnLogTextFlag = True

		intLoop = 1
		strMsg = "Defining Fields - "
		'Set up the fields to create
		For intX = 0 To intNumFields - 1
			RaiseEvent WaitMsgProgress()

			' Field names are cut to 10 characters, and the tracking-column check below uses the
			' cut name. "RECORDNMBR" is exactly 10 characters, so it still matches.
			arrobjNewFields(intX).Name = Left(tdfSource.Fields(intX).Name, 10)
			strFieldName = arrobjNewFields(intX).Name

			Select Case UCase(arrobjNewFields(intX).Name)
				Case "ADDED"
					blnAddedFlag = False
				Case "LOGTEXT"
					blnLogTextFlag = False
				Case "RECORDNMBR"
					blnRecordNmbrFlag = False
			End Select

			' With TrimFields, text fields (type 10) start at width 1, and the sizing pass below
			' widens them to the longest trimmed value.
			If tdfSource.Fields(intX).Type = 10 And TrimFields Then
				arrobjNewFields(intX).Size = 1
			Else
				arrobjNewFields(intX).Size = tdfSource.Fields(intX).Size
			End If
			arrobjNewFields(intX).Type = tdfSource.Fields(intX).Type

			tdfExample.Fields.Append(arrobjNewFields(intX))
			'Check for abort condition
			If ABORT Then
				rstSourceFile.Close()
				If Not rsExample2 Is Nothing Then
					rsExample2.Close()
				End If
				mdbSourceFile.Close()
				dbExample.Close()
				wrkspDBEngine.Close()
				wsExample.Close()
				RaiseEvent WaitMsgClose()
				Exit Function
			End If
		Next intX

		'now that we have created the file, fix the text field
		'sizes to correspond to the maximum size required
		If TrimFields Then
			rstSourceFile.MoveFirst()
			strMsg = "Sizing Fields - "
			intLoop = 0
			' Loop Until runs the body before testing EOF, so this pass expects at least one
			' record.
			Do
				intLoop = intLoop + 1
				RaiseEvent WaitMsgProgress()

				For intX = 0 To intNumFields - 1
					strFieldName = tdfExample.Fields(intX).Name

					If rstSourceFile.Fields(intX).Type = 10 Then
						If Not IsDBNull(rstSourceFile.Fields(intX).Value) Then
							intFieldLength = Len(Trim(
							 CStr(rstSourceFile.Fields(intX).Value)))

							' The size can still change here because tdfExample has not been
							' appended yet. Source index intX matches tdfExample index intX, since
							' no tracking columns exist yet. Example: values "ab  " and "abcd"
							' give width 4.
							If intFieldLength > tdfExample.Fields(intX).Size Then
								tdfExample.Fields(intX).Size = intFieldLength
							End If
						End If
					End If
				Next
				rstSourceFile.MoveNext()
			Loop Until rstSourceFile.EOF

		End If

		'Add the LOGTEXT field if needed

		If blnLogTextFlag Then
			' After the For loops intX equals intNumFields, and index intNumFields already holds a
			' Field from the first ReDim, so the added columns go at intNumFields + 1 onward. They
			' are appended in the order LOGTEXT, ADDED, RECORDNMBR, which differs from the order
			' ConvertODBC uses.
			intX = intX + 1
			ReDim Preserve arrobjNewFields(intX)
			arrobjNewFields(intX) = New DAO.Field
			arrobjNewFields(intX).Name = "LOGTEXT"
			arrobjNewFields(intX).Size = 30
			arrobjNewFields(intX).Type = 10 'Text
			tdfExample.Fields.Append(arrobjNewFields(intX))
		End If

		'Add the ADDED field if needed

		If blnAddedFlag Then
			intX = intX + 1
			ReDim Preserve arrobjNewFields(intX)
			arrobjNewFields(intX) = New DAO.Field
			arrobjNewFields(intX).Name = "ADDED"
			arrobjNewFields(intX).Size = 1
			arrobjNewFields(intX).Type = 10 'Text
			tdfExample.Fields.Append(arrobjNewFields(intX))
		End If

		'Add the RECORDNMBR field if needed

		If blnRecordNmbrFlag Then
			intX = intX + 1
			ReDim Preserve arrobjNewFields(intX)
			arrobjNewFields(intX) = New DAO.Field
			arrobjNewFields(intX).Name = "RECORDNMBR"
			arrobjNewFields(intX).Size = 8
			arrobjNewFields(intX).Type = 10 'Text
			tdfExample.Fields.Append(arrobjNewFields(intX))
		End If

		dbExample.TableDefs.Append(tdfExample)

		' The source is opened again here for the copy, starting from its first record.
		rstSourceFile.Close()
		rstSourceFile = mdbSourceFile.OpenRecordset(SheetName)
		rsExample2 = dbExample.OpenRecordset(strOutputFileName)

		' Errors are ignored around the count so an empty sheet yields a record count of 0 instead
		' of jumping to the handler.
		On Error Resume Next
		rstSourceFile.MoveLast(0)
		'Get the number of records to process.
		intNumRecords = rstSourceFile.RecordCount
		rstSourceFile.MoveFirst()

		' With no records, the output table already appended above is left in place, and the
		' function returns False.
		If intNumRecords = 0 Then
			RaiseEvent FTError("No records to import!", System.Reflection.MethodBase.GetCurrentMethod.ToString, 0, 0)
			rstSourceFile.Close()
			rsExample2.Close()
			mdbSourceFile.Close()
			dbExample.Close()
			RaiseEvent WaitMsgClose()
			Exit Function
		ElseIf intNumRecords > 1000 Then
			RaiseEvent WaitMsgLoad("Importing records from '" &
			 strFilename & "'.", 1, intNumRecords + 1, True, False)
		End If

		On Error GoTo ErrorHandler
		strRecordNumber = "0"
		strMsg = "Populating Records - "
		Do
			intLoop = CInt(Val(strRecordNumber)) + 1
			If intNumRecords > 1000 Then
				RaiseEvent WaitMsgProgress()
			End If
			rsExample2.AddNew()

			' Values are copied by position, so source field intX lands in output column intX, and
			' the tracking columns come after all source fields.
			For intX = 0 To rstSourceFile.Fields.Count - 1
				strFieldName = rstSourceFile.Fields(intX).Name
				rsExample2.Fields(intX).Value = rstSourceFile.Fields(intX)
			Next

			' Str() puts a leading space before a non-negative number, so Mid(...,2) drops it
			' before CInt. Example: Str(0 + 1) gives " 1", Mid gives "1", and RECORDNMBR is set to
			' 1.
			strRecordNumber = Str(Val(strRecordNumber) + 1)
			rsExample2.Fields("RECORDNMBR").Value = CInt(Mid(strRecordNumber, 2))

			'Explicitly update the table data
			rsExample2.Update(1, False) 'update all columns at once
			'Check for abort condition
			If ABORT Then
				rstSourceFile.Close()
				rsExample2.Close()
				mdbSourceFile.Close()
				dbExample.Close()
				RaiseEvent WaitMsgClose()
				Exit Function
			End If

			rstSourceFile.MoveNext()
		Loop Until rstSourceFile.EOF

		rstSourceFile.Close()
		rsExample2.Close()
		mdbSourceFile.Close()
		dbExample.Close()
		wrkspDBEngine.Close()
		wsExample.Close()

		ConvertSpreadsheet = True 'no errors
		RaiseEvent WaitMsgClose()
		Exit Function

ErrorHandler:


		lngErrorNumber = Err.Number
		strErrorDescription = Err.Description
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				Call mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Error " & lngErrorNumber & ": '" & strErrorDescription, 0, 0, False, GalvoTra.genmTraceLineColor.genmTraceLineColorNone, True, False)
			End If
		End If

		'Specific error handling for this procedure
		Select Case lngErrorNumber
			Case 3017
				RaiseEvent FTError("This file is not in a format Foxtrot can import. Try importing it using the 'Trim Text Fields' option or exporting it to a 'dbf' format from the application that created it.", System.Reflection.MethodBase.GetCurrentMethod.ToString, 0, 0)
			Case 3010
				'Table 'X' already exists
				RaiseEvent FTError("Error " & lngErrorNumber & ": " & strErrorDescription, System.Reflection.MethodBase.GetCurrentMethod.ToString, 0, 0)
			Case 3163
				' strFieldName holds the last field name set before the error, so the message
				' names the field being defined, sized or copied.
				RaiseEvent FTError("Error Number: " & lngErrorNumber & vbCrLf & "The field '" & strFieldName & "' is too small for the data it contains. Modify the column width of your spreadsheet and try again", System.Reflection.MethodBase.GetCurrentMethod.ToString, 0, 0)
			Case 3349
				' strMsg names the stage that failed, such as "Sizing Fields - ".
				RaiseEvent FTError(strMsg & " Error Number: " & lngErrorNumber & vbCrLf & "Numeric Field overflow on field '" & strFieldName & "'.", System.Reflection.MethodBase.GetCurrentMethod.ToString, 0, 0)
			Case Else
				'all others
				RaiseEvent FTError("Error " & lngErrorNumber & ": " & strErrorDescription, System.Reflection.MethodBase.GetCurrentMethod.ToString, 0, 0)
		End Select

		' Errors are ignored while releasing references so cleanup cannot re-enter the handler.
		' Objects are closed and set to Nothing.
		On Error Resume Next

		If Not rstSourceFile Is Nothing Then
			rstSourceFile.Close()
			rstSourceFile = Nothing
		End If
		If Not mdbSourceFile Is Nothing Then
			mdbSourceFile.Close()
			mdbSourceFile = Nothing
		End If
		If Not wrkspDBEngine Is Nothing Then
			wrkspDBEngine.Close()
			wrkspDBEngine = Nothing
		End If

		If Not rsExample2 Is Nothing Then
			rsExample2.Close()
			rsExample2 = Nothing
		End If
		If Not dbExample Is Nothing Then
			dbExample.Close()
			dbExample = Nothing
		End If
		If Not wsExample Is Nothing Then
			wsExample.Close()
			wsExample = Nothing
		End If
		RaiseEvent WaitMsgClose()
	End Function

	Public Function DAOFieldSize(ByVal strFieldName As String) As Integer
		'************************************************************************
		'Description:  Return the width of the field in the database
		'Assumptions:
		'Parameters:   string:strFieldName - A field in the database
		'Returns:      integer - field size
		'Effects:
		'Inputs:
		'************************************************************************
		On Error GoTo ErrorHandler

		' Without an open recordset, 0 is returned instead of raising. Errors after this point are
		' re-raised with this method as the source.
		If mobjRecordset Is Nothing Or (Not mblnIsDatabaseOpen) Then
			Return 0
		End If

		DAOFieldSize = mobjRecordset.Fields(strFieldName).Size()

		Exit Function

		'********************************************************************
		' Local Error Handler
		'********************************************************************
ErrorHandler:
		DAOFieldSize = 0
		Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod.ToString, Err.Description)
		Exit Function

	End Function

	Public Function FieldCount() As Integer
		'************************************************************************
		'Description:  Returns the number of fields in the user-specified record
		'              source that the current record of the recordset is based
		'              on.
		'Assumptions:
		'Parameters:   None
		'Returns:
		'Effects:
		'************************************************************************
		On Error GoTo ErrorHandler

		If mobjRecordset Is Nothing Or (Not mblnIsDatabaseOpen) Then
			Return 0
		End If

		FieldCount = mobjRecordset.Fields.Count
		Exit Function

		'********************************************************************
		' Local Error Handler
		'********************************************************************
ErrorHandler:
		FieldCount = 0
		Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod.ToString, Err.Description)
		Exit Function

	End Function

	Public Function FieldExists(ByVal strFieldName As String) As Boolean
		'************************************************************************
		'Description:  Check to see if the field exists in the database
		'Assumptions:
		'Parameters:   strFieldName    a field in the database
		'Returns:      True - The field exists
		'              False - The field doesn't exist or the recordset
		'              is not open.
		'Effects:
		'Inputs:
		'************************************************************************

		On Error GoTo ErrorHandler

		If mobjRecordset Is Nothing Or (Not IsOpen) Then
			Return False
		End If

		Dim objField As Object
		' Getting the field forces the name lookup. Any error raised by the lookup, including
		' an unknown field name, returns False.
		objField = mobjRecordset.Fields(strFieldName)

		Return True

ErrorHandler:

		Return False

	End Function

	Public Function FieldName(ByVal intFieldIndex As Integer) As String
		'************************************************************************
		'Description:  Returns the name of the field in the database at the
		'              specified index
		'Assumptions:  Field indexes are zero based
		'Parameters:   integer:intFieldIndex - Field index
		'Returns:      string
		'Effects:
		'Inputs:
		'************************************************************************

		On Error GoTo ErrorHandler

		If mobjRecordset Is Nothing Or (Not mblnIsDatabaseOpen) Then
			Return ""
		End If

		If intFieldIndex < 0 Or intFieldIndex >= FieldCount() Then
			Return ""
		End If

		FieldName = mobjRecordset.Fields(intFieldIndex).Name()
		Exit Function

		'********************************************************************
		' Local Error Handler
		'********************************************************************
ErrorHandler:
		FieldName = ""
		Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod.ToString, Err.Description)
		Exit Function

	End Function

	Public Function FieldSize(ByVal strFieldName As String) As Integer
		'************************************************************************
		'Description:  Return the width of the field in the database
		'Assumptions:
		'Parameters:   string:strFieldname - A field in the database
		'Returns:      integer - field size
		'Effects:
		'Inputs:
		'************************************************************************
		On Error GoTo ErrorHandler

		If mobjRecordset Is Nothing Or (Not mblnIsDatabaseOpen) Then
			Return 0
		End If

		Dim objField As DAO.Field
		objField = mobjRecordset.Fields(strFieldName)

		' Non-text types get fixed widths: 10 for types 8 and 23, 1 for types 1 and 9, and 255 for
		' all others. Only text (type 10) reports its defined size, unlike DAOFieldSize, which
		' always returns the raw DAO size.
		If objField.Type <> 10 Then
			If objField.Type = 8 Or objField.Type = 23 Then
				FieldSize = 10
			ElseIf objField.Type = 1 Or objField.Type = 9 Then
				FieldSize = 1
			Else
				FieldSize = 255
			End If
		Else
			FieldSize = objField.Size
		End If

		objField = Nothing

		Exit Function

		'********************************************************************
		' Local Error Handler
		'********************************************************************
ErrorHandler:
		FieldSize = 0
		Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod.ToString, Err.Description)
		Exit Function

	End Function

	Public Function FieldType(ByVal strFieldName As String) As Integer
		'************************************************************************
		'Description:  Return the type of the field in the database
		'Assumptions:
		'Parameters:   string:strFieldname - A field in the database
		'Returns:      integer - field type
		'Effects:
		'Inputs:
		'************************************************************************
		On Error GoTo ErrorHandler

		If mobjRecordset Is Nothing Or (Not mblnIsDatabaseOpen) Then
			Return 0
		End If

		FieldType = mobjRecordset.Fields(strFieldName).Type

		Exit Function

		'********************************************************************
		' Local Error Handler
		'********************************************************************
ErrorHandler:
		FieldType = 0
		Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod.ToString, Err.Description)
		Exit Function

	End Function

	Public Function FieldVal(ByVal strFieldName As String) As Object
		'************************************************************************
		'Description:  Return the value of the field.
		'Assumptions:
		'Parameters:   strFieldName - The name of a field in the database
		'Returns:      The Value of the field
		'Effects:
		'Inputs:
		'************************************************************************
		On Error GoTo ErrorHandler

		' Without an open recordset the result is 0, not "".
		If mobjRecordset Is Nothing Or (Not IsOpen) Then
			Return 0
		End If

		' A null value becomes 0 for the numeric and long-binary types listed, and "" for every
		' other type.
		If IsDBNull(mobjRecordset.Fields(strFieldName) _
		 .Value()) Then
			Select Case FieldType(strFieldName)
				Case DataTypeEnum.dbCurrency, DataTypeEnum.dbDecimal, DataTypeEnum.dbDouble, DataTypeEnum.dbFloat, DataTypeEnum.dbLong, DataTypeEnum.dbInteger, DataTypeEnum.dbNumeric, DataTypeEnum.dbBigInt, DataTypeEnum.dbSingle, DataTypeEnum.dbLongBinary
					Return 0
				Case Else
					Return ""
			End Select
		Else
			Return mobjRecordset.Fields(strFieldName _
			 ).Value()
		End If

		'********************************************************************
		' Local Error Handler
		'********************************************************************
ErrorHandler:
		FieldVal = ""
		Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod.ToString, Err.Description)
		Exit Function

	End Function

	Public Function FieldValIsNull(ByVal strFieldName As String) As Boolean
		'************************************************************************
		'Description:  Returns TRUE if a record in the database has a Null
		'              value in the named field.
		'Assumptions:
		'Parameters:
		'Returns:
		'Effects:
		'Inputs:
		'************************************************************************
		On Error GoTo ErrorHandler

		' The result stays True when no recordset is open.
		FieldValIsNull = True
		If mobjRecordset Is Nothing Or (Not IsOpen) Then
		Else
			FieldValIsNull = IsDBNull(mobjRecordset.Fields(strFieldName _
			 ).Value())
		End If

		On Error Resume Next
		Exit Function

		'********************************************************************
		' Local Error Handler
		'********************************************************************
ErrorHandler:
		Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod.ToString, Err.Description)
		Exit Function

	End Function

	Public Function FindFirst(ByVal strSrchCriteria As String, _
	 Optional ByVal blnRaiseEvents As Boolean = False) As Boolean
		'************************************************************************
		'Description:  Begins a search for the first record in the Recordset
		'              object that meets the search criteria specified by argument.
		'Assumptions:
		'Parameters:   strSrchCriteria - Search criteria
		'              blnRaiseEvents - Allow code to raise events
		'Returns:      True - 	Item found
		'              False - 	No item found
		'Effects:
		'Inputs:
		'************************************************************************
		On Error GoTo ErrorHandler

		If mobjRecordset Is Nothing Or Not mblnIsDatabaseOpen Then
			Return False
		End If

		' Connections whose connect string contains "ODBC;" are never searched, and the result is
		' False.
		If InStr(mobjDatabase.Connect, "ODBC;") > 0 Then
			Return False
		End If

		Dim objRecordset As DAO.Recordset
		Dim intIndex As Integer

		objRecordset = mobjRecordset

		If blnRaiseEvents Then
			RaiseEvent RecPtrWillChange(CurRecPtr)
		End If

		' The pointer is saved so a failed search can return to it through MoveTo.
		intIndex = CurRecPtr

		' MoveFirst makes the search start from the first record, wherever the pointer was.
		objRecordset.MoveFirst()
		objRecordset.FindFirst(strSrchCriteria)
		mblnBOF = objRecordset.BOF
		mblnEOF = objRecordset.EOF
		FindFirst = Not objRecordset.NoMatch()

		If objRecordset.NoMatch() Then
			MoveTo(intIndex, blnRaiseEvents)
		ElseIf objRecordset.AbsolutePosition() + 1 <> intIndex Then

			If blnRaiseEvents Then
				RaiseEvent RecPtrChangeCompleted(CurRecPtr)
			End If
		End If

		objRecordset = Nothing

		Exit Function

		'********************************************************************
		' Local Error Handler
		'********************************************************************
ErrorHandler:
		FindFirst = False
		Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod.ToString, Err.Description)
		Exit Function

	End Function

	Public Function FindNextUnmarkedRecord(ByVal intEndRec As Integer, Optional ByVal blnRaiseEvents As Boolean = False) As Boolean
		'************************************************************************
		'Description:  Locate next unmarked record
		'Requires:
		'Parameters:   IntEndRec - Record to stop search
		'              blnRaiseEvents - Allow code to raise events
		'Returns:      True - Unmarked record found
		'              False - No more unmarked records
		'Calls:
		'Called By:
		'Effects:
		'Inputs:
		'Notes:
		'  When called positions to the next record to be processed
		'************************************************************************
		Dim blnFound As Boolean
		On Error GoTo ErrorHandler

		blnFound = False

		' The search includes intEndRec itself. A record counts as marked only when ADDED is
		' exactly "A", so blank, null or other values are treated as unmarked.
		Do While CurRecPtr <= intEndRec And Not mblnEOF
			' Skip records that are marked.
			If CStr(FieldVal("ADDED")) = "A" Then
			Else
				' Stop at the first unmarked record.
				blnFound = True

				If blnRaiseEvents Then
					RaiseEvent RecPtrChangeCompleted(CurRecPtr)
				End If

				' The recordset stays on the unmarked record so the caller can process it next.
				Exit Do
			End If
			MoveNext()
		Loop

		FindNextUnmarkedRecord = blnFound
		Exit Function

		'********************************************************************
		' Local Error Handler
		'********************************************************************
ErrorHandler:
		FindNextUnmarkedRecord = False
		Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod.ToString, Err.Description)
		Exit Function

	End Function

End Class
