' Builds or upgrades the Access database files that the core relies on, using DAO and the
' CGeneric_AccessDatabase helper: a trace file, a configuration file, a globals file and a system
' file. PrepAllCoreFiles is the entry point for the last three. It calls the configuration,
' globals and system builders in that order, combines their Boolean results, and then points the
' core's history logger at the system file. The configuration builder adds its tables; when a
' legacy Users table is present it backs up the file, moves each unconverted user into Profiles
' with that user's LE preferences, and drops the legacy tables; it then makes sure the default
' user and admin system profiles exist. Most methods share one error pattern: the error is logged
' through PrintDebugMessage and execution resumes at the next statement, so a failure turns the
' result False only where a Nothing check catches it.
Option Explicit On
Option Strict On
Imports System.IO
Imports MiraRex


''' <summary>
''' Holds no state beyond the database helper made in the constructor and the core reference set
''' through Core. Each public method opens its file, builds tables, and closes the file before
''' returning. CreateFTTraceFile stands apart from the other three builders and does not touch the
''' core. PrepAllCoreFiles needs Core to be set first.
''' </summary>
<ComClass()> Public Class CCorePrep

    ''' <summary>
    ''' Write-only. The class reads this core in two places: PrepAllCoreFiles uses it to set the
    ''' history log path, and CreateFTGlobals uses it to build the default log paths. Assign it
    ''' before PrepAllCoreFiles runs. If it is Nothing, each statement that uses it raises an error
    ''' that is logged and skipped.
    ''' </summary>
    Public WriteOnly Property Core() As CCore
        Set(ByVal value As CCore)
            mobjCore = value
        End Set
    End Property
    ''' <summary>
    ''' Creates the one helper instance that every method of this class uses to open databases and
    ''' to create tables and fields.
    ''' </summary>
    Public Sub New()
        On Error GoTo ErrorHandler
        mobjAccessDatabaseHelper = New CGeneric_AccessDatabase
        Exit Sub

ErrorHandler:
        ' If the helper cannot be created, the error is logged and Resume Next reaches Exit Sub
        ' with mobjAccessDatabaseHelper still Nothing. Later open calls then raise errors that
        ' their own handlers log, the database variable stays Nothing, and those builders return
        ' False.
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err().Number, Err().Description)
        Resume Next
    End Sub

#Region "Data Members"
    ''' <summary>
    ''' Shared by every method of the class and assigned only in the constructor.
    ''' </summary>
    Private mobjAccessDatabaseHelper As CGeneric_AccessDatabase
    ''' <summary>
    ''' Assigned only through the Core property and read by PrepAllCoreFiles and CreateFTGlobals.
    ''' </summary>
    Private mobjCore As CCore
#End Region

    ''' <summary>
    ''' Returns False when the file cannot be opened or when either table cannot be obtained, and
    ''' True otherwise. Errors raised inside the CreateField calls are logged and skipped and do not
    ''' change the result. Trace holds one row per trace, and TraceDetails carries a TraceID field
    ''' named after the Trace key.
    ''' </summary>
    Public Function CreateFTTraceFile(ByVal strFilePath As String) As Boolean
        On Error GoTo ErrorHandler

        Dim dbTest As DAO.Database
        Dim tdfCurTable As DAO.TableDef

        ' The result starts True, and each failed check below only ever sets it to False, so a
        ' later success cannot hide an earlier failure.
        CreateFTTraceFile = True

        ' Passes an empty string where CreateFTConfigurationDatabase and CreateFTGlobals pass
        ' gstrCORE_DB_PASSWORD; CreateFTSystemDatabase opens its file with these same arguments.
        dbTest = mobjAccessDatabaseHelper.OpenAccessDatabase(strFilePath, True, False, "", True)

        ' With no database there is nothing to build, so control falls through to ErrorCleanUp,
        ' where the Nothing checks skip the close.
        If (dbTest Is Nothing) Then

            CreateFTTraceFile = False

        Else

            'Create a table using the CGeneric_AccessDatabase class...
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(dbTest, "Trace", "TraceID")

            ' A missing Trace table only marks the result False; the TraceDetails table below is
            ' still attempted on the same open database.
            If (tdfCurTable Is Nothing) = True Then
                CreateFTTraceFile = False
            Else
                ' The Trace row carries a name of up to 255 characters, a Long colour view value
                ' and a Boolean ShowHidden flag, all added to the table just obtained.
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "TraceName", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "TraceColorView", DAO.DataTypeEnum.dbLong, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "ShowHidden", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
            End If

            'Create a table using the CGeneric_AccessDatabase class...
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(dbTest, "TraceDetails", "DetailID")

            ' The detail table follows the same pattern, keyed by DetailID; its failure is
            ' recorded independently of the Trace table's.
            If (tdfCurTable Is Nothing) = True Then
                CreateFTTraceFile = False
            Else
                ' TraceID shares its name with the Trace table's key column. LineNo is stored as
                ' text of up to 10 characters, not as a number, so sorting on it is textual.
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "TraceID", DAO.DataTypeEnum.dbLong, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "LineNo", DAO.DataTypeEnum.dbText, 10, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Timestamp", DAO.DataTypeEnum.dbDate, 20, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Module", DAO.DataTypeEnum.dbText, 50, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Procedure", DAO.DataTypeEnum.dbText, 50, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Details", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Note", DAO.DataTypeEnum.dbText, 255, True, False, "")
                ' Color and ColorOverride are both Long fields, next to the Boolean flags that
                ' follow for each detail row.
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Color", DAO.DataTypeEnum.dbLong, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "ColorOverride", DAO.DataTypeEnum.dbLong, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "IsError", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "CreatedManually", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "IsHidden", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Bookmarked", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
            End If
        End If

' Reached by falling through, after success or failure alike. From here on errors are ignored, so
' a failing Close cannot send control back into ErrorHandler.
ErrorCleanUp:
        On Error Resume Next

        'Close the database...
        If dbTest Is Nothing = False Then
            ' The database is closed on every path that opened it, including the paths where a
            ' table could not be obtained.
            dbTest.Close()
            dbTest = Nothing
        End If

        'Destroy the table variables...
        If (tdfCurTable Is Nothing) = False Then
            ' Only the reference is dropped; the table definition remains in the file that was
            ' just closed.
            tdfCurTable = Nothing
        End If

        Exit Function

