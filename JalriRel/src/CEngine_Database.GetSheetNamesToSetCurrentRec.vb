' Provides record navigation, record marking and file probing for the database engine. It works
' over a shared DAO recordset (mobjRecordset), an open flag (mblnIsDatabaseOpen) and the engine's
' own BOF and EOF flags (mblnBOF, mblnEOF). The Move methods keep those flags in step with the
' recordset and raise pointer-change and end-of-data events. Counting code such as
' GetTotalUnmarkedRecords and MarkedRecords walks records with MoveTo and MoveNext, stops on
' mblnEOF and then restores the original pointer; marking writes "A" into the ADDED field.
' GetSheetNames and OpenUsingDAO open their own workspace and database, read or test them and
' close everything again, and tracing happens only when mobjDiagnostics exists with tracing on.
Option Explicit On

Imports DAO
Imports GalvoTra

Partial Public Class CEngine_Database

	'Implements scripting engine class for database
	'scripting commands.

#Region " Member Variables "

	'Class References

	'Member variables

#End Region
#Region " Events "

	''' <summary>
	''' Raised by GetSheetNames when opening or reading a database fails; it passes a message, a
	''' source text, an error number (0 for the messages built there) and the value 48.
	''' </summary>
	Public Event FTError As FTErrorEventHandler

	''' <summary>
	''' Raised by the Move methods only when they are called with blnRaiseEvents True: this one
	''' fires before the move with the old CurRecPtr, and RecPtrChangeCompleted fires after it with
	''' the new one.
	''' </summary>
	Public Event RecPtrWillChange As RecPtrWillChangeEventHandler
	Public Event RecPtrChangeCompleted As RecPtrChangeCompletedEventHandler

	''' <summary>
	''' Raised by MovePrevious and MoveNext whenever they step past either end, whatever
	''' blnRaiseEvents says, and before the recordset is moved back onto the first or last record.
	''' </summary>
	Public Event DatabaseBOF As DatabaseBOFEventHandler
	Public Event DatabaseEOF As DatabaseEOFEventHandler

#End Region
#Region " Methods "

	''' <summary>
	''' Opens strFileName in its own workspace, collects the names of the kept tables into one
	''' comma-separated string and closes the database again. For a file holding tables Orders and
	''' Customers it returns "Orders,Customers". When nothing qualifies it returns the text "No
	''' Tables or Sheets Found" rather than an empty string, and when opening fails the handler
	''' raises FTError and the result stays the empty string set at the start.
	''' </summary>
	Public Function GetSheetNames(ByVal strFileName As String, ByVal ConnectStr As String) As String
		'strFileName (IN)
		'  - can be mdf/dbf or driveletter:\path\filename.mdf

		On Error GoTo ErrHandler

		' Index into TableDefs; the error handler also reads it to name a damaged table.
		Dim lngIndex As Int32 'count the counter
		Dim lngTotFoundTables As Int32
		Dim strFoundTables As String ' , separated

		Dim objWorkspace As DAO.Workspace
		Dim objDatabase As DAO.Database

		GetSheetNames = ""

		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn = True Then
				' If you are tracing what is passed then do it.
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
						  "Bef call to -> objWorkspace.OpenDatabase(" & strFileName & ", False, False, " & ConnectStr & ")", 0, 0, False)
			End If
		End If

		' This workspace belongs to this call alone, so the shared recordset is not touched.
		' OpenDatabase runs with exclusive and read-only both off, and the caller's connect string
		' selects the driver for non-Jet files.
		objWorkspace = mobjDBEngine.CreateWorkspace("Temp", "ADMIN", "")
		objDatabase = objWorkspace.OpenDatabase(strFileName, False, False, ConnectStr)

		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn = True Then
				'If you are tracing states (like checkpoints) then do it.
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
						  "Aft call to -> objWorkspace.OpenDatabase() -> " & IIf(objDatabase Is Nothing = True, "FAILED to Open Database (objDatabase Is NOTHING)", "SUCCESSFULLY Opened Database (objDatabase is NOT Nothing)"), 0, 0, False)
			End If
		End If

		lngTotFoundTables = 0
		strFoundTables = ""

		' A table is kept only when its Attributes value equals exactly 0, dbAttachedTable or
		' dbAttachExclusive, so a table carrying any other flag, alone or combined with these, is
		' skipped.
		For lngIndex = 0 To objDatabase.TableDefs.Count - 1
			'Only native tables, attached tables and exclusively attached tables are listed.
			If (objDatabase.TableDefs(lngIndex).Attributes = 0 Or objDatabase.TableDefs(lngIndex).Attributes = DAO.TableDefAttributeEnum.dbAttachedTable Or objDatabase.TableDefs(lngIndex).Attributes = DAO.TableDefAttributeEnum.dbAttachExclusive) = False Then Continue For

			' Opening each kept table makes an unreadable one fail at this point. Error 3021 is
			' reported through FTError with the table's name, and Resume Next continues at the
			' following line, so that table is still added to the list.
			objDatabase.OpenRecordset(objDatabase.TableDefs(lngIndex).Name)
			If UCase(Left(objDatabase.TableDefs(lngIndex).Name, 5)) = "TEMP" Then Continue For
			' A comma is added only before the second and later names, so the list never starts or
			' ends with a separator.
			If Len(strFoundTables) > 0 Then strFoundTables = strFoundTables & ","
			strFoundTables = strFoundTables & objDatabase.TableDefs(lngIndex).Name
			lngTotFoundTables = lngTotFoundTables + 1
			If mobjDiagnostics Is Nothing = False Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
									 "Found TableName[" & lngTotFoundTables & "] -> '" & objDatabase.TableDefs(lngIndex).Name & "'", 0, 0, False)
				End If
			End If
		Next

		' An empty list is returned as this message text; the empty string is left for the error
		' paths.
		If lngTotFoundTables = 0 Then
			strFoundTables = "No Tables or Sheets Found"
		End If

		GetSheetNames = strFoundTables

		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
					 "Return => '" & strFoundTables & "'", 0, 0, False)
			End If
		End If

