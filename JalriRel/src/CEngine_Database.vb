' Wraps a DAO workspace, database and one current recordset behind properties, events and
' record-editing helpers for the rest of the program. The open state lives in shared fields, and
' most string and boundary getters report a blank or true value whenever no recordset exists or
' the open flag is false, overwriting the stored field as they do. Setting Filter reopens the
' recordset from new source text, swaps it in and raises open events around the swap.
' CloseDatabase closes the recordset, then the database, then the workspace, logs history, resets
' the cached source strings and count, and drops Ready. ClearField and ClearLogtext pick a blank
' value, hand the write to range helpers, and then notify listeners.
Option Explicit On

Imports DAO

Partial Public Class CEngine_Database
#Region " Events "
    ''' <summary>
    ''' Listeners use these to follow the life cycle: closing, marking and unmarking records, Ready
    ''' changes, and field edits made through ClearField.
    ''' </summary>
    Public Event AfterCloseDatabase As AfterCloseDatabaseEventHandler
    Public Event BeforeUnmarkingRecords As BeforeUnmarkingRecordsEventHandler
    Public Event AfterUnmarkingRecords As AfterUnmarkingRecordsEventHandler
    Public Event BeforeMarkingRecords As BeforeMarkingRecordsEventHandler
    Public Event AfterMarkingRecords As AfterMarkingRecordsEventHandler
    Public Event ReadyChange As ReadyChangeEventHandler
    Public Event UpdateFields As UpdateFieldsEventHandler
#End Region

#Region "Member variables"

    ''' <summary>
    ''' Connection objects shared by every member; mobjRecordset is the single current record source
    ''' that the navigation and filter members act on.
    ''' </summary>
    Private mobjSessionSettings As CSessionSettings
    Private mobjWorkspace As DAO.Workspace
    Private mobjDatabase As DAO.Database
    Private mobjRecordset As DAO.Recordset
    Private mobjDBEngine As DAO.DBEngine
    Private mobjRunSettings As JalriRel.CRunSettings

    ''' <summary>
    ''' Starts at -1 in the constructor and is set back to -1 by CloseDatabase, so -1 means no count
    ''' has been taken for an open source.
    ''' </summary>
    Private mintRecCount As Integer
    Private mblnBOF As Boolean
    Private mblnEOF As Boolean
    ''' <summary>
    ''' Holds the row count under the current filter; clearing the filter copies mintRecCount into
    ''' it instead of counting again.
    ''' </summary>
    Private mintFilteredRecCount As Integer
    ''' <summary>
    ''' Set false by CloseDatabase; IsOpen also forces it false once the recordset reference is
    ''' Nothing.
    ''' </summary>
    Private mblnIsDatabaseOpen As Boolean
    Private mblnAbort As Boolean
    Private mblnReady As Boolean
    Private mblnOpenedViaAutomation As Boolean
    ''' <summary>
    ''' True except while CloseDatabase is raising the Ready change, when it briefly carries the
    ''' caller's argument.
    ''' </summary>
    Private mblnAdjustRunMode As Boolean
    ''' <summary>
    ''' These cached strings describe the open source; their getters blank them whenever the source
    ''' is closed, and CloseDatabase blanks them directly.
    ''' </summary>
    Private mstrConnect As String
    Private mstrRecSource As String
    Private mstrDBFullPath As String
    Private mstrTableName As String
    Private mstrDbaseName As String
    Private mstrInputFilePath As String
    Private mstrFilter As String
    Private mblnUseOfficeExcel As Boolean
    Private mstrAccessDSN As String

    Private mvenmDefaultConnectionType As GalvoTra.genmDataSourceType
    Private mblnEmailNotify As Boolean
    Private mblnDDE As Boolean

#End Region

#Region " ABORT property "
    Public Property ABORT() As Boolean
        Get
            Return mblnAbort
        End Get
        Set(ByVal Value As Boolean)
            mblnAbort = Value
        End Set
    End Property
#End Region