' Every error in the body lands here. It is logged with the method, number and description, and
' then Resume Next carries on with the statement after the one that failed, so table building
' continues past a single bad field.
ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err().Number, Err().Description)
        Resume Next

    End Function

    ''' <summary>
    ''' Builds the configuration, globals and system files in that fixed order, and returns True
    ''' only if none of the three reports False. The two ByRef flags go straight to
    ''' CreateFTConfigurationDatabase. That method sets a flag True when it adds the default user or
    ''' admin profile and never clears it. A caller that needs accurate flags passes them in as
    ''' False.
    ''' </summary>
    Public Function PrepAllCoreFiles(ByVal strFTConfigurationPath As String, ByVal strFTGlobalsPath As String, ByVal strFTSystemPath As String, ByRef blnRecoveredDefaultUserProfile As Boolean, ByRef blnRecoveredAdminProfile As Boolean) As Boolean

        ' Set before On Error is enabled. The builders below can only turn it False.
        PrepAllCoreFiles = True

        On Error GoTo ErrorHandler

        'Table creations
        If CreateFTConfigurationDatabase(strFTConfigurationPath, blnRecoveredDefaultUserProfile, blnRecoveredAdminProfile) = False Then PrepAllCoreFiles = False
        ' Each builder runs even when an earlier one failed, so a failed configuration file does
        ' not stop the globals or system file from being built.
        If CreateFTGlobals(strFTGlobalsPath) = False Then PrepAllCoreFiles = False
        ' The system file is built before the history logger is pointed at the same path below.
        If CreateFTSystemDatabase(strFTSystemPath) = False Then PrepAllCoreFiles = False

        'Reset path of history logger's log path to the SystemFilePath...
        mobjCore.HistoryLogger.HistoryLogPath = strFTSystemPath

' Normal exit. The handler's Resume Next also ends up here after the last statement.
ErrorCleanUp:
        On Error Resume Next
        Exit Function

' A Nothing mobjCore at the logger assignment lands here and is only logged. The returned value
' still reflects the three builders.
ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err().Number, Err().Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Converts legacy users into profiles, creating one profile for each Users row whose Username
    ''' is not yet in Profiles, and then deletes the legacy per-user tables. For each converted user
    ''' it builds a CUser with the decrypted password and the mapped access level. It loads text
    ''' strings, filters, emulator keys, toolbars and the first LEUserPrefs row from the legacy
    ''' tables by username, and saves the preferences through WriteAllPrefs. Because Users is one of
    ''' the deleted tables, TableExists in the caller finds no Users table on later runs, so the
    ''' conversion does not repeat.
    ''' </summary>
    Private Sub ConvertFTConfigurationDatabase(ByRef objDatabase As DAO.Database, ByVal strFilePath As String)

        Const PROC_NAME As String = "ConvertFTConfigurationDatabase"

        Dim tdfCurTable As DAO.TableDef
        Dim rsUsers As DAO.Recordset
        Dim rsProfile As DAO.Recordset
        Dim rsOutput As DAO.Recordset
        Dim objUser As CUser
        ' Decrypts the Password column of legacy Users rows. The plain password is then passed to
        ' GenerateAccessCode and stored on the CUser.
        Dim objEncryption As New FTEncryption.CGeneric_Encryption_Legacy
        Dim objAppSecurity As New CAppSecurity

        ' Holds the ProfileID that is read back after each insert. It is declared Integer and
        ' filled through CInt.
        Dim lngProfileID As Integer
        Dim strSQL As String
        Dim strUsername As String
        Dim strUsernameUCase As String
        Dim strAccessCode As String
        Dim strPassword As String
        Dim intLegacyAccessLev As Integer
        Dim enmUserAccessLev As GalvoTra.genmUserAccessLevel
        Dim strNewUserGUID As String
        Dim strNewRecentDocFilePathsGUID As String
        ' True only for the usernames default user and admin, compared in lower case. It decides
        ' the profile type and is also passed to GenerateAccessCode.
        Dim blnUsernameWithoutSpacesMatches As Boolean
        Dim enmProfileType As GalvoTra.genmProfileType
        Dim strVar As String
        Dim strToolbarName As String
        Dim objLEPrefToolbars As CLEToolbars
        Dim objLEPrefToolbar As CLEToolbar
        Dim intToolbarBtnCount As Integer
        Dim objNewEncryption As New FTEncryption.CEncryption

        On Error GoTo ErrorHandler

        If (objDatabase Is Nothing) Then GoTo ErrorHandler
        If (strFilePath = "") Then GoTo ErrorHandler

        'Enumerate all of the Table Definitions in this database...
        For Each tdfCurTable In objDatabase.TableDefs

            ' Table names are compared in upper case, so a Users table is found whatever its
            ' casing. Only that table triggers work, and the loop ends right after handling it.
            Select Case tdfCurTable.Name.ToUpper

                Case "Users".ToUpper
                    'Copy users added after v2.8 (users which have GUIDs), which are not in the Profiles table,
                    '   to the Profiles table...

                    rsUsers = objDatabase.OpenRecordset("SELECT * FROM Users WHERE Username NOT IN (SELECT Username FROM Profiles)", DAO.RecordsetTypeEnum.dbOpenSnapshot)

                    ' rsUsers holds only Users rows whose Username is absent from Profiles, so
                    ' running the conversion twice over the same file adds no duplicate profiles.
                    ' As a snapshot, it does not see the inserts made inside the loop.
                    If (rsUsers Is Nothing) = False Then

                        With rsUsers

                            ' On an empty result, BOF and EOF are both True, so MoveFirst is
                            ' skipped and the loop body never runs.
                            If Not .BOF Then .MoveFirst()

                            Do Until .EOF

                                With .Fields

                                    'Get username and password...
                                    strUsername = .Item("Username").Value.ToString()

                                    ' The name is lower-cased despite the variable's name, and the
                                    ' Select below lower-cases it again. As a result, DEFAULT USER
                                    ' and Admin both match.
                                    strUsernameUCase = strUsername.ToLower()

                                    Select Case strUsernameUCase.ToLower
                                        Case "default user".ToLower, "admin".ToLower
                                            blnUsernameWithoutSpacesMatches = True
                                        Case Else
                                            blnUsernameWithoutSpacesMatches = False
                                    End Select

                                    ' For example, Admin becomes ptSystem and operator1 becomes
                                    ' ptUser. The same type is used in the insert, in the
                                    ' ProfileID lookup and on the CUser.
                                    If blnUsernameWithoutSpacesMatches = True Then
                                        enmProfileType = GalvoTra.genmProfileType.ptSystem
                                    Else
                                        enmProfileType = GalvoTra.genmProfileType.ptUser
                                    End If

                                    strPassword = .Item("Password").Value.ToString()
                                    ' DecryptPassword turns the stored legacy value back into the
                                    ' plain password, which the later steps rely on.
                                    strPassword = objEncryption.DecryptPassword(strPassword)

                                    'Get user access level
                                    intLegacyAccessLev = CInt(.Item("User_Access_Lev").Value)

                                    ' Maps the legacy numeric level onto genmUserAccessLevel: -2
                                    ' and -1 become ualNoAccess, 0 becomes ualGuest, 1
                                    ' ualPowerUser, 2 ualAdmin and 3 ualMaster. Any other value,
                                    ' such as 4 or -3, falls back to ualNoAccess.
                                    Select Case intLegacyAccessLev
                                        Case -2
                                            enmUserAccessLev = GalvoTra.genmUserAccessLevel.ualNoAccess
                                        Case -1
                                            enmUserAccessLev = GalvoTra.genmUserAccessLevel.ualNoAccess
                                        Case 0
                                            enmUserAccessLev = GalvoTra.genmUserAccessLevel.ualGuest
                                        Case 1
                                            enmUserAccessLev = GalvoTra.genmUserAccessLevel.ualPowerUser
                                        Case 2
                                            enmUserAccessLev = GalvoTra.genmUserAccessLevel.ualAdmin
                                        Case 3
                                            enmUserAccessLev = GalvoTra.genmUserAccessLevel.ualMaster
                                        Case Else
                                            enmUserAccessLev = GalvoTra.genmUserAccessLevel.ualNoAccess
                                    End Select

                                    'Add the new GUIDs...
                                    strNewUserGUID = .Item("User_GUID").Value.ToString()
                                    ' Either GUID may be blank in a legacy row. Blanks are
                                    ' replaced just below.
                                    strNewRecentDocFilePathsGUID = .Item("Recent_Doc_Paths_GUID").Value.ToString()

                                End With


                                'Save the settings to the Users table in the FTConfiguration
                                With objAppSecurity

                                    ' A blank GUID is replaced by a fresh upper-case one. Every
                                    ' AccessCode is therefore built with two non-empty GUIDs, and
                                    ' the legacy GUIDs are kept whenever the row had them.
                                    If strNewUserGUID = "" Then
                                        strNewUserGUID = System.Guid.NewGuid().ToString().ToUpper
                                    End If
                                    If strNewRecentDocFilePathsGUID = "" Then
                                        strNewRecentDocFilePathsGUID = System.Guid.NewGuid().ToString().ToUpper
                                    End If

                                    ' The AccessCode is built from the profile type, username,
                                    ' plain password, access level, both GUIDs and the system-name
                                    ' flag. In Profiles it is stored next to Username and
                                    ' ProfileType only, so those values live on inside this code.
                                    strAccessCode = .GenerateAccessCode(enmProfileType, strUsername, False, strPassword, enmUserAccessLev, False, False, strNewUserGUID, strNewRecentDocFilePathsGUID, blnUsernameWithoutSpacesMatches, False, True)

                                End With

                                ' Single quotes are doubled before the values go into the SQL
                                ' literal, so a name such as a'b is written as a''b. The profile
                                ' type enum is concatenated as its number.
                                strSQL = "INSERT INTO Profiles (Username, ProfileType, AccessCode) " &
                                         "VALUES ('" & Replace(strUsername, "'", "''") & "', " & enmProfileType & ", '" & Replace(strAccessCode, "'", "''") & "')"
                                objDatabase.Execute(strSQL)


                                ' Execute returns no key, so the new ProfileID is read back by
                                ' matching all three inserted values.
                                strSQL = "SELECT ProfileID FROM Profiles WHERE Username = '" & Replace(strUsername, "'", "''") & "' AND ProfileType = " & enmProfileType & " AND AccessCode = '" & Replace(strAccessCode, "'", "''") & "'"
                                rsProfile = objDatabase.OpenRecordset(strSQL)

                                If (rsProfile Is Nothing) = False Then

                                    If Not rsProfile.BOF Then rsProfile.MoveFirst()

                                    lngProfileID = CInt(rsProfile.Fields("ProfileID").Value)

                                    'CREATE NEW USER DATA OBJECT FOR THIS PROFILE
                                    objUser = New CUser
                                    ' Prefs are initialised for genmProduct.Laser first. The CUser
                                    ' is then tied to this configuration file and the new
                                    ' ProfileID before the legacy values are layered on.
                                    With objUser
                                        .InitializePrefs(GalvoTra.genmProduct.Laser)
                                        .FTConfigFile_FullPath = strFilePath
                                        .ProfileID = lngProfileID
                                        .UserName = strUsername
                                        .Password = strPassword
                                        .ProfileType = enmProfileType
                                        .UserAccessLevel = enmUserAccessLev
                                    End With

                                    'LE TEXT STRINGS
                                    strSQL = "SELECT * FROM LETextStrings WHERE USERNAME = '" & Replace(strUsername, "'", "''") & "'"
                                    ' Each legacy text string row for this username is added in
                                    ' the order the table returns it. The recordset is closed
                                    ' before the next query reuses rsOutput.
                                    rsOutput = objDatabase.OpenRecordset(strSQL)
                                    With rsOutput
                                        If Not .BOF Then .MoveFirst()
                                        While .EOF = False
                                            strVar = .Fields("TEXT").Value.ToString
                                            objUser.LEPrefs.LE_AddTextString(strVar)
                                            .MoveNext()
                                        End While
                                    End With
                                    If (rsOutput Is Nothing) = False Then
                                        rsOutput.Close()
                                        rsOutput = Nothing
                                    End If

                                    'LE DB FILTERS
                                    strSQL = "SELECT * FROM LEFilters WHERE USERNAME = '" & Replace(strUsername, "'", "''") & "'"
                                    ' Filters follow the same pattern as the text strings: one
                                    ' FILTER value per row, added in table order.
                                    rsOutput = objDatabase.OpenRecordset(strSQL)
                                    With rsOutput
                                        If Not .BOF Then .MoveFirst()
                                        While .EOF = False
                                            strVar = .Fields("FILTER").Value.ToString
                                            objUser.LEPrefs.LE_AddDatabaseFilter(strVar)
                                            .MoveNext()
                                        End While
                                    End With
                                    If (rsOutput Is Nothing) = False Then
                                        rsOutput.Close()
                                        rsOutput = Nothing
                                    End If

                                    'LE EMULATOR KEYS
                                    strSQL = "SELECT * FROM LEEmulatorKeys WHERE USERNAME = '" & Replace(strUsername, "'", "''") & "'"
                                    ' Each row pairs a machine ID with an emulator key. Both are
                                    ' read as text and added together.
                                    rsOutput = objDatabase.OpenRecordset(strSQL)
                                    With rsOutput
                                        If Not .BOF Then .MoveFirst()
                                        While .EOF = False

                                            Dim strMachineID As String = .Fields("MACHINEID").Value.ToString()
                                            Dim strEmulatorKey As String = .Fields("EMULATORKEY").Value.ToString()

                                            objUser.LEPrefs.LE_EmulatorKeys.AddEmulatorKey(strMachineID, strEmulatorKey)

                                            .MoveNext()
                                        End While
                                    End With
                                    If (rsOutput Is Nothing) = False Then
                                        rsOutput.Close()
                                        rsOutput = Nothing
                                    End If

                                    'store toolbars in a temp. collection to get all information from the users tables...
                                    objLEPrefToolbars = New CLEToolbars

                                    'LOOP THROUGH EACH UNIQUE TOOLBAR NAME in the DB...
                                    strSQL = "SELECT DISTINCT TOOLBAR FROM LEToolbars WHERE USERNAME = '" & Replace(strUsername, "'", "''") & "'"
                                    ' First toolbar pass: one CLEToolbar is built for each
                                    ' distinct toolbar name of this user and collected in the
                                    ' temporary objLEPrefToolbars before the band layout is known.
                                    rsOutput = objDatabase.OpenRecordset(strSQL)
                                    With rsOutput
                                        Dim rsToolbarBtns As DAO.Recordset
                                        Dim strToolbarBtn As String

                                        If Not .BOF Then .MoveFirst()

                                        While .EOF = False

                                            'GET THE NAME OF THE TOOLBAR FROM LEToolbars TABLE IN DB
                                            strToolbarName = .Fields("TOOLBAR").Value.ToString

                                            '***GET BTNS IN TOOLBAR***
                                            strSQL = "SELECT * FROM LEToolbars WHERE TOOLBAR = '" & Replace(strToolbarName, "'", "''") & "' AND USERNAME = '" & Replace(strUsername, "'", "''") & "' ORDER BY POSITION ASC"
                                            ' Button rows come back ordered by POSITION, and
                                            ' buttons are numbered 1, 2, 3 in that order whatever
                                            ' the stored values are. For example, POSITION values
                                            ' 5, 9 and 12 become 1, 2 and 3.
                                            rsToolbarBtns = objDatabase.OpenRecordset(strSQL)
                                            With rsToolbarBtns
                                                If Not .BOF Then .MoveFirst()

                                                'CREATE NEW LE TOOLBAR
                                                objLEPrefToolbar = New CLEToolbar
                                                objLEPrefToolbar.ToolbarName = strToolbarName
                                                objLEPrefToolbar.SystemToolbar = False
                                                objLEPrefToolbar.Visible = False
                                                ' Toolbars are numbered in the order their names
                                                ' come back: the first gets 1, the second gets 2.
                                                ' These numbers are recomputed later from collection
                                                ' order.
                                                objLEPrefToolbar.ToolbarPosition = objLEPrefToolbars.Count + 1
                                                ' Each new toolbar starts hidden and on its own row.
                                                ' The band pass below overrides both settings for
                                                ' toolbars it places.
                                                objLEPrefToolbar.StartsNewToolbarRow = True


                                                'LOOP THROUGH BTNS AND ADD BTNS TO THIS NEW TOOLBAR
                                                intToolbarBtnCount = 1
                                                While .EOF = False

                                                    strToolbarBtn = .Fields("CONTROLKEY").Value.ToString
                                                    objLEPrefToolbar.AddToolbarBtn(strToolbarBtn, intToolbarBtnCount)
                                                    intToolbarBtnCount += 1

                                                    .MoveNext()
                                                End While
                                                ' The toolbar is added after all its buttons are in,
                                                ' and the local reference is cleared so the next
                                                ' name starts a fresh toolbar.
                                                objLEPrefToolbars.Add(objLEPrefToolbar)

                                                objLEPrefToolbar = Nothing

                                            End With
                                            ' The buttons recordset is closed for every toolbar
                                            ' name, because a new one is opened on each iteration.
                                            If (rsToolbarBtns Is Nothing) = False Then
                                                rsToolbarBtns.Close()
                                                rsToolbarBtns = Nothing
                                            End If

                                            .MoveNext()
                                        End While
                                    End With
                                    If (rsOutput Is Nothing) = False Then
                                        rsOutput.Close()
                                        rsOutput = Nothing
                                    End If

                                    'ALL OF THE TOOLBARS FOR THIS USER HAVE BEEN LOADED INTO THE TEMP. LE TOOLBARS COLLECTION... SET ALL TO INVISIBLE
                                    For Each objLEPrefToolbar In objLEPrefToolbars
                                        ' Every toolbar starts hidden. Only toolbars named in
                                        ' LEBands are made visible below, so a toolbar with
                                        ' buttons but no band row stays hidden.
                                        objLEPrefToolbar.Visible = False
                                    Next objLEPrefToolbar
                                    ' Renumbers ToolbarPosition from the order of the temporary
                                    ' collection.
                                    objLEPrefToolbars.FixToolbarPositions_BasedOnCollectionIndex()


                                    '***LOAD PROFILE PREFS LE TOOLBARS***
                                    objUser.LEPrefs.LEToolbars.Clear()

                                    ' Second toolbar pass: LEBands rows, in POSITION order, decide
                                    ' which toolbars are shown and in what order. The user's
                                    ' toolbar list was cleared just before this, so it ends up
                                    ' holding only converted toolbars.
                                    strSQL = "SELECT * FROM LEBands WHERE USERNAME = '" & Replace(strUsername, "'", "''") & "' ORDER BY POSITION ASC"
                                    rsOutput = objDatabase.OpenRecordset(strSQL)
                                    With rsOutput
                                        Dim intBandOrder As Integer
                                        Dim blnStartNewBand As Boolean

                                        If Not .BOF Then .MoveFirst()
                                        ' intBandOrder counts every band row read, including rows
                                        ' whose toolbar name is not in the temporary collection.
                                        intBandOrder = 0
                                        While .EOF = False

                                            'GET count of rows in band
                                            intBandOrder += 1

                                            'Get toolbar name
                                            strToolbarName = .Fields("TOOLBAR").Value.ToString
                                            ' A band row naming a toolbar that has no button rows
                                            ' finds nothing here and is skipped.
                                            objLEPrefToolbar = objLEPrefToolbars.ToolbarByToolbarName(strToolbarName)
                                            ' Moving each matched toolbar out of the temporary
                                            ' collection and into the user's list leaves only
                                            ' unplaced toolbars behind for the step after the
                                            ' loop.
                                            If (objLEPrefToolbar Is Nothing) = False Then

                                                objLEPrefToolbar.Visible = True
                                                ' The first band row always starts a new row, and
                                                ' later rows take NEWROW from the table. For
                                                ' example, bands B and then A, with A's NEWROW
                                                ' False, put B and A on one row.
                                                If (intBandOrder = 1) Then
                                                    objLEPrefToolbar.StartsNewToolbarRow = True
                                                Else
                                                    blnStartNewBand = CBool(.Fields("NEWROW").Value)
                                                    objLEPrefToolbar.StartsNewToolbarRow = blnStartNewBand
                                                End If

                                                'ADD TB TO USER TOOLBARS
                                                objUser.LEPrefs.LEToolbars.Add(objLEPrefToolbar)

                                                'REMOVE TB FROM TEMP TBs
                                                objLEPrefToolbars.RemoveToolbar(strToolbarName)
                                            End If

                                            .MoveNext()
                                        End While
                                    End With
                                    If (rsOutput Is Nothing) = False Then
                                        rsOutput.Close()
                                        rsOutput = Nothing
                                    End If

                                    'ADD ALL OF THE LEFT OVER TOOLBARS TO THE BOTTOM OF THE CURRENT ROW OF TBs
                                    For Each objLEPrefToolbar In objLEPrefToolbars
                                        ' Toolbars never named in LEBands go to the end of the
                                        ' user's list and stay hidden. For example, temporary
                                        ' toolbars A, B and C with band rows for B and then A end
                                        ' up as B and A (visible) followed by C (hidden).
                                        objUser.LEPrefs.LEToolbars.Add(objLEPrefToolbar)
                                    Next objLEPrefToolbar
                                    ' Positions are then rewritten so that they follow the final
                                    ' list order.
                                    objUser.LEPrefs.LEToolbars.FixToolbarPositions_BasedOnCollectionIndex()


                                    'LE USER PREFS
                                    strSQL = "SELECT * FROM LEUserPrefs WHERE USERNAME = '" & Replace(strUsername, "'", "''") & "'"
                                    ' Only the first LEUserPrefs row for the username is used.
                                    ' Each legacy column named below becomes one LE pref.
                                    rsOutput = objDatabase.OpenRecordset(strSQL)
                                    With rsOutput

                                        If .EOF = False Then
                                            ' MoveLast makes DAO visit every row so that
                                            ' RecordCount is accurate, and MoveFirst returns to
                                            ' the row the prefs are copied from.
                                            .MoveLast(0)
                                            .MoveFirst()
                                        End If

                                        ' With no row, the user keeps the prefs from
                                        ' InitializePrefs, and WriteAllPrefs is not called for
                                        ' that user.
                                        If .RecordCount > 0 Then

                                            With objUser
                                                ' Each call copies one named column of the current
                                                ' row into the matching genmLE pref as text. A
                                                ' missing column is logged inside CopyLEPref, and
                                                ' the remaining calls still run.
                                                CopyLEPref(objUser, rsOutput, "ADD_CHK_SCREEN", GalvoTra.genmLE.meADD_CHK_SCREEN)
                                                CopyLEPref(objUser, rsOutput, "ADD_POS_CURSOR", GalvoTra.genmLE.meADD_POS_CURSOR)
                                                CopyLEPref(objUser, rsOutput, "CLR_INP_INHIB", GalvoTra.genmLE.meCLR_INP_INHIB)
                                                CopyLEPref(objUser, rsOutput, "FIELD_EXIT", GalvoTra.genmLE.meFIELD_EXIT)
                                                CopyLEPref(objUser, rsOutput, "VIEW_DB_CENTER", GalvoTra.genmLE.meVIEW_DB_CENTER)
                                                CopyLEPref(objUser, rsOutput, "VIEW_SCRIPT_CENTER", GalvoTra.genmLE.meVIEW_SCRIPT_CENTER)
                                                CopyLEPref(objUser, rsOutput, "DB_REPORT_FONT_NAME", GalvoTra.genmLE.meDb_Report_Font_Name)
                                                CopyLEPref(objUser, rsOutput, "DB_REPORT_FONT_SIZE", GalvoTra.genmLE.meDb_Report_Font_Size)
                                                CopyLEPref(objUser, rsOutput, "DB_REPORT_FONT_BOLD", GalvoTra.genmLE.meDb_Report_Font_Bold)
                                                CopyLEPref(objUser, rsOutput, "DB_REPORT_FONT_ITALIC", GalvoTra.genmLE.meDb_Report_Font_Italic)
                                                CopyLEPref(objUser, rsOutput, "FIELDS_USED_FONT_NAME", GalvoTra.genmLE.meFields_Used_Font_Name)
                                                CopyLEPref(objUser, rsOutput, "FIELDS_USED_FONT_SIZE", GalvoTra.genmLE.meFields_Used_Font_Size)
                                                CopyLEPref(objUser, rsOutput, "FIELDS_USED_FONT_BOLD", GalvoTra.genmLE.meFields_Used_Font_Bold)
                                                CopyLEPref(objUser, rsOutput, "FIELDS_USED_FONT_ITALIC", GalvoTra.genmLE.meFields_Used_Font_Italic)
                                                CopyLEPref(objUser, rsOutput, "SUMMARY_REPORT_FONT_NAME", GalvoTra.genmLE.meSummary_Report_Font_Name)
                                                CopyLEPref(objUser, rsOutput, "SUMMARY_REPORT_FONT_SIZE", GalvoTra.genmLE.meSummary_Report_Font_Size)
                                                CopyLEPref(objUser, rsOutput, "SUMMARY_REPORT_FONT_BOLD", GalvoTra.genmLE.meSummary_Report_Font_Bold)
                                                CopyLEPref(objUser, rsOutput, "SUMMARY_REPORT_FONT_ITALIC", GalvoTra.genmLE.meSummary_Report_Font_Italic)
                                                CopyLEPref(objUser, rsOutput, "PRINT_SCRIPT_FONT_NAME", GalvoTra.genmLE.mePrint_Script_Font_Name)
                                                CopyLEPref(objUser, rsOutput, "PRINT_SCRIPT_FONT_SIZE", GalvoTra.genmLE.mePrint_Script_Font_Size)
                                                CopyLEPref(objUser, rsOutput, "PRINT_SCRIPT_FONT_BOLD", GalvoTra.genmLE.mePrint_Script_Font_Bold)
                                                CopyLEPref(objUser, rsOutput, "PRINT_SCRIPT_FONT_ITALIC", GalvoTra.genmLE.mePrint_Script_Font_Italic)
                                                CopyLEPref(objUser, rsOutput, "PRNT_SCREEN_FONT_NAME", GalvoTra.genmLE.mePrnt_Screen_Font_Name)
                                                CopyLEPref(objUser, rsOutput, "PRNT_SCREEN_FONT_SIZE", GalvoTra.genmLE.mePrnt_Screen_Font_Size)
                                                CopyLEPref(objUser, rsOutput, "PRNT_SCREEN_FONT_BOLD", GalvoTra.genmLE.mePrnt_Screen_Font_Bold)
                                                CopyLEPref(objUser, rsOutput, "PRNT_SCREEN_FONT_ITALIC", GalvoTra.genmLE.mePrnt_Screen_Font_Italic)
                                                CopyLEPref(objUser, rsOutput, "REM_CHK_SCRN", GalvoTra.genmLE.meREM_CHK_SCRN)
                                                CopyLEPref(objUser, rsOutput, "REM_POS_CURSOR", GalvoTra.genmLE.meREM_POS_CURSOR)
                                                CopyLEPref(objUser, rsOutput, "REM_POS_RELATIVE", GalvoTra.genmLE.meREM_POS_RELATIVE)
                                                CopyLEPref(objUser, rsOutput, "REM_SEND_WOUT_CLR", GalvoTra.genmLE.meREM_SEND_WOUT_CLR)
                                                CopyLEPref(objUser, rsOutput, "REM_SET_MARK", GalvoTra.genmLE.meREM_SET_MARK)
                                                CopyLEPref(objUser, rsOutput, "RETRY_CHK_SCREEN", GalvoTra.genmLE.meRETRY_CHK_SCREEN)
                                                CopyLEPref(objUser, rsOutput, "CHK_SCREEN_LEN", GalvoTra.genmLE.meCHK_SCREEN_LEN)
                                                CopyLEPref(objUser, rsOutput, "RETRY_CHK_SCREEN_TIME", GalvoTra.genmLE.mERETRY_CHK_SCREEN_TIME)
                                                CopyLEPref(objUser, rsOutput, "RETRY_CHK_SCREEN_TIME_INTERVAL", GalvoTra.genmLE.mERETRY_CHK_SCREEN_TIME_INTERVAL)
                                                CopyLEPref(objUser, rsOutput, "RETRY_CHK_SCREEN_WAIT_FOR_REDRAW", GalvoTra.genmLE.mERETRY_CHK_SCREEN_WAIT_FOR_REDRAW)
                                                CopyLEPref(objUser, rsOutput, "UNISYS_ENTER", GalvoTra.genmLE.meUNISYS_ENTER)
                                                CopyLEPref(objUser, rsOutput, "UNISYS_ENTER_MAX_TIME", GalvoTra.genmLE.meUNISYS_ENTER_MAX_TIME)
                                                CopyLEPref(objUser, rsOutput, "ADD_NEXT_SCRIPT", GalvoTra.genmLE.meADD_NEXT_SCRIPT)
                                                CopyLEPref(objUser, rsOutput, "AUTOLOAD_VARS", GalvoTra.genmLE.meAUTOLOAD_VARS)
                                                CopyLEPref(objUser, rsOutput, "BEEP_CTL_KEY_STOP", GalvoTra.genmLE.meBEEP_CTL_KEY_STOP)
                                                CopyLEPref(objUser, rsOutput, "BEEP_SCRPT_FIN", GalvoTra.genmLE.meBEEP_SCRPT_FIN)
                                                CopyLEPref(objUser, rsOutput, "BEEP_SCRPT_WAIT", GalvoTra.genmLE.meBEEP_SCRPT_WAIT)
                                                CopyLEPref(objUser, rsOutput, "DBASE_PATH", GalvoTra.genmLE.meDbase_Path)
                                                CopyLEPref(objUser, rsOutput, "DEF_DATE_FORMAT", GalvoTra.genmLE.meDEF_DATE_FORMAT)
                                                CopyLEPref(objUser, rsOutput, "DEF_DATE_SEP", GalvoTra.genmLE.meDEF_DATE_SEP)
                                                CopyLEPref(objUser, rsOutput, "DOUBLE_CLICK", GalvoTra.genmLE.meDOUBLE_CLICK)
                                                CopyLEPref(objUser, rsOutput, "FIELDNAMES_IN_FRST_REC", GalvoTra.genmLE.meFIELDNAMES_IN_FRST_REC)
                                                CopyLEPref(objUser, rsOutput, "NEG_FORMAT", GalvoTra.genmLE.meNEG_FORMAT)
                                                CopyLEPref(objUser, rsOutput, "NUM_VARS", GalvoTra.genmLE.meNUM_VARS)
                                                CopyLEPref(objUser, rsOutput, "PAUSE_LEN", GalvoTra.genmLE.mePAUSE_LEN)
                                                CopyLEPref(objUser, rsOutput, "PROJECT_PATH", GalvoTra.genmLE.mePROJECT_PATH)
                                                CopyLEPref(objUser, rsOutput, "REM_ADD_NEXT_SCRPT", GalvoTra.genmLE.meREM_ADD_NEXT_SCRPT)
                                                CopyLEPref(objUser, rsOutput, "REM_CALC", GalvoTra.genmLE.meREM_CALC)
                                                CopyLEPref(objUser, rsOutput, "REM_CLR_LOG_TXT", GalvoTra.genmLE.meREM_CLR_LOG_TXT)
                                                CopyLEPref(objUser, rsOutput, "REM_DEL_SCRPT", GalvoTra.genmLE.meREM_DEL_SCRPT)
                                                CopyLEPref(objUser, rsOutput, "REM_MARK_UNMARK", GalvoTra.genmLE.meREM_MARK_UNMARK)
                                                CopyLEPref(objUser, rsOutput, "REM_SAVE_BEF_CLOSE", GalvoTra.genmLE.meREM_SAVE_BEF_CLOSE)
                                                CopyLEPref(objUser, rsOutput, "REM_SEND_NOW", GalvoTra.genmLE.meREM_SEND_NOW)
                                                CopyLEPref(objUser, rsOutput, "REM_STOP_RUN", GalvoTra.genmLE.meREM_STOP_RUN)
                                                CopyLEPref(objUser, rsOutput, "REPORT_PATH", GalvoTra.genmLE.meREPORT_PATH)
                                                CopyLEPref(objUser, rsOutput, "RETRY_SCRPT_SRCH", GalvoTra.genmLE.meRETRY_SCRPT_SRCH)
                                                CopyLEPref(objUser, rsOutput, "RETRY_SCRPT_SRCH_MAX_TIME", GalvoTra.genmLE.meRETRY_SCRPT_SRCH_MAX_TIME)
                                                CopyLEPref(objUser, rsOutput, "RETRY_SCRPT_SRCH_TIME_INTERVAL", GalvoTra.genmLE.meRETRY_SCRPT_SRCH_TIME_INTERVAL)
                                                CopyLEPref(objUser, rsOutput, "RETRY_SCRPT_SRCH_WAIT_FOR_REDRAW", GalvoTra.genmLE.meRETRY_SCRPT_SRCH_WAIT_FOR_REDRAW)
                                                CopyLEPref(objUser, rsOutput, "RPM_CALC_OPT", GalvoTra.genmLE.meRPM_CALC_OPT)
                                                CopyLEPref(objUser, rsOutput, "RPM_RECS", GalvoTra.genmLE.meRPM_RECS)
                                                CopyLEPref(objUser, rsOutput, "RUN_DELAY", GalvoTra.genmLE.meRUN_DELAY)
                                                CopyLEPref(objUser, rsOutput, "RUN_SPEED", GalvoTra.genmLE.meRUN_SPEED)
                                                CopyLEPref(objUser, rsOutput, "SAVEVARSWFOLDER", GalvoTra.genmLE.meSAVEVARSWFOLDER)
                                                CopyLEPref(objUser, rsOutput, "SCRIPT_PATH", GalvoTra.genmLE.meScript_Path)
                                                CopyLEPref(objUser, rsOutput, "SHOW_ALL_KEYS", GalvoTra.genmLE.meSHOW_ALL_KEYS)
                                                CopyLEPref(objUser, rsOutput, "SHOW_DAILY_TIP", GalvoTra.genmLE.meSHOW_DAILY_TIP)
                                                CopyLEPref(objUser, rsOutput, "SHOW_GREEN_BAR", GalvoTra.genmLE.meSHOW_GREEN_BAR)
                                                CopyLEPref(objUser, rsOutput, "SHOW_FIELDNAME_TIPS", GalvoTra.genmLE.meSHOW_FIELDNAME_TIPS)
                                                CopyLEPref(objUser, rsOutput, "SHOW_ICONS_IN_LIST", GalvoTra.genmLE.meSHOW_ICONS_IN_LIST)
                                                CopyLEPref(objUser, rsOutput, "SHOW_SCRIPTITEM_TIPS", GalvoTra.genmLE.meSHOW_SCRIPTITEM_TIPS)
                                                CopyLEPref(objUser, rsOutput, "SLI_IMAGE", GalvoTra.genmLE.meSLI_IMAGE)
                                                CopyLEPref(objUser, rsOutput, "SORT_ORDER", GalvoTra.genmLE.meSORT_ORDER)
                                                CopyLEPref(objUser, rsOutput, "TEMPLATE_PATH", GalvoTra.genmLE.meTemplate_PATH)
                                                CopyLEPref(objUser, rsOutput, "TRIM_EXCEL_TXT_FLDS", GalvoTra.genmLE.meTRIM_EXCEL_TXT_FLDS)
                                                CopyLEPref(objUser, rsOutput, "USE_VAR_NICKS_FOR_CSV", GalvoTra.genmLE.meUSE_VAR_NICKS_FOR_CSV)
                                                CopyLEPref(objUser, rsOutput, "Y2K_PIVOT_DATE", GalvoTra.genmLE.meY2K_PIVOT_DATE)

                                                ' DBASE_TYPE is copied last so the upgrade check
                                                ' that follows reads the legacy value. Values of 13
                                                ' or more are raised by one, so 13 becomes 14 and 20
                                                ' becomes 21, while 12 stays 12. WriteAllPrefs then
                                                ' saves the CUser's prefs, which happens only for
                                                ' users that have a LEUserPrefs row.
                                                CopyLEPref(objUser, rsOutput, "DBASE_TYPE", GalvoTra.genmLE.meDBase_Type)

                                                'Make upgrades as needed!
                                                If CInt(.LEPrefVal(GalvoTra.genmLE.meDBase_Type)) >= 13 Then .LEPref(GalvoTra.genmLE.meDBase_Type).SetValue(CInt(.LEPrefVal(GalvoTra.genmLE.meDBase_Type)) + 1, True)

                                                'ADDITIONAL FIXES FROM LEGACY!
                                                .LEPrefs.WriteAllPrefs(True, True, True, True, True)

                                            End With
                                        End If

                                    End With
                                    ' Closed for each user, because the next user's queries open
                                    ' it again.
                                    If (rsOutput Is Nothing) = False Then
                                        rsOutput.Close()
                                        rsOutput = Nothing
                                    End If

                                End If
                                ' The ProfileID recordset is closed for each user, whether or not
                                ' a row was found.
                                If (rsProfile Is Nothing) = False Then
                                    rsProfile.Close()
                                    rsProfile = Nothing
                                End If

                                ' This advance sits after the ProfileID block, so it happens
                                ' whether or not a ProfileID recordset came back.
                                .MoveNext()

                            Loop

                        End With

                        ' The helper objects are released once, after every user has been
                        ' processed.
                        If (objEncryption Is Nothing) = False Then
                            objEncryption = Nothing
                        End If

                        'destroy object
                        If (objAppSecurity Is Nothing) = False Then
                            objAppSecurity = Nothing
                        End If

                        If (objNewEncryption Is Nothing) = False Then
                            objNewEncryption = Nothing
                        End If

                    End If
                    rsUsers.Close()
                    rsUsers = Nothing

                    ' Only the first table whose name matches Users is processed, and the
                    ' enumeration stops here.
                    Exit For

            End Select

        Next tdfCurTable