' Reached both on success and from the handler. Resume Next stops a failing Close from re-entering
' the handler, and the database is closed before the workspace that holds it.
ErrHandlerExit:
		On Error Resume Next
		If objDatabase Is Nothing = False Then
			objDatabase.Close()
			objDatabase = Nothing
		End If
		If objWorkspace Is Nothing = False Then
			objWorkspace.Close()
			objWorkspace = Nothing
		End If
		Exit Function

' Copies the error number and text before tracing, then chooses a reaction by number: most cases
' raise FTError and jump to cleanup, while 3021 resumes inside the table loop.
ErrHandler:
		Dim lngErrNumber As Int32
		Dim strErrDescription As String

		lngErrNumber = Err.Number
		strErrDescription = Err.Description

		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
						"Error " & lngErrNumber & ": '" & strErrDescription & "'", 0, 0, False)
			End If
		End If


		Select Case lngErrNumber
			Case 3018 ' Could not find the filename in the db location.
				RaiseEvent FTError("Invalid Database.", System.Reflection.MethodBase.GetCurrentMethod.ToString(), 0, 48)
				GoTo ErrHandlerExit

			Case 3021 ' Damaged table in MDF db.
				' lngIndex still points at the TableDef whose OpenRecordset failed, so that name
				' goes into the message.
				RaiseEvent FTError("Table '" & objDatabase.TableDefs(lngIndex).Name & "' is damaged or missing.", System.Reflection.MethodBase.GetCurrentMethod.ToString(), 0, 48)
				Resume Next

			Case 3343
				' Error 3343 gets the Access-specific message only when the caller passed the
				' connect string that ConTypeToConStr returns for the MDB source type; any other
				' connect string gets the raw error text.
				If ConnectStr = ConTypeToConStr(genmDataSourceType.enmDataSourceTypeMDB) Then
					RaiseEvent FTError("Before this Access database can be opened, you must turn on the 'Use DSN for Access' option in the Admin Center.", "Warning", 0, 48)
				Else
					RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString(), Err.Number, 48)
				End If
				GoTo ErrHandlerExit

			Case Else
				RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString(), Err.Number, 48)
				GoTo ErrHandlerExit

		End Select

	End Function
	''' <summary>
	''' Moves to intStartRec without events, counts the records whose ADDED field is not "A" up to
	''' intEndRec, then moves back to where it started. For records 1 to 10 with records 3 and 7
	''' marked, it returns 8. Errors are skipped with Resume Next rather than ending the count.
	''' </summary>
	Public Function GetTotalUnmarkedRecords(ByVal intStartRec As Int32, ByVal intEndRec As Int32) As Int32
		'---------------------------------------------------------------------------------------
		' Procedure	: GetTotalUnmarkedRecords
		' DateTime	: 1/11/2005 10:24
		' Purpose	:
		'               Returns the total number of records that have not been
		'               marked with the "A" flag.
		'
		' Usage		:
		'               Dim lngTotal As Long
		'               lngTotal = objDB.GetTotalUnmarkedRecords(1, 10)
		' Params    :
		'               intStartRec (In) - Int32 = Starting Record Index (0 = No Records)
		'               intEndRec   (In) - Int32 = Ending Record Index    (0 = No Records)
		'
		'               Indexes are recomputed as 1 based array.
		'---------------------------------------------------------------------------------------
		On Error GoTo ErrHandler

		Dim i As Int32
		Dim lngOriginalPtr As Int32

		GetTotalUnmarkedRecords = 0

		' Saved so that the caller's position survives the walk.
		lngOriginalPtr = Me.CurRecPtr
		MoveTo(intStartRec, False)

		i = 0

		' The loop ends when CurRecPtr passes intEndRec or when MoveNext sets mblnEOF. At the end
		' of the data MoveNext leaves the recordset on the last record, so CurRecPtr alone would
		' not stop the loop when intEndRec lies beyond the last record.
		Do While (CurRecPtr <= intEndRec And mblnEOF = False) = True
			' The value is compared as text, so anything other than exactly "A", including a
			' lower-case "a" or a blank, counts as unmarked.
			If CStr(FieldVal("ADDED")) <> "A" Then
				i = i + 1
			End If
			MoveNext()
		Loop

		GetTotalUnmarkedRecords = i

		' Restores the position saved above, again without raising events.
		MoveTo(lngOriginalPtr, False)

		Exit Function

ErrHandler:
		Resume Next

	End Function
	''' <summary>
	''' Maps a numeric field type code from the source to the DAO type used for the target field.
	''' Only the MDB and ODBCSQL source types are mapped code by code; every other source type gets
	''' dbText. Code 8 from an MDB source gives dbDate, the same code from any other source gives
	''' dbText, and an unlisted code such as 2 also gives dbText. Any error leaves the dbText
	''' default in place.
	''' </summary>
	Public Function LegalizeFieldType(ByVal venmDataSourceType As GalvoTra.genmDataSourceType, ByVal venmFieldType As Int32) As DAO.DataTypeEnum
		'---------------------------------------------------------------------------------------------------
		' Procedure	: LegalizeFieldType
		' DateTime	: 01/09/2007 13:19
		' Purpose	: Converts the inbound field type.
		' Usage		: DAO.DataTypeEnum = objDB.LegalizeFieldType
		'---------------------------------------------------------------------------------------------------
		On Error GoTo ErrHandler

		LegalizeFieldType = DAO.DataTypeEnum.dbText

		Select Case venmDataSourceType
			Case GalvoTra.genmDataSourceType.enmDataSourceTypeMDB, GalvoTra.genmDataSourceType.enmDataSourceTypeODBCSQL
				Select Case venmFieldType
					Case 3, 4, 5, 6, 7, 11, 16, 19, 20, 21
						LegalizeFieldType = DAO.DataTypeEnum.dbDouble
					Case 10, 18
						LegalizeFieldType = DAO.DataTypeEnum.dbText
					Case 1
						LegalizeFieldType = DAO.DataTypeEnum.dbBoolean
					Case 8
						LegalizeFieldType = DAO.DataTypeEnum.dbDate
					Case Else
						LegalizeFieldType = DAO.DataTypeEnum.dbText
				End Select
		End Select