#Region " AccessDSN property "
    Public Property AccessDSN() As String
        Get
            Return mstrAccessDSN
        End Get
        Set(ByVal Value As String)
            mstrAccessDSN = Value
        End Set
    End Property
#End Region

#Region " AdjustRunMode property "
    ''' <summary>
    ''' ReadyChange handlers can read this to learn whether the close that triggered them asked for
    ''' a run-mode adjustment; outside CloseDatabase it is True.
    ''' </summary>
    Public ReadOnly Property AdjustRunMode() As Boolean
        Get
            Return mblnAdjustRunMode
        End Get
    End Property
#End Region

#Region " BOF property "
    Public ReadOnly Property BOF() As Boolean
        Get
            ' With no recordset, or a recordset that is not marked open, BOF is reported as true
            ' and that value is also stored back.
            If (mobjRecordset Is Nothing) Or (mblnIsDatabaseOpen = False) Then
                mblnBOF = True
            End If
            Return mblnBOF
        End Get
    End Property
#End Region

#Region " ConnectStr property "
    Public ReadOnly Property ConnectStr() As String
        Get
            ' Reading this while closed clears the cached connect string as a side effect, not
            ' just the value returned.
            If (mobjRecordset Is Nothing) Or (mblnIsDatabaseOpen = False) Then
                mstrConnect = ""
            End If
            Return mstrConnect
        End Get
    End Property
#End Region

#Region " CurRecPtr property "
    Public ReadOnly Property CurRecPtr() As Integer
        Get
            Try
                ' The current row number comes from the RECORDNMBR field of the current record;
                ' with no open source the result is 0.
                If (mobjRecordset Is Nothing) Or (mblnIsDatabaseOpen = False) Then Return 0
                Return mobjRecordset.Fields("RECORDNMBR").Value
            Catch ex As Exception
                ' Any failure, such as a missing RECORDNMBR field or no current record, yields 0,
                ' so callers cannot tell it apart from the closed case.
                Return 0
            End Try
        End Get
    End Property
#End Region

#Region " Database property "
    Public ReadOnly Property Database() As DAO.Database
        Get
            Return mobjDatabase
        End Get
    End Property
#End Region

#Region " Connect property settings "

#Region " DatabaseName "
    Public ReadOnly Property DatabaseName() As String
        Get
            ' Blanked whenever closed; CloseDatabase depends on this, because it logs history only
            ' when DatabaseName comes back non-empty.
            If (mobjRecordset Is Nothing) Or (mblnIsDatabaseOpen = False) Then
                mstrDbaseName = ""
            End If
            Return mstrDbaseName
        End Get
    End Property
#End Region

#Region " DatabasePath "
    Public ReadOnly Property DatabasePath() As String
        Get
            If (mobjRecordset Is Nothing) Or (mblnIsDatabaseOpen = False) Then
                mstrDBFullPath = ""
            End If
            Return mstrDBFullPath
        End Get
    End Property
#End Region

#End Region

    Public Property DDE() As Boolean
        Get
            Return mblnDDE
        End Get
        Set(ByVal Value As Boolean)
            mblnDDE = Value
        End Set
    End Property

#Region " DefaultConType "
    Public Property DefaultConType() As GalvoTra.genmDataSourceType
        Get
            Return mvenmDefaultConnectionType
        End Get
        Set(ByVal Value As GalvoTra.genmDataSourceType)
            mvenmDefaultConnectionType = Value
        End Set
    End Property
#End Region

#Region " Diagnostics property set "
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(ByVal Value As EvlaRo.CDiag)
            ' The diagnostics object is shared with the Win32 helper made in the constructor, so
            ' trace output from both lands in the same place.
            mobjDiagnostics = Value
            mobjFTWin32.Diagnostics = Value
        End Set
    End Property
#End Region

    Public Property EmailNotify() As Boolean
        Get
            Return mblnEmailNotify
        End Get
        Set(ByVal Value As Boolean)
            mblnEmailNotify = Value
        End Set
    End Property