' Reached by falling through after the Users pass, or directly when no Users table was found. The
' legacy tables are dropped in both cases.
CleanUp:
        'Delete the specified tables...

        'Enumerate all of the Table Definitions in this database...
        For Each tdfCurTable In objDatabase.TableDefs

            ' Unlike the Users match above, these names are compared as written, so only tables
            ' whose names match exactly are deleted.
            Select Case tdfCurTable.Name
                Case "GTBands", "GTFilters", "GTIBands", "GTIFilters", "GTITextStrings", "GTIToolbars", "GTIUserPrefs", "GTTextStrings", "GTToolbars", "GTUserPrefs", "Users", "LEBands", "LEEmulatorKeys", "LEFilters", "LETextStrings", "LEToolbars", "LEUserPrefs"
                    ' Deleting from TableDefs while For Each walks it would disturb the
                    ' enumeration, so the scan restarts from the top after every delete. It ends
                    ' when a full pass finds nothing left to delete.
                    objDatabase.TableDefs.Delete(tdfCurTable.Name)
                    GoTo CleanUp
            End Select

        Next tdfCurTable

        ' Leaves before the handler so the clean pass does not run it.
        Exit Sub

ErrorHandler:
        ' This error number is resumed past without logging, so deletes that hit it add nothing to
        ' the debug output.
        If Err().Number = 3265 Then
            'WE ARE DELETING A TABLE THAT DOESNT EXIST... IF WE DELETE TOO MANY, THIS ERR WILL COME UP!
            Resume Next
        End If

        ' Any other error is logged, and execution continues at the next statement.
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err().Number, Err().Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies one legacy column of the recordset's current row into one LE pref of the user, as a
    ''' string. The caller positions the recordset, and this method never moves it.
    ''' </summary>
    Private Sub CopyLEPref(ByVal objUser As CUser,
                           ByVal objLEUserPrefsRecordset As DAO.Recordset,
                           ByVal strSource_LegacyPrefFieldName As String,
                           ByVal venmDestination_LEPref As GalvoTra.genmLE)

        On Error GoTo ErrorHandler

        ' A missing user, recordset or field name, or the meNone destination, leaves the pref
        ' unchanged and logs nothing.
        If (objUser Is Nothing) Then
            GoTo ExitProc
        End If

        If (objLEUserPrefsRecordset Is Nothing) Then
            GoTo ExitProc
        End If

        If (strSource_LegacyPrefFieldName = "") Then
            GoTo ExitProc
        End If

        If (venmDestination_LEPref = GalvoTra.genmLE.meNone) Then
            GoTo ExitProc
        End If

        ' The field value is converted with ToString before SetValue, and the second argument is
        ' True for every copy.
        objUser.LEPref(venmDestination_LEPref).SetValue(objLEUserPrefsRecordset.Fields(strSource_LegacyPrefFieldName).Value.ToString, True)

