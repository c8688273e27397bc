' Opens a file-based data source as the class's current workspace, database and recordset, after
' first making sure the source table has ADDED, RECORDNMBR and LOGTEXT columns. The connection
' type picks the route: gintACCESS_97 and gintACCESS_2000 files are probed with DAO and, when DAO
' cannot open them and a DSN is configured, go through ODBC; other types open a folder through Jet
' with the file name as table name. On the ODBC route missing columns are added with ALTER TABLE;
' on the Jet route a TEMP table is built, every record is copied into it, and it then replaces the
' original. The reopened table's RECORDNMBR values are then renumbered from 1, and the final
' objects are stored in the mobj fields while events report progress, errors and the open. Errors
' go to SysError, which retries, skips or reports by error number, and every exit except the early
' one for over-long names passes through CleanUp.
Option Strict Off
Option Explicit On

Imports DAO
Imports GalvoTra

Partial Public Class CEngine_Database

#Region "Public Methods"

	''' <summary>
	''' strFullFilePath may carry a table name after '!' for DAO-openable files, and
	''' venmConnectionType chooses both the connect string and the route. blnAdjustRunMode is first
	''' handed to CloseDatabase; it and blnOpenedViaAutomation are stored only when the final
	''' recordset opens. No value is returned: callers see the outcome through mblnIsDatabaseOpen,
	''' Ready and the AfterOpenDatabase or FTError events.
	''' </summary>
	Public Overloads Sub GetDatabase(ByVal strFullFilePath As String, ByVal venmConnectionType As genmDataSourceType, Optional ByVal blnOpenedViaAutomation As Boolean = False, Optional ByVal blnAdjustRunMode As Boolean = True)

		'------------------------
		'- Standard declares.
		'------------------------
		Dim intRecordCount           As Integer
		Dim strFilePath              As String = String.Empty
		Dim strFileExt               As String = String.Empty
		Dim tdtableDef               As TableDef = Nothing
		Dim strConnect               As String = String.Empty
		Dim intNumAddField           As Integer
		Dim intCurFld                As Integer
		Dim strTableName             As String = String.Empty
		Dim strFileName              As String = String.Empty
		' Cursor type for the opens that pass it. It starts as dynaset, and SysError's 3219 case
		' steps it to the next kind so that Resume re-runs the failing open with the new value.
		Dim intCursorType            As Integer
		' Connect string for the output database and the final Jet open. It starts as strConnect
		' and becomes the dBASE III string when the first recordset turns out not to be updatable.
		Dim strInputHeader           As String = String.Empty
		Dim intRecordCounter         As Integer

		'-------------------------------------------------------
		'-Additional Declares Required for Jet Database Engine.
		'-------------------------------------------------------
		Dim wspTempInput    As Workspace = Nothing
		Dim dbTempInput     As Database = Nothing
		Dim rsTempInput     As Recordset = Nothing
		Dim wspTempOutput   As Workspace = Nothing
		Dim dbTempOutput    As Database = Nothing
		Dim rsTempOutput    As Recordset = Nothing
		Dim wspInputType    As WorkspaceTypeEnum
		Dim wspOutputType   As WorkspaceTypeEnum
		Dim strDSN          As String = String.Empty
		Dim strDBEngine     As String = String.Empty
		Dim strSQL          As String
		Dim intIndex        As Integer
		' Set from the record count: True only for 1000 records or more. It gates the Modifying,
		' Verifying and Renumbering progress dialogs.
		Dim blnVerifyProgress As Boolean = True
		Dim intErrResult    As Integer
		' Field objects for the TEMP table on the Jet route, sized to the source field count plus
		' four slots.
		Dim aryAddFields()  As Field
		Dim intErrNum       As Integer
		Dim strErrDesc      As String
		Dim tdf             As TableDef
		Dim strSQLError     As String
		Dim strMessage      As String

        ' Until the Resume Next sections below, any error jumps to SysError. Its Resume statements
        ' re-run the failing statement after changing local state such as the cursor type, table
        ' name or file name, so the retry sees the new values.
        On Error GoTo SysError

        ' Tracing runs only when a diagnostics object exists and tracing is on. Every trace call
        ' in this method repeats the same guard, so a missing diagnostics object never raises an
        ' error here.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.tlcDefault)
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strFullFilePath='" & strFullFilePath & "')", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (venmConnectionType=" & venmConnectionType.ToString & ")", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (blnOpenedViaAutomation=" & blnOpenedViaAutomation.ToString & ")", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (blnAdjustRunMode=" & blnAdjustRunMode.ToString & ")", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)
        End If

        '-------------------------------
        '-close the open database
        '-------------------------------
        CloseDatabase(blnAdjustRunMode)

		'-------------------------------
		'-Initializes variables.
        '-------------------------------
        wspInputType = WorkspaceTypeEnum.dbUseJet
        ' Both workspaces default to Jet. Only the DSN branch below switches the input type to
        ' ODBC, and the output type stays Jet for the table swap.
        wspOutputType = WorkspaceTypeEnum.dbUseJet
        ' strConnect is used to open Jet databases and is compared with the dBASE III string in
        ' the type mapping and in SysError's 3274 case. Its first five characters also decide
        ' SysError's 3265 handling.
        strConnect = ConTypeToConStr(venmConnectionType)

        Select Case venmConnectionType

            ' These types get a separate table name from GetPathElements. Every other type goes to
            ' Case Else and uses the file name as table name.
            Case genmDataSourceType.gintACCESS_97, _
                 genmDataSourceType.gintDBASE_IV, _
                 genmDataSourceType.gintDBASE_V, _
                 genmDataSourceType.gintEXCEL_2000, _
                 genmDataSourceType.gintEXCEL_2003, _
                 genmDataSourceType.gintEXCEL_2007, _
                 genmDataSourceType.gintEXPORT_FILE, _
                 genmDataSourceType.gintFOXPRO, _
                 genmDataSourceType.gintACCESS_2000

                ' The variables passed here receive the folder, file name, extension and table
                ' name that all later steps read. The trace below logs what came back.
                mobjFTWin32.GetPathElements(strFullFilePath, strFilePath, strFileName, strFileExt, strTableName, False)

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "GetPathElements returned -> (strFilePath='" & strFilePath & "')(strFileName='" & strFileName & "')(strFileExt='" & strFileExt & "')(strTableName='" & strTableName & "')", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)

                ' An empty table name ends the call quietly through CleanUp, with no event raised.
                If strTableName = "" Then
                    'not sure how this is possible, this proc gets
                    'call for each file selected and they are all
                    'dbases???
                    GoTo CleanUp
                End If

                ' Only gintACCESS_97 and gintACCESS_2000 are probed with DAO. The other listed
                ' types go straight to the common open with the table name from GetPathElements.
                If venmConnectionType = genmDataSourceType.gintACCESS_97 Or _
                    venmConnectionType = genmDataSourceType.gintACCESS_2000 Then

                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEFORE calling OpenUsingDAO().", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)
                    ' The Select below treats -1 as openable with DAO and 0 as not openable. Any
                    ' other value is reported as a missing or unreadable file.
                    intErrResult = OpenUsingDAO(strFullFilePath, venmConnectionType)

                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER calling OpenUsingDAO() -> (intAPIRC=" & intErrResult.ToString & ")", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)


                    Select Case intErrResult
                        Case -1

                            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Database CAN be opened using DAO, so it must be an Access 97 file.", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)

                            ' The part after the first '!' is the table. For sales.mdb!Orders,
                            ' strFileName becomes Orders, and strFullFilePath and strFilePath
                            ' become sales.mdb, which the Jet open below then uses as the
                            ' database. Without '!' there is no table to open, so the call ends.
                            intIndex = InStr(1, strFullFilePath, "!")
                            If intIndex > 0 Then
                                strFileName = Mid$(strFullFilePath, intIndex + 1)
                                strFullFilePath = Left$(strFullFilePath, intIndex - 1)

                                'the table in the access database needs to be 
                                'appended to the filepath in order for the import
                                'code to open it
                                strFilePath = strFullFilePath
                            Else
                                GoTo CleanUp
                            End If

                        Case 0

                            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Database can NOT be opened using DAO, so it must be an Access 2000 (or newer) file.", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)


                            ' If the DSN option is on but no DSN is chosen, a warning is raised
                            ' and the call stops. If the DSN option is off, neither branch runs,
                            ' the input workspace stays Jet, and the file continues on the Jet
                            ' route with the path GetPathElements gave.
                            If (mblnUseDSN And mstrAccessDSN = "") Then
                                RaiseEvent FTError("The 'DSN' option has been enabled, but NO 'DSN' (Data source name) has been selected.  In the Admin Center, please ensure that you have the proper DSN settings for Microsoft Access.", "Warning", 0, vbExclamation)
                                GoTo CleanUp
                            ElseIf (mblnUseDSN And mstrAccessDSN <> "") Then
                                'use ODBC to open the access 2000 file
                                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Use ODBC DSN driver to open the database.", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)

                                ' Switching the input workspace to ODBC routes every later open,
                                ' the ALTER TABLE step and the final open down the DSN branches.
                                ' strDBEngine keeps the chosen DSN name, which is used for both
                                ' DSN and FIL.
                                wspInputType = WorkspaceTypeEnum.dbUseODBC
                                strDBEngine = mstrAccessDSN

                                ' The extension is compared without regard to case, so .accdb and
                                ' .ACCDB both pick the combined .mdb/.accdb driver string. Any
                                ' other extension starts with the .mdb-only driver.
                                If UCase(strFileExt) = UCase(".ACCDB") Then
                                    strDSN = "Driver={Microsoft Access Driver (*.mdb, *.accdb)};" & _
                                        "DBQ=" & strFilePath & strFileName & strFileExt

                                Else
                                    strDSN = "Driver={Microsoft Access Driver (*.mdb)};" & _
                                        "DBQ=" & strFilePath & strFileName & strFileExt
                                End If

                                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Setting up DSN -> (strDSN='" & strDSN & "')", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)

                                ' validate the dsn before trying it
                                Dim blnValidDSN As Boolean = False

                                ' Only a non-.accdb file gets a second attempt, using the combined
                                ' driver string. For .accdb files the first failed validation is
                                ' final.
                                If mobjFTWin32.ValidateDSN(strDSN, "") Then
                                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The DSN is VALID!", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)
                                    blnValidDSN = True
                                Else
                                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The DSN is INVALID! Trying another one (is possible)...", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)

                                    If UCase(strFileExt) <> UCase(".ACCDB") Then
                                        strDSN = "Driver={Microsoft Access Driver (*.mdb, *.accdb)};" & _
                                            "DBQ=" & strFilePath & strFileName & strFileExt


                                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Trying NEW DSN -> (strDSN='" & strDSN & "')", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)

                                        If mobjFTWin32.ValidateDSN(strDSN, "") Then
                                            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "NEW DSN is VALID!", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)
                                            blnValidDSN = True
                                        Else
                                            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "NEW DSN is INVALID!", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)
                                        End If
                                    End If
                                End If

                                ' When no driver string validated, a missing file is reported as
                                ' such. Otherwise DSNInvalid carries the last string tried, the
                                ' wait message is closed and the call ends.
                                If Not blnValidDSN Then
                                    If Not mobjFTWin32.FileExists(strFullFilePath, True, False) Then
                                        RaiseEvent FTError("The specified file does not exist or is inaccessible:" & vbCrLf & vbCrLf & strFullFilePath, "Warning", 0, vbExclamation)
                                        GoTo CleanUp
                                    Else
                                        RaiseEvent DSNInvalid(strDSN)
                                        RaiseEvent WaitMsgClose()
                                        GoTo CleanUp
                                    End If
                                End If
                            End If

                        ' Any result other than -1 or 0 is reported as a file that does not exist
                        ' or cannot be read.
                        Case Else
                            RaiseEvent FTError("The specified file does not exist or is inaccessible:" & vbCrLf & vbCrLf & strFullFilePath, "Warning", 0, vbExclamation)
                            GoTo CleanUp

                    End Select

                End If

            ' Here the table name is just the file name without its extension, so orders.dbf gives
            ' the table orders. GetPathElements receives an empty table argument.
            Case Else
                'not access format nor dbase format
                'just need to get the table name
                mobjFTWin32.GetPathElements(strFullFilePath, strFilePath, strFileName, strFileExt, "", False)

                strTableName = strFileName

                ' Only for gintEXCEL_97, names longer than 8 characters are refused; BUDGET2024,
                ' with 10 characters, raises the warning. Exit Sub leaves at once, so CleanUp does
                ' not run, no trace exit is written and mblnAdjustRunMode is not reset.
                If venmConnectionType = genmDataSourceType.gintEXCEL_97 Then
                    'if the user has a name that's too long, tell them and return
                    If Len(strFileName) > 8 Then
                        RaiseEvent FTError("The selected table or spreadsheet has a name the database engine cannot accommodate. Please rename it with an 8-character name and try again. Database names can include numbers and underscore characters [ _ ] but can't include punctuation or spaces." & vbCrLf & vbCrLf & "(You can rename databases by right-clicking on the file in the Load Database dialog)", "Warning", 0, vbExclamation)
                        Exit Sub
                    End If
                End If

        End Select

        'If there is no file name, exit stage left.
        'Otherwise, proceed with building database array

        If strFileName = "" Then
            ' With no file name nothing is opened. Only the wait message is closed before
            ' execution falls through to CleanUp.
            RaiseEvent WaitMsgClose()
        Else

            ' Raised before the state fields are cleared, so handlers receive mstrDBFullPath as it
            ' stood after CloseDatabase.
            RaiseEvent BeforeOpenDatabase(mstrDBFullPath)

            ' The record source, path and names, and the mobj objects, are blanked so that a
            ' failure later on leaves the class pointing at nothing rather than at the previous
            ' source. They are set again only after the renumbering pass.
            mstrRecSource = String.Empty
            mstrDBFullPath = String.Empty
            mstrTableName = String.Empty
            mstrDbaseName = String.Empty
            mstrInputFilePath = String.Empty

            mobjWorkspace = Nothing
            mobjDatabase = Nothing
            mobjRecordset = Nothing

            strInputHeader = strConnect
            ' Dynaset is the first cursor type tried. SysError's 3219 case supplies the fallback
            ' order.
            intCursorType = RecordsetTypeEnum.dbOpenDynaset

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEFORE calling mobjDBEngine.CreateWorkspace().", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)

            ' The workspace type is Jet unless the DSN branch above switched it to ODBC.
            wspTempInput = mobjDBEngine.CreateWorkspace("new", "admin", String.Empty, wspInputType)

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER calling mobjDBEngine.CreateWorkspace().", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                If wspTempInput Is Nothing Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "WARNING: objInputWorkspace is Nothing!", 0, 0, True, genmTraceLineColor.tlcDefault, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objInputWorkspace is NOT Nothing.", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)
                End If
            End If


            ' Both conditions must hold for the ODBC route: a driver string was built and the
            ' workspace is ODBC. The same test is repeated before the reopen and before the final
            ' open, so the route chosen here is kept to the end.
            If strDSN <> "" And wspInputType = WorkspaceTypeEnum.dbUseODBC Then

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Use ODBC to open the database file (Access 2000 or later).", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEFORE calling objInputWorkspace.OpenDatabase().", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)
                End If

                ' The ODBC connect string names the DSN twice (DSN and FIL), points DBQ at folder
                ' plus name plus extension, and uses fixed driver id, buffer size and timeout
                ' values. dbDriverCompleteRequired lets the driver prompt only for required
                ' settings that are missing.
                dbTempInput = wspTempInput.OpenDatabase("Test", DriverPromptEnum.dbDriverCompleteRequired, False, "ODBC;" & _
                  "DSN=" & strDBEngine & ";" & _
                  "DBQ=" & strFilePath & strFileName & strFileExt & ";" & _
                  "DriverId=25;" & _
                  "FIL=" & strDBEngine & ";" & _
                  "MaxBufferSize=2048;" & _
                  "PageTimeout=5;" & _
                  "UID=admin;")

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER calling objInputWorkspace.OpenDatabase().", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)

                If dbTempInput Is Nothing Then
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objInputDatabase is NOTHING!", 0, 0, True, genmTraceLineColor.tlcError, True, False)
                Else
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objInputDatabase is NOT Nothing.", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)
                End If

                ' The brackets let a table name that contains spaces pass as a single identifier
                ' in the SQL.
                strSQL = "SELECT * FROM [" & strTableName & "]"

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEFORE calling objInputDatabase.OpenRecordset(strSQL) -> (strSQL='" & strSQL & "')", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)

                rsTempInput = dbTempInput.OpenRecordset(strSQL, intCursorType)

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER calling objInputDatabase.OpenRecordset(strSQL).", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)

                If rsTempInput Is Nothing Then
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objInputRecordset is NOTHING!", 0, 0, True, genmTraceLineColor.tlcError, True, False)
                Else
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objInputRecordset is NOT Nothing.", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)
                End If

            Else

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Use DAO (MS Jet 3.51) to open the Dbase III or Access 97 file.", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEFORE calling objInputWorkspace.OpenDatabase().", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)
                End If

                ' On the Jet route the database argument is strFilePath. That is the folder for
                ' file-per-table types, or the file itself after the '!' split, and strConnect
                ' names the format.
                dbTempInput = wspTempInput.OpenDatabase(strFilePath, False, False, strConnect)

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER calling objInputWorkspace.OpenDatabase().", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)

                If dbTempInput Is Nothing Then
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objInputDatabase is NOTHING!", 0, 0, True, genmTraceLineColor.tlcError, True, False)
                Else
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objInputDatabase is NOT Nothing.", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)
                End If

                ' The table is opened by name with the current cursor type. A cursor error here
                ' lands in SysError and is retried with the next type.
                rsTempInput = dbTempInput.OpenRecordset(strTableName, intCursorType)

            End If

            'The xBase tables have to be treated a little differently when being appended, so
            '  the table name gets the file extension.
            If venmConnectionType = genmDataSourceType.gintDBASE_III Then

                ' For gintDBASE_III the extension is appended only after the first open, so orders
                ' becomes orders.dbf. Every later open by strTableName and every message uses the
                ' longer name, while mstrTableName is later given the bare file name on this
                ' route.
                strTableName = strTableName & strFileExt

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "strTableName CHANGED to -> (strTableName='" & strTableName & "')", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)

            End If

            ' A read-only first recordset makes the later Jet opens use the dBASE III connect
            ' string instead of strConnect. It also sends the table through the modify step and
            ' enables the field-type mapping.
            If rsTempInput.Updatable = False Then
                strInputHeader = "dBASE III;"
            End If

            'If the Recordset opens with records, then get the recordcount.
            'Otherwise start at 1 and count each record

            On Error Resume Next

            ' Errors are ignored in this block. An empty recordset, whose moves fail, leaves
            ' intRecordCount at 0. A count of -1 is replaced by walking from the first record to
            ' EOF and counting each one.
            With rsTempInput

                .MoveLast()
                intRecordCount = .RecordCount


                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Record Count -> (intRecordCount=" & intRecordCount.ToString & ")", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)

                .MoveFirst()

                If intRecordCount = -1 Then
                    intRecordCount = 0
                    Do While Not .EOF
                        intRecordCount = intRecordCount + 1
                        .MoveNext()
                    Loop
                End If

            End With

            ' Lets the interface process pending messages before the long steps that follow.
            System.Windows.Forms.Application.DoEvents()

            ' With zero records the open stops with a warning, and only CleanUp runs after it.
            If intRecordCount < 1 Then
                'No Records.  Display message and exit
                RaiseEvent FTError("There are no records to import.", "Warning", 0, vbExclamation)

            Else

                'Display progress indicator
                If intRecordCount >= 1000 Then
                    blnVerifyProgress = True
                    RaiseEvent WaitMsgLoad("Opening '" & UCase$(strTableName) & "'", 1, intRecordCount, False, False)
                Else
                    blnVerifyProgress = False
                End If

                ' From here on, errors go to SysError again.
                On Error GoTo SysError

                'Run thru the recordset fieldnames and ferret out existing 'ADDED', 'RECORDNMBR' and 'LOGTEXT' fields
                Dim blnHasAdded As Boolean = False
                Dim blnHasRecordNmbr As Boolean = False
                Dim blnHasLogtext As Boolean = False

                ' Names are trimmed and compared in upper case, so ' added' matches ADDED. The
                ' loop runs from the last field down and stops as soon as all three have been
                ' found.
                For xf As Integer = rsTempInput.Fields.Count - 1 To 0 Step -1
                    Select Case UCase(Trim(rsTempInput.Fields(xf).Name))
                        Case "ADDED"
                            blnHasAdded = True
                        Case "LOGTEXT"
                            blnHasLogtext = True
                        Case "RECORDNMBR"
                            blnHasRecordNmbr = True
                    End Select
                    If blnHasAdded And blnHasRecordNmbr And blnHasLogtext Then

                        Exit For
                    End If
                Next 'xf


                ' ABORT ends the call before anything is changed. The modify step runs when any of
                ' the three columns is missing, the recordset is read-only, or demo mode is on.
                ' Otherwise the table is used as it is and is only renumbered.
                If ABORT Then
                    GoTo CleanUp
                ElseIf blnHasAdded = False Or blnHasRecordNmbr = False Or _
                       blnHasLogtext = False Or rsTempInput.Updatable = False Or _
                       mobjSessionSettings.DemoMode Then


                    ' On the ODBC route the columns are added in place with ALTER TABLE through
                    ' ExecuteSQLStatement. The open recordset and database are closed first, so
                    ' the statements run while this method holds no connection on the table. Each
                    ' failure is reported, and the next column is still attempted.
                    If wspInputType = WorkspaceTypeEnum.dbUseODBC Then
                        'Fields missing.  Need to add them...
                        If blnVerifyProgress Then
                            RaiseEvent WaitMsgLoad("Modifying '" & UCase$(strTableName) & "'", 1, intRecordCount, False, False)
                        End If

                        'first lets close all the recordsets and stuff
                        If rsTempInput IsNot Nothing Then
                            rsTempInput.Close()
                            rsTempInput = Nothing
                        End If
                        If dbTempInput IsNot Nothing Then
                            dbTempInput.Close()
                            dbTempInput = Nothing
                        End If

                        strSQLError = ""
                        strMessage = String.Empty
                        'NOW LETS ALTER THE TABLE TO ADD THE MISSING FIELDS
                        If blnHasAdded = False Then

                            ' Added is one character wide, the same size the Jet route gives
                            ' ADDED.
                            strSQL = "ALTER TABLE [" & strTableName & "] ADD COLUMN Added varchar(1)"

                            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Bef Call to mobjFTWin32.ExecuteSQLStatement(strDSN=[" & strDSN & "], strSQL=[" & strSQL & "])", 0, 0, False, genmTraceLineColor.tlcError, True, False)
                            End If

                            If mobjFTWin32.ExecuteSQLStatement(strDSN, strSQL, strSQLError) = False Then
                                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Aft Call to mobjFTWin32.ExecuteSQLStatement() -> FAILED! -> SQLError = [" & strSQLError & "]", 1, 0, False, genmTraceLineColor.tlcRed, True, False)
                                End If

                                If strSQLError <> "" Then
                                    strMessage = "Unable to add the 'Added' field to the database." & vbCrLf & vbCrLf & strSQLError
                                Else
                                    strMessage = "Unable to add the 'Added' field to the database."
                                End If
                                RaiseEvent FTError(strMessage, "Warning", 0, vbExclamation)
                            Else
                                ' execute sql successful
                                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Aft Call to mobjFTWin32.ExecuteSQLStatement() -> SUCCEEDED!", 0, 0, False, genmTraceLineColor.tlcError, True, False)
                                End If
                            End If
                        End If

                        If blnHasRecordNmbr = False Then

                            ' Recordnmbr is eight characters wide, which fits record numbers up to
                            ' 99999999.
                            strSQL = "ALTER TABLE [" & strTableName & "] ADD COLUMN Recordnmbr varchar(8)"


                            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Bef Call to mobjFTWin32.ExecuteSQLStatement(strDSN=[" & strDSN & "], strSQL=[" & strSQL & "])", 0, 0, False, genmTraceLineColor.tlcError, True, False)
                            End If


                            If mobjFTWin32.ExecuteSQLStatement(strDSN, strSQL, strSQLError) = False Then
                                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Aft Call to mobjFTWin32.ExecuteSQLStatement() -> FAILED! -> SQLError = [" & strSQLError & "]", 1, 0, False, genmTraceLineColor.tlcRed, True, False)
                                End If

                                If strSQLError <> "" Then
                                    strMessage = "Unable to add the 'Recordnmbr' field to the database." & vbCrLf & vbCrLf & strSQLError
                                Else
                                    strMessage = "Unable to add the 'Recordnmbr' field to the database."
                                End If
                                RaiseEvent FTError(strMessage, "Warning", 0, vbExclamation)
                            Else
                                ' execute sql successful
                                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Aft Call to mobjFTWin32.ExecuteSQLStatement() -> SUCCEEDED!", 0, 0, False, genmTraceLineColor.tlcError, True, False)
                                End If
                            End If
                        End If

                        If blnHasLogtext = False Then

                            ' Logtext is thirty characters wide, the same size as LOGTEXT on the
                            ' Jet route.
                            strSQL = "ALTER TABLE [" & strTableName & "] ADD COLUMN Logtext varchar(30)"

                            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Bef Call to mobjFTWin32.ExecuteSQLStatement(strDSN=[" & strDSN & "], strSQL=[" & strSQL & "])", 0, 0, False, genmTraceLineColor.tlcError, True, False)
                            End If

                            If mobjFTWin32.ExecuteSQLStatement(strDSN, strSQL, strSQLError) = False Then
                                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Aft Call to mobjFTWin32.ExecuteSQLStatement() -> FAILED! -> SQLError = [" & strSQLError & "]", 1, 0, False, genmTraceLineColor.tlcRed, True, False)
                                End If

                                If strSQLError <> "" Then
                                    strMessage = "Unable to add the 'Logtext' field to the database." & vbCrLf & vbCrLf & strSQLError
                                Else
                                    strMessage = "Unable to add the 'Logtext' field to the database."
                                End If
                                RaiseEvent FTError(strMessage, "Warning", 0, vbExclamation)
                            Else
                                ' execute sql successful
                                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Aft Call to mobjFTWin32.ExecuteSQLStatement() -> SUCCEEDED!", 0, 0, False, genmTraceLineColor.tlcError, True, False)
                                End If
                            End If

                        End If
                    Else

                        'Fields missing.  Need to add them...
                        If blnVerifyProgress Then
                            ' From here the Jet route rebuilds the table. It defines TEMP with
                            ' every source field plus the missing columns, copies the records into
                            ' it, and then puts it in place of the original.
                            RaiseEvent WaitMsgLoad("Modifying '" & UCase$(strFileName) & "'", 1, intRecordCount, False, False)
                        End If

                        'And set up a table def for the output file
                        tdtableDef = dbTempInput.TableDefs(strFileName)

                        'And add an extra field for Added, Recordnmbr and logtext.

                        'determine and dimension an array that will hold the additional fields to add
                        intNumAddField = tdtableDef.Fields.Count
                        ' A ReDim upper bound of n+3 gives n+4 slots. With 5 source fields, the
                        ' copy loop fills slots 0 to 4 and leaves intCurFld at 5, so a missing
                        ' LOGTEXT, ADDED and RECORDNMBR land in slots 6, 7 and 8 while slot 5
                        ' stays unused.
                        ReDim aryAddFields(intNumAddField + 3)               'extra positions for LOGTEXT & ADDED & RECORDNMBR fields

                        ' Each slot gets a new Field object, so every appended field is a separate
                        ' instance.
                        For intReDim As Integer = 0 To intNumAddField + 3
                            aryAddFields(intReDim) = New Field
                        Next intReDim

                        tdf = New TableDef


                        'Now lets go thru and add whatever is missing to the end of the table
                        On Error Resume Next
                        ' Removes a TEMP table left from an earlier run. When none exists, the
                        ' resulting error is ignored by the Resume Next above.
                        dbTempInput.TableDefs.Delete("TEMP")

                        On Error GoTo SysError
                        ' The new table is always named TEMP, and the swap below renames it to the
                        ' original name.
                        tdf.Name = "TEMP"


                        ' Loop thru the fieldnames and add to the temp table
                        For intCurFld = 0 To intNumAddField - 1

                            'get the original field name 
                            aryAddFields(intCurFld).Name = tdtableDef.Fields(intCurFld).Name

                            ' Types are mapped only when the input switched to the dBASE III
                            ' header but the requested connect string was something else. All
                            ' numeric and long-binary types become Double, text and char become
                            ' Text, and any other type is copied unchanged.
                            If strInputHeader = "dBASE III;" And strConnect <> "dBASE III;" Then

                                'must compensate for the field types that DBase III doesn't support
                                Select Case tdtableDef.Fields(intCurFld).Type

                                    Case DataTypeEnum.dbInteger, _
                                         DataTypeEnum.dbLong, _
                                         DataTypeEnum.dbCurrency, _
                                         DataTypeEnum.dbSingle, _
                                         DataTypeEnum.dbDouble, _
                                         DataTypeEnum.dbLongBinary, _
                                         DataTypeEnum.dbBigInt, _
                                         DataTypeEnum.dbNumeric, _
                                         DataTypeEnum.dbDecimal, _
                                         DataTypeEnum.dbFloat

                                        aryAddFields(intCurFld).Type = DataTypeEnum.dbDouble
                                    Case DataTypeEnum.dbText, DataTypeEnum.dbChar
                                        aryAddFields(intCurFld).Type = DataTypeEnum.dbText
                                    Case Else
                                        aryAddFields(intCurFld).Type = tdtableDef.Fields(intCurFld).Type
                                End Select

                            Else

                                aryAddFields(intCurFld).Type = tdtableDef.Fields(intCurFld).Type

                            End If

                            ' The size is copied from the source field whatever type was chosen.
                            ' Each field is marked updatable before it is appended.
                            aryAddFields(intCurFld).Size = tdtableDef.Fields(intCurFld).Size
                            aryAddFields(intCurFld).Attributes = FieldAttributeEnum.dbUpdatableField
                            tdf.Fields.Append(aryAddFields(intCurFld))

                            'Check to see if any fields are not updatable and return any
                            'fatal fields.
                            If aryAddFields(intCurFld).DataUpdatable = False Then
                                RaiseEvent FTError("Database Load error: " & _
                                    aryAddFields(intCurFld).Name & " is not updateable.", _
                                    "Warning", _
                                    0, _
                                    vbExclamation)

                                GoTo CleanUp
                            End If
                        Next

                        ' Missing columns are appended after all source fields, in the order
                        ' LOGTEXT, ADDED, RECORDNMBR. Source fields therefore keep their
                        ' positions, which lets the copy loop match fields by index.
                        If blnHasLogtext = False Then
                            'Appends output for 'LOGTEXT'
                            intCurFld = intCurFld + 1
                            aryAddFields(intCurFld).Name = "LOGTEXT"
                            aryAddFields(intCurFld).Size = 30
                            aryAddFields(intCurFld).Type = DataTypeEnum.dbText
                            tdf.Fields.Append(aryAddFields(intCurFld))

                        End If

                        If blnHasAdded = False Then
                            'Appends output for 'ADDED'
                            intCurFld = intCurFld + 1
                            aryAddFields(intCurFld).Name = "ADDED"
                            aryAddFields(intCurFld).Size = 1
                            aryAddFields(intCurFld).Type = DataTypeEnum.dbText
                            tdf.Fields.Append(aryAddFields(intCurFld))

                        End If

                        If blnHasRecordNmbr = False Then
                            'Appends output for 'RecordNmbr'
                            intCurFld = intCurFld + 1
                            aryAddFields(intCurFld).Name = "RECORDNMBR"
                            aryAddFields(intCurFld).Size = 8
                            aryAddFields(intCurFld).Type = DataTypeEnum.dbText
                            tdf.Fields.Append(aryAddFields(intCurFld))
                        End If

                        tdtableDef = Nothing

                        'Create a temp workspace for the 'Structure of the Table' change.
                        wspTempOutput = mobjDBEngine.CreateWorkspace("Temp", "ADMIN", String.Empty, WorkspaceTypeEnum.dbUseJet)
                        dbTempOutput = wspTempOutput.OpenDatabase(strFilePath, False, False, strInputHeader)

                        With dbTempOutput.TableDefs()
                            .Append(tdf)
                            .Refresh()
                        End With

                        ' The source table is reopened by strTableName to read from, and TEMP is
                        ' opened as a dynaset to write into.
                        rsTempInput = dbTempInput.OpenRecordset(strTableName, intCursorType)
                        rsTempOutput = dbTempOutput.OpenRecordset("TEMP", RecordsetTypeEnum.dbOpenDynaset)

                        'Captures RecordCount.  Is used to help generate progressbar index later.
                        On Error Resume Next

                        ' The count is taken again, with errors ignored, for the progress events.
                        ' A zero count stops the rebuild with a warning.
                        With rsTempInput
                            .MoveLast()
                            intRecordCount = .RecordCount
                            .MoveFirst()
                        End With

                        If intRecordCount = 0 Then
                            RaiseEvent FTError("There are no records to import.", "Warning", 0, vbExclamation)
                            GoTo CleanUp
                        End If

                        On Error GoTo SysError
                        ' The counter restarts at 0 and gives each copied record its RECORDNMBR in
                        ' source order, so the third record read gets '3'.
                        intRecordCounter = 0

                        'Start transferring records from the orginal database to the temporary one...
                        Do While Not rsTempInput.EOF

                            'moves record to current editable record in rsTempOutput
                            rsTempOutput.AddNew()

                            ' Fields are copied by position, because TEMP's first fields were
                            ' built from the source in the same order. A target field that is not
                            ' updatable is reported but copying continues, and LegalizeFieldValue
                            ' writes each value.
                            For intCurFld = 0 To rsTempInput.Fields.Count - 1


                                If Not rsTempOutput.Fields(intCurFld).DataUpdatable Then
                                    RaiseEvent FTError(rsTempOutput.Fields(intCurFld).Name & " is not updateable and cannot be used in Foxtrot.", "Warning", 0, vbExclamation)
                                End If

                                'Now we insert legal flat data into each field. We unload all data
                                'before populating the ADDED, RECORDNMBR and LOGTEXT fields,
                                'so we don't lose anything.
                                LegalizeFieldValue(rsTempInput.Fields(intCurFld), rsTempOutput.Fields(intCurFld))

                            Next

                            'Increments the Record Location counter.
                            intRecordCounter = intRecordCounter + 1

                            'Fill RecordNmbr field with the count values in order by rsTempInput
                            rsTempOutput.Fields("RECORDNMBR").Value = Trim(CStr(intRecordCounter))

                            '-----------------------------------------
                            '-FILL empty ADDED and LOGTEXT fields with a blank
                            '-----------------------------------------
                            If IsDBNull(rsTempOutput.Fields("ADDED").Value) Then
                                ' ADDED and LOGTEXT keep any copied value and get a single space
                                ' only when null, as in new columns or null cells of existing
                                ' ones.
                                rsTempOutput.Fields("ADDED").Value = " "
                            End If

                            If IsDBNull(rsTempOutput.Fields("LOGTEXT").Value) Then
                                rsTempOutput.Fields("LOGTEXT").Value = " "
                            End If

                            ' Each record is committed before the abort check, so an abort leaves
                            ' the records copied so far in TEMP.
                            rsTempOutput.Update()

                            ' On abort, every temporary object is closed here, and CleanUp closes
                            ' them again with errors ignored. Otherwise each record reports
                            ' progress against the recaptured count.
                            If ABORT Then
                                'close all the objects
                                If Not rsTempInput Is Nothing Then
                                    rsTempInput.Close()
                                End If
                                If Not rsTempOutput Is Nothing Then
                                    rsTempOutput.Close()
                                End If
                                If Not dbTempInput Is Nothing Then
                                    dbTempInput.Close()
                                End If
                                If Not dbTempOutput Is Nothing Then
                                    dbTempOutput.Close()
                                End If
                                If Not wspTempInput Is Nothing Then
                                    wspTempInput.Close()
                                End If
                                If Not wspTempOutput Is Nothing Then
                                    wspTempOutput.Close()
                                End If

                                RaiseEvent WaitMsgClose()
                                GoTo CleanUp
                            Else
                                RaiseEvent WaitMsgRecProcessed(intRecordCounter, intRecordCount)
                            End If

                            rsTempInput.MoveNext()

                            'Cycles thru the original recordset only 50 times if in demo
                            If mobjSessionSettings.DemoMode And intRecordCounter = 50 Then
                                Exit Do
                            End If
                        Loop

                        'Shuts down the temporary connections

                        If Not rsTempInput Is Nothing Then
                            ' All objects used during the copy are closed, so the swap can open
                            ' the database on its own.
                            rsTempInput.Close()
                            rsTempInput = Nothing
                        End If

                        If Not dbTempInput Is Nothing Then
                            dbTempInput.Close()
                            dbTempInput = Nothing
                        End If

                        If Not wspTempInput Is Nothing Then
                            wspTempInput.Close()
                            wspTempInput = Nothing
                        End If

                        If Not rsTempOutput Is Nothing Then
                            rsTempOutput.Close()
                            rsTempOutput = Nothing
                        End If

                        If Not dbTempOutput Is Nothing Then
                            dbTempOutput.Close()
                            dbTempOutput = Nothing
                        End If

                        If Not wspTempOutput Is Nothing Then
                            wspTempOutput.Close()
                            wspTempOutput = Nothing
                        End If


                        'Drops or renames the original table, and renames temp.
                        wspTempInput = mobjDBEngine.CreateWorkspace("temp", "admin", String.Empty, wspOutputType)

                        ' The swap opens the database through the engine in exclusive mode (second
                        ' argument True) with strConnect. The refresh then makes the newly created
                        ' TEMP visible in TableDefs.
                        dbTempInput = mobjDBEngine.OpenDatabase(strFilePath, True, False, strConnect)

                        dbTempInput.TableDefs.Refresh()

                        ' An updatable original table is deleted. Otherwise it is renamed with an
                        ' Old prefix, so Orders becomes OldOrders; either way its name is freed.
                        If dbTempInput.TableDefs(strFileName).Updatable Then
                            dbTempInput.TableDefs.Delete(strFileName)
                        Else
                            dbTempInput.TableDefs(strFileName).Name = "Old" & strFileName
                        End If


                        ' For the listed types TEMP takes the original table name. For the other
                        ' types the database is closed and the file named Temp plus the extension
                        ' in strFilePath is renamed to the original file name, for example
                        ' Temp.dbf to orders.dbf.
                        Select Case venmConnectionType

                            Case genmDataSourceType.gintACCESS_97, _
                                 genmDataSourceType.gintDBASE_IV, _
                                 genmDataSourceType.gintDBASE_V, _
                                 genmDataSourceType.gintEXCEL_2000, _
                                 genmDataSourceType.gintEXCEL_2003, _
                                 genmDataSourceType.gintEXCEL_2007, _
                                 genmDataSourceType.gintEXPORT_FILE, _
                                 genmDataSourceType.gintFOXPRO, _
                                 genmDataSourceType.gintACCESS_2000

                                dbTempInput.TableDefs("TEMP").Name = strFileName
                                dbTempInput.Close()

                            Case Else
                                If Not dbTempInput Is Nothing Then
                                    dbTempInput.Close()
                                End If

                                My.Computer.FileSystem.RenameFile(strFilePath & "Temp" & strFileExt, strFileName & strFileExt)


                        End Select

                        dbTempInput = Nothing
                        rsTempInput = Nothing

                    End If

                    ' References are dropped so the renumbering below opens fresh objects.
                    ' wspTempInput is kept and reused there.
                    rsTempInput = Nothing
                    dbTempInput = Nothing

                End If

                'Shuts down temp connections.
                If Not rsTempInput Is Nothing Then
                    rsTempInput.Close()
                End If

                rsTempInput = Nothing

                If Not dbTempInput Is Nothing Then
                    dbTempInput.Close()
                    dbTempInput = Nothing
                End If

                rsTempOutput = Nothing
                dbTempOutput = Nothing
                wspTempOutput = Nothing

                ' Reopens the table for renumbering through the same route chosen earlier, with
                ' pessimistic locking for the edits.
                If strDSN <> "" And wspInputType = WorkspaceTypeEnum.dbUseODBC Then
                    dbTempInput = wspTempInput.OpenDatabase("Test", DriverPromptEnum.dbDriverCompleteRequired, False, "ODBC;" & _
                        "DSN=" & strDBEngine & ";" & _
                        "DBQ=" & strFilePath & strFileName & strFileExt & ";" & _
                        "DriverId=25;" & _
                        "FIL=" & strDBEngine & ";" & _
                        "MaxBufferSize=2048;" & _
                        "PageTimeout=5;" & _
                        "UID=admin;")


                    ' In demo mode only the first 50 rows are read, using TOP 50.
                    If mobjSessionSettings.DemoMode Then
                        'Reads only 50 records if in demo
                        rsTempInput = dbTempInput.OpenRecordset("SELECT TOP 50 * FROM [" & strTableName & "]", RecordsetTypeEnum.dbOpenDynaset, 0, LockTypeEnum.dbPessimistic)
                    Else
                        rsTempInput = dbTempInput.OpenRecordset("SELECT * FROM [" & strTableName & "]", RecordsetTypeEnum.dbOpenDynaset, 0, LockTypeEnum.dbPessimistic)
                    End If
                Else
                    ' The Jet reopen uses strConnect and the table name, which for gintDBASE_III
                    ' now includes the extension.
                    dbTempInput = wspTempInput.OpenDatabase(strFilePath, False, False, strConnect)
                    rsTempInput = dbTempInput.OpenRecordset(strTableName, RecordsetTypeEnum.dbOpenDynaset, 0, LockTypeEnum.dbPessimistic)
                End If

                'Displays the verifying message for tables of 1000 records or more.

                If blnVerifyProgress Then
                    ' Shown only for tables of 1000 records or more.
                    RaiseEvent WaitMsgLoad("Verifying '" & UCase$(strTableName) & "'", 1, intRecordCount, False, False)
                End If


                'Makes sure the Recordset is pointing to the first record
                rsTempInput.MoveFirst()

                ' The counter restarts at 0 for renumbering, so any numbers written during the
                ' copy are overwritten by this pass.
                intRecordCounter = 0

                ' The cursor goes to the last record and back before the loop, and the loop starts
                ' from the first record.
                rsTempInput.MoveLast()
                rsTempInput.MoveFirst()

                If blnVerifyProgress Then
                    RaiseEvent WaitMsgLoad("Renumbering '" & UCase$(strTableName) & "'", 1, intRecordCount, False, False)
                End If

                ' Every record's RECORDNMBR is rewritten with its position in this recordset (1,
                ' 2, 3 and so on), which also renumbers tables that already had the column. ABORT
                ' is checked before each record, and an abort closes the objects before going to
                ' CleanUp.
                Do While Not rsTempInput.EOF
                    If ABORT Then
                        'close all the objects
                        If Not rsTempInput Is Nothing Then
                            rsTempInput.Close()
                        End If
                        If Not dbTempInput Is Nothing Then
                            dbTempInput.Close()
                        End If
                        If Not wspTempInput Is Nothing Then
                            wspTempInput.Close()
                        End If

                        RaiseEvent WaitMsgClose()
                        GoTo CleanUp
                    Else
                        intRecordCounter = intRecordCounter + 1

                        ' Above 25000 records, progress is raised only on multiples of 100 and on
                        ' the last record. With 30000 records, counter 250 gives 2.5 against 2 and
                        ' is skipped, counter 300 gives 3 against 3 and is reported, and counter
                        ' 30000 is reported because it is no longer below the count.
                        If intRecordCount > 25000 And intRecordCounter < intRecordCount Then
                            If intRecordCounter / 100 = intRecordCounter \ 100 Then
                                RaiseEvent WaitMsgRecProcessed(intRecordCounter, intRecordCount)
                            End If
                        Else
                            RaiseEvent WaitMsgRecProcessed(intRecordCounter, intRecordCount)
                        End If
                    End If

                    'Populate the record number field
                    With rsTempInput
                        ' Edit, set and Update commit each number before moving on. DoEvents lets
                        ' pending interface events run between records.
                        .Edit()
                        .Fields("RECORDNMBR").Value = CStr(intRecordCounter)
                        .Update()
                        .MoveNext()
                    End With
                    System.Windows.Forms.Application.DoEvents()
                Loop

                ' After the pass these objects are closed, and the class then opens its own copies
                ' below.
                rsTempInput.MoveFirst()

                'Reset database connections post operation.
                If Not rsTempInput Is Nothing Then
                    rsTempInput.Close()
                End If

                If Not dbTempInput Is Nothing Then
                    dbTempInput.Close()
                End If

                If Not wspTempInput Is Nothing Then
                    wspTempInput.Close()

                End If

                RaiseEvent WaitMsgClose()


                ' The two routes differ only in mstrTableName. On the Jet route with
                ' gintDBASE_III, strTableName is orders.dbf while mstrTableName gets orders. On
                ' the ODBC route both fields hold the table name.
                If strDSN <> "" And wspInputType = WorkspaceTypeEnum.dbUseODBC Then
                    mstrRecSource = strTableName
                    mstrDBFullPath = strFilePath
                    mstrTableName = strTableName
                    mstrDbaseName = strFileName & strFileExt
                    mstrInputFilePath = strFullFilePath
                Else
                    mstrRecSource = strTableName
                    mstrDBFullPath = strFilePath
                    mstrTableName = strFileName
                    mstrDbaseName = strFileName & strFileExt
                    mstrInputFilePath = strFullFilePath
                End If


                ' The final objects live in a workspace named DataEngine. The ODBC string adds a
                ' DefaultDir setting, and the Jet open uses strInputHeader, which may be the dBASE
                ' III string.
                If strDSN <> "" And wspInputType = WorkspaceTypeEnum.dbUseODBC Then
                    mobjWorkspace = mobjDBEngine.CreateWorkspace("DataEngine", "admin", _
                        String.Empty, wspInputType)

                    mobjDatabase = mobjWorkspace.OpenDatabase("Test", DriverPromptEnum.dbDriverCompleteRequired, False, "ODBC;" & _
                        "DSN=" & strDBEngine & ";" & _
                        "DBQ=" & strFilePath & strFileName & strFileExt & ";" & _
                        "DefaultDir=C:\;DriverId=25;FIL=" & strDBEngine & ";" & _
                        "MaxBufferSize=2048;" & _
                        "PageTimeout=5;" & _
                        "UID=admin;")
                    mobjRecordset = mobjDatabase.OpenRecordset("SELECT * FROM [" & strTableName & "]", RecordsetTypeEnum.dbOpenDynaset, 0, LockTypeEnum.dbPessimistic)
                Else
                    mobjWorkspace = mobjDBEngine.CreateWorkspace("DataEngine", "ADMIN", _
                        String.Empty, WorkspaceTypeEnum.dbUseJet)
                    mobjDatabase = mobjWorkspace.OpenDatabase(strFilePath, False, False, _
                        strInputHeader)
                    mobjRecordset = mobjDatabase.OpenRecordset(strTableName, RecordsetTypeEnum.dbOpenDynaset, 0, LockTypeEnum.dbPessimistic)
                End If


                ' A missing recordset leaves the database marked closed. Otherwise the run flags
                ' are stored, the record count and position are loaded, AfterOpenDatabase is
                ' raised, a history entry is raised when a database name exists, and Ready is set.
                If mobjRecordset Is Nothing Then
                    mblnIsDatabaseOpen = False
                Else
                    mblnAdjustRunMode = blnAdjustRunMode
                    mblnOpenedViaAutomation = blnOpenedViaAutomation

                    mblnIsDatabaseOpen = True
                    mstrConnect = strInputHeader
                    GetRecordCount(False)
                    MoveFirst(False)
                    RaiseEvent AfterOpenDatabase(mstrRecSource)

                    If DatabaseName <> String.Empty Then
                        RaiseEvent LogHistory(genmHistoryEventID.DatabaseAdd, "", "", "", mobjFTWin32.FinishPath(Me.DatabasePath, Me.DatabaseName), "", "", "", "", "", False, "")
                    End If

                    Ready = True
                End If

            End If

        End If

' Reached by falling through after a normal run, and by GoTo from early exits and from SysError.
' Errors are ignored here, so closing objects that are already closed or were never opened cannot
' jump back into SysError.
CleanUp:
        On Error Resume Next

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Entering CleanUp routine.", 0, 0, False, genmTraceLineColor.tlcDefault, True, False)

        ' mblnAdjustRunMode goes back to True on every pass through here, including after a
        ' successful open that stored the caller's value.
        mblnAdjustRunMode = True

        tdtableDef = Nothing
        If Not rsTempInput Is Nothing Then
            rsTempInput.Close()
            rsTempInput = Nothing
        End If

        If Not dbTempInput Is Nothing Then
            dbTempInput.Close()
            dbTempInput = Nothing
        End If

        If Not wspTempInput Is Nothing Then
            wspTempInput.Close()
            wspTempInput = Nothing
        End If

        If Not rsTempOutput Is Nothing Then
            rsTempOutput.Close()
            rsTempOutput = Nothing
        End If

        If Not dbTempOutput Is Nothing Then
            dbTempOutput.Close()
            dbTempOutput = Nothing
        End If

        If Not wspTempOutput Is Nothing Then
            wspTempOutput.Close()
            wspTempOutput = Nothing
        End If

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.tlcDefault)

        Exit Sub

' The error number and description are saved first, for the trace and for the generic message in
' Case Else.
SysError:

        'FETCH error code and description
        intErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.tlcWarning)

        Select Case intErrNum

            ' Each hit moves the cursor type one step, from dynaset to table to snapshot to
            ' forward-only, and Resume re-runs the failing open. A hit while forward-only is
            ' already in use gives up with the open-problem warning. The change affects only the
            ' opens that pass intCursorType.
            Case 3219
                'Try the next cursor type before giving up
                If intCursorType = RecordsetTypeEnum.dbOpenDynaset Then
                    intCursorType = RecordsetTypeEnum.dbOpenTable
                    Resume
                End If
                If intCursorType = RecordsetTypeEnum.dbOpenTable Then
                    intCursorType = RecordsetTypeEnum.dbOpenSnapshot
                    Resume
                End If
                If intCursorType = RecordsetTypeEnum.dbOpenSnapshot Then
                    intCursorType = RecordsetTypeEnum.dbOpenForwardOnly
                    Resume
                End If

                RaiseEvent FTError("Foxtrot has encountered a problem opening the database. Please confirm that the file isn't open in an application and the correct database type has been selected and try again.", System.Reflection.MethodBase.GetCurrentMethod().ToString(), 0, vbExclamation)
                RaiseEvent WaitMsgClose()
                GoTo CleanUp

            ' The table name becomes the file name plus .DBF, so orders gives orders.DBF, and the
            ' failing statement is retried with that name.
            Case 3043
                '-----------------------------------------
                'Determine if the error condition is "Disk or network error"
                '-----------------------------------------
                strTableName = strFileName & ".DBF"
                Resume

            ' Reported as an unsupported format, and the call ends.
            Case 3017
                'Error message.
                RaiseEvent FTError("This file is not in a format Foxtrot can import. Try exporting it to a 'dbf' format from the application that created it.", System.Reflection.MethodBase.GetCurrentMethod().ToString(), 0, vbExclamation)
                GoTo CleanUp

            ' When strConnect is the dBASE III string, the whole open is retried as gintDBASE_III
            ' in a new call, which closes the current database and runs its own cleanup. That call
            ' passes False and True rather than the caller's flags. Otherwise the raw error is
            ' shown.
            Case 3274
                If strConnect = "dBASE III;" Then
                    venmConnectionType = genmDataSourceType.gintDBASE_III
                    GetDatabase(strFullFilePath, venmConnectionType, False, True)
                    RaiseEvent WaitMsgClose()
                    GoTo CleanUp
                End If

                RaiseEvent FTError("Error " & CStr(intErrNum) & ": " & Err.Description, System.Reflection.MethodBase.GetCurrentMethod().ToString, 0, 0)
                RaiseEvent WaitMsgClose()
                GoTo CleanUp

            ' Reported as a failure to start the engine, after which Resume Next continues at the
            ' statement following the one that failed.
            Case 429

                RaiseEvent FTError("The database engine has failed to initialize. Please call technical support.", System.Reflection.MethodBase.GetCurrentMethod().ToString(), 0, vbExclamation)

                Resume Next


            Case 3420

                ' Ignored: execution continues at the statement after the one that failed.
                Resume Next

            ' At EOF the failing statement is skipped. Otherwise one MoveNext is made and the
            ' statement is retried on the next record.
            Case 3021
                'No Current Record
                If rsTempInput.EOF Then
                    Resume Next
                Else
                    rsTempInput.MoveNext()
                    Resume
                End If

            ' A file name that is not all upper case is converted and the statement retried, so
            ' budget becomes BUDGET. If the name was already upper case, the name warning is
            ' raised and the call ends.
            Case 3011
                'Excel test - must be upper case
                If UCase(strFileName) <> strFileName Then

                    strFileName = UCase(strFileName)
                    Resume
                Else
                    RaiseEvent FTError("The selected table or spreadsheet has a name the database engine cannot accommodate. Please rename it with an 8-character name and try again. Database names can include numbers and underscore characters [ _ ] but can't include punctuation or spaces." & vbCrLf & vbCrLf & "(You can rename databases by right-clicking on the file in the Load Database dialog)", System.Reflection.MethodBase.GetCurrentMethod().ToString(), 0, vbExclamation)
                    GoTo CleanUp
                End If

            ' Reported with the record-size message, after which the wait message is closed and
            ' the call ends.
            Case 3016
                'The Record Size is too Large for the DB engine to Load.
                RaiseEvent FTError("The record size is too large for the database engine to load. Please reduce the number or size of your fields and try again. (The widths of all fields combined must be less than 2,048).", System.Reflection.MethodBase.GetCurrentMethod().ToString(), 0, vbExclamation)
                RaiseEvent WaitMsgClose()
                GoTo CleanUp

            ' When the connect string starts with the spreadsheet prefix checked here, the table
            ' name is cut to its first 8 characters in upper case and retried, so Sheet1Data
            ' becomes SHEET1DA. If the name already has that form, the failing statement is
            ' skipped. Other connect strings show the raw error.
            Case 3265
                '-------------------------
                'Added the potential that the excel table name is an illegal name
                '-------------------------
                If Left$(strConnect, 5) = "Excel" Then
                    If strTableName = UCase(Left$(strTableName, 8)) Then
                        Resume Next
                    Else
                        strTableName = UCase(Left$(strTableName, 8))
                        Resume

                    End If
                End If

                RaiseEvent FTError("Error " & CStr(intErrNum) & ": " & Err.Description, System.Reflection.MethodBase.GetCurrentMethod().ToString, 0, 0)
                RaiseEvent WaitMsgClose()
                GoTo CleanUp

            ' Reported with the index and relation message, and the call ends.
            Case 3281

                RaiseEvent FTError("The selected table has indexes or is used in table relations. Please remove the index or relation and try again.", System.Reflection.MethodBase.GetCurrentMethod().ToString(), 0, vbExclamation)

                GoTo CleanUp

            Case 3315
                ' Ignored: execution continues at the statement after the one that failed.
                Resume Next

            ' This case ends the open and also sets ABORT, which stays set after the call returns
            ' because nothing in this method clears it.
            Case 3166
                'The table includes a Memo Field.   Cannot open.

                RaiseEvent FTError("The table includes Memo Fields, which Foxtrot does not support. Please modify your table structure and try again.", System.Reflection.MethodBase.GetCurrentMethod().ToString(), 0, vbExclamation)
                RaiseEvent WaitMsgClose()
                ABORT = True
                GoTo CleanUp

            Case 3059
                ' Ends the call without raising any message.
                GoTo CleanUp

            ' Any other error is shown with its number, description and this method's name, and
            ' the call ends through CleanUp.
            Case Else
                'Display vb error message and return
                RaiseEvent FTError("Error " & CStr(intErrNum) & ": " & strErrDesc & vbCrLf & vbCrLf & "Error occurred in " & System.Reflection.MethodBase.GetCurrentMethod().ToString & ".", "Warning", 0, vbExclamation)
                RaiseEvent WaitMsgClose()
                GoTo CleanUp
        End Select

    End Sub

#End Region

End Class
