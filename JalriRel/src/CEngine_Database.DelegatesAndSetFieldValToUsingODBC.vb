Option Strict Off
Option Explicit On

Partial Public Class CEngine_Database

    '******************************************************************************************************
    'The variables below comprise the core db engine properties and methods

    'class level reference to diagnostics object

    'Class-level reference to RunSettings class


    '4/29/02 new class module with simple properties and methods to be accessed via remoting
    '4/30/02 document public properties and methods - this will serve as the interface
    '        and will be used to generate a com interface definition (IDL)
    '****************************************************************************************************
    'Document events that fire - these are different than FTNotify, this is a
    'stream of events - each event represents a transition in the state of the engine

    Public Delegate Sub LogHistoryEventHandler(ByVal venmHistoryEventID As GalvoTra.genmHistoryEventID, _
     ByVal strDescriptionParam1 As String, ByVal strDescriptionParam2 As String, ByVal strDescriptionParam3 As String, _
     ByVal strDetail1Param1 As String, ByVal strDetail1Param2 As String, ByVal strDetail1Param3 As String, _
     ByVal strDetail2Param1 As String, ByVal strDetail2Param2 As String, ByVal strDetail2Param3 As String, _
     ByVal blnVerifyFile As Boolean, ByVal strAlternatePath As String)
    Public Delegate Sub FTErrorEventHandler(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)
    Public Delegate Sub FTNotifyEventHandler(ByVal strMsg As String)
    ''' <summary>
    ''' btnResponse is passed ByRef so that the handler can return the user's answer to the engine.
    ''' </summary>
    Public Delegate Sub FTQueryEventHandler(ByVal strMsg As String, ByVal strMsgTitle As String, _
     ByRef btnResponse As GalvoTra.genmMsgBoxResult, ByVal btnDefault As GalvoTra.genmMsgBoxResult)

    Public Delegate Sub WaitMsgLoadEventHandler(ByVal strLabel As String, ByVal intMin As Integer, ByVal intMax As Integer, ByVal bShowProgBar As Boolean, ByVal bModal As Boolean)
    Public Delegate Sub WaitMsgRecProcessedEventHandler(ByVal intCurRec As Integer, ByVal intMaxRec As Integer)
    Public Delegate Sub WaitMsgProgressEventHandler()
    Public Delegate Sub WaitMsgCloseEventHandler()

    Public Delegate Sub RecPtrWillChangeEventHandler(ByVal intOldRecPtr As Integer)
    Public Delegate Sub RecPtrChangeCompletedEventHandler(ByVal intNewRecPtr As Integer)

    '1/16/02
    'added pair of events used to notify clients of changes
    'to data in the record source
    Public Delegate Sub RecValWillChangeEventHandler(ByVal strFieldName As String, ByVal vntOldFieldVal As Object)
    Public Delegate Sub RecValChangeCompletedEventHandler(ByVal strFieldName As String, ByVal vntNewFieldVal As Object)

    '2/26/02
    '"Ready changed" events that get raised when a client makes a request via RaiseReadyChangeEvent or DontRaiseReadyChangeEvent
    Public Delegate Sub ReadyChangeEventHandler()

    Public Delegate Sub DSNInvalidEventHandler(ByVal strDSN As String)
    Public Delegate Sub DatabaseBOFEventHandler()
    Public Delegate Sub DatabaseEOFEventHandler()

    Public Delegate Sub BeforeOpenDatabaseEventHandler(ByVal strOldTableName As String)
    Public Delegate Sub AfterOpenDatabaseEventHandler(ByVal strNewTableName As String)
    Public Delegate Sub BeforeCloseDatabaseEventHandler(ByVal strTableName As String)
    Public Delegate Sub AfterCloseDatabaseEventHandler(ByVal strTableName As String)
    '********************************************************************************************************

    '********************************************************************************************************
    'Add Events, 7/23/02
    Public Delegate Sub BeforeUnmarkingRecordsEventHandler()
    Public Delegate Sub AfterUnmarkingRecordsEventHandler()
    Public Delegate Sub BeforeMarkingRecordsEventHandler()
    Public Delegate Sub AfterMarkingRecordsEventHandler()

    Public Delegate Sub UpdateFieldsEventHandler()

    ''' <summary>
    ''' Writes one field of the current record and returns True. Returns False when no recordset is
    ''' open, or when any step fails; it reports the failure itself and does not raise it.
    ''' </summary>
    Public Function SetFieldVal(ByVal strFieldName As String, _
     ByVal vntValue As Object, _
     Optional ByVal blnRaiseEvents As Boolean = False) As Boolean

        On Error GoTo L2

        Dim intRecIndex As Integer
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        If mobjRecordset Is Nothing Or Not mblnIsDatabaseOpen Then Exit Function

        With mobjRecordset
            'Add Capability to Raise Record Events, 7/24/02
            intRecIndex = CurRecPtr
            ' The "will change" event carries the value before Edit. The "completed" event carries
            ' the stored value read back after Update, which can differ from vntValue after
            ' truncation or coercion.
            If blnRaiseEvents = True Then RaiseEvent RecValWillChange(strFieldName, .Fields(strFieldName).Value)
            .Edit()
            Select Case (FieldType(strFieldName))
                Case DAO.DataTypeEnum.dbBoolean
                    ' Any string containing a T in any case counts as True. For example, "true"
                    ' and "t" give True, while "yes", "1" and "" give False.
                    If VarType(vntValue) = vbString Then
                        If InStr(1, UCase(CStr(vntValue)), "T", CompareMethod.Binary) > 0 Then
                            .Fields(strFieldName).Value = True
                        Else
                            .Fields(strFieldName).Value = False
                        End If
                    Else
                        .Fields(strFieldName).Value = CBool(vntValue)
                    End If
                Case DAO.DataTypeEnum.dbText, DAO.DataTypeEnum.dbChar
                    ' Over-long text is cut to the field size. For example, with Size 10,
                    ' "ABCDEFGHIJKL" is stored as "ABCDEFGHIJ".
                    If Len(CStr(vntValue)) > .Fields(strFieldName).Size Then
                        .Fields(strFieldName).Value = Left(CStr(vntValue), .Fields(strFieldName).Size)
                    Else
                        .Fields(strFieldName).Value = CStr(vntValue)
                    End If
                Case DAO.DataTypeEnum.dbByte, _
                 DAO.DataTypeEnum.dbInteger, _
                 DAO.DataTypeEnum.dbLong, _
                 DAO.DataTypeEnum.dbCurrency, _
                 DAO.DataTypeEnum.dbSingle, _
                 DAO.DataTypeEnum.dbDouble, _
                 DAO.DataTypeEnum.dbNumeric, _
                 DAO.DataTypeEnum.dbDecimal, _
                 DAO.DataTypeEnum.dbFloat, _
                 DAO.DataTypeEnum.dbBinary, _
                 DAO.DataTypeEnum.dbMemo, _
                 DAO.DataTypeEnum.dbLongBinary, _
                 DAO.DataTypeEnum.dbGUID

                    ' Numeric, binary, memo and GUID values are assigned as given. A value the
                    ' engine cannot convert lands in the error handler.
                    .Fields(strFieldName).Value = vntValue

                Case DAO.DataTypeEnum.dbDate, DAO.DataTypeEnum.dbTime, DAO.DataTypeEnum.dbTimeStamp
                    ' Only Date or String values are written, with their time of day. Any other
                    ' type leaves the field unchanged, but Update still runs.
                    If VarType(vntValue) = vbDate Or VarType(vntValue) = vbString Then
                        .Fields(strFieldName).Value = CDate(vntValue)
                    End If
            End Select
            .Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            'Add Capability to Raise Record Events, 7/24/02
            If blnRaiseEvents = True Then RaiseEvent RecValChangeCompleted(strFieldName, .Fields(strFieldName).Value)
        End With

        SetFieldVal = True

L1:
        'this line needed if raise error solution adopted
        On Error Resume Next
        Exit Function

L2:
        SetFieldVal = False

        intErrNumber = Err.Number
        strErrDescription = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & CStr(intErrNumber) & ": '" & strErrDescription)
            End If
        End If

        ' Error 3047 gets a fixed message about record size limits. Other errors go to the run
        ' settings error action, if one is set.
        If intErrNumber = 3047 Then
            RaiseEvent FTError("The record size is too large for the database engine. Please reduce the number or size of your fields and try again. " _
             & "(The widths of all fields combined must be less than 2,048 and the total number of fields cannot exceed 252 fields, not including Foxtrot's three fields).", _
             System.Reflection.MethodBase.GetCurrentMethod().ToString, _
             0, _
             0)
        ElseIf Not mobjRunSettings Is Nothing Then
            mobjRunSettings.Error_Action.SetUnexpectedError(intErrNumber, strErrDescription, System.Reflection.MethodBase.GetCurrentMethod())
        End If

        ' Under ODBC, the recordset is moved back to the record position captured on entry.
        If UsingODBC() Then
            MoveTo(intRecIndex, blnRaiseEvents)
        End If

        GoTo L1

    End Function

    ''' <summary>
    ''' Applies SetFieldVal to every record reached by MoveNext from the first. Returns 1 on success
    ''' and -1000 when nothing is open. On an error it sets -1000 and then re-raises, so callers see
    ''' an exception.
    ''' </summary>
    Public Function SetFieldValForAll(ByVal strFieldName As String, _
     ByVal vntFieldVal As Object, _
     Optional ByVal blnLoggedTextOnly As Boolean = False) As Integer

        'Set FieldVal for all records in the database

        'Returns Integer

        On Error GoTo L0

        Dim intCurRec As Integer
        Dim blnFirstOccurance As Boolean

        'Make sure everything needed to do the dirty work is available
        'If not return ErrNumber
        'This function can be called when no DB is open
        If mobjRecordset Is Nothing Or Not mblnIsDatabaseOpen Then
            SetFieldValForAll = -1000
            Exit Function
        End If

        ' The starting record is remembered by its RECORDNMBR value and restored through MoveTo.
        ' This relies on RECORDNMBR matching the position MoveTo takes.
        intCurRec = CInt(FieldVal("RECORDNMBR"))

        blnFirstOccurance = False

        MoveFirst(False)

        'This feature should only be possible in cases where we have a 2000 record area. Otherwise this is a waste of time
        If mstrFilter = "" Then
            ' The progress maximum is the full record count when no filter is set, and the
            ' filtered count otherwise.
            RaiseEvent WaitMsgLoad("Processing Records", 1, GetRecordCount(False), True, False)
        Else
            RaiseEvent WaitMsgLoad("Processing Records", 1, mintFilteredRecCount, True, False)
        End If

        Do While Not EOF

            RaiseEvent WaitMsgProgress()

            ' When blnLoggedTextOnly is set, only records whose LOGTEXT is non-null and non-empty
            ' are written.
            If blnLoggedTextOnly Then
                If Not FieldValIsNull("LOGTEXT") Then
                    If Len(FieldVal("LOGTEXT")) > 0 Then
                        ' Only the record that was current on entry is written with events raised,
                        ' and only once. Every other record is written silently.
                        If Not blnFirstOccurance Then
                            'First Occurance of a log text, if first occurance is our current record then log
                            'If not first occurance is not out current record, then mark our current record anyway
                            If CInt(FieldVal("RECORDNMBR")) = intCurRec Then
                                blnFirstOccurance = True
                                ' The result of SetFieldVal is ignored. It returns False instead
                                ' of raising, so one failed record does not stop the loop.
                                SetFieldVal(strFieldName, vntFieldVal, True)
                            Else
                                SetFieldVal(strFieldName, vntFieldVal, False)
                            End If
                        Else
                            SetFieldVal(strFieldName, vntFieldVal, False)
                        End If
                    End If
                End If
            Else
                If Not blnFirstOccurance Then
                    'First Occurance of a log text, if first occurance is our current record then log
                    'If not first occurance is not out current record, then mark our current record anyway
                    If CInt(FieldVal("RECORDNMBR")) = intCurRec Then
                        blnFirstOccurance = True
                        SetFieldVal(strFieldName, vntFieldVal, True)
                    Else
                        SetFieldVal(strFieldName, vntFieldVal, False)
                    End If
                Else
                    SetFieldVal(strFieldName, vntFieldVal, False)
                End If
            End If

            MoveNext(False)
        Loop

        MoveTo(intCurRec, False)
        RaiseEvent WaitMsgClose()

        SetFieldValForAll = 1

        Exit Function