ExitProc:
        On Error Resume Next
        Exit Sub

' Unlike the other handlers in this class, this one does not resume. It logs and exits, so the
' failing pref is skipped and the caller moves on to its next CopyLEPref call.
ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err().Number, Err().Description)
        GoTo ExitProc

    End Sub

    ''' <summary>
    ''' Makes sure the system profiles default user and admin exist in the open configuration
    ''' database, and adds either one that the UserExists check reports as missing. Each ByRef flag
    ''' is set True only when its profile is added.
    ''' </summary>
    Private Sub CreateDefaultFoxtrotProfiles(ByRef objDatabase As DAO.Database, ByRef blnDefaultUserProfileRecovered As Boolean, ByRef blnAdminProfileRecovered As Boolean)

        ' Creates foxtrot profiles..

        Const PROC_NAME As String = "CreateDefaultFoxtrotProfiles"
        ' Reused for both profile checks.
        Dim blnUserExists As Boolean

        Dim objAppSecurity As CAppSecurity
        ' One CAppSecurity instance serves both checks and is released in CleanUp.
        objAppSecurity = New CAppSecurity

        On Error GoTo ErrorHandler

        ' DeleteUser runs for this name and the system type only when UserExists returns True and
        ' leaves blnUserExists False. The add below follows in that case.
        If objAppSecurity.UserExists(objDatabase, "default user", GalvoTra.genmProfileType.ptSystem, blnUserExists) = True And blnUserExists = False Then
            objAppSecurity.DeleteUser("default user", 0, "", GalvoTra.genmUserAccessLevel.ualNoAccess, GalvoTra.genmProfileType.ptSystem, objDatabase, True, True, False)
            blnUserExists = False
        End If

        If blnUserExists = False Then
            ' The default user is added as a system profile with an empty password and ualAdmin.
            objAppSecurity.AddUser(GalvoTra.genmProfileType.ptSystem, "default user", "", GalvoTra.genmUserAccessLevel.ualAdmin, False, False, True, False, False, False, objDatabase)
            blnDefaultUserProfileRecovered = True
        End If

        If objAppSecurity.UserExists(objDatabase, "admin", GalvoTra.genmProfileType.ptSystem, blnUserExists) = True And blnUserExists = False Then
            objAppSecurity.DeleteUser("admin", 0, "", GalvoTra.genmUserAccessLevel.ualNoAccess, GalvoTra.genmProfileType.ptSystem, objDatabase, True, True, False)
            blnUserExists = False
        End If

        If blnUserExists = False Then
            ' admin is added as a system profile with ualMaster and the password given here.
            ' Unlike the default user call, its ninth argument is True.
            objAppSecurity.AddUser(GalvoTra.genmProfileType.ptSystem, "admin", "<DEFAULT_ADMIN_PASSWORD>", GalvoTra.genmUserAccessLevel.ualMaster, False, False, True, False, True, False, objDatabase)
            blnAdminProfileRecovered = True
        End If

CleanUp:

        On Error Resume Next

        ' Reached by falling through, and also after any logged error once the remaining
        ' statements have run.
        If (Not objAppSecurity Is Nothing) Then objAppSecurity = Nothing

        Exit Sub

ErrorHandler:
        ' Errors from UserExists, DeleteUser or AddUser are logged, and the next statement runs.
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err().Number, Err().Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Builds the configuration file's tables, converts a legacy Users table if one is present, and
    ''' then ensures the two system profiles. Returns False if the file cannot be opened or any
    ''' table cannot be obtained. The backup, conversion and profile steps do not affect the result.
    ''' </summary>
    Private Function CreateFTConfigurationDatabase(ByVal strFilePath As String, ByRef blnDefaultUserProfileRecovered As Boolean, ByRef blnAdminProfileRecovered As Boolean) As Boolean

        Const PROC_NAME As String = "CreateFTConfigurationDatabase"

        On Error GoTo ErrorHandler

        Dim objDatabase As DAO.Database
        Dim tdfCurTable As DAO.TableDef

        ' Starts True, and each table check below can only turn it False.
        CreateFTConfigurationDatabase = True

        ' Opened with gstrCORE_DB_PASSWORD, the same password argument the globals file uses.
        objDatabase = mobjAccessDatabaseHelper.OpenAccessDatabase(strFilePath, True, True, gstrCORE_DB_PASSWORD, True)

        ' With no database, every later step is skipped, and cleanup only sees Nothing references.
        If (objDatabase Is Nothing) Then

            CreateFTConfigurationDatabase = False

        Else

            'LE Emulators...
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(objDatabase, "LEEmulators", "AutoID")

            ' Each LEEmulators row is keyed by AutoID and stores the MachineID it belongs to
            ' alongside the emulator settings.
            If (tdfCurTable Is Nothing) = True Then
                CreateFTConfigurationDatabase = False
            Else
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "MachineID", DAO.DataTypeEnum.dbText, 255, False, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "AutoConnect", DAO.DataTypeEnum.dbBoolean, 255, False, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "DefShortName", DAO.DataTypeEnum.dbText, 1, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "EmulatorType", DAO.DataTypeEnum.dbLong, 255, False, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "ExePath", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "ExtWait", DAO.DataTypeEnum.dbBoolean, 255, False, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "ExtWaitTime", DAO.DataTypeEnum.dbLong, 255, False, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "HllapiDll", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "HllapiPath", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "HllapiType", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Key", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "PCOMM4", DAO.DataTypeEnum.dbBoolean, 255, False, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "PublicName", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "StartFunct", DAO.DataTypeEnum.dbBoolean, 255, False, False, "")
            End If


            'LE DLLs...
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(objDatabase, "LEDLLs", "AutoID")

            If (tdfCurTable Is Nothing) = True Then
                CreateFTConfigurationDatabase = False
            Else
                ' LEDLLs also stores one DLL name per row against a MachineID.
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "MachineID", DAO.DataTypeEnum.dbText, 255, False, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "DLL", DAO.DataTypeEnum.dbText, 255, True, False, "")
            End If


            'Prefs table...
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(objDatabase, "Prefs", "AutoID")

            ' All the numeric Prefs columns are dbInteger. Only PrefValue holds the value itself,
            ' as text of up to 255 characters.
            If (tdfCurTable Is Nothing) = True Then
                CreateFTConfigurationDatabase = False
            Else
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "ProfileID", DAO.DataTypeEnum.dbInteger, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "AppID", DAO.DataTypeEnum.dbInteger, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "PrefType", DAO.DataTypeEnum.dbInteger, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "PrefIndex", DAO.DataTypeEnum.dbInteger, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "PrefDataType", DAO.DataTypeEnum.dbInteger, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "PrefValue", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "InstantSave", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "ParentPrefType", DAO.DataTypeEnum.dbInteger, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "ParentPrefIndex", DAO.DataTypeEnum.dbInteger, 0, True, False, "")
            End If


            'Profiles...
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(objDatabase, "Profiles", "ProfileID")

            ' Profiles must exist before the conversion below, because its queries and inserts use
            ' it.
            If (tdfCurTable Is Nothing) = True Then
                CreateFTConfigurationDatabase = False
            Else
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Username", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "ProfileType", DAO.DataTypeEnum.dbInteger, 0, True, False, "")
                ' AccessCode is a Memo field, so the code built by GenerateAccessCode is not held
                ' to the 255-character text limit.
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "AccessCode", DAO.DataTypeEnum.dbMemo, 0, True, False, "")
            End If


            'Create Boolean User Object Settings table
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(objDatabase, "User_Object_Property_Bln", "AUTO_ID")

            ' Six User_Object_Property tables follow with the same four columns. They differ only
            ' in the VALUE type: Boolean, Date, Double, Long, long binary and text.
            If (tdfCurTable Is Nothing) = True Then
                CreateFTConfigurationDatabase = False
            Else
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "GUID", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "VALUE", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "EXTENDED", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
            End If

            '**Create Date/Time User Object Settings table
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(objDatabase, "User_Object_Property_Date", "AUTO_ID")

            If (tdfCurTable Is Nothing) = True Then
                CreateFTConfigurationDatabase = False
            Else
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "GUID", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "VALUE", DAO.DataTypeEnum.dbDate, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "EXTENDED", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
            End If

            '**Create Double User Object Settings table
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(objDatabase, "User_Object_Property_Dbl", "AUTO_ID")

            If (tdfCurTable Is Nothing) = True Then
                CreateFTConfigurationDatabase = False
            Else
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "GUID", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "VALUE", DAO.DataTypeEnum.dbDouble, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "EXTENDED", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
            End If

            '**Create Long User Object Settings table
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(objDatabase, "User_Object_Property_Lng", "AUTO_ID")

            If (tdfCurTable Is Nothing) = True Then
                CreateFTConfigurationDatabase = False
            Else
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "GUID", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "VALUE", DAO.DataTypeEnum.dbLong, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "EXTENDED", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
            End If

            '**Create Object Settings table
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(objDatabase, "User_Object_Property_Img", "AUTO_ID")

            If (tdfCurTable Is Nothing) = True Then
                CreateFTConfigurationDatabase = False
            Else
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "GUID", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "VALUE", DAO.DataTypeEnum.dbLongBinary, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "EXTENDED", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
            End If

            '**Create String User Object Settings table
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(objDatabase, "User_Object_Property_Str", "AUTO_ID")

            If (tdfCurTable Is Nothing) = True Then
                CreateFTConfigurationDatabase = False
            Else
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "GUID", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "PROPERTY_NAME", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "VALUE", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "EXTENDED", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
            End If

            '2. Convert only the Users table, even though the other config tables are not yet created (Have them get created in the CreateFTConfigurationDatabase() method...)

            'Only convert if this DB was converted from some other version (If the USERS table already exists...)
            'ELSE NEW DB IS BEING CREATED!
            If mobjAccessDatabaseHelper.TableExists(objDatabase, "Users") = True Then

                'MAKE A COPY OF THE CONFIG FILE TO KEEP AS A BACKUP
                Dim strPath As String

                ' These parts of strFilePath are used to build the backup name next to the
                ' original file.
                Dim strFileNameWithoutExt As String
                Dim strExtension As String
                Dim strDirectoryNameOnly As String
                Dim intBackupCt As Integer


                strFileNameWithoutExt = System.IO.Path.GetFileNameWithoutExtension(strFilePath)
                strExtension = System.IO.Path.GetExtension(strFilePath)
                strDirectoryNameOnly = System.IO.Path.GetDirectoryName(strFilePath)

                ' Backup names count up from 1 until a free one is found. For example, with
                ' Config.mdb and Config_Backup1.mdb present, the copy goes to Config_Backup2.mdb
                ' in the same folder.
                intBackupCt = 1
                Do
                    strPath = strDirectoryNameOnly & "\" & strFileNameWithoutExt & "_Backup" & intBackupCt & strExtension
                    If System.IO.File.Exists(strPath) = False Then Exit Do
                    intBackupCt += 1
                Loop

                ' The copy is made before ConvertFTConfigurationDatabase drops the legacy tables,
                ' so the backup still holds them. An existing backup is never overwritten, because
                ' the loop only stops on a free name.
                File.Copy(strFilePath, strPath)


                'Actually convert the database now...
                ConvertFTConfigurationDatabase(objDatabase, strFilePath)

            End If

            ' Runs on every call, after any conversion. Default user or admin rows moved from a
            ' legacy Users table are therefore already in Profiles when existence is checked.
            CreateDefaultFoxtrotProfiles(objDatabase, blnDefaultUserProfileRecovered, blnAdminProfileRecovered)

        End If