ErrHandlerExit:
		On Error Resume Next
		Exit Function

ErrHandler:
		Resume ErrHandlerExit

	End Function
	''' <summary>
	''' Copies one value from objSourceField into objTargetField, converting it by the target's type
	''' when the two types differ. A non-null empty text value is written as a single space, and a
	''' null source value is replaced by a default chosen from the source's type. Any error is
	''' skipped with Resume Next, so a value that cannot be converted leaves the target as it was.
	''' </summary>
	Public Sub LegalizeFieldValue(ByVal objSourceField As DAO.Field, ByVal objTargetField As DAO.Field)
		'---------------------------------------------------------------------------------------------------
		' Procedure	: LegalizeFieldValue
		' DateTime	: 01/29/2007 08:54
		' Purpose	: Converts the inbound field value to Jet/DAO standard
		'---------------------------------------------------------------------------------------------------
		On Error GoTo ErrHandler

		' A null Value sends control to the default-value branch below.
		If IsDBNull(objSourceField) = False AndAlso IsDBNull(objSourceField.Value) = False Then
			' Empty text becomes one space whatever the target's type, and it is checked before
			' the same-type copy.
			If objSourceField.Type = DAO.DataTypeEnum.dbText AndAlso CStr(objSourceField.Value) = "" Then
				objTargetField.Value = " "
			ElseIf objSourceField.Type = objTargetField.Type Then
				objTargetField.Value = objSourceField.Value
			Else

				' Only these target types are converted. A dbBinary target, and any target type
				' not listed here, is left unchanged. For example, the text 3.5 going into a
				' dbDouble target passes through CDbl, and text for a dbBoolean target is
				' converted by mobjFTWin32.strBool.
				Select Case objTargetField.Type
					Case DAO.DataTypeEnum.dbBinary
					Case DAO.DataTypeEnum.dbText
						objTargetField.Value = CStr(objSourceField.Value)
					Case DAO.DataTypeEnum.dbDate
						objTargetField.Value = CDate(objSourceField.Value)
					Case DAO.DataTypeEnum.dbDouble
						objTargetField.Value = CDbl(objSourceField.Value)
					Case DAO.DataTypeEnum.dbBoolean
						objTargetField.Value = mobjFTWin32.strBool(CStr(objSourceField.Value))
				End Select

			End If
		Else
			' Null defaults depend on the source field's type, not the target's: the listed
			' numeric, boolean and binary kinds get 0, dates get 1 January 1900, times and
			' timestamps get 12:00, and every other type gets a single space.
			Select Case objSourceField.Type
				Case DAO.DataTypeEnum.dbBoolean, DAO.DataTypeEnum.dbInteger, DAO.DataTypeEnum.dbLong, DAO.DataTypeEnum.dbCurrency, DAO.DataTypeEnum.dbSingle, DAO.DataTypeEnum.dbDouble, DAO.DataTypeEnum.dbBigInt, DAO.DataTypeEnum.dbVarBinary, DAO.DataTypeEnum.dbNumeric, DAO.DataTypeEnum.dbDecimal, DAO.DataTypeEnum.dbFloat
					objTargetField.Value = 0

				Case DAO.DataTypeEnum.dbDate
					objTargetField.Value = CDate("01/01/1900")

				Case DAO.DataTypeEnum.dbTimeStamp, DAO.DataTypeEnum.dbTime
					objTargetField.Value = CDate("12:00")

				Case Else
					objTargetField.Value = " "
			End Select
		End If

		Exit Sub