#Region " EOF Property "
    Public ReadOnly Property EOF() As Boolean
        Get
            ' Same closed-source rule as BOF: EOF is forced true and stored when there is no open
            ' recordset.
            If (mobjRecordset Is Nothing) Or (mblnIsDatabaseOpen = False) Then
                mblnEOF = True
            End If
            Return mblnEOF
        End Get
    End Property
#End Region

#Region " Filter property set "
    ''' <summary>
    ''' The value is the whole record source passed to OpenRecordset (SQL text, or a table or query
    ''' name), not a WHERE fragment; an empty value means the plain table.
    ''' </summary>
    Public Property Filter() As String
        Get
            If (mobjRecordset Is Nothing) Or (mblnIsDatabaseOpen = False) Then
                mstrFilter = ""
            End If
            Return mstrFilter
        End Get

        Set(ByVal Value As String)
            Dim tstrFilterStgr As String

            tstrFilterStgr = String.Empty

            Try
                ' Assigning the current value again does nothing: no reopen, no events, no
                ' recount.
                If mstrFilter <> Value Then

                    ' Keeps the old text so the Catch block can restore it if reopening fails.
                    tstrFilterStgr = mstrFilter

                    ' Set the property value.
                    mstrFilter = Value

                    ' Raise the BeforeOpenDatabase event
                    RaiseEvent BeforeOpenDatabase((mstrTableName))
                    ' Keeps the old recordset so it can be closed only after its replacement
                    ' opens; if OpenRecordset throws, mobjRecordset is never reassigned and the
                    ' old one stays current and open.
                    Dim tobjPrevRecordset As DAO.Recordset = mobjRecordset

                    ' Apply filter
                    If UsingODBC() = True Then
                        ' Open the recordset without a filter.
                        If Value = "" Then
                            ' The ODBC path always opens a pessimistic dynaset; brackets around
                            ' the table name let names with spaces or reserved words work in the
                            ' SELECT.
                            mobjRecordset = mobjDatabase.OpenRecordset("SELECT * FROM [" & mstrTableName & "]", DAO.RecordsetTypeEnum.dbOpenDynaset, 0, DAO.LockTypeEnum.dbPessimistic)
                        Else
                            mobjRecordset = mobjDatabase.OpenRecordset((mstrFilter), DAO.RecordsetTypeEnum.dbOpenDynaset, 0, DAO.LockTypeEnum.dbPessimistic)
                        End If
                    Else
                        ' Open the recordset without a filter.
                        If Value = "" Then
                            ' The argument reads the old recordset's Type before the assignment
                            ' happens, so the new recordset keeps the same DAO type as the one it
                            ' replaces.
                            mobjRecordset = mobjDatabase.OpenRecordset((mstrTableName), mobjRecordset.Type)
                        Else
                            mobjRecordset = mobjDatabase.OpenRecordset((mstrFilter), mobjRecordset.Type)
                        End If
                    End If
                    ' Closing after the swap means no moment passes in which the class holds no
                    ' recordset.
                    If Not tobjPrevRecordset Is Nothing Then tobjPrevRecordset.Close()

                    If Value <> "" Then
                        ' Only a non-empty filter needs a fresh count. With 500 rows in the table
                        ' and an empty filter, FilteredRecordCount simply becomes 500.
                        GetRecordCount(True)
                    Else
                        mintFilteredRecCount = mintRecCount
                    End If

                    ' Raise the AfterOpenDatabase event
                    RaiseEvent AfterOpenDatabase((mstrTableName))

                    ' Set the property filter.
                    mstrFilter = Value

                End If

            Catch ex As Exception
                ' On failure the filter text is restored and the error is shown; AfterOpenDatabase
                ' is not raised.
                mstrFilter = tstrFilterStgr
                ' Err.Number is passed alongside the caught exception so the message shows the VB
                ' error number for the failure.
                DisplayMsg(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod(), True)
            End Try

        End Set
    End Property
#End Region

#Region " FilteredRecordCount "
    Public ReadOnly Property FilteredRecordCount() As Integer
        Get
            Return mintFilteredRecCount
        End Get
    End Property
#End Region

#Region " InputFilePath property "
    Public ReadOnly Property InputFilePath() As String
        Get
            If (mobjRecordset Is Nothing) Or (mblnIsDatabaseOpen = False) Then
                mstrInputFilePath = ""
            End If
            Return mstrInputFilePath
        End Get
    End Property
#End Region

#Region " IsOpen property "
    Public ReadOnly Property IsOpen() As Boolean
        Get
            ' Only the recordset reference is checked here; a non-null recordset returns whatever
            ' open flag was last stored.
            If mobjRecordset Is Nothing Then
                mblnIsDatabaseOpen = False
            End If
            Return mblnIsDatabaseOpen
        End Get
    End Property
#End Region

#Region " OpenedViaAutomation property "
    Public ReadOnly Property OpenedViaAutomation() As Boolean
        Get
            Return mblnOpenedViaAutomation
        End Get
    End Property
#End Region

#Region " Ready property "
    Public Property Ready() As Boolean
        Get
            Return mblnReady
        End Get
        Set(ByVal Value As Boolean)
            ' An event fires only on a real change. The constructor sets False while the field is
            ' already False, so no ReadyChange is raised during construction.
            If Value <> mblnReady Then
                mblnReady = Value
                RaiseEvent ReadyChange()
            End If
        End Set
    End Property
#End Region

#Region " RecordCount "
    Public ReadOnly Property RecordCount() As Integer
        Get
            Return mintRecCount
        End Get
    End Property
#End Region

#Region " RecordSet property "
    Public ReadOnly Property RecordSet() As DAO.Recordset
        Get
            Return mobjRecordset
        End Get
    End Property
#End Region

#Region " RecSource property "
    Public ReadOnly Property RecSource() As String
        Get
            If (mobjRecordset Is Nothing) Or (mblnIsDatabaseOpen = False) Then
                mstrRecSource = ""
            End If
            Return mstrRecSource
        End Get
    End Property
#End Region

#Region " RunSettings "
    Public Property RunSettings() As JalriRel.CRunSettings
        Get
            Return mobjRunSettings
        End Get
        Set(ByVal Value As JalriRel.CRunSettings)
            mobjRunSettings = Value
        End Set
    End Property
#End Region

#Region " SessionSettings "
    Public Property SessionSettings() As JalriRel.CSessionSettings
        Get
            Return mobjSessionSettings
        End Get
        Set(ByVal Value As JalriRel.CSessionSettings)
            mobjSessionSettings = Value
        End Set
    End Property
#End Region

#Region " TableName "
    Public ReadOnly Property TableName() As String
        Get
            If (mobjRecordset Is Nothing) Or (mblnIsDatabaseOpen = False) Then
                mstrTableName = ""
            End If
            Return mstrTableName
        End Get
    End Property
#End Region

#Region " UseDSN "
    Public Property UseDSN() As Boolean
        Get
            Return mblnUseDSN
        End Get
        Set(ByVal Value As Boolean)
            mblnUseDSN = Value
        End Set
    End Property
#End Region

#Region " UseOfficeExcel "
    Public Property UseOfficeExcel() As Boolean
        Get
            Return mblnUseOfficeExcel
        End Get
        Set(ByVal Value As Boolean)
            mblnUseOfficeExcel = Value
        End Set
    End Property
#End Region

    '***************************************************
    'Constructor
    Public Sub New()

        Try

            ' Every later DAO object comes from this engine instance.
            mobjDBEngine = New DAO.DBEngine

            ' Instance FTWin32
            mobjFTWin32 = New FTWin32.CWin32Helper

            ' Initialize abort toggle
            mblnAbort = False

            ' Initialize DDE toggle
            mblnDDE = False

            ' Email Notify toggle
            mblnEmailNotify = False

            ' By default this is FALSE. When running via Automation, we set
            ' this property TRUE
            mblnOpenedViaAutomation = False

            ' Default True; CloseDatabase changes it only while the Ready change is being raised.
            mblnAdjustRunMode = True

            ' Initialize record count
            mintRecCount = -1

            ' Initialize our generic database connection variable
            mvenmDefaultConnectionType = GalvoTra.genmDataSourceType.eDbaseIII

            ' Indicate that a database is not open at startup.
            mblnIsDatabaseOpen = False

            ' Set Ready to FALSE.
            Ready = False

        Catch ex As Exception

        End Try

    End Sub

#Region " ClearField method "
    ''' <summary>
    ''' Blanks strFieldName on the records from intStartRecord to intEndRecord with a value suited
    ''' to the field's type code, then raises UpdateFields.
    ''' </summary>
    Public Sub ClearField(ByVal strFieldName As String, ByVal intStartRecord As Integer, ByVal intEndRecord As Integer)
        Const cstrPROCNAME As String = "ClearField"

        On Error GoTo ErrorHandler

        Dim varBlankVal As Object
        Dim intFieldType As Integer


        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod())
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strFieldName='" & strFieldName & "')")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (intStartRecord=" & intStartRecord & ")")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (intEndRecord=" & intEndRecord & ")")
            End If
        End If

        ' The numeric code returned for the field picks which blank value is written below.
        intFieldType = FieldType(strFieldName)
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Field Type -> (intFieldType=" & intFieldType & ")")
            End If
        End If

        Select Case intFieldType

            ' Codes are grouped by the label each trace message gives them; codes outside the
            ' three listed groups, including unexpected ones, fall to the string case.
            Case 2, 3, 4, 5, 6, 7, 16, 19, 20, 21
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Resetting NUMERIC field to Zero.")
                    End If
                End If
                varBlankVal = 0

            Case 8, 23
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Resetting DATE field to '1/1/1900'.")
                    End If
                End If
                ' Date fields get a fixed DateSerial value instead of being cleared to a null.
                varBlankVal = DateSerial(1900, 1, 1)

            Case 1, 9, 11, 17
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Resetting BOOLEAN field to False.")
                    End If
                End If
                varBlankVal = False

            Case Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Resetting STRING field to "" "".")
                    End If
                End If
                ' Text and other fields get a single space, not an empty string.
                varBlankVal = " "
        End Select

        ' Call our routine to blank the field range value selected.
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEFORE calling SetFieldValRange().")
            End If
        End If
        ' The parentheses pass a copy of varBlankVal, so the helper cannot alter the local value;
        ' both trailing flags are False.
        SetFieldValRange(strFieldName, (varBlankVal), intStartRecord, intEndRecord, False, False)
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER calling SetFieldValRange().")
            End If
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEFORE raising UpdateFields() event.")
            End If
        End If
        ' Raised only after the range write returns without error; on error, control jumps to
        ' ErrorHandler and listeners are not told.
        RaiseEvent UpdateFields()
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER raising UpdateFields() event.")
            End If
        End If