' The cleanup mirrors the other builders: errors are ignored, and the database is closed if it was
' opened.
ErrorCleanUp:
        On Error Resume Next

        'Close the database...
        If (objDatabase Is Nothing) = False Then
            objDatabase.Close()
            objDatabase = Nothing
        End If

        'Destroy the table variables...
        If (tdfCurTable Is Nothing) = False Then
            tdfCurTable = Nothing
        End If

        Exit Function

ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err().Number, Err().Description)
        Resume Next

    End Function

    ''' <summary>
    ''' Creates or extends the Globals table and writes its default row when the table is empty.
    ''' Returns False only when the file cannot be opened or the table cannot be obtained.
    ''' </summary>
    Private Function CreateFTGlobals(ByVal strFilePath As String) As Boolean

        Const PROC_NAME As String = "CreateFTGlobals"

        ' Initialised to Nothing so the cleanup checks behave correctly when the open fails.
        Dim objDatabase As DAO.Database = Nothing
        Dim tdfCurTable As DAO.TableDef = Nothing
        Dim rsSettings As DAO.Recordset
        Dim blnInsertSettings As Boolean
        Dim blnUpdateSettingsCt As Boolean

        On Error GoTo ErrorHandler

        CreateFTGlobals = True

        objDatabase = mobjAccessDatabaseHelper.OpenAccessDatabase(strFilePath, True, True, gstrCORE_DB_PASSWORD, True)
        If (objDatabase Is Nothing) = True Then

            CreateFTGlobals = False

        Else

            'GLOBALS...
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(objDatabase, "Globals", "AutoID")

            If (tdfCurTable Is Nothing) = True Then
                CreateFTGlobals = False
            Else
                blnUpdateSettingsCt = False
                ' The field count is read before the CreateField calls below, so it describes the
                ' table as it was returned. A table with 14 fields sets blnUpdateSettingsCt, and
                ' one with 15 or more does not. The flag later sets BlockedFeature_UnlockAction on
                ' existing rows.
                If tdfCurTable.Fields.Count < 15 Then
                    blnUpdateSettingsCt = True
                End If

                ' Fourteen fields are requested here, and the default values below are written to
                ' them in the same order.
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "RequireLogins", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "HLLAPILogPath", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "EventLogPath", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "DaysMessages", DAO.DataTypeEnum.dbLong, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "DateLastMessageDeleted", DAO.DataTypeEnum.dbDate, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "EmailAddress", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "EmailProfile", DAO.DataTypeEnum.dbText, 255, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "EmailNotify", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "SendOneEmail", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "ShowMsgs", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
                'Add new fields to table for Restricted app v2.3 build 74
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "BlockedFeature_EmailAction", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "BlockedFeature_TextMessageAction", DAO.DataTypeEnum.dbBoolean, 0, True, False, "")
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "BlockedFeature_UnlockAction", DAO.DataTypeEnum.dbBoolean, 0, True, False, "") 'v2.5 04/27/07 - added unlock action
                'Add new field to table for AuthMethod
                Call mobjAccessDatabaseHelper.CreateField(tdfCurTable, "AuthMethod", DAO.DataTypeEnum.dbLong, 0, True, False, "") 'v2.5 08/16/10 - upgrade

            End If

            'If globals table is new, add in the default settings...