ErrHandler:
		Resume Next

	End Sub
	''' <summary>
	''' Counts marked records as the total minus the unmarked records across records 1 to the record
	''' count. With 50 records, of which 12 lack the "A" flag, it returns 38. With no recordset or a
	''' closed database it returns 0. An error is traced and the method returns whatever was
	''' assigned before the error, normally 0.
	''' </summary>
	Public Function MarkedRecords() As Int32
		'----------------------------------------------------------------------------------------
		' Procedure	: MarkedRecords
		' DateTime	: 04/10/2006 12:00:00
		' Purpose	: Returns the number of records that have been marked in a blank design.
		'----------------------------------------------------------------------------------------

		On Error GoTo ErrHandler

		Dim intStartingRecord As Int32
		Dim intTotalRecords As Int32
		Dim intTotalUnMarkedRecords As Int32 'total number of records that haven't been marked.
		Dim intMarkedRecords As Int32 'total number of records that have been marked.

		intStartingRecord = 1
		intTotalRecords = 0
		intTotalUnMarkedRecords = 0
		intMarkedRecords = 0

		MarkedRecords = 0

		If mobjRecordset Is Nothing = True Or mblnIsDatabaseOpen = False Then
			intMarkedRecords = 0
		Else
			' The record count serves both as the total and as the last index to scan, which
			' matches the 1-based indexes that GetTotalUnmarkedRecords walks.
			intTotalRecords = GetRecordCount(False)
			intTotalUnMarkedRecords = GetTotalUnmarkedRecords(intStartingRecord, intTotalRecords)
			intMarkedRecords = intTotalRecords - intTotalUnMarkedRecords
		End If

		MarkedRecords = intMarkedRecords

ErrHandlerExit:
		On Error Resume Next
		Exit Function

ErrHandler:
		Dim lngErrNumber As Int32
		Dim strErrDescription As String

		lngErrNumber = Err.Number
		strErrDescription = Err.Description

		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
						  "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False)
			End If
		End If

		GoTo ErrHandlerExit

	End Function
	''' <summary>
	''' Writes "A" into the ADDED field of a range, of one record or of every record, then raises
	''' AfterMarkingRecords. MarkRecords(5, 9) marks records 5 to 9, MarkRecords(5) marks only
	''' record 5, and a starting index of 0 or less marks every record. Errors are skipped with
	''' Resume Next, so the event is raised even when marking failed.
	''' </summary>
	Public Sub MarkRecords(Optional ByVal intStartingRecord As Int32 = 0, Optional ByVal intEndingRecord As Int32 = 0, Optional ByVal blnSupressProgressBar As Boolean = False)
		'---------------------------------------------------------------------------------------
		' Procedure	: MarkRecords
		' DateTime	: 3/20/2005 12:00
		' Purpose	:
		'               Mark records at the current record pointer so that they can be
		'               manipulated based on the criteria of marking.
		' Params	:
		'               intStartingRecord  (In) - Int32 = Starting Record Index (0 = All Records)
		'               intEndingRecord    (In) - Int32 = Ending Record Index    (0 = using intStartingRecord)
		'---------------------------------------------------------------------------------------

		On Error GoTo ErrHandler

		If intStartingRecord > 0 Then
			If intEndingRecord > 0 Then
				SetFieldValRange("ADDED", "A", intStartingRecord, intEndingRecord, False, blnSupressProgressBar)
			Else
				SetFieldValRange("ADDED", "A", intStartingRecord, intStartingRecord, False, blnSupressProgressBar)
			End If
		Else
			' SetFieldValForAll is given no progress-bar flag, so blnSupressProgressBar has no
			' effect when every record is marked.
			SetFieldValForAll("ADDED", "A", False)
		End If

		RaiseEvent AfterMarkingRecords()

		Exit Sub