L0:
        SetFieldValForAll = -1000
        Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod().ToString, Err.Description)

    End Function

    ''' <summary>
    ''' Same as SetFieldValForAll, but it visits record numbers intStart through intEnd inclusive
    ''' using MoveTo. If intStart &gt; intEnd, no record is written, but the starting record is
    ''' still restored.
    ''' </summary>
    Public Function SetFieldValRange(ByVal strFieldName As String, _
     ByVal vntFieldVal As Object, _
     ByRef intStart As Integer, _
     ByRef intEnd As Integer, _
     Optional ByVal blnLoggedTextOnly As Boolean = False, _
     Optional ByVal blnSurpressProgressBar As Boolean = False) As Integer

        'Set FieldVal for all records in a given range

        'Arguments:
        '   intStart The first record to begin the set operation
        '   intEnd   The last record to set

        'Returns Integer

        On Error GoTo L0

        Dim intCurRec As Integer
        Dim intRecIndex As Integer
        Dim blnFirstOccurance As Boolean

        'Make sure everything needed to do the dirty work is available
        'If not return ErrNumber
        'This function can be called when no DB is open
        If mobjRecordset Is Nothing Or Not mblnIsDatabaseOpen Then
            SetFieldValRange = -1000
            Exit Function
        End If

        intCurRec = CInt(FieldVal("RECORDNMBR"))
        blnFirstOccurance = False

        ' With blnSurpressProgressBar set, no wait message events are raised at all.
        If Not blnSurpressProgressBar Then
            'This feature should only be possible in cases where we have a 2000 record area. Otherwise this is a waste of time
            If mstrFilter = "" Then
                RaiseEvent WaitMsgLoad("Processing Records", 1, GetRecordCount(False), True, False)
            Else
                RaiseEvent WaitMsgLoad("Processing Records", 1, mintFilteredRecCount, True, False)
            End If
        End If

        For intRecIndex = intStart To intEnd

            MoveTo(intRecIndex, False)

            If Not blnSurpressProgressBar Then
                RaiseEvent WaitMsgProgress()
            End If

            If blnLoggedTextOnly Then
                If Not FieldValIsNull("LOGTEXT") Then
                    If Len(FieldVal("LOGTEXT")) > 0 Then
                        If Not blnFirstOccurance Then
                            'First Occurance of a log text, if first occurance is our current record then log
                            'If not first occurance is not out current record, then mark our current record anyway
                            If CInt(FieldVal("RECORDNMBR")) = intCurRec Then
                                blnFirstOccurance = True
                                SetFieldVal(strFieldName, vntFieldVal, True)
                            Else
                                SetFieldVal(strFieldName, vntFieldVal, False)
                            End If
                        Else
                            SetFieldVal(strFieldName, vntFieldVal, False)
                        End If
                    End If
                End If
            Else
                If Not blnFirstOccurance Then
                    'First Occurance of a log text, if first occurance is our current record then log
                    'If not first occurance is not out current record, then mark our current record anyway
                    If CInt(FieldVal("RECORDNMBR")) = intCurRec Then
                        blnFirstOccurance = True
                        SetFieldVal(strFieldName, vntFieldVal, True)
                    Else
                        SetFieldVal(strFieldName, vntFieldVal, False)
                    End If
                Else
                    SetFieldVal(strFieldName, vntFieldVal, False)
                End If
            End If

        Next

        MoveTo(intCurRec, False)

        If Not blnSurpressProgressBar Then
            RaiseEvent WaitMsgClose()
        End If

        SetFieldValRange = 1

        Exit Function

L0:
        SetFieldValRange = -1000
        Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod().ToString, Err.Description)

    End Function

    ''' <summary>
    ''' Returns the unmarked count over records 1 through GetRecordCount(False). Returns 0 when
    ''' nothing is open or when counting fails, because the result is set to 0 before any work.
    ''' </summary>
    Public Function UnmarkedRecords() As Integer
        'This will return the count of unmarked records, it is an interface to GetTotalUnmarkedRecords()
        'This function only handles the arguments or default arguments which will inevitably count the
        'unmarked records for the entire database

        'Arguments
        'NONE

        'Returns
        'Integer - This is the count of Unmarked Records in the Database

        Dim intStartingRecord As Integer
        Dim intEndingRecord As Integer
        Dim intRecordCount As Integer


        On Error GoTo L1
        UnmarkedRecords = 0

        'Make sure everything needed to do the dirty work is available
        'If not return ErrNumber
        'This function can be called when no DB is open
        If mobjRecordset Is Nothing Or Not mblnIsDatabaseOpen Then
            intRecordCount = 0
        Else
            intStartingRecord = 1
            intEndingRecord = GetRecordCount(False)
            intRecordCount = GetTotalUnmarkedRecords(intStartingRecord, intEndingRecord)
        End If

        UnmarkedRecords = intRecordCount


' The success path falls through to here and exits.
L0:
        'this line needed if raise error solution adopted
        On Error Resume Next
        Exit Function

L1:
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        ' Errors are traced only when diagnostics exist and tracing is on. They are never passed
        ' to the caller.
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                intErrNumber = Err.Number
                strErrDescription = Err.Description
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & CStr(intErrNumber) & ": '" & strErrDescription)
            End If
        End If

        GoTo L0

    End Function

    'Note: Currently this feature is used by Exporting scripts* in Foxtrot/38 and lists in WebTrot

    '*Any scripts that call ExportDelimited or systemdatabase_LRU_Cycle() will mark the records exported

    Public Sub UnmarkRecords(Optional ByVal intStartingRecord As Integer = 0, _
     Optional ByVal intEndingRecord As Integer = 0)

        On Error GoTo L0

        If intStartingRecord > 0 Then
            If intEndingRecord > 0 Then
                'Unmark records in range
                Call SetFieldValRange("ADDED", " ", intStartingRecord, intEndingRecord, , False)
            Else
                'Or unmark current record
                Call SetFieldValRange("ADDED", " ", intStartingRecord, intStartingRecord)
            End If
        Else
            'Unmark all the records
            Call SetFieldValForAll("ADDED", " ")
        End If

        ' This event is raised even when unmarking failed, because the handler resumes at the next
        ' line.
        RaiseEvent AfterUnmarkingRecords()

        Exit Sub

L0:
        ' Errors are skipped line by line, so the remaining steps still run.
        Resume Next

    End Sub

    ''' <summary>
    ''' Unmarks only records that have log text. Errors end the call silently, and no
    ''' AfterUnmarkingRecords event is raised.
    ''' </summary>
    Public Sub UnmarkRecordsWithLogtext()
        On Error GoTo L0

        ' 1.22.04 - Added Parameter to handle Unmarking Only Records With Logtext

        'Unmark all recs
        Call SetFieldValForAll("ADDED", " ", True)

L0:
        Exit Sub
    End Sub

    '8/7/01 - Removed the _Help prefix to make this a DCOM compatible method
    Public Function UsingODBC() As Boolean

        'Determines if a ODBC DSN Database is Opened
        'Makes this logic reusable throughout the app
        'Remote Used by CViewADO.FINDFRST and should be used by all calling CView/38 forms

        'Returns False If NO DB opened using a Direct Open via an ANSI Path
        '        or NO DB opened at all
        '        or an ERROR
        'Returns True if any of the above conditions are foiled

        On Error GoTo L0

        UsingODBC = False

        'Make sure everything needed to do the dirty work is available
        'If not use Non-Use ODBC
        If mobjRecordset Is Nothing Or Not mblnIsDatabaseOpen Then
            UsingODBC = False
            Exit Function
        End If

        If InStr(mobjDatabase.Connect, "ODBC;") > 0 Then
            UsingODBC = True
        Else
            UsingODBC = False
        End If

        Exit Function
L0:
        UsingODBC = False

    End Function

    ''' <summary>
    ''' Converts a 1-based record number to a 0-based index, clamped to the record count. With 50
    ''' records, 0 gives 0, 25 gives 24 and 60 gives 49. With no records, every input gives -1. Any
    ''' error gives 0.
    ''' </summary>
    Private Function AdjustIndex(ByVal intIndex As Integer) As Integer
        On Error GoTo L0

        AdjustIndex = intIndex - 1

        If AdjustIndex < 0 Then
            AdjustIndex = 0
        ElseIf AdjustIndex >= GetRecordCount() Then
            AdjustIndex = GetRecordCount() - 1
        End If

        Exit Function

L0:
        AdjustIndex = 0
    End Function

End Class