RecheckTbl:
            ' Whether defaults are needed is decided by the row count, not by whether the table
            ' was just created.
            rsSettings = objDatabase.OpenRecordset("SELECT RequireLogins FROM Globals", DAO.RecordsetTypeEnum.dbOpenSnapshot)

            ' A recordset that cannot be opened is treated like an empty table, so defaults are
            ' inserted.
            If (rsSettings Is Nothing) = True Then
                blnInsertSettings = True
            Else

                With rsSettings
                    ' MoveLast makes RecordCount cover every row. On an empty table, EOF is
                    ' already True and RecordCount stays 0.
                    If .EOF = False Then .MoveLast(0)

                    If .RecordCount = 0 Then
                        blnInsertSettings = True
                    Else
                        blnInsertSettings = False
                        ' Only existing rows in a table that had fewer than 15 fields get this
                        ' value. Every other field on those rows is left as it is.
                        If blnUpdateSettingsCt = True Then
                            'update these fields
                            objDatabase.Execute("UPDATE Globals SET BlockedFeature_UnlockAction = True")
                        End If
                    End If
                End With

            End If

            ' The settings recordset is closed before any inserts or updates run against the same
            ' table.
            If (rsSettings Is Nothing) = False Then
                rsSettings.Close()
                rsSettings = Nothing
            End If

            ' A new Globals row is inserted first, and the UPDATE statements that follow have no
            ' WHERE clause, so they set the defaults on every row. That is correct here only
            ' because the table was empty before the insert.
            If blnInsertSettings = True Then
                With objDatabase
                    .Execute("INSERT INTO Globals (RequireLogins) VALUES (False)")
                    ' The log paths are built from the core's application folder with quotes
                    ' doubled. For example, a folder C:\App gives C:\App\Trace.txt and
                    ' C:\App\EventLog.txt.
                    .Execute("UPDATE Globals SET HLLAPILogPath = '" & Replace(mobjCore.AppFolderPath, "'", "''") & "\Trace.txt'")
                    .Execute("UPDATE Globals SET EventLogPath = '" & Replace(mobjCore.AppFolderPath, "'", "''") & "\EventLog.txt'")
                    ' DaysMessages is 4, and the last-deleted date on the next line is set four
                    ' days back to match.
                    .Execute("UPDATE Globals SET DaysMessages = 4")
                    ' Formatted as MM/dd/yyyy HH:mm:ss with the invariant culture, so the # date
                    ' literal is read the same way whatever the machine's regional settings are.
                    .Execute("UPDATE Globals SET DateLastMessageDeleted = #" & Now.AddDays(-4).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#")
                    .Execute("UPDATE Globals SET EmailAddress = ''")
                    .Execute("UPDATE Globals SET EmailProfile = ''")
                    .Execute("UPDATE Globals SET EmailNotify = False")
                    .Execute("UPDATE Globals SET SendOneEmail = True")
                    .Execute("UPDATE Globals SET ShowMsgs = True")
                    .Execute("UPDATE Globals SET BlockedFeature_EmailAction = False")
                    .Execute("UPDATE Globals SET BlockedFeature_TextMessageAction = False")
                    .Execute("UPDATE Globals SET BlockedFeature_UnlockAction = True")
                    ' The enum is concatenated as its numeric value, making Windows authentication
                    ' the default AuthMethod.
                    .Execute("UPDATE Globals SET AuthMethod = " & GalvoTra.genmAuthMethod.amWindowsAuth)
                End With
            End If
        End If

' The cleanup matches the other builders: errors are ignored, and the database is closed if it was
' opened.
ErrorCleanUp:
        On Error Resume Next

        'Close the database...
        If (objDatabase Is Nothing) = False Then
            objDatabase.Close()
            objDatabase = Nothing
        End If

        'Destroy the table variables...
        If (tdfCurTable Is Nothing) = False Then
            tdfCurTable = Nothing
        End If

        Exit Function

ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err().Number, Err().Description)
        Resume Next

    End Function

    ''' <summary>
    ''' Builds the system file's session and history tables and opens the file without a password.
    ''' Returns False when the file cannot be opened or any of the five tables cannot be obtained;
    ''' CreateField errors are logged and skipped.
    ''' </summary>
    Private Function CreateFTSystemDatabase(ByVal strFilePath As String) As Boolean

        Const PROC_NAME As String = "CreateFTSystemDatabase"

        On Error GoTo ErrorHandler

        Dim objDatabase As DAO.Database = Nothing
        Dim tdfCurTable As DAO.TableDef = Nothing

        CreateFTSystemDatabase = True

        ' Uses the same open arguments as CreateFTTraceFile, with an empty password string.
        objDatabase = mobjAccessDatabaseHelper.OpenAccessDatabase(strFilePath, True, False, "", True)
        If (objDatabase Is Nothing) = True Then

            CreateFTSystemDatabase = False

        Else

            'Create a table using the CGeneric_AccessDatabase class...
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(objDatabase, "Sessions", "ID")
            ' In Sessions, start time, speed, remaining records and remaining time are all stored
            ' as text, and only SessionHistoryID is numeric.
            If (tdfCurTable Is Nothing) = True Then
                CreateFTSystemDatabase = False
            Else
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "SessionID", DAO.DataTypeEnum.dbText, 12, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "SessionHistoryID", DAO.DataTypeEnum.dbLong, 0, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Workstation", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Domain", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "IPAddress", DAO.DataTypeEnum.dbText, 15, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "AppUsername", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "WindowsUsername", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Application", DAO.DataTypeEnum.dbText, 100, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Version", DAO.DataTypeEnum.dbText, 12, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Project", DAO.DataTypeEnum.dbText, 120, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "CurrentTask", DAO.DataTypeEnum.dbText, 120, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Database", DAO.DataTypeEnum.dbText, 120, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "RunStatus", DAO.DataTypeEnum.dbText, 12, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "SpeedPerMin", DAO.DataTypeEnum.dbText, 20, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "RecsRemaining", DAO.DataTypeEnum.dbText, 20, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "TimeRemaining", DAO.DataTypeEnum.dbText, 30, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "SessionStartTime", DAO.DataTypeEnum.dbText, 50, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "OSName", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "OSVersion", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "BrowserName", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "BrowserVersion", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "LastReported", DAO.DataTypeEnum.dbText, 255, True, False, "")
            End If

            'Session table... For FTX
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(objDatabase, "FTXSessions", "ID")
            ' FTXSessions gets the same 22 fields, with the same types and sizes, as Sessions.
            If (tdfCurTable Is Nothing) = True Then
                CreateFTSystemDatabase = False
            Else
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "SessionID", DAO.DataTypeEnum.dbText, 12, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "SessionHistoryID", DAO.DataTypeEnum.dbLong, 0, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Workstation", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Domain", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "IPAddress", DAO.DataTypeEnum.dbText, 15, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "AppUsername", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "WindowsUsername", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Application", DAO.DataTypeEnum.dbText, 100, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Version", DAO.DataTypeEnum.dbText, 12, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Project", DAO.DataTypeEnum.dbText, 120, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "CurrentTask", DAO.DataTypeEnum.dbText, 120, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Database", DAO.DataTypeEnum.dbText, 120, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "RunStatus", DAO.DataTypeEnum.dbText, 12, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "SpeedPerMin", DAO.DataTypeEnum.dbText, 20, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "RecsRemaining", DAO.DataTypeEnum.dbText, 20, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "TimeRemaining", DAO.DataTypeEnum.dbText, 30, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "SessionStartTime", DAO.DataTypeEnum.dbText, 50, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "OSName", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "OSVersion", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "BrowserName", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "BrowserVersion", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "LastReported", DAO.DataTypeEnum.dbText, 255, True, False, "")
            End If

            'Session table...
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(objDatabase, "FoxBotSessions", "ID")
            ' FoxBotSessions repeats the same 22-field layout a third time, so a field change here
            ' has to be made in all three session tables.
            If (tdfCurTable Is Nothing) = True Then
                CreateFTSystemDatabase = False
            Else
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "SessionID", DAO.DataTypeEnum.dbText, 12, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "SessionHistoryID", DAO.DataTypeEnum.dbLong, 0, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Workstation", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Domain", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "IPAddress", DAO.DataTypeEnum.dbText, 15, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "AppUsername", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "WindowsUsername", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Application", DAO.DataTypeEnum.dbText, 100, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Version", DAO.DataTypeEnum.dbText, 12, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Project", DAO.DataTypeEnum.dbText, 120, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "CurrentTask", DAO.DataTypeEnum.dbText, 120, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Database", DAO.DataTypeEnum.dbText, 120, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "RunStatus", DAO.DataTypeEnum.dbText, 12, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "SpeedPerMin", DAO.DataTypeEnum.dbText, 20, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "RecsRemaining", DAO.DataTypeEnum.dbText, 20, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "TimeRemaining", DAO.DataTypeEnum.dbText, 30, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "SessionStartTime", DAO.DataTypeEnum.dbText, 50, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "OSName", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "OSVersion", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "BrowserName", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "BrowserVersion", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "LastReported", DAO.DataTypeEnum.dbText, 255, True, False, "")
            End If

            'Session history table...
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(objDatabase, "SessionHistory", "SessionHistoryID")
            ' SessionHistory is keyed by SessionHistoryID, the name also used by the field of that
            ' name in the three session tables and in History.
            If (tdfCurTable Is Nothing) = True Then
                CreateFTSystemDatabase = False
            Else
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "SessionID", DAO.DataTypeEnum.dbText, 12, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Workstation", DAO.DataTypeEnum.dbText, 40, True, False, "")
                ' LicenseType allows only three characters.
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "LicenseType", DAO.DataTypeEnum.dbText, 3, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Domain", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "IPAddress", DAO.DataTypeEnum.dbText, 15, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "AppUsername", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "WindowsUsername", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Application", DAO.DataTypeEnum.dbText, 100, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Version", DAO.DataTypeEnum.dbText, 12, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "OSName", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "OSVersion", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "BrowserName", DAO.DataTypeEnum.dbText, 40, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "BrowserVersion", DAO.DataTypeEnum.dbText, 40, True, False, "")
                ' Unlike the session tables, this table stores start and end times as dbDate.
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "SessionStartTime", DAO.DataTypeEnum.dbDate, 0, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "SessionEndTime", DAO.DataTypeEnum.dbDate, 0, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Legacy", DAO.DataTypeEnum.dbBoolean, 1, True, False, "")
            End If

            'Events table...
            tdfCurTable = mobjAccessDatabaseHelper.CreateTable(objDatabase, "History", "HistoryID")
            ' History rows carry a SessionHistoryID, an event type and ID, a timestamp, and up to
            ' three 255-character text fields.
            If (tdfCurTable Is Nothing) = True Then
                CreateFTSystemDatabase = False
            Else
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "SessionHistoryID", DAO.DataTypeEnum.dbLong, 0, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "EventType", DAO.DataTypeEnum.dbLong, 0, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "Timestamp", DAO.DataTypeEnum.dbDate, 0, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "EventID", DAO.DataTypeEnum.dbLong, 0, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "EventDescription", DAO.DataTypeEnum.dbText, 255, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "EventDetail1", DAO.DataTypeEnum.dbText, 255, True, False, "")
                mobjAccessDatabaseHelper.CreateField(tdfCurTable, "EventDetail2", DAO.DataTypeEnum.dbText, 255, True, False, "")
            End If
        End If

' Reached on every path. Errors from here on are ignored, and the database is closed if it was
' opened.
ErrorCleanUp:

        On Error Resume Next

        'Close the database...
        If (objDatabase Is Nothing) = False Then
            objDatabase.Close()
            objDatabase = Nothing
        End If

        'Destroy the table variables...
        If (tdfCurTable Is Nothing) = False Then
            tdfCurTable = Nothing
        End If

        Exit Function

ErrorHandler:
        ' Logs the error and resumes at the next statement, so one failing field does not stop the
        ' tables after it.
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err().Number, Err().Description)
        Resume Next

    End Function

End Class