ExitProc:
        On Error Resume Next
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod())
            End If
        End If
        Exit Sub

ErrorHandler:
        ' Errors are displayed rather than raised to the caller, and the trace exit is still
        ' written through ExitProc.
        DisplayMsg(Err.Number, Err.Description, System.Reflection.MethodBase.GetCurrentMethod(), True)
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
            End If
        End If
        Resume ExitProc
    End Sub
#End Region

#Region " ClearLogtext method "
    Public Sub ClearLogtext()
        Const cPROCNAME As String = "ClearLogtext"

        On Error GoTo ErrorHandler

        ' Writes a single space into LOGTEXT on every record through the all-records helper, with
        ' its flag False.
        SetFieldValForAll("LOGTEXT", " ", False)

ExitProc:
        On Error Resume Next
        Exit Sub

ErrorHandler:
        DisplayMsg(Err.Number, Err.Description, System.Reflection.MethodBase.GetCurrentMethod(), True)
        Resume ExitProc
    End Sub
#End Region

#Region " CloseDatabase method "
    ''' <summary>
    ''' blnAdjustRunMode is exposed through AdjustRunMode only while the Ready change is raised,
    ''' then put back to True.
    ''' </summary>
    Public Sub CloseDatabase(Optional ByVal blnAdjustRunMode As Boolean = True)
        Const cstrPROCNAME As String = "CloseDatabase"

        On Error GoTo ErrorHandler

        ' Save the path for auditing.
        Dim tstrTablePath As String
        Dim tblnLogHistEvent As Boolean
        Dim tstrRecSource As String

        ' The source text is captured before the resets below blank mstrRecSource, so both close
        ' events get the name of the source being closed.
        tstrRecSource = mstrRecSource

        ' Raise the BeforeCloseDatabase event
        RaiseEvent BeforeCloseDatabase((tstrRecSource))

        ' Pass the path to the LogHistory routine.
        If DatabaseName <> "" Then
            ' Formulate the forwardslash based database path
            tstrTablePath = mobjFTWin32.FinishPath(DatabasePath, DatabaseName)

            ' Add to the Project History.
            RaiseEvent LogHistory((GalvoTra.genmHistoryEventID.eCloseDB), "", "", "", tstrTablePath, "", "", "", "", "", False, "")
            ' Logging history is what allows AfterCloseDatabase to be raised later; closing an
            ' already closed source raises only BeforeCloseDatabase.
            tblnLogHistEvent = True
        End If

        ' Leave this call to LogHistory in case we trap premature closings.
        If Not mobjRecordset Is Nothing Then
            ' Objects close in the order recordset, database, workspace, and only while the open
            ' flag is still true, so a second call skips the DAO closes.
            If mblnIsDatabaseOpen = True Then
                mobjRecordset.Close()
            End If
        End If

        If Not mobjDatabase Is Nothing Then
            If mblnIsDatabaseOpen = True Then
                mobjDatabase.Close()
            End If
        End If

        If Not mobjWorkspace Is Nothing Then
            If mblnIsDatabaseOpen = True Then
                mobjWorkspace.Close()
            End If
        End If

        ' Reset the module-level record count
        mintRecCount = -1
        mstrRecSource = ""
        mstrDBFullPath = ""
        ' The flag is cleared only after all three closes, because each close above is gated on
        ' it.
        mblnIsDatabaseOpen = False
        mstrConnect = ""
        mstrTableName = ""
        mstrDbaseName = ""
        mstrInputFilePath = ""
        mstrFilter = ""

        ' Raise the AfterCloseDatabase event
        If tblnLogHistEvent = True Then
            RaiseEvent AfterCloseDatabase((tstrRecSource))
        End If

        mblnAdjustRunMode = blnAdjustRunMode
        ' ReadyChange fires here only if Ready was True; the assignment and reset around it make
        ' the caller's run-mode choice visible for that event alone.
        Ready = False
        mblnAdjustRunMode = True