ErrHandler:
		Resume Next

	End Sub
	''' <summary>
	''' Moves the shared recordset to its first record and clears both flags. With no recordset, a
	''' closed database or an empty recordset, both mblnBOF and mblnEOF are set True and nothing
	''' moves, so callers can test either flag.
	''' </summary>
	Public Sub MoveFirst(Optional ByVal blnRaiseEvents As Boolean = False)
		'---------------------------------------------------------------------------------------
		' Procedure	: MoveFirst
		' DateTime	: 3/20/2005 12:00
		' Purpose	:
		'               Moves to the first record of the table.
		' Usage		:
		'               Call objDB.MoveFirst()
		' Params	:
		'               blnRaiseEvents     (In) - Boolean  = Determines whether to raise events 
		'                                                     during record pointer movement.
		'---------------------------------------------------------------------------------------

		On Error GoTo ErrHandler

		' EOF is cleared before the checks, and the early exits below set it back to True.
		mblnEOF = False

		If mobjRecordset Is Nothing = True Or mblnIsDatabaseOpen = False Then
			mblnEOF = True
			mblnBOF = True
			Exit Sub
		End If

		If IsEmpty() = True Then
			mblnBOF = True
			mblnEOF = True
			Exit Sub
		End If

		If blnRaiseEvents = True Then
			RaiseEvent RecPtrWillChange(CurRecPtr)
		End If

		mblnBOF = False
		mobjRecordset.MoveFirst()

		If blnRaiseEvents = True Then
			RaiseEvent RecPtrChangeCompleted(CurRecPtr)
		End If

ErrHandlerExit:
		Exit Sub

ErrHandler:
		Resume ErrHandlerExit

	End Sub
	''' <summary>
	''' Moves to the last record and clears both flags. There is no IsEmpty check here, so an error
	''' from mobjRecordset.MoveLast ends the method through the handler after mblnBOF has been
	''' cleared but before mblnEOF has.
	''' </summary>
	Public Sub MoveLast(Optional ByVal blnRaiseEvents As Boolean = False)
		'---------------------------------------------------------------------------------------
		' Procedure	: MoveLast
		' DateTime	: 1/20/2005 12:00
		' Purpose	:
		'               Moves to the last record of the table.
		' Usage		:
		'               Call objDB.MoveLast()
		' Params	:
		'               blnRaiseEvents     (In) - Boolean  = Determines whether to raise events 
		'                                                     during record pointer movement.
		'---------------------------------------------------------------------------------------

		On Error GoTo ErrHandler

		mblnBOF = False

		If mobjRecordset Is Nothing = True Or mblnIsDatabaseOpen = False Then
			mblnBOF = True
			mblnEOF = True
			Exit Sub
		End If

		If blnRaiseEvents = True Then
			RaiseEvent RecPtrWillChange(CurRecPtr)
		End If

		mobjRecordset.MoveLast()
		mblnEOF = False

		If blnRaiseEvents = True Then
			RaiseEvent RecPtrChangeCompleted(CurRecPtr)
		End If

ErrHandlerExit:
		Exit Sub