ExitProc:
        On Error Resume Next
        ' Lets pending window messages, such as UI refreshes from the close events, run before
        ' returning.
        System.Windows.Forms.Application.DoEvents()
        Exit Sub

ErrorHandler:
        ' Any error in a close step is shown, then the remaining steps, resets, AfterCloseDatabase
        ' and the Ready change still run.
        DisplayMsg(Err.Number, Err.Description, System.Reflection.MethodBase.GetCurrentMethod(), True)
        ' Resume Next continues with the statement after the failing one, so later closes, the
        ' field resets and the Ready change still happen after an error.
        Resume Next

    End Sub
#End Region

#Region " ConTypeToConStr(genmDatabaseType) As String "

    ''' <summary>
    ''' Maps a data source type to the DAO connect-string prefix, a product name followed by a
    ''' semicolon; for example eExcel8 gives "Excel 8.0;".
    ''' </summary>
    Public Function ConTypeToConStr(ByVal intConType As GalvoTra.genmDataSourceType) As String
        Const cstrPROCNAME As String = "ConTypeToConStr"

        Dim tstrErrMsg As String


        On Error GoTo ErrorHandler

        Select Case intConType
            ' No prefix is produced for these two, so the connect string carries no
            ' installable-driver name.
            Case GalvoTra.genmDataSourceType.eNone, GalvoTra.genmDataSourceType.eDB2 'Indicating no DSN to use.
                ConTypeToConStr = ""

            Case GalvoTra.genmDataSourceType.eDbaseIII
                ConTypeToConStr = "dBASE III" & ";"

            Case GalvoTra.genmDataSourceType.eDbaseIV
                ConTypeToConStr = "dBASE IV" & ";"

            Case GalvoTra.genmDataSourceType.eDbase5
                ConTypeToConStr = "dBASE 5" & ";"

            Case GalvoTra.genmDataSourceType.eParadox3
                ConTypeToConStr = "Paradox 3.x" & ";"

            Case GalvoTra.genmDataSourceType.eParadox4
                ConTypeToConStr = "Paradox 4.x" & ";"

            Case GalvoTra.genmDataSourceType.eParadox5
                ConTypeToConStr = "Paradox 5.x" & ";"

            Case GalvoTra.genmDataSourceType.eFoxPro30
                ConTypeToConStr = "FoxPro 3.0" & ";"

            Case GalvoTra.genmDataSourceType.eExcel3
                ConTypeToConStr = "Excel 3.0" & ";"

            Case GalvoTra.genmDataSourceType.eExcel4
                ConTypeToConStr = "Excel 4.0" & ";"

            Case GalvoTra.genmDataSourceType.eExcel5
                ConTypeToConStr = "Excel 5.0" & ";"

            Case GalvoTra.genmDataSourceType.eExcel8
                ConTypeToConStr = "Excel 8.0" & ";"

            Case GalvoTra.genmDataSourceType.eWK1
                ConTypeToConStr = "Lotus WK1" & ";"

            Case GalvoTra.genmDataSourceType.eWK3
                ConTypeToConStr = "Lotus WK3" & ";"

            Case GalvoTra.genmDataSourceType.eWK4
                ConTypeToConStr = "Lotus WK4" & ";"

            Case GalvoTra.genmDataSourceType.eTextDelim
                ConTypeToConStr = "Text" & ";"

            ' Delimited and fixed-width text share one prefix; the prefix alone does not tell them
            ' apart.
            Case GalvoTra.genmDataSourceType.eTextFixed
                ConTypeToConStr = "Text" & ";"

            Case Else
                tstrErrMsg = "Unsupported Database Type."
                ' An unknown type raises FTError and leaves the return value unassigned, so
                ' callers get Nothing rather than a prefix.
                RaiseEvent FTError(tstrErrMsg, System.Reflection.MethodBase.GetCurrentMethod().ToString, 0, 0)
        End Select

ExitProc:
        On Error Resume Next
        Exit Function

ErrorHandler:
        ' Any runtime error stops in debug builds; in release builds the function returns whatever
        ' it had assigned so far.
        Debug.Assert(1 = 0)
        Resume ExitProc
    End Function
#End Region

    Public Function ConstructErr3265MsgString(ByVal strMissingFieldName As String) As String
        Const cstrPROCNAME As String = "ConstructErr3265MsgString"

        Dim tstrErrStgr As String

        tstrErrStgr = String.Empty

        On Error GoTo ErrorHandler

        ConstructErr3265MsgString = ""

        ' Every %1, matched case-insensitively, is replaced; for "CITY" the result reads "The
        ' field 'CITY' does not exist in the current database." followed by a line break and the
        ' reload hint.
        ConstructErr3265MsgString = Replace("The field '%1' does not exist in the current database.", "%1", strMissingFieldName, 1, -1, CompareMethod.Text) & vbCrLf & "Please load the correct database and try again."

ExitProc:
        On Error Resume Next
        Exit Function

ErrorHandler:
        ' Reraise error.
        Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod().ToString, Err.Description)
        Resume ExitProc
    End Function
End Class