ErrHandler:
		Resume ErrHandlerExit

	End Sub
	''' <summary>
	''' Advances one record. Stepping past the end sets mblnEOF, raises DatabaseEOF and moves the
	''' recordset back onto the last record. The recordset therefore stays on a real record, and
	''' mblnEOF is the end-of-data signal that loops such as GetTotalUnmarkedRecords test.
	''' </summary>
	Public Sub MoveNext(Optional ByVal blnRaiseEvents As Boolean = False)
		'---------------------------------------------------------------------------------------
		' Procedure	: MoveNext
		' DateTime	: 1/11/2005 09:50
		' Purpose	:
		'               Moves to the next record.
		' Usage		:
		'               Call objDB.MoveNext()
		' Params	:
		'               blnRaiseEvents     (In) - Boolean  = Determines whether to raise events 
		'                                                     during record pointer movement.
		'---------------------------------------------------------------------------------------

		On Error GoTo ErrHandler

		mblnBOF = False

		If mobjRecordset Is Nothing = True Or mblnIsDatabaseOpen = False Then
			mblnBOF = True
			mblnEOF = True
			Exit Sub
		End If

		If IsEmpty() = True Then
			mblnBOF = True
			mblnEOF = True
			Exit Sub
		End If

		If blnRaiseEvents = True Then
			RaiseEvent RecPtrWillChange(CurRecPtr)
		End If

		mobjRecordset.MoveNext()

		If mobjRecordset.EOF = True Then
			mblnEOF = True
			RaiseEvent DatabaseEOF()
			' Stepping back keeps the current record readable, so the completion event reports the
			' last record rather than a position past it.
			mobjRecordset.MoveLast()
		Else
			mblnEOF = False
		End If

		If blnRaiseEvents = True Then
			RaiseEvent RecPtrChangeCompleted(CurRecPtr)
		End If

ErrHandlerExit:
		Exit Sub

ErrHandler:
		Resume ErrHandlerExit

	End Sub
	''' <summary>
	''' Mirrors MoveNext at the other end: stepping before the first record sets mblnBOF, raises
	''' DatabaseBOF and returns to the first record, which leaves mblnBOF as the signal.
	''' </summary>
	Public Sub MovePrevious(Optional ByVal blnRaiseEvents As Boolean = False)
		'---------------------------------------------------------------------------------------
		' Procedure	: MovePrevious
		' DateTime	: 1/11/2005 09:52
		' Purpose	:
		'               Moves to the previous record.
		' Usage		:
		'               Call objDB.MovePrevious()
		' Params	:
		'               blnRaiseEvents     (In) - Boolean  = Determines whether to raise events 
		'                                                     during record pointer movement.
		'---------------------------------------------------------------------------------------

		On Error GoTo ErrHandler

		' EOF is cleared first because a backward step does not leave the engine past the end; the
		' checks below set both flags again when there is nothing to move through.
		mblnEOF = False

		If mobjRecordset Is Nothing = True Or mblnIsDatabaseOpen = False Then
			mblnBOF = True
			mblnEOF = True
			Exit Sub
		End If

		If IsEmpty() = True Then
			mblnBOF = True
			mblnEOF = True
			Exit Sub
		End If

		If blnRaiseEvents = True Then
			RaiseEvent RecPtrWillChange(CurRecPtr)
		End If

		mobjRecordset.MovePrevious()

		If mobjRecordset.BOF = True Then
			mblnBOF = True
			RaiseEvent DatabaseBOF()
			mobjRecordset.MoveFirst()
		Else
			mblnBOF = False
		End If

		If blnRaiseEvents = True Then
			RaiseEvent RecPtrChangeCompleted(CurRecPtr)
		End If

ErrHandlerExit:
		Exit Sub

ErrHandler:
		Resume ErrHandlerExit

	End Sub
	''' <summary>
	''' Tests whether a file and its table can be opened through Jet, and keeps nothing open. It
	''' splits strFullPath into folder, name, extension and table, checks that the file exists,
	''' builds a connect string for the source type, then opens a workspace, a database and a
	''' dynaset and closes all three in cleanup. The shared recordset and flags are not changed.
	''' </summary>
	Public Function OpenUsingDAO(ByVal strFullPath As String, ByVal venmDataSourceType As GalvoTra.genmDataSourceType) As Int32
		'--------------------------------------------------
		' Procedure	: OpenUsingDAO
		' DateTime	: 7/25/2005 13:53
		' Purpose	:
		'               Tries to open the file and its table using Jet.
		'               Returns -1 when the file can be opened, 0 when it
		'               cannot, -2 when the table name is missing or invalid
		'               and -3 when the file does not exist.
		' Related	:
		'               The enmDataSourceType enumeration
		'--------------------------------------------------

		Dim strFullFilePath As String = String.Empty
		' strPath, strFileName, strExt and strTableName are read after the GetPathElements call as
		' its results; for MDB and ODBCSQL sources strPath is later widened to the full file path.
		Dim strPath As String = String.Empty
		Dim strFileName As String = String.Empty
		Dim strExt As String = String.Empty
		Dim strTableName As String = String.Empty
		Dim strConnectionString As String = String.Empty
		Dim objWorkspace As DAO.Workspace
		Dim objDatabase As DAO.Database
		Dim objRecordset As DAO.Recordset

		' Set to Nothing before any exit so that the cleanup block can tell which objects were
		' actually opened.
		objWorkspace = Nothing
		objDatabase = Nothing
		objRecordset = Nothing

		On Error GoTo ErrHandler

		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 1)
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
					   "Inbound params -> (strFullPath='" & strFullPath & "')" & "(venmDataSourceType=" & venmDataSourceType.ToString & ")", 1, 0, False)
			End If
		End If

		strFullFilePath = strFullPath

		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
						  "BEFORE calling .GetPathElements().", 1, 0, False)
			End If
		End If

		mobjFTWin32.GetPathElements(strFullFilePath, strPath, strFileName, strExt, strTableName, False)

		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
					  "AFTER calling .GetPathElements() -> (strPath='" & strPath &
					  "')(strFileName='" & strFileName &
					  "')(strExt='" & strExt &
					  "')(strTableName='" & strTableName & "')", 1, 0, False)
			End If
		End If

		' The existence test uses the folder, name and extension only, without the table part.
		If mobjFTWin32.FileExists(strPath & strFileName & strExt, True, False) = False Then

			If mobjDiagnostics Is Nothing = False Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
									  "WARNING: The specified file does NOT exist!  Setting -> OpenUsingDAO = -3", 1, 0, True)
				End If
			End If

			OpenUsingDAO = -3

		Else

			Select Case venmDataSourceType

				Case genmDataSourceType.enmDataSourceTypeMDB,
					genmDataSourceType.enmDataSourceTypeXLS,
					genmDataSourceType.enmDataSourceTypeTXT,
					genmDataSourceType.enmDataSourceTypeDBase5,
					genmDataSourceType.enmDataSourceTypeDelimited,
					genmDataSourceType.enmDataSourceTypeODBCExcel,
					genmDataSourceType.enmDataSourceTypeODBCOracle,
					genmDataSourceType.enmDataSourceTypeODBCParadox,
					genmDataSourceType.enmDataSourceTypeODBCWord,
					genmDataSourceType.enmDataSourceTypeODBCSQL

					' These source types need an explicit table name; without one the result is -2
					' and cleanup runs with nothing opened.
					If strTableName = "" Then

						If mobjDiagnostics Is Nothing = False Then
							If mobjDiagnostics.IsTraceOn = True Then
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
												  "WARNING: The table name has NOT been specified!  Setting -> OpenUsingDAO = -2", 1, 0, True)
							End If
						End If

						OpenUsingDAO = -2
						GoTo ErrHandlerExit

					End If

					' MDB and ODBCSQL open the file itself, so strPath becomes the full file path;
					' the other types in this group keep strPath as the folder part.
					If venmDataSourceType = genmDataSourceType.enmDataSourceTypeMDB Or venmDataSourceType = genmDataSourceType.enmDataSourceTypeODBCSQL Then
						strPath = strPath & strFileName & strExt
					End If

				' For DBase4 the file name doubles as the table name and must be at most 8
				' characters long: "CUSTOMER" passes, while "CUSTOMERS" (9 characters) returns -2.
				Case genmDataSourceType.enmDataSourceTypeDBase4

					strTableName = strFileName

					If Len(strFileName) > 8 Then

						If mobjDiagnostics Is Nothing = False Then
							If mobjDiagnostics.IsTraceOn = True Then
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
											  "WARNING: DBase III file names EXCEEDED the allowed limit of 8 chars in length!  Setting -> OpenUsingDAO = -2", 1, 0, True)
							End If
						End If

						OpenUsingDAO = -2
						GoTo ErrHandlerExit

					End If

				' Any other source type is not probed and returns 0 without creating a workspace.
				Case Else

					If mobjDiagnostics Is Nothing = False Then
						If mobjDiagnostics.IsTraceOn = True Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
									  "WARNING: Can't open any other database types using DAO!  Setting -> OpenUsingDAO = 0", 1, 0, True)
						End If
					End If

					OpenUsingDAO = 0
					GoTo ErrHandlerExit

			End Select

			strConnectionString = ConTypeToConStr(venmDataSourceType)

			If mobjDiagnostics Is Nothing = False Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
							  "BEFORE calling mobjDBEngine.CreateWorkspace().", 1, 0, False)
				End If
			End If

			' A separate Jet workspace is created on mobjDBEngine just for this probe and is
			' closed in cleanup.
			objWorkspace = mobjDBEngine.CreateWorkspace("testdao", "admin", "", DAO.WorkspaceTypeEnum.dbUseJet)

			If mobjDiagnostics Is Nothing = False Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
						  "AFTER calling mobjDBEngine.CreateWorkspace().", 1, 0, False)
				End If
			End If

			' These Nothing checks only trace. A missing workspace still reaches OpenDatabase, and
			' the error from that call goes to the handler.
			If objWorkspace Is Nothing = True Then
				If mobjDiagnostics Is Nothing = False Then
					If mobjDiagnostics.IsTraceOn = True Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
								  "daoWrkSpace is NOTHING!", 1, 0, False)
					End If
				End If
			Else
				If mobjDiagnostics Is Nothing = False Then
					If mobjDiagnostics.IsTraceOn = True Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
									  "daoWrkSpace is NOT Nothing.", 1, 0, False)
					End If
				End If
			End If

			If mobjDiagnostics Is Nothing = False Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
									  "BEFORE calling daoWrkSpace.OpenDatabase().", 1, 0, False)
				End If
			End If

			objDatabase = objWorkspace.OpenDatabase(strPath, False, False, strConnectionString)

			If mobjDiagnostics Is Nothing = False Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
									  "AFTER calling daoWrkSpace.OpenDatabase().", 1, 0, False)
				End If
			End If

			If objDatabase Is Nothing = True Then
				If mobjDiagnostics Is Nothing = False Then
					If mobjDiagnostics.IsTraceOn = True Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
								  "daoDatabase is NOTHING!", 1, 0, False)
					End If
				End If
			Else
				If mobjDiagnostics Is Nothing = False Then
					If mobjDiagnostics.IsTraceOn = True Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
									  "daoDatabase is NOT Nothing.", 1, 0, False)
					End If
				End If
			End If


			If mobjDiagnostics Is Nothing = False Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
									  "BEFORE calling daoDatabase.OpenRecordset().", 1, 0, False)
				End If
			End If

			' Opening the table as a dynaset is the real test; the recordset is closed again in
			' cleanup.
			objRecordset = objDatabase.OpenRecordset(strTableName, DAO.RecordsetTypeEnum.dbOpenDynaset)

			If mobjDiagnostics Is Nothing = False Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
									  "AFTER calling daoDatabase.OpenRecordset().", 1, 0, False)
				End If
			End If

			If objRecordset Is Nothing = True Then
				If mobjDiagnostics Is Nothing = False Then
					If mobjDiagnostics.IsTraceOn = True Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
										  "daoRecordSet is NOTHING!", 1, 0, False)
					End If
				End If
			Else
				If mobjDiagnostics Is Nothing = False Then
					If mobjDiagnostics.IsTraceOn = True Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
										  "daoRecordSet is NOT Nothing.", 1, 0, False)
					End If
				End If
			End If

			If mobjDiagnostics Is Nothing = False Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
									  "SUCCESSFULLY opened the file using DAO! Setting -> OpenUsingDAO = -1", 1, 0, False)
				End If
			End If

			' Reached once every open call has either succeeded or raised error 3420, which the
			' handler skips.
			OpenUsingDAO = -1

		End If

' Both the normal path and the handler arrive here. Objects are closed in reverse order of opening
' (recordset, database, then workspace), and Resume Next keeps a failing Close from stopping the
' rest.
ErrHandlerExit:

		On Error Resume Next

		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
						  "Entering CleanUp routine.", 1, 0, False)
			End If
		End If

		If objRecordset Is Nothing = False Then
			objRecordset.Close()
			objRecordset = Nothing
		End If

		If objDatabase Is Nothing = False Then
			objDatabase.Close()
			objDatabase = Nothing
		End If

		If objWorkspace Is Nothing = False Then
			objWorkspace.Close()
			objWorkspace = Nothing
		End If

		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 1)
			End If
		End If

		Exit Function


ErrHandler:

		Dim strErrDescription As String
		Dim lngErrNumber As Int32

		lngErrNumber = Err.Number
		strErrDescription = Err.Description

		' Error 3420 resumes at the line after the failing one, so the probe carries on and can
		' still report success. Every other error is traced, sets the result to 0 and goes to
		' cleanup.
		If lngErrNumber = 3420 Then 'Object invalid or no longer set error
			'The following error is raised when the datasource is an
			'odbc file.
			Resume Next
		End If

		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 1)
			End If
		End If

		OpenUsingDAO = 0

		GoTo ErrHandlerExit

	End Function
	''' <summary>
	''' Returns True when there is no recordset or the database is flagged closed, which is the same
	''' test the Move methods make before touching mobjRecordset.
	''' </summary>
	Public Function RecIsNothing() As Boolean
		'---------------------------------------------------------------------------------------
		' Procedure	: RecIsNothing
		' DateTime	: 1/11/2005 09:46
		' Purpose	:
		'               Returns whether the object's recordset has not been set.
		' Usage		:
		'               blnTest = objDB.RecIsNothing()
		'---------------------------------------------------------------------------------------

		On Error GoTo ErrHandler

		RecIsNothing = False

		If mobjRecordset Is Nothing = True Or mblnIsDatabaseOpen = False Then
			RecIsNothing = True
			Exit Function
		End If

		Exit Function

ErrHandler:
		Resume Next

	End Function
	''' <summary>
	''' Refreshes the recordset's Fields collection and returns True; with no recordset or a closed
	''' database it returns False without refreshing. Errors are not swallowed: the handler raises
	''' them again with this method's name as the source.
	''' </summary>
	Public Function Refresh() As Boolean
		'---------------------------------------------------------------------------------------
		' Procedure	: Refresh
		' DateTime	: 3/31/2005 17:43
		' Purpose	:
		'               Refreshes the data fields and attributes for the object's recordset
		'               object.
		' Usage		:
		'               objDB.Refresh
		'---------------------------------------------------------------------------------------

		On Error GoTo ErrHandler

		Refresh = False

		If mobjRecordset Is Nothing = True Or mblnIsDatabaseOpen = False Then
			Exit Function
		End If

		mobjRecordset.Fields.Refresh()
		Refresh = True

ErrHandlerExit:
		On Error Resume Next
		Exit Function

ErrHandler:
		Refresh = False
		Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod.ToString(),
			Err.Description)


	End Function
	''' <summary>
	''' Positions the shared recordset on the record whose RECORDNMBR field equals intRecIndex and
	''' returns the result of the find. For a non-ODBC connection, index 23 builds the criteria
	''' val(RECORDNMBR)=23, so a stored text such as "0023" still matches. For an ODBC connection
	''' the trimmed text "23" is passed to FindFirstFieldVal instead. Errors are raised again to the
	''' caller with this method as the source.
	''' </summary>
	Public Function SetCurrentRec(ByVal intRecIndex As Int32) As Boolean
		'---------------------------------------------------------------------------------------
		' Procedure	: SetCurrentRec
		' DateTime	: 4/26/2005 13:48
		' Purpose	:
		'               Sets the object's recordset to the appropriate record index.
		' Usage		:
		'               Call objDB.SetCurrentRec(23)
		' Params	:
		'               intRecIndex    (In) - Int32 == The record to index to.
		' Related	:
		'               [Table].FindFirst <== Used as record indexer.
		'---------------------------------------------------------------------------------------

		On Error GoTo ErrHandler

		Dim strFindString As String

		SetCurrentRec = False

		If mobjRecordset Is Nothing = True Or mblnIsDatabaseOpen = False Then
			Exit Function
		End If

		' The branch depends on whether the database's connect string contains "ODBC;"; InStr
		' returns 0 when it does not.
		If InStr(mobjDatabase.Connect, "ODBC;") = 0 Then
			strFindString = "val(RECORDNMBR)=" & Trim(CStr(intRecIndex))
			SetCurrentRec = FindFirst(strFindString, False)
		Else
			SetCurrentRec = FindFirstFieldVal("RECORDNMBR", Trim(CStr(intRecIndex)), False)
		End If

ErrHandlerExit:
		Exit Function

ErrHandler:
		SetCurrentRec = False
		Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod.ToString(),
			Err.Description)
	End Function

#End Region

End Class
