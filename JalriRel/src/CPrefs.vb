' Keeps a product's preferences as CPref items in a collection and moves them between memory and a
' Prefs table in an Access database opened through DAO with a password constant. A Setup method
' registers each preference with its default. ReadAllPrefs resets to those defaults and overlays
' the stored rows. WriteAllPrefs and the per-list writers save them back, and every SQL statement
' is scoped by ProfileID and AppID. Nested CPrefs, toolbar and emulator-key collections hold the
' indexed lists; they exist only after the matching Setup method has run. Most methods log errors
' through PrintDebugMessage and then resume.
Imports DAO
Imports MiraRex
Imports EvlaRo
Imports FTEncryption
Imports GalvoTra
Imports FTWin32
Imports FenreBex
Imports System.DirectoryServices
Imports System.IO
Imports System.Reflection

''' <summary>CPrefs holds a collection of CPref objects and reads and writes them in the FTConfiguration database.</summary>
<ComClass()>
Public Class CPrefs
    Inherits FTCollection.CGeneric_Collection

    ''' <summary>
    ''' Used here for the default preferences path and for the major, minor and revision numbers
    ''' that ReadAllPrefs stores as LastSuccessfulExecutionVersion.
    ''' </summary>
    Private mobjFTWin32 As CWin32Helper  ' handles retrieving information from the Win32 API as well as the Registry

    ''' <summary>
    ''' Product whose preferences this instance holds. It is written as the AppID column in reads
    ''' and writes, and it chooses which product-specific branches ReadAllPrefs and WriteAllPrefs
    ''' run. The temporary collections built by the LE writers set it to ProductLE, so the rows they
    ''' write carry that AppID.
    ''' </summary>
    Private mvenmCurrentProduct As genmProduct
    ''' <summary>
    ''' Path of the configuration database. ReadAllPrefs returns before touching the database when
    ''' no file exists here, and WriteAllPrefs also refuses a read-only file.
    ''' </summary>
    Private mstrFTConfigFile_FullPath As String
    ''' <summary>
    ''' Upper limit on Count, checked after every Add; -1 means no limit. The constructor sets -1,
    ''' so any CPrefs created with New keeps all its items unless the property is changed.
    ''' </summary>
    Private mintMaxPrefHistoryCount As Integer
    ''' <summary>
    ''' Placed in every WHERE clause and INSERT as ProfileID, so separate profiles share one Prefs
    ''' table without seeing each other's rows.
    ''' </summary>
    Private mintProfileID As Integer
    ''' <summary>
    ''' Nested collection of text strings, one CPref per entry with PrefIndex 1, 2, 3 and so on; it
    ''' is Nothing until SetupLEPrefs creates it.
    ''' </summary>
    Private mobjTextStrings As CPrefs
    ''' <summary>
    ''' Nested collection of database filter strings, indexed like the text strings and likewise
    ''' created by SetupLEPrefs.
    ''' </summary>
    Private mobjDatabaseFilters As CPrefs
    ''' <summary>
    ''' Toolbars and their buttons, rebuilt from pleToolbar rows by LE_ReadToolbarPrefs and saved by
    ''' LE_WriteToolbarPrefs; created in SetupLEPrefs.
    ''' </summary>
    Private mobjLEToolbars As CLEToolbars
    ''' <summary>
    ''' Emulator keys keyed by machine name, read by LE_ReadEmulatorKeyPrefs and written by
    ''' LE_WriteEmulatorKeyPrefs; created in SetupLEPrefs.
    ''' </summary>
    Private mobjEmulKeys As CEmulatorKeys
    ''' <summary>
    ''' Recent-documents list, created in SetupFTOPrefs. It is declared WithEvents so that a
    ''' RefreshRecentDocs raised by the nested instance is raised again by this one through
    ''' mobjRecentDocs_RefreshRecentDocs.
    ''' </summary>
    Private WithEvents mobjRecentDocs As CPrefs

    ''' <summary>
    ''' Raised by FTO_RefreshRecentDocs and also when the nested recent-documents collection raises
    ''' its own event, so a listener attached to the outer instance hears both.
    ''' </summary>
    Public Event RefreshRecentDocs()

    ''' <summary>
    ''' Creates the Win32 helper and sets the history limit through the property, whose setter
    ''' stores -1 as 'no limit' without trimming anything. A failure is logged and execution
    ''' continues with the next statement, so the object is still constructed.
    ''' </summary>
    Public Sub New()

        On Error GoTo database_error

        mobjFTWin32 = New CWin32Helper
        MaxPrefHistoryCount = -1
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

#Region "Redefined Add/Clear Methods"

    ''' <summary>
    ''' Appends through the base collection, then trims from the end if the history limit is now
    ''' exceeded. Exceptions from either step are swallowed, so a failed add gives no sign to the
    ''' caller.
    ''' </summary>
    Public Overloads Sub Add(objPref As CPref)

        Try
            MyBase.Add(objPref)

            Call EnforceMaxPrefHistoryCount()

        Catch excep As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds under a string key and returns the base collection's result; the limit is enforced
    ''' afterwards. If an exception occurs, the value obtained before it is returned, which is False
    ''' when the base Add itself failed.
    ''' </summary>
    Public Overloads Function Add(objPref As CPref, ByVal strKey As String) As Boolean

        Dim blnSuccess As Boolean = False

        Try
            blnSuccess = MyBase.Add(objPref, strKey)
            Call EnforceMaxPrefHistoryCount()
            Return blnSuccess

        Catch excep As Exception
            Return blnSuccess

        End Try

    End Function

    ''' <summary>
    ''' Positional insert, used by AddPref_DETAILED when intInsertAfter is not -1. The limit check
    ''' that follows removes items from the last position, which is not necessarily the item just
    ''' inserted.
    ''' </summary>
    Public Overloads Sub Add(objObject As Object, intInsertAfter As Integer)

        Try
            MyBase.Add(objObject, intInsertAfter)
            Call EnforceMaxPrefHistoryCount()

        Catch excep As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Clears through the base class and swallows any exception. The nested lists and the database
    ''' are not touched.
    ''' </summary>
    Public Overrides Sub Clear()

        Try
            MyBase.Clear()

        Catch excep As Exception

        End Try

    End Sub

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Returns Count + 1; for example, 4 items give 5. It does not look at the indexes actually in
    ''' use, so gaps left by removals are not filled, and the result can repeat an existing index if
    ''' the items are not numbered 1 to Count.
    ''' </summary>
    Public Function GetNextAvailableKeyIndex() As Integer

        Dim intNextKeyIndex As Integer = 1  '> Assume first record (first valid keyindex is 1)

        Try
            intNextKeyIndex = Me.Count + 1

            Return intNextKeyIndex

        Catch excep As Exception
            Return intNextKeyIndex

        End Try

    End Function

    ''' <summary>Reads all preference records for the current product from the configuration database.</summary>
    Public Function ReadAllPrefs() As Integer

        ' Running total passed ByRef to each LE read helper, which add their own counts to it; its
        ' final value is the function's result.
        Dim intTotPrefsRead As Integer
        Dim objDatabase As DAO.Database = Nothing
        Dim objAccessDatabase As CGeneric_AccessDatabase = Nothing
        Dim strSQL As String = String.Empty
        Dim objRecordset As Recordset = Nothing
        Dim venmFTOPref As genmFTO
        ' One flag per path or version preference. Each is set when a stored row of that type is
        ' seen; after the loop, any flag still unset makes the code force a default value.
        Dim blnReadAHKScriptPath As Boolean
        Dim blnReadDBFScriptPath As Boolean
        Dim blnReadImageFilesPath As Boolean
        Dim blnReadTextFilesPath As Boolean
        Dim blnReadSoundFilesPath As Boolean
        Dim blnReadLastSuccessfulExecutionVersion As Boolean
        Dim venmLEPref As genmLE
        Dim blnReadWorkingPath As Boolean
        Dim blnReadOpenPath As Boolean
        Dim blnReadSavePath As Boolean
        Dim blnReadPrintPath As Boolean
        Dim blnReadExportPath As Boolean
        Dim strDefaultPrefPath As String = String.Empty

        On Error GoTo database_error

        ReadAllPrefs = 0      '> Initialize varibles

        '> ALWAYS begin by restoring the Default Value of Preferences
        Call RestoreDefaultValues(blnSetDirtyFlag:=False)

        ' RestoreDefaultValues has already run with the dirty flag off, so a preference missing
        ' from the database ends at its default without being marked for saving. When the file is
        ' absent, the function returns 0 right after that reset.
        If FileIO.FileSystem.FileExists(mstrFTConfigFile_FullPath) = False Then Exit Function

        objAccessDatabase = New CGeneric_AccessDatabase
        ' Opens the file through the generic Access wrapper. If this yields Nothing, the first
        ' query is skipped, but the default-forcing block below still runs.
        objDatabase = objAccessDatabase.OpenAccessDatabase(mstrFTConfigFile_FullPath, False, True, gstrCORE_DB_PASSWORD, True)
        If Not (objDatabase Is Nothing) Then

            '> Get Preference Variables stored in the database
            '> Note: values are NOT read from database if not found and therefore keep their default value
            strSQL = "SELECT * FROM Prefs WHERE ProfileID = " & mintProfileID & " AND AppID = " & mvenmCurrentProduct & " AND PrefIndex = 0"
            ' Only PrefIndex 0 rows are loaded here; these are the single-valued preferences.
            ' Indexed lists such as recent documents, text strings, filters and toolbars come from
            ' their own queries further down.
            objRecordset = objDatabase.OpenRecordset(strSQL)

            If Not (objRecordset Is Nothing) Then
                With objRecordset
                    If Not (.BOF) Then
                        ' DAO counts only the records already visited, so moving to the last row
                        ' and back makes RecordCount below reflect the whole result before the
                        ' loop starts.
                        .MoveLast()
                        .MoveFirst()
                    End If
                    If .RecordCount > 0 Then
                        intTotPrefsRead = 0      '> Initialize varibles
                        ' Each row goes through AddPref_DETAILED. That method finds the preference
                        ' the Setup method registered for the same type at index 0 and overwrites
                        ' its value, so stored rows update existing items instead of duplicating
                        ' them. A row for an unregistered type is appended as a new item. The
                        ' value is passed as both value and default, but an existing item keeps
                        ' its own default.
                        Do While Not (.EOF)

                            '> Add the Pref to the collection
                            Call AddPref_DETAILED(.Fields("PrefType").Value, .Fields("PrefDataType").Value, CStr(.Fields("PrefValue").Value), CStr(.Fields("PrefValue").Value), .Fields("InstantSave").Value, .Fields("PrefIndex").Value, .Fields("ParentPrefType").Value, .Fields("ParentPrefIndex").Value, -1, 0)

                            '> Track the Preference types for which values were read from the database
                            Select Case mvenmCurrentProduct
                                ' Only the path and version types are tracked here; the flags are
                                ' checked after the loop.
                                Case genmProduct.ProductFTO

                                    '> variables used in FTO:
                                    venmFTOPref = .Fields("PrefType").Value
                                    Select Case venmFTOPref
                                        Case genmFTO.fdcfgAHKScriptPath
                                            blnReadAHKScriptPath = True
                                        Case genmFTO.fdcfgDBFScriptPath
                                            blnReadDBFScriptPath = True
                                        Case genmFTO.fdcfgImageFilesPath
                                            blnReadImageFilesPath = True
                                        Case genmFTO.fdcfgTextFilesPath
                                            blnReadTextFilesPath = True
                                        Case genmFTO.fdcfgSoundFilesPath
                                            blnReadSoundFilesPath = True
                                        Case genmFTO.fdcfgLastSuccessfulExecutionVersion
                                            blnReadLastSuccessfulExecutionVersion = True
                                    End Select

                                ' The same tracking for the five LE path preferences.
                                Case genmProduct.ProductLE

                                    '> variables used in LE:
                                    venmLEPref = .Fields("PrefType").Value
                                    Select Case venmLEPref
                                        Case genmLE.pleWorkingPath
                                            blnReadWorkingPath = True
                                        Case genmLE.pleOpenPath
                                            blnReadOpenPath = True
                                        Case genmLE.pleSavePath
                                            blnReadSavePath = True
                                        Case genmLE.plePrintPath
                                            blnReadPrintPath = True
                                        Case genmLE.pleExportPath
                                            blnReadExportPath = True

                                    End Select
                            End Select

                            '> Prepare for next value
                            intTotPrefsRead = intTotPrefsRead + 1
                            .MoveNext()
                        Loop
                    End If
                End With
                ' Closing and clearing the recordset lets the same variable be reused for the
                ' recent-documents query further down.
                objRecordset.Close()
                objRecordset = Nothing
            End If

        End If

        '> FORCE A DEFAULT VALUE WHEN NOT FOUND IN THE DATABASE
        strDefaultPrefPath = mobjFTWin32.GetDefaultPrefsPath("", False)
        ' The value assigned here replaces the one from GetDefaultPrefsPath just above, so the
        ' forced defaults below are the application's base directory.
        strDefaultPrefPath = AppDomain.CurrentDomain.BaseDirectory  '> use the current path rather than the common path (eliminate need for administrative privileges)

        Select Case mvenmCurrentProduct
            Case genmProduct.ProductFTO

                ' A path type with no stored row gets the base directory with the dirty flag off.
                ' It is therefore skipped by WriteAllPrefs(False) but written by
                ' WriteAllPrefs(True).
                If blnReadAHKScriptPath = False Then PrefByType(genmFTO.fdcfgAHKScriptPath).SetValue(strDefaultPrefPath, False)
                If blnReadDBFScriptPath = False Then PrefByType(genmFTO.fdcfgDBFScriptPath).SetValue(strDefaultPrefPath, False)
                If blnReadImageFilesPath = False Then PrefByType(genmFTO.fdcfgImageFilesPath).SetValue(strDefaultPrefPath, False)
                If blnReadTextFilesPath = False Then PrefByType(genmFTO.fdcfgTextFilesPath).SetValue(strDefaultPrefPath, False)
                If blnReadSoundFilesPath = False Then PrefByType(genmFTO.fdcfgSoundFilesPath).SetValue(strDefaultPrefPath, False)

                ' A missing LastSuccessfulExecutionVersion row is treated as the first run of this
                ' version: the stored SMTP password is converted and the version is recorded. Both
                ' are set with the dirty flag on, so the next WriteAllPrefs(False) saves them. The
                ' next ReadAllPrefs then finds the version row and skips this block.
                If blnReadLastSuccessfulExecutionVersion = False Then

                    '> When upgrading from previous version, re-encrypt the stored SMTP password with the current encryption
                    Dim objEncryption As New CEncryption
                    Dim strSMTPPassword As String = PrefByType(genmFTO.fdcfgAnnounceSMTPPassword).Value
                    ' Decrypts with OldDecrypt and encrypts again with Encrypt. The conversion
                    ' must happen once per stored password, which is why it sits under the version
                    ' check and why the version is marked for saving in the same pass.
                    strSMTPPassword = objEncryption.OldDecrypt(strSMTPPassword, "")
                    strSMTPPassword = objEncryption.Encrypt(strSMTPPassword)
                    PrefByType(genmFTO.fdcfgAnnounceSMTPPassword).SetValue(strSMTPPassword, True)

                    objEncryption = Nothing

                    '> When upgrading from previous version, store the current version as LastSuccessfulExecutionVersion
                    Dim strLastSuccessfulExecutionVersion As String = mobjFTWin32.VersionMajor & "." & mobjFTWin32.VersionMinor & "." & mobjFTWin32.VersionRevision
                    PrefByType(genmFTO.fdcfgLastSuccessfulExecutionVersion).SetValue(strLastSuccessfulExecutionVersion, True)

                End If

            Case genmProduct.ProductLE

                ' SetupLEPrefs registers these paths as empty strings. When no row is stored, each
                ' gets the base directory instead, again without the dirty flag.
                If blnReadWorkingPath = False Then PrefByType(genmLE.pleWorkingPath).SetValue(strDefaultPrefPath, False)
                If blnReadOpenPath = False Then PrefByType(genmLE.pleOpenPath).SetValue(strDefaultPrefPath, False)
                If blnReadSavePath = False Then PrefByType(genmLE.pleSavePath).SetValue(strDefaultPrefPath, False)
                If blnReadPrintPath = False Then PrefByType(genmLE.plePrintPath).SetValue(strDefaultPrefPath, False)
                If blnReadExportPath = False Then PrefByType(genmLE.pleExportPath).SetValue(strDefaultPrefPath, False)

        End Select

        '> ONLY read the 'LE' preferences if using 'LaunchEngine' or 'FTX'
        If mvenmCurrentProduct = genmProduct.ProductLE _
        Or mvenmCurrentProduct = genmProduct.ProductFTX Then

            ' The LE helpers receive the open database and the running total by reference, so they
            ' do not close the file and their counts add to this function's result. If the
            ' database could not be opened, objDatabase is Nothing here and each helper opens the
            ' file itself. The helpers fill collections that exist only after SetupLEPrefs has
            ' run.
            Call LE_ReadToolbarPrefs(objDatabase, intTotPrefsRead)

            Call LE_ReadEmulatorKeyPrefs(objDatabase, intTotPrefsRead)

            Call LE_ReadTextStringPrefs(objDatabase, intTotPrefsRead)

            Call LE_ReadDatabaseFilterPrefs(objDatabase, intTotPrefsRead)
        End If


        '> ONLY read the 'FTO' preferences if using 'FTO' or 'FTX'
        If mvenmCurrentProduct = genmProduct.ProductFTO _
        Or mvenmCurrentProduct = genmProduct.ProductFTX Then

            '> Restore Default Value of RecentDocs Collection
            mobjRecentDocs.Clear()

            ' Recent documents are fdcfgRecentDocs rows with PrefIndex 1, 2, 3 and so on. Ordering
            ' by PrefIndex restores the order in which FTO_WriteRecentDocs saved them, and the
            ' list was cleared just above, so rows are appended fresh. If the database is not
            ' open, OpenRecordset raises an error, and the handler jumps to file_error with the
            ' count so far.
            strSQL = "SELECT * FROM Prefs WHERE ProfileID = " & mintProfileID & " AND AppID = " & mvenmCurrentProduct & " AND PrefType = " & genmFTO.fdcfgRecentDocs & " ORDER BY PrefIndex ASC"
            objRecordset = objDatabase.OpenRecordset(strSQL)

            If Not (objRecordset Is Nothing) Then
                With objRecordset
                    If Not (.BOF) Then
                        .MoveLast()
                        .MoveFirst()
                    End If
                    If .RecordCount > 0 Then

                        Do While Not (.EOF)

                            '> Add the Pref to the collection
                            Call mobjRecentDocs.AddPref_DETAILED(.Fields("PrefType").Value, .Fields("PrefDataType").Value, CStr(.Fields("PrefValue").Value), CStr(.Fields("PrefValue").Value), .Fields("InstantSave").Value, .Fields("PrefIndex").Value, .Fields("ParentPrefType").Value, .Fields("ParentPrefIndex").Value, -1, 0)
                            ' Each recent document counts as one preference read.
                            intTotPrefsRead = intTotPrefsRead + 1

                            '> Prepare for next value
                            .MoveNext()
                        Loop
                    End If
                End With
                objRecordset.Close()
                objRecordset = Nothing
            End If

        End If

' Reached both after success and from the error handler. It returns the running count and closes
' the database this function opened; Resume Next keeps a failing Close from re-entering the
' handler.
file_error:
        On Error Resume Next
        ReadAllPrefs = intTotPrefsRead

        If Not (objDatabase Is Nothing) Then
            objDatabase.Close()
            objDatabase = Nothing
        End If
        objAccessDatabase = Nothing
        Exit Function

' Any runtime error is logged, and control resumes at file_error. A failure midway therefore
' returns the number of preferences read up to that point and still closes the database.
database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume file_error

    End Function

    ''' <summary>Writes all preference records for the current product to the configuration database.</summary>
    Public Function WriteAllPrefs(ByVal blnOverrideDirtyFlag As Boolean, Optional blnWriteLEToolbarPrefs As Boolean = False, Optional blnWriteEmulatorKeyPrefs As Boolean = False, Optional blnWriteTextStringPrefs As Boolean = False, Optional blnWriteDatabaseFilterPrefs As Boolean = False) As Boolean

        Dim objDatabase As DAO.Database
        Dim objAccessDatabase As CGeneric_AccessDatabase

        On Error GoTo database_error

        WriteAllPrefs = False

        '> Make sure the database file isn't read-only.
        If Not FileIO.FileSystem.FileExists(mstrFTConfigFile_FullPath) Then
            Exit Function
        Else
            ' A missing or read-only file returns False before any connection is opened, so a
            ' False result also means that nothing was saved.
            If FileIO.FileSystem.GetFileInfo(mstrFTConfigFile_FullPath).IsReadOnly Then
                '> read-only file; can't write to it;  exit function returning a value of 'false'
                Exit Function
            End If
        End If

        objAccessDatabase = New CGeneric_AccessDatabase
        objDatabase = objAccessDatabase.OpenAccessDatabase(mstrFTConfigFile_FullPath, False, True, gstrCORE_DB_PASSWORD, True)
        If Not (objDatabase Is Nothing) Then

            '> Write Core Preference Variables:
            Dim objPref As CPref
            ' With blnOverrideDirtyFlag True every top-level preference is written; with False
            ' only those whose Dirty flag is set. WritePrefValue_ByObject clears Dirty after a
            ' successful write, so an immediate second WriteAllPrefs(False) writes nothing
            ' further.
            For Each objPref In Me
                If (blnOverrideDirtyFlag = True) Or (blnOverrideDirtyFlag = False And objPref.Dirty = True) Then
                    Call WritePrefValue_ByObject(objPref, objDatabase)
                End If
            Next

            '> Write LE-Specific Preference Variables:
            If mvenmCurrentProduct = genmProduct.ProductLE _
            Or mvenmCurrentProduct = genmProduct.ProductFTX Then

                ' The toolbar, emulator-key, text-string and filter lists are saved only when
                ' their flag is passed, because each writer deletes and rewrites all of its rows.
                ' The default False leaves the stored lists as they are.
                If blnWriteLEToolbarPrefs = True Then
                    Call LE_WriteToolbarPrefs(objDatabase)
                End If

                If blnWriteEmulatorKeyPrefs = True Then
                    Call LE_WriteEmulatorKeyPrefs(objDatabase)
                End If

                If blnWriteTextStringPrefs = True Then
                    Call LE_WriteTextStringPrefs(objDatabase)
                End If

                If blnWriteDatabaseFilterPrefs Then
                    Call LE_WriteDatabaseFilterPrefs(objDatabase)
                End If

            End If

            '> Write FTO-Specific Preference Variables:
            If mvenmCurrentProduct = genmProduct.ProductFTO _
            Or mvenmCurrentProduct = genmProduct.ProductFTX Then

                ' For FTO and FTX, recent documents are deleted and rewritten on every call that
                ' reaches this point; no flag controls it.
                Call FTO_WriteRecentDocs(objDatabase)

            End If

            ' True means the database opened and the loops ran. A failure inside
            ' WritePrefValue_ByObject is handled there, so it does not change this result.
            WriteAllPrefs = True
        End If


file_error:
        On Error Resume Next
        If Not (objDatabase Is Nothing) Then
            objDatabase.Close()
            objDatabase = Nothing
        End If
        objAccessDatabase = Nothing
        Exit Function

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume file_error

    End Function
    ''' <summary>
    ''' Saves one CPref as a Prefs row, updating the matching row or inserting a new one. When
    ''' objDatabase is Nothing, it opens the file itself and closes it at the end; a database passed
    ''' in by the caller stays open for further writes. Returns False for a Nothing preference or a
    ''' failed open.
    ''' </summary>
    Private Function WritePrefValue_ByObject(objPref As CPref, Optional ByRef objDatabase As DAO.Database = Nothing) As Boolean

        Dim blnOpenDatabase As Boolean
        Dim strSQL As String   '(Format: "SELECT * FROM Table1 WHERE ColumnA = 1 AND ColumnB = 2 ORDER BY ColumnC ASC")
        Dim objRecordset As Recordset
        Dim objAccessDatabase As CGeneric_AccessDatabase

        On Error GoTo database_error

        WritePrefValue_ByObject = False      '> Initialize varibles

        If objPref Is Nothing Then Exit Function

        If objDatabase Is Nothing Then
            If Not OpenFTConfigurationFile(objDatabase) Then Exit Function
            blnOpenDatabase = True
        Else
            blnOpenDatabase = False
        End If

        ' The lookup matches profile, product, type, index and both parent columns. A button row
        ' is thus told apart from another toolbar's button with the same PrefIndex by its
        ' ParentPrefIndex.
        strSQL = "SELECT PrefValue FROM Prefs" _
        & " WHERE ProfileID = " & mintProfileID _
        & " AND AppID = " & mvenmCurrentProduct _
        & " AND PrefType = " & objPref.PrefType _
        & " AND PrefIndex = " & objPref.PrefIndex _
        & " AND ParentPrefType = " & objPref.ParentPrefType _
        & " AND ParentPrefIndex = " & objPref.ParentPrefIndex

        objRecordset = objDatabase.OpenRecordset(strSQL)

        If Not (objRecordset Is Nothing) Then
            If Not (objRecordset.BOF) Then
                objRecordset.MoveFirst()
            End If

            objAccessDatabase = New CGeneric_AccessDatabase

            With objPref
                Dim strValue As String
                ' Booleans are stored as CInt of the value, so True becomes "-1" and False "0";
                ' ReadPrefValue turns these back with CBool. Other types pass their string form
                ' through FormatForSQL and are then placed between single quotes.
                If .PrefDataType = genmPrefDataType.pldtBoolean Then
                    strValue = CInt(.Value)
                Else
                    strValue = objAccessDatabase.FormatForSQL(.Value.ToString)
                End If

                ' No matching row leads to an insert carrying all key columns, the data type and
                ' InstantSave, the last also written as -1 or 0. Otherwise only PrefValue is
                ' changed.
                If objRecordset.RecordCount = 0 Then
                    '> Record NOT Found: Do the Insert
                    strSQL = "INSERT INTO Prefs" _
                    & " (ParentPrefType, ParentPrefIndex, ProfileID, AppID, PrefType, PrefIndex, PrefDataType, PrefValue, InstantSave)" _
                    & " VALUES (" & .ParentPrefType & ", " & .ParentPrefIndex & ", " & mintProfileID & ", " & mvenmCurrentProduct & ", " & .PrefType & ", " & .PrefIndex & ", " & .PrefDataType & ", '" & strValue & "', " & CInt(.InstantSave) & ")"
                    objDatabase.Execute(strSQL)

                Else
                    '> Record Found: Do the Update
                    strSQL = "UPDATE Prefs SET PrefValue = '" & strValue _
                    & "' WHERE ProfileID = " & mintProfileID _
                    & " AND AppID = " & mvenmCurrentProduct _
                    & " AND PrefType = " & .PrefType _
                    & " AND PrefIndex = " & .PrefIndex
                    objDatabase.Execute(strSQL)

                End If
            End With
        End If

        ' Dirty is cleared only when the statements ran without error. On an error, the handler
        ' resumes at file_error past this line, so the flag stays set and a later
        ' WriteAllPrefs(False) tries the preference again.
        objPref.Dirty = False

        WritePrefValue_ByObject = True

file_error:
        On Error Resume Next
        If Not (objRecordset Is Nothing) Then objRecordset.Close()
        objRecordset = Nothing
        objAccessDatabase = Nothing
        If blnOpenDatabase = True Then
            If Not (objDatabase Is Nothing) Then
                objDatabase.Close()
                objDatabase = Nothing
            End If
        End If
        Exit Function

database_error:
        ' Unlike the other handlers, this one also shows a message box with the error number and
        ' description before logging.
        MsgBox("Error: " & Err.Number & " -> Description:" & Err.Description)
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume file_error

    End Function

    ''' <summary>Writes a specific preference value by preference type.</summary>
    Public Function WritePrefValue(venmPrefType As Integer, Optional intPrefIndex As Integer = 0) As Boolean

        Dim objPref As CPref
        Dim objDatabase As DAO.Database

        On Error GoTo database_error

        WritePrefValue = False      '> Initialize varibles

        ' Finds the in-memory preference by type and index, then saves it with a database opened
        ' and closed just for this call. A type and index pair not in the collection gives
        ' Nothing, and WritePrefValue_ByObject returns False for it.
        objPref = PrefByType(venmPrefType, intPrefIndex)
        objDatabase = Nothing

        WritePrefValue = WritePrefValue_ByObject(objPref, objDatabase)

file_error:
        On Error Resume Next
        If Not (objPref Is Nothing) Then
            objPref = Nothing
        End If
        Exit Function

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume file_error

    End Function

#End Region

#Region "Public Functions - LaunchEngine Specific Preferences"

    Public Sub LE_AddDatabaseFilter(strValue As String)

        On Error GoTo database_error

        ' Appends to the nested filter collection with PrefIndex Count + 1; for example, with two
        ' filters the new one gets 3. AddPref_DETAILED matches on type and index, so an index
        ' already in use would overwrite that entry. Nothing reaches the database until
        ' LE_WriteDatabaseFilterPrefs runs.
        Call mobjDatabaseFilters.AddPref_DETAILED(genmLE.pleDatabaseFilter, genmPrefDataType.pldtString, strValue, String.Empty, False, mobjDatabaseFilters.Count + 1)
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    Public Sub LE_AddTextString(strValue As String)

        On Error GoTo database_error

        ' Same pattern for the text-string collection: the new entry's PrefIndex is Count + 1, and
        ' it is saved only by LE_WriteTextStringPrefs.
        Call mobjTextStrings.AddPref_DETAILED(genmLE.pleTextString, genmPrefDataType.pldtString, strValue, String.Empty, False, mobjTextStrings.Count + 1)
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Deletes this profile's ProductLE rows for seven toolbar types: toolbar names, new-row flags,
    ''' system flags, visibility, positions, buttons and button positions. LE_WriteToolbarPrefs
    ''' calls it before writing those rows again. Opens and closes the file itself when no database
    ''' is passed.
    ''' </summary>
    Public Function LE_DeleteEmulatorKeyPrefs(Optional ByRef objDatabase As DAO.Database = Nothing) As Boolean

        Dim blnOpenDatabase As Boolean
        Dim strSQL As String

        On Error GoTo database_error

        LE_DeleteEmulatorKeyPrefs = False

        If objDatabase Is Nothing Then
            If Not OpenFTConfigurationFile(objDatabase) Then Exit Function
            blnOpenDatabase = True
        Else
            blnOpenDatabase = False
        End If

        If Not (objDatabase Is Nothing) Then

            '> Delete the values in the database for Toolbars and Toolbar Buttons
            strSQL = "DELETE FROM Prefs WHERE ProfileID = " & mintProfileID & " AND AppID = " & genmProduct.ProductLE & " AND PrefType = " & genmLE.pleToolbar
            objDatabase.Execute(strSQL)
            strSQL = "DELETE FROM Prefs WHERE ProfileID = " & mintProfileID & " AND AppID = " & genmProduct.ProductLE & " AND PrefType = " & genmLE.pleStartsNewToolbarRow
            objDatabase.Execute(strSQL)
            strSQL = "DELETE FROM Prefs WHERE ProfileID = " & mintProfileID & " AND AppID = " & genmProduct.ProductLE & " AND PrefType = " & genmLE.pleSystemToolbar
            objDatabase.Execute(strSQL)
            strSQL = "DELETE FROM Prefs WHERE ProfileID = " & mintProfileID & " AND AppID = " & genmProduct.ProductLE & " AND PrefType = " & genmLE.pleToolbarVisible
            objDatabase.Execute(strSQL)
            strSQL = "DELETE FROM Prefs WHERE ProfileID = " & mintProfileID & " AND AppID = " & genmProduct.ProductLE & " AND PrefType = " & genmLE.pleToolbarPosition
            objDatabase.Execute(strSQL)
            strSQL = "DELETE FROM Prefs WHERE ProfileID = " & mintProfileID & " AND AppID = " & genmProduct.ProductLE & " AND PrefType = " & genmLE.pleToolbarBtn
            objDatabase.Execute(strSQL)
            strSQL = "DELETE FROM Prefs WHERE ProfileID = " & mintProfileID & " AND AppID = " & genmProduct.ProductLE & " AND PrefType = " & genmLE.pleToolbarBtnPosition
            objDatabase.Execute(strSQL)

            LE_DeleteEmulatorKeyPrefs = True
        End If


file_error:
        On Error Resume Next
        If blnOpenDatabase = True Then
            If Not (objDatabase Is Nothing) Then
                objDatabase.Close()
                objDatabase = Nothing
            End If
        End If
        Exit Function

' An error in one DELETE is logged, and execution resumes with the next statement. The remaining
' deletes still run, and the result can still become True.
database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Function
    ''' <summary>
    ''' Deletes this profile's ProductLE rows of types pleEmulatorName and pleEmulatorKey.
    ''' LE_WriteEmulatorKeyPrefs calls it before writing the current keys. Errors are logged and
    ''' skipped as in the method above.
    ''' </summary>
    Public Function LE_DeleteToolbarPrefs(Optional ByRef objDatabase As DAO.Database = Nothing) As Boolean

        Dim blnOpenDatabase As Boolean
        Dim strSQL As String

        On Error GoTo database_error

        LE_DeleteToolbarPrefs = False

        If objDatabase Is Nothing Then
            If Not OpenFTConfigurationFile(objDatabase) Then Exit Function
            blnOpenDatabase = True
        Else
            blnOpenDatabase = False
        End If

        If Not (objDatabase Is Nothing) Then

            '> Delete the values in the database for Emulator Keys
            strSQL = "DELETE FROM Prefs WHERE ProfileID = " & mintProfileID & " AND AppID = " & genmProduct.ProductLE & " AND PrefType = " & genmLE.pleEmulatorName
            objDatabase.Execute(strSQL)
            strSQL = "DELETE FROM Prefs WHERE ProfileID = " & mintProfileID & " AND AppID = " & genmProduct.ProductLE & " AND PrefType = " & genmLE.pleEmulatorKey
            objDatabase.Execute(strSQL)

            LE_DeleteToolbarPrefs = True
        End If


file_error:
        On Error Resume Next
        If blnOpenDatabase = True Then
            If Not (objDatabase Is Nothing) Then
                objDatabase.Close()
                objDatabase = Nothing
            End If
        End If
        Exit Function

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Function
    ''' <summary>
    ''' Loads every stored filter row for this profile and product, in PrefIndex order, into the
    ''' nested filter collection, adding one per row to intTotPrefsRead. The collection is not
    ''' cleared first. Because AddPref_DETAILED replaces an entry with the same type and index,
    ''' rereading overwrites entries rather than duplicating them.
    ''' </summary>
    Public Function LE_ReadDatabaseFilterPrefs(Optional ByRef objDatabase As DAO.Database = Nothing, Optional ByRef intTotPrefsRead As Integer = 0) As Boolean

        Dim blnOpenDatabase As Boolean
        Dim objRecordset As DAO.Recordset
        Dim strSQL As String

        On Error GoTo database_error

        LE_ReadDatabaseFilterPrefs = False

        If objDatabase Is Nothing Then
            If Not OpenFTConfigurationFile(objDatabase) Then Exit Function
            blnOpenDatabase = True
        Else
            blnOpenDatabase = False
        End If

        If Not (objDatabase Is Nothing) Then

            '> Read the values in the database for DatabaseFilter
            strSQL = "SELECT * FROM Prefs WHERE ProfileID = " & mintProfileID & " AND AppID = " & mvenmCurrentProduct & " AND PrefType = " & genmLE.pleDatabaseFilter & " ORDER BY PrefIndex ASC"
            objRecordset = objDatabase.OpenRecordset(strSQL)

            If Not (objRecordset Is Nothing) Then
                With objRecordset
                    If Not (.BOF) Then
                        .MoveLast()
                        .MoveFirst()
                    End If
                    If .RecordCount > 0 Then

                        Do While Not (.EOF)

                            '> Add the Pref to the collection
                            Call mobjDatabaseFilters.AddPref_DETAILED(.Fields("PrefType").Value, .Fields("PrefDataType").Value, CStr(.Fields("PrefValue").Value), CStr(.Fields("PrefValue").Value), .Fields("InstantSave").Value, .Fields("PrefIndex").Value, .Fields("ParentPrefType").Value, .Fields("ParentPrefIndex").Value, -1, 0)

                            intTotPrefsRead = intTotPrefsRead + 1
                            '> Prepare for next value
                            .MoveNext()
                        Loop
                    End If
                End With
                objRecordset.Close()
                objRecordset = Nothing
            End If

        End If

        ' True is returned whenever the file could be opened; errors inside are logged and the
        ' next statement runs.
        LE_ReadDatabaseFilterPrefs = True


file_error:
        On Error Resume Next
        If blnOpenDatabase = True Then
            If Not (objDatabase Is Nothing) Then
                objDatabase.Close()
                objDatabase = Nothing
            End If
        End If
        Exit Function

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Function
    ''' <summary>
    ''' Rebuilds emulator keys from pleEmulatorName rows, each giving a machine name, paired with
    ''' the pleEmulatorKey row stored under the same PrefIndex. Two preferences are counted per name
    ''' row.
    ''' </summary>
    Public Function LE_ReadEmulatorKeyPrefs(Optional ByRef objDatabase As DAO.Database = Nothing, Optional ByRef intTotPrefsRead As Integer = 0) As Boolean

        Dim blnOpenDatabase As Boolean
        Dim objRecordset As DAO.Recordset
        Dim objEmulKey As CEmulatorKey
        Dim intKeyIndex As Integer

        On Error GoTo database_error

        LE_ReadEmulatorKeyPrefs = False

        If objDatabase Is Nothing Then
            If Not OpenFTConfigurationFile(objDatabase) Then Exit Function
            blnOpenDatabase = True
        Else
            blnOpenDatabase = False
        End If

        If Not (objDatabase Is Nothing) Then

            '> Read ALL Emulator Keys
            objRecordset = OpenRecordsetByPrefType(genmLE.pleEmulatorName, objDatabase)

            If Not (objRecordset Is Nothing) Then
                With objRecordset
                    If Not (.BOF) Then
                        .MoveLast()
                        .MoveFirst()
                    End If
                    If .RecordCount > 0 Then

                        Do While Not (.EOF)

                            '> Check/Add
                            '> Add the Pref to the EmulatorKeys collection
                            objEmulKey = mobjEmulKeys.EmulKeyByMachineName(.Fields("PrefValue").Value)
                            ' An existing entry with the same machine name is reused. Two rows
                            ' with the same name therefore leave one entry holding the key read
                            ' last.
                            If objEmulKey Is Nothing Then
                                objEmulKey = New CEmulatorKey
                                objEmulKey.MachineName = .Fields("PrefValue").Value
                                mobjEmulKeys.Add(objEmulKey)
                            End If

                            '> Read the Emulator Key value stored under the same index
                            intKeyIndex = .Fields("PrefIndex").Value
                            ' ReadPrefValue returns its empty-string initial value when no key row
                            ' exists for that index, and that value becomes the key.
                            objEmulKey.EmulatorKey = ReadPrefValue(genmLE.pleEmulatorKey, objDatabase, intKeyIndex)

                            '> Two preferences were read for this emulator key
                            intTotPrefsRead = intTotPrefsRead + 2

                            '> Prepare for next value
                            .MoveNext()
                        Loop
                    End If
                End With
                objRecordset.Close()
                objRecordset = Nothing
            End If

        End If

        LE_ReadEmulatorKeyPrefs = True


file_error:
        On Error Resume Next
        If blnOpenDatabase = True Then
            If Not (objDatabase Is Nothing) Then
                objDatabase.Close()
                objDatabase = Nothing
            End If
        End If
        Exit Function

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Function

    ''' <summary>
    ''' Loads stored text strings in PrefIndex order into the nested text-string collection, adding
    ''' one per row to intTotPrefsRead. As with the filters, entries with the same type and index
    ''' are overwritten, not duplicated.
    ''' </summary>
    Public Function LE_ReadTextStringPrefs(Optional ByRef objDatabase As DAO.Database = Nothing, Optional ByRef intTotPrefsRead As Integer = 0) As Boolean

        Dim blnOpenDatabase As Boolean
        Dim objRecordset As DAO.Recordset
        Dim strSQL As String

        On Error GoTo database_error

        LE_ReadTextStringPrefs = False

        If objDatabase Is Nothing Then
            If Not OpenFTConfigurationFile(objDatabase) Then Exit Function
            blnOpenDatabase = True
        Else
            blnOpenDatabase = False
        End If

        If Not (objDatabase Is Nothing) Then

            '> Read the values in the database for TextString
            strSQL = "SELECT * FROM Prefs" _
            & " WHERE ProfileID = " & mintProfileID _
            & " AND AppID = " & mvenmCurrentProduct _
            & " AND PrefType = " & genmLE.pleTextString _
            & " ORDER BY PrefIndex ASC"
            objRecordset = objDatabase.OpenRecordset(strSQL)

            If Not (objRecordset Is Nothing) Then
                With objRecordset
                    If Not (.BOF) Then
                        .MoveLast()
                        .MoveFirst()
                    End If
                    If .RecordCount > 0 Then

                        Do While Not (.EOF)

                            '> Add the Pref to the collection
                            Call mobjTextStrings.AddPref_DETAILED(.Fields("PrefType").Value, .Fields("PrefDataType").Value, CStr(.Fields("PrefValue").Value), CStr(.Fields("PrefValue").Value), .Fields("InstantSave").Value, .Fields("PrefIndex").Value, .Fields("ParentPrefType").Value, .Fields("ParentPrefIndex").Value, -1, 0)

                            intTotPrefsRead = intTotPrefsRead + 1

                            '> Prepare for next value
                            .MoveNext()
                        Loop
                    End If
                End With
                objRecordset.Close()
                objRecordset = Nothing
            End If

        End If

        LE_ReadTextStringPrefs = True


file_error:
        On Error Resume Next
        If blnOpenDatabase = True Then
            If Not (objDatabase Is Nothing) Then
                objDatabase.Close()
                objDatabase = Nothing
            End If
        End If
        Exit Function

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Function
    ''' <summary>
    ''' Rebuilds toolbars from pleToolbar rows: the row's value is the toolbar name, and its
    ''' PrefIndex keys the toolbar's other attribute rows and its buttons. Five preferences are
    ''' counted per toolbar and two per button. Afterwards FixToolbarPositions_BasedOnToolbarPos is
    ''' applied to the toolbar collection.
    ''' </summary>
    Public Function LE_ReadToolbarPrefs(Optional ByRef objDatabase As DAO.Database = Nothing, Optional ByRef intTotPrefsRead As Integer = 0) As Boolean

        Dim blnOpenDatabase As Boolean
        Dim objRecordset As DAO.Recordset
        Dim objLEToolbar As CLEToolbar
        Dim intToolbarIndex As Integer, intToolbarBtnIndex As Integer
        Dim objToolbarBtnRecordset As DAO.Recordset
        Dim objLEToolbarBtn As CLEToolbarBtn

        On Error GoTo database_error

        LE_ReadToolbarPrefs = False

        If objDatabase Is Nothing Then
            If Not OpenFTConfigurationFile(objDatabase) Then Exit Function
            blnOpenDatabase = True
        Else
            blnOpenDatabase = False
        End If

        If Not (objDatabase Is Nothing) Then

            '> Read ALL Toolbars
            objRecordset = OpenRecordsetByPrefType(genmLE.pleToolbar, objDatabase)

            If Not (objRecordset Is Nothing) Then
                With objRecordset
                    If Not (.BOF) Then
                        .MoveLast()
                        .MoveFirst()
                    End If
                    If .RecordCount > 0 Then

                        '> Each row of records represents ONE toolbar.
                        Do While Not (.EOF)

                            '> Check/Add
                            '> Add the Pref to the toolbars collection
                            objLEToolbar = mobjLEToolbars.ToolbarByToolbarName(.Fields("PrefValue").Value)
                            If objLEToolbar Is Nothing Then
                                objLEToolbar = New CLEToolbar
                                objLEToolbar.ToolbarName = .Fields("PrefValue").Value
                                mobjLEToolbars.Add(objLEToolbar)
                            End If

                            '> Read the toolbar-level preferences
                            intToolbarIndex = .Fields("PrefIndex").Value
                            objLEToolbar.StartsNewToolbarRow = ReadPrefValue(genmLE.pleStartsNewToolbarRow, objDatabase, intToolbarIndex)
                            objLEToolbar.Visible = ReadPrefValue(genmLE.pleToolbarVisible, objDatabase, intToolbarIndex)
                            objLEToolbar.ToolbarPosition = ReadPrefValue(genmLE.pleToolbarPosition, objDatabase, intToolbarIndex)
                            objLEToolbar.SystemToolbar = ReadPrefValue(genmLE.pleSystemToolbar, objDatabase, intToolbarIndex)

                            '> Five preferences were read for this toolbar
                            intTotPrefsRead = intTotPrefsRead + 5

                            ' The SystemToolbar value read just above decides whether buttons are
                            ' loaded, so it has to be read before this test.
                            If objLEToolbar.SystemToolbar = False Then '> System toolbars have no toolbar buttons

                                '> Read ALL Toolbar Buttons for a specific toolbar
                                objToolbarBtnRecordset = OpenRecordsetByPrefType(genmLE.pleToolbarBtn, objDatabase, , genmLE.pleToolbar, intToolbarIndex)

                                If Not (objToolbarBtnRecordset Is Nothing) Then
                                    With objToolbarBtnRecordset
                                        If Not (.BOF) Then
                                            .MoveLast()
                                            .MoveFirst()
                                        End If
                                        If .RecordCount > 0 Then

                                            Do While Not (.EOF)

                                                ' Each button row becomes a new button appended to
                                                ' the toolbar in PrefIndex order; its value is the
                                                ' control key name.
                                                objLEToolbarBtn = New CLEToolbarBtn

                                                '> Read the button-level preferences
                                                objLEToolbarBtn.ControlKeyName = .Fields("PrefValue").Value
                                                intToolbarBtnIndex = .Fields("PrefIndex").Value
                                                ' The position is read with both the button index
                                                ' and the toolbar parent, so the correct toolbar's
                                                ' button with that index is matched.
                                                objLEToolbarBtn.ButtonPosition = ReadPrefValue(genmLE.pleToolbarBtnPosition, objDatabase, intToolbarBtnIndex, genmLE.pleToolbar, intToolbarIndex)

                                                objLEToolbar.Add(objLEToolbarBtn)

                                                '> Two preferences were read for this button
                                                intTotPrefsRead = intTotPrefsRead + 2

                                                '> Prepare for next value
                                                .MoveNext()
                                            Loop
                                        End If
                                    End With
                                    objToolbarBtnRecordset.Close()
                                    objToolbarBtnRecordset = Nothing
                                End If

                            End If

                            '> Prepare for next value
                            .MoveNext()
                        Loop

                        '> Force the toolbar positions into a consistent order
                        Call mobjLEToolbars.FixToolbarPositions_BasedOnToolbarPos()

                    End If
                End With
                objRecordset.Close()
                objRecordset = Nothing
            End If

        End If

        LE_ReadToolbarPrefs = True


file_error:
        On Error Resume Next
        If blnOpenDatabase = True Then
            If Not (objDatabase Is Nothing) Then
                objDatabase.Close()
                objDatabase = Nothing
            End If
        End If
        Exit Function

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Function

    ''' <summary>
    ''' Replaces the stored filter list. It deletes all of this profile's ProductLE filter rows,
    ''' then writes each in-memory filter through WritePrefValue_ByObject, which inserts because no
    ''' row matches any more. Deleting first means filters removed in memory also vanish from the
    ''' file.
    ''' </summary>
    Public Function LE_WriteDatabaseFilterPrefs(Optional ByRef objDatabase As DAO.Database = Nothing) As Boolean

        Dim blnOpenDatabase As Boolean
        Dim strSQL As String
        Dim objPref As CPref

        On Error GoTo database_error

        LE_WriteDatabaseFilterPrefs = False

        If objDatabase Is Nothing Then
            If Not OpenFTConfigurationFile(objDatabase) Then Exit Function
            blnOpenDatabase = True
        Else
            blnOpenDatabase = False
        End If

        If Not (objDatabase Is Nothing) Then

            '> Delete the values in the database for DatabaseFilter
            strSQL = "DELETE FROM Prefs" _
            & " WHERE ProfileID = " & mintProfileID _
            & " AND AppID = " & genmProduct.ProductLE _
            & " AND PrefType = " & genmLE.pleDatabaseFilter
            objDatabase.Execute(strSQL)

            '> Add the new values
            For Each objPref In mobjDatabaseFilters
                Call WritePrefValue_ByObject(objPref, objDatabase)
            Next

        End If

        LE_WriteDatabaseFilterPrefs = True


file_error:
        On Error Resume Next
        If blnOpenDatabase = True Then
            If Not (objDatabase Is Nothing) Then
                objDatabase.Close()
                objDatabase = Nothing
            End If
        End If
        Exit Function

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume file_error

    End Function
    ''' <summary>
    ''' Replaces the stored emulator keys. After LE_DeleteToolbarPrefs removes the name and key
    ''' rows, the key at 1-based position i becomes two rows, pleEmulatorName and pleEmulatorKey,
    ''' both with PrefIndex i. LE_ReadEmulatorKeyPrefs pairs them again by that index, so stored
    ''' indexes are renumbered to 1 through Count on every write.
    ''' </summary>
    Public Function LE_WriteEmulatorKeyPrefs(Optional ByRef objDatabase As DAO.Database = Nothing) As Boolean

        Dim blnOpenDatabase As Boolean
        Dim objTempPrefs As CPrefs
        Dim objEmulKey As CEmulatorKey
        Dim intEmulKeyIndex As Integer, intEmulKeysCount As Integer
        Dim objPref As CPref

        On Error GoTo database_error

        LE_WriteEmulatorKeyPrefs = False

        If objDatabase Is Nothing Then
            If Not OpenFTConfigurationFile(objDatabase) Then Exit Function
            blnOpenDatabase = True
        Else
            blnOpenDatabase = False
        End If

        If Not (objDatabase Is Nothing) Then

            '> Always delete the values in the database for EMULATOR KEYS, regardless of profile type.
            Call LE_DeleteToolbarPrefs(objDatabase)

            '> Create a new, TEMPORARY, collection of preferences associated with the current CPrefs instead of doing 'em one-by-one
            objTempPrefs = New CPrefs
            With objTempPrefs
                .ProfileID = mintProfileID
                .CurrentProduct = genmProduct.ProductLE

                intEmulKeysCount = mobjEmulKeys.Count
                For intEmulKeyIndex = 1 To intEmulKeysCount  '> Index is 1-based
                    objEmulKey = mobjEmulKeys.EmulKeyByIndex(intEmulKeyIndex)
                    .AddPref_DETAILED(genmLE.pleEmulatorName, genmPrefDataType.pldtString, objEmulKey.MachineName, objEmulKey.MachineName, False, intEmulKeyIndex)
                    .AddPref_DETAILED(genmLE.pleEmulatorKey, genmPrefDataType.pldtString, objEmulKey.EmulatorKey, objEmulKey.EmulatorKey, False, intEmulKeyIndex)
                Next

                '> loop through the temp collection and write each pref item
                For Each objPref In objTempPrefs
                    ' The call is made on the temporary collection through the With block, not on
                    ' Me. This is what gives the rows the temporary collection's profile and
                    ' product.
                    Call .WritePrefValue_ByObject(objPref, objDatabase)
                Next
            End With
            objTempPrefs = Nothing

        End If

        LE_WriteEmulatorKeyPrefs = True

file_error:
        On Error Resume Next
        objEmulKey = Nothing
        objTempPrefs = Nothing
        If blnOpenDatabase = True Then
            If Not (objDatabase Is Nothing) Then
                objDatabase.Close()
                objDatabase = Nothing
            End If
        End If
        Exit Function

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume file_error

    End Function
    ''' <summary>
    ''' Replaces the stored text strings the same way as the filters: it deletes this profile's
    ''' ProductLE text-string rows, then inserts each entry of the nested collection.
    ''' </summary>
    Public Function LE_WriteTextStringPrefs(Optional ByRef objDatabase As DAO.Database = Nothing) As Boolean

        Dim blnOpenDatabase As Boolean
        Dim strSQL As String
        Dim objPref As CPref

        On Error GoTo database_error

        LE_WriteTextStringPrefs = False

        If objDatabase Is Nothing Then
            If Not OpenFTConfigurationFile(objDatabase) Then Exit Function
            blnOpenDatabase = True
        Else
            blnOpenDatabase = False
        End If

        If Not (objDatabase Is Nothing) Then

            '> Delete the values in the database for TextString
            strSQL = "DELETE FROM Prefs" _
            & " WHERE ProfileID = " & mintProfileID _
            & " AND AppID = " & genmProduct.ProductLE _
            & " AND PrefType = " & genmLE.pleTextString
            objDatabase.Execute(strSQL)

            '> Add the new values
            For Each objPref In mobjTextStrings
                Call WritePrefValue_ByObject(objPref, objDatabase)
            Next

        End If

        LE_WriteTextStringPrefs = True


file_error:
        On Error Resume Next
        If blnOpenDatabase = True Then
            If Not (objDatabase Is Nothing) Then
                objDatabase.Close()
                objDatabase = Nothing
            End If
        End If
        Exit Function

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume file_error

    End Function
    ''' <summary>
    ''' Replaces the stored toolbars and buttons. The toolbar rows are first cleared through
    ''' LE_DeleteEmulatorKeyPrefs, which is the method that deletes the seven toolbar types. Each
    ''' toolbar and its buttons are then written again, indexed by their current 1-based positions.
    ''' </summary>
    Public Function LE_WriteToolbarPrefs(Optional ByRef objDatabase As DAO.Database = Nothing) As Boolean

        Dim blnOpenDatabase As Boolean
        Dim objTempToolbarPrefs As CPrefs, objTempToolbarBtnPrefs As CPrefs
        Dim objLEToolbar As CLEToolbar
        Dim objLEToolbarBtn As CLEToolbarBtn
        Dim intToolbarIndex As Integer, intToolbarCount As Integer
        Dim intToolbarBtnIndex As Integer, intToolbarBtnCount As Integer
        Dim objTempPref As CPref

        On Error GoTo database_error

        LE_WriteToolbarPrefs = False

        If objDatabase Is Nothing Then
            If Not OpenFTConfigurationFile(objDatabase) Then Exit Function
            blnOpenDatabase = True
        Else
            blnOpenDatabase = False
        End If

        If Not (objDatabase Is Nothing) Then

            '> Always delete the values in the database for TOOLBARS and TOOLBAR BUTTONS, regardless of profile type.
            Call LE_DeleteEmulatorKeyPrefs(objDatabase)

            '> Create a new, TEMPORARY, collection of preferences associated with the current CPrefs instead of doing 'em one-by-one
            objTempToolbarPrefs = New CPrefs
            With objTempToolbarPrefs
                .ProfileID = mintProfileID
                .CurrentProduct = genmProduct.ProductLE

                intToolbarCount = mobjLEToolbars.Count
                For intToolbarIndex = 1 To intToolbarCount  '> Index is 1-based
                    objLEToolbar = mobjLEToolbars.ToolbarByIndex(intToolbarIndex)
                    ' Five rows per toolbar, all with PrefIndex equal to the toolbar's position.
                    ' For example, the third toolbar writes pleToolbar, pleStartsNewToolbarRow,
                    ' pleSystemToolbar, pleToolbarVisible and pleToolbarPosition rows with
                    ' PrefIndex 3, which is what LE_ReadToolbarPrefs queries for.
                    .AddPref_DETAILED(genmLE.pleToolbar, genmPrefDataType.pldtString, objLEToolbar.ToolbarName, objLEToolbar.ToolbarName, False, intToolbarIndex)
                    .AddPref_DETAILED(genmLE.pleStartsNewToolbarRow, genmPrefDataType.pldtBoolean, objLEToolbar.StartsNewToolbarRow, objLEToolbar.StartsNewToolbarRow, False, intToolbarIndex)
                    .AddPref_DETAILED(genmLE.pleSystemToolbar, genmPrefDataType.pldtBoolean, objLEToolbar.SystemToolbar, objLEToolbar.SystemToolbar, False, intToolbarIndex)
                    .AddPref_DETAILED(genmLE.pleToolbarVisible, genmPrefDataType.pldtBoolean, objLEToolbar.Visible, objLEToolbar.Visible, False, intToolbarIndex)
                    .AddPref_DETAILED(genmLE.pleToolbarPosition, genmPrefDataType.pldtInteger, objLEToolbar.ToolbarPosition, objLEToolbar.ToolbarPosition, False, intToolbarIndex)

                    If objLEToolbar.SystemToolbar = False Then
                        '> SystemToolbars never have toolbar buttons, so don't waste your time looking for 'em

                        '> Create a new, TEMPORARY, collection of btn preferences associated with the current CPrefs instead of doing 'em one-by-one
                        objTempToolbarBtnPrefs = New CPrefs
                        With objTempToolbarBtnPrefs
                            .ProfileID = mintProfileID
                            .CurrentProduct = genmProduct.ProductLE

                            intToolbarBtnCount = objLEToolbar.Count
                            For intToolbarBtnIndex = 1 To intToolbarBtnCount  '> Index is 1-based
                                objLEToolbarBtn = objLEToolbar.ToolbarBtnByIndex(intToolbarBtnIndex)
                                ' Button rows carry ParentPrefType pleToolbar and ParentPrefIndex
                                ' set to the toolbar's position; LE_ReadToolbarPrefs finds a
                                ' toolbar's buttons through these two columns.
                                .AddPref_DETAILED(genmLE.pleToolbarBtn, genmPrefDataType.pldtString, objLEToolbarBtn.ControlKeyName, objLEToolbarBtn.ControlKeyName, False, intToolbarBtnIndex, genmLE.pleToolbar, intToolbarIndex)
                                .AddPref_DETAILED(genmLE.pleToolbarBtnPosition, genmPrefDataType.pldtInteger, objLEToolbarBtn.ButtonPosition, objLEToolbarBtn.ButtonPosition, False, intToolbarBtnIndex, genmLE.pleToolbar, intToolbarIndex)
                            Next

                            '> loop through the temp btn collection and write each prefitem
                            For Each objTempPref In objTempToolbarBtnPrefs
                                ' Each toolbar's buttons are written as soon as its button
                                ' collection is built. The toolbar rows follow after the loop, and
                                ' since rows are keyed by type, index and parent, this order does
                                ' not affect reading.
                                Call .WritePrefValue_ByObject(objTempPref, objDatabase)
                            Next
                        End With
                    End If

                Next

                '> loop through the temp toolbar collection and write each prefitem
                For Each objTempPref In objTempToolbarPrefs
                    Call .WritePrefValue_ByObject(objTempPref, objDatabase)
                Next

            End With
            objTempToolbarPrefs = Nothing

        End If

        LE_WriteToolbarPrefs = True


file_error:
        On Error Resume Next
        objLEToolbarBtn = Nothing
        objLEToolbar = Nothing
        objTempToolbarPrefs = Nothing
        objTempToolbarBtnPrefs = Nothing
        If blnOpenDatabase = True Then
            If Not (objDatabase Is Nothing) Then
                objDatabase.Close()
                objDatabase = Nothing
            End If
        End If
        Exit Function

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume file_error

    End Function

#End Region

#Region "Private Functions - Utilities for all profile types (only 1 Prefs container, thus 1 config file)"

    ''' <summary>
    ''' Opens the configuration file through CGeneric_AccessDatabase and returns the database
    ''' through the ByRef argument. The result is that call's return value, or False after a logged
    ''' error. Callers that open the database this way note it in a flag so that they close it
    ''' themselves.
    ''' </summary>
    Private Function OpenFTConfigurationFile(ByRef objDatabase As DAO.Database) As Boolean

        '> Returns an open configuration Database object

        Dim objAccessDatabase As CGeneric_AccessDatabase

        On Error GoTo database_error

        OpenFTConfigurationFile = False

        objAccessDatabase = New CGeneric_AccessDatabase
        OpenFTConfigurationFile = objAccessDatabase.OpenFTConfigurationFile(objDatabase, mstrFTConfigFile_FullPath)

file_error:
        On Error Resume Next
        objAccessDatabase = Nothing
        Exit Function

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume file_error

    End Function
    ''' <summary>
    ''' Returns a recordset of Prefs rows for this profile and product, filtered by type and
    ''' optionally by index and parent. A negative intPrefIndex means all indexes, ordered by
    ''' PrefIndex. The parent filter applies only when venmParentPrefType is above 0 and
    ''' intParentPrefIndex is 0 or more. The callers in this class pass an open database and close
    ''' the recordset.
    ''' </summary>
    Private Function OpenRecordsetByPrefType(venmPrefType As Integer, Optional ByRef objDatabase As DAO.Database = Nothing, Optional intPrefIndex As Integer = -1, Optional venmParentPrefType As Integer = 0, Optional intParentPrefIndex As Integer = -1) As DAO.Recordset

        Dim blnOpenDatabase As Boolean
        Dim strSQL As String

        On Error GoTo database_error

        OpenRecordsetByPrefType = Nothing

        If objDatabase Is Nothing Then
            If Not OpenFTConfigurationFile(objDatabase) Then Exit Function
            blnOpenDatabase = True
        Else
            blnOpenDatabase = False
        End If

        If Not (objDatabase Is Nothing) Then

            '> Modify the SQL, depending on what critria is provided
            If intPrefIndex <= -1 Then  '> Any value below zero means 'all pref indexes'
                ' For example, (pleToolbarBtn, db, , pleToolbar, 3) has index -1 and a parent, so
                ' it takes the second query: every button of toolbar 3 in PrefIndex order.
                If venmParentPrefType <= 0 Or intParentPrefIndex <= -1 Then
                    '> Only use the designated Preference Type to retrieve the specified records...
                    strSQL = "SELECT * FROM Prefs WHERE ProfileID = " & mintProfileID & " AND AppID = " & mvenmCurrentProduct & " AND PrefType = " & venmPrefType & " ORDER BY PrefIndex ASC"
                Else
                    '> Use BOTH the designated Preference Type and its 'containers' (Parent and Parent Index) to retrieve the specified records...
                    strSQL = "SELECT * FROM Prefs" _
                    & " WHERE ProfileID = " & mintProfileID _
                    & " AND AppID = " & mvenmCurrentProduct _
                    & " AND PrefType = " & venmPrefType _
                    & " AND ParentPrefType = " & venmParentPrefType _
                    & " AND ParentPrefIndex = " & intParentPrefIndex _
                    & " ORDER BY PrefIndex ASC"
                End If
            Else
                ' With a specific index, no ORDER BY is added; ReadPrefValue takes the first row
                ' of the result.
                If venmParentPrefType <= 0 Or intParentPrefIndex <= -1 Then
                    '> Only use which Preference Type and Pref Index to retrieve the specific record...
                    strSQL = "SELECT * FROM Prefs" _
                    & " WHERE ProfileID = " & mintProfileID _
                    & " AND AppID = " & mvenmCurrentProduct _
                    & " AND PrefType = " & venmPrefType _
                    & " AND PrefIndex = " & intPrefIndex
                Else
                    '> Use BOTH which Preference Type and Pref Index, along with BOTH of its 'containers' (Parent and Parent Index), to retrieve a specific record
                    strSQL = "SELECT * FROM Prefs" _
                    & " WHERE ProfileID = " & mintProfileID _
                    & " AND AppID = " & mvenmCurrentProduct _
                    & " AND PrefType = " & venmPrefType _
                    & " AND PrefIndex = " & intPrefIndex _
                    & " AND ParentPrefType = " & venmParentPrefType _
                    & " AND ParentPrefIndex = " & intParentPrefIndex
                End If
            End If
            OpenRecordsetByPrefType = objDatabase.OpenRecordset(strSQL)

        End If


file_error:
        On Error Resume Next
        If blnOpenDatabase = True Then
            If Not (objDatabase Is Nothing) Then
                objDatabase.Close()
                objDatabase = Nothing
            End If
        End If
        Exit Function

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume file_error

    End Function
    ''' <summary>
    ''' Reads one stored value and converts it to the data type recorded in the same row. It returns
    ''' an empty string when no row matches. For example, a row with PrefDataType pldtBoolean and
    ''' PrefValue "-1" gives CBool("-1"), which is True, and pldtInteger with "15" gives 15. An
    ''' unrecognised type falls back to String.
    ''' </summary>
    Private Function ReadPrefValue(venmPrefType As Integer, Optional ByRef objDatabase As DAO.Database = Nothing, Optional intPrefIndex As Integer = -1, Optional venmParentPrefType As Integer = 0, Optional intParentPrefIndex As Integer = -1) As Object

        Dim blnOpenDatabase As Boolean
        Dim objRecordset As DAO.Recordset
        Dim venmPrefDataType As genmPrefDataType
        Dim varPrefValue As Object

        On Error GoTo database_error

        ReadPrefValue = ""

        If objDatabase Is Nothing Then
            If Not OpenFTConfigurationFile(objDatabase) Then Exit Function
            blnOpenDatabase = True
        Else
            blnOpenDatabase = False
        End If

        If Not (objDatabase Is Nothing) Then

            '> Read the value in the database for the given config preference
            objRecordset = OpenRecordsetByPrefType(venmPrefType, objDatabase, intPrefIndex, venmParentPrefType, intParentPrefIndex)

            If Not (objRecordset Is Nothing) Then
                With objRecordset
                    If Not (.BOF) Then
                        .MoveLast()
                        .MoveFirst()
                    End If
                    If .RecordCount > 0 Then

                        '> Put the value found into the return value (which will be of the appropriate data type)
                        venmPrefDataType = .Fields("PrefDataType").Value
                        ' Converting to String first gives every branch the same input. If a
                        ' conversion then fails, the handler resumes at file_error, and the
                        ' function returns its initial empty string.
                        varPrefValue = CStr(.Fields("PrefValue").Value)
                        Select Case venmPrefDataType
                            Case genmPrefDataType.pldtBoolean : ReadPrefValue = CBool(varPrefValue)
                            Case genmPrefDataType.pldtString : ReadPrefValue = CStr(varPrefValue)
                            Case genmPrefDataType.pldtShort : ReadPrefValue = CShort(varPrefValue)
                            Case genmPrefDataType.pldtInteger : ReadPrefValue = CInt(varPrefValue)
                            Case genmPrefDataType.pldtDouble : ReadPrefValue = CDbl(varPrefValue)
                            Case genmPrefDataType.pldtDate : ReadPrefValue = CDate(varPrefValue)
                            Case genmPrefDataType.pldtSingle : ReadPrefValue = CSng(varPrefValue)
                            Case genmPrefDataType.pldtByte : ReadPrefValue = CByte(varPrefValue)
                            Case Else : ReadPrefValue = CStr(varPrefValue)   '> Force type to solve 'getting value back from database as byte' problem...
                        End Select

                    End If
                End With
                objRecordset.Close()
                objRecordset = Nothing
            End If

        End If


file_error:
        On Error Resume Next
        If blnOpenDatabase = True Then
            If Not (objDatabase Is Nothing) Then
                objDatabase.Close()
                objDatabase = Nothing
            End If
        End If
        Exit Function

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume file_error

    End Function

#End Region

#Region "FTOrganizer Specific - Class Functions"

    ''' <summary>
    ''' Moves or adds a document path to the top of the recent list, saves the whole list, and by
    ''' default raises RefreshRecentDocs. It works on mobjRecentDocs, so it has to be called on the
    ''' instance that owns that list.
    ''' </summary>
    Public Sub FTO_AddRecentDoc(strValue As String, Optional blnRefreshRecentDocs As Boolean = True)

        Dim objTempPref As CPref
        Dim intPos As Integer

        On Error GoTo database_error

        '> Find the document in the 'recent documents' list, if it's already been included,
        '    ...remove it.
        For Each objTempPref In mobjRecentDocs
            ' The comparison ignores case through ToLower. A match is removed at the position
            ' given by its PrefIndex, which relies on PrefIndex equalling the 1-based position, as
            ' the renumbering below keeps it.
            If objTempPref.Value.ToString.ToLower = strValue.ToLower Then
                mobjRecentDocs.RemoveAt(objTempPref.PrefIndex)
            End If
        Next

        intPos = 2 '> Assume a starting positition of 2 for the existing documents (document index 1 is ALWAYS reserved for the 'one' document you're adding to the list)
        ' Example: with the list A(1), B(2), C(3) and B added again, B is removed, then A and C
        ' become 2 and 3. B is then added with PrefIndex 1; since no remaining item has that
        ' index, AddPref_DETAILED creates a new CPref. It passes 0 as intInsertAfter, so the
        ' positional Add overload is used instead of appending.
        For Each objTempPref In mobjRecentDocs
            objTempPref.PrefIndex = intPos
            intPos = intPos + 1
        Next

        '> Add the value to the beginning of the list
        mobjRecentDocs.AddPref_DETAILED(genmFTO.fdcfgRecentDocs, genmPrefDataType.pldtString, strValue, "", False, 1, 0, 0, 0, 0)

        '> Save all of the 'RecentDocs' to disk
        Call FTO_WriteRecentDocs()

        '> Should we Refresh the Menu as part of this Add? (Set default to TRUE)
        If blnRefreshRecentDocs = True Then
            ' FTO_WriteRecentDocs was called without a database, so it opened and closed the file
            ' itself. The list is saved before listeners are told to refresh.
            Call FTO_RefreshRecentDocs()
        End If
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Either empties the recent list or removes only entries whose file no longer exists,
    ''' optionally after a Yes/No prompt, and then by default raises RefreshRecentDocs.
    ''' </summary>
    Public Sub FTO_ClearRecentDocs(Optional blnRefreshRecentDocs As Boolean = True, Optional blnPromptBeforeClear As Boolean = False, Optional blnClearMissingDocsOnly As Boolean = False)

        Dim strMsg As String, strCaption As String

        On Error GoTo database_error

        '> Should we prompt the user as to whether they actually want to 'empty' the recent documents list
        '    ...or simply empty the recent documents that no longer exist
        If blnPromptBeforeClear = True Then
            If blnClearMissingDocsOnly = False Then
                strMsg = "Are you sure you would like to clear the list of recent documents?"
                strCaption = "Clear All Recent Projects"
            Else
                strMsg = "Are you sure you would like to clear all missing recent documents?"
                strCaption = "Clear Missing Recent Projects"
            End If
            ' The prompt's default button is No, and any answer other than Yes leaves the list
            ' unchanged.
            If MsgBox(strMsg, vbYesNo Or vbQuestion Or vbDefaultButton2, strCaption) <> vbYes Then
                Exit Sub
            End If
        End If

        If blnClearMissingDocsOnly = False Then
            ' Clearing everything empties memory only; no FTO_WriteRecentDocs call follows on this
            ' path. The stored rows remain until the next write of the list, such as
            ' FTO_AddRecentDoc or WriteAllPrefs.
            mobjRecentDocs.Clear()

        Else
            Dim objPref As CPref
            Dim intLoops As Integer, intReps As Integer : intReps = 0
            ' The upper bound is read once, and items are found by PrefIndex, which stays
            ' unchanged for items not yet visited. Example with A(1), B(2), C(3) and B missing: at
            ' 1, A keeps 1. At 2, B is removed at position 2 - 0, and intReps becomes 1. At 3, C
            ' is found by index 3 and renumbered 3 - 1 = 2.
            For intLoops = 1 To mobjRecentDocs.Count Step 1
                objPref = mobjRecentDocs.PrefByPrefIndex(intLoops)

                '> Replace curly apostrophes (Chr(146)) with plain apostrophes
                If InStr(objPref.Value.ToString, Chr(146)) > 0 Then
                    Dim varValue As Object : varValue = Trim(Replace(objPref.Value.ToString, Chr(146), "'"))
                    ' The corrected value is stored without the dirty flag; it still reaches the
                    ' database because the whole list is rewritten below.
                    objPref.SetValue(varValue, False)
                End If

                ' The existence check uses the path after the apostrophe replacement, so a path
                ' stored with the replaced character is tested in its corrected form.
                If File.Exists(objPref.Value.ToString) = False Then
                    '> File does NOT exist; must be deleted/moved; remove from collection
                    mobjRecentDocs.RemoveAt(intLoops - intReps)  '> (The item we want to delete is shifting down one record, every time we delete)
                    intReps = intReps + 1
                Else
                    '> File DOES exist; simply adjust the index down the appropriate amount
                    objPref.PrefIndex = objPref.PrefIndex - intReps
                End If

            Next

            ' Only this branch saves the list, deleting the stored rows and inserting the
            ' remaining entries with their new indexes.
            Call FTO_WriteRecentDocs()

        End If

        '> Should we Refresh the Menu as part of this Clear? (Set default to TRUE)
        If blnRefreshRecentDocs = True Then
            Call FTO_RefreshRecentDocs()
        End If
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    Public Sub FTO_RefreshRecentDocs()

        On Error GoTo database_error

        ' Raises the event on this instance. When it is raised on the nested recent-documents
        ' collection, the outer instance's handler raises its own event too.
        RaiseEvent RefreshRecentDocs()
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Sets matching top-level preferences back to their DefaultValue; pfcAll selects every one
    ''' regardless of category. blnSetDirtyFlag decides whether the restored values count as changes
    ''' for WriteAllPrefs(False).
    ''' </summary>
    Public Sub FTO_RestorePrefDefaultByCategory(venmPrefCategory As genmFTOPrefCategory, blnSetDirtyFlag As Boolean)

        '> Restores the preference to it's DefaultValue
        Dim objTempPref As CPref

        On Error GoTo database_error

        For Each objTempPref In Me
            '> If ALL PREFERENCES then Restore; Else if Not ALL, then Only Restore if match Category
            If venmPrefCategory = genmFTOPrefCategory.pfcAll Or objTempPref.PrefCategory = venmPrefCategory Then
                Call objTempPref.SetValue(objTempPref.DefaultValue, blnSetDirtyFlag)
            End If
        Next
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Deletes every stored recent document of this profile under the current product ID and inserts
    ''' the list as it is in memory. The next read orders the entries by their PrefIndex.
    ''' </summary>
    Public Function FTO_WriteRecentDocs(Optional ByRef objDatabase As DAO.Database = Nothing) As Boolean

        Dim blnOpenDatabase As Boolean
        Dim strSQL As String
        Dim objTempPref As CPref

        On Error GoTo database_error

        FTO_WriteRecentDocs = False

        If objDatabase Is Nothing Then
            If Not OpenFTConfigurationFile(objDatabase) Then Exit Function
            blnOpenDatabase = True
        Else
            blnOpenDatabase = False
        End If

        If Not (objDatabase Is Nothing) Then

            '> Delete the values in the database for RecentDocs
            strSQL = "DELETE FROM Prefs" _
            & " WHERE ProfileID = " & mintProfileID _
            & " AND AppID = " & mvenmCurrentProduct _
            & " AND PrefType = " & genmFTO.fdcfgRecentDocs
            ' The delete uses this instance's profile and product, and WritePrefValue_ByObject
            ' uses the same pair for the inserts. The loop reads this instance's mobjRecentDocs,
            ' so the method belongs on the outer instance and not on the nested list itself.
            objDatabase.Execute(strSQL)

            '> Add the new values
            For Each objTempPref In mobjRecentDocs
                ' After the delete, no row matches any entry, so each write is an insert with the
                ' entry's current PrefIndex.
                Call WritePrefValue_ByObject(objTempPref, objDatabase)
            Next

        End If

        FTO_WriteRecentDocs = True


file_error:
        On Error Resume Next
        If blnOpenDatabase = True Then
            If Not (objDatabase Is Nothing) Then
                objDatabase.Close()
                objDatabase = Nothing
            End If
        End If
        Exit Function

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume file_error

    End Function

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Replaces this collection's contents with copies of another's: every source CPref is copied
    ''' into a new CPref, then the five nested lists are copied. Returns False for a Nothing source
    ''' or after an error.
    ''' </summary>
    Public Function Copy(objSourcePrefs As CPrefs) As Boolean

        Dim objSourcePref As CPref
        Dim objTargetPref As CPref

        On Error GoTo database_error

        Copy = False

        If objSourcePrefs Is Nothing Then Exit Function
        Call Clear()
        For Each objSourcePref In objSourcePrefs
            objTargetPref = New CPref()
            Call objTargetPref.Copy(objSourcePref)
            ' Add enforces this instance's history limit, so a limited target can end up with
            ' fewer items than the source.
            Call Add(objTargetPref)
        Next
        ' The nested lists of both instances must exist, meaning the relevant Setup methods have
        ' run on both. If one is Nothing, the error jumps to file_error and Copy returns False,
        ' with the top-level items already copied.
        Call mobjEmulKeys.Copy(objSourcePrefs.LE_EmulatorKeys)
        Call mobjLEToolbars.Copy(objSourcePrefs.LEToolbars)
        Call mobjRecentDocs.Copy(objSourcePrefs.FTO_RecentDocs)
        Call mobjTextStrings.Copy(objSourcePrefs.LE_TextStrings)
        Call mobjDatabaseFilters.Copy(objSourcePrefs.LE_DatabaseFilters)

        Copy = True

file_error:
        On Error Resume Next
        objTargetPref = Nothing
        Exit Function

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume file_error

    End Function

    ''' <summary>
    ''' Sets every top-level preference back to the default recorded when it was added; the nested
    ''' lists, toolbars and emulator keys are left alone. ReadAllPrefs passes False so that the
    ''' reset by itself never causes a write.
    ''' </summary>
    Public Sub RestoreDefaultValues(blnSetDirtyFlag As Boolean)

        Dim objPref As CPref

        On Error GoTo database_error

        '> Loop through all the items, and Restore Defaults
        For Each objPref In Me
            objPref.SetValue(objPref.DefaultValue, blnSetDirtyFlag)
        Next
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    Public Sub SetupFTACPrefs()

        '> Create the necessary FTACPrefs in the collection
        '> *** Default Value is set independently by the user (invidually)

        On Error GoTo database_error

        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    Public Sub SetupFTATPrefs()

        '> Create the necessary FTATPrefs in the collection
        '> *** Default Value is set independently by the user (invidually)

        On Error GoTo database_error

        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Registers each FTO preference with its data type, default and category, and each default
    ''' also becomes the current value. It must run before ReadAllPrefs on an FTO instance, because
    ''' it also creates mobjRecentDocs, which ReadAllPrefs and the FTO_ recent-document methods use.
    ''' Running it again resets the values of existing items and replaces the recent list with an
    ''' empty one.
    ''' </summary>
    Public Sub SetupFTOPrefs()

        '> Create the necessary FTOPrefs in the collection
        '> *** Default Value is set independently by the user (invidually)

        Dim strDefaultFTOPrefPath As String

        On Error GoTo database_error

        '> Rather than re-invent the wheel, common paths are typically best designated by the O/S
        strDefaultFTOPrefPath = mobjFTWin32.GetDefaultPrefsPath("", False)

        ' The support group includes LastSuccessfulExecutionVersion. When the database holds no
        ' row for it, ReadAllPrefs runs its one-time password conversion.
        AddFTOPref(genmFTO.fdcfgEnableSessionLogging, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcFTOSupport)
        AddFTOPref(genmFTO.fdcfgLogESPostTransCheck, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcFTOSupport)
        AddFTOPref(genmFTO.fdcfgLogExecutionScan, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcFTOSupport)
        AddFTOPref(genmFTO.fdcfgLastSuccessfulExecutionVersion, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcFTOSupport)

        ' This Integer preference holds a genmDataSourceType value, dsrcActiveDirectory by
        ' default, while the related custom address below is a String.
        AddFTOPref(genmFTO.fdcfgEmailAddress, genmPrefDataType.pldtInteger, genmDataSourceType.dsrcActiveDirectory, genmFTOPrefCategory.pfcGeneral)
        AddFTOPref(genmFTO.fdcfgCustomEmailAddress, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcGeneral)
        AddFTOPref(genmFTO.fdcfgUseSMTP, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcGeneral)
        AddFTOPref(genmFTO.fdcfgSMTPPort, genmPrefDataType.pldtInteger, 25, genmFTOPrefCategory.pfcGeneral)
        AddFTOPref(genmFTO.fdcfgSMTPServer, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcGeneral)
        AddFTOPref(genmFTO.fdcfgSMTPServerAddress, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcGeneral)

        AddFTOPref(genmFTO.fdcfgAnnounceEmailAddress, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcEmail)
        AddFTOPref(genmFTO.fdcfgAnnouncePort, genmPrefDataType.pldtString, "25", genmFTOPrefCategory.pfcEmail)
        AddFTOPref(genmFTO.fdcfgAnnounceUseSMTP, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcEmail)
        AddFTOPref(genmFTO.fdcfgAnnounceSMTPServer, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcEmail)
        ' The SMTP password starts as an empty String and is converted by ReadAllPrefs on the
        ' first run of a version.
        AddFTOPref(genmFTO.fdcfgAnnounceSMTPPassword, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcEmail)
        AddFTOPref(genmFTO.fdcfgAnnounceUseSSL, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcEmail)
        AddFTOPref(genmFTO.fdcfgAnnounceSMTPUsername, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcEmail)

        AddFTOPref(genmFTO.fdcfgErrorHandling, genmPrefDataType.pldtInteger, genmActionErrorHandlingOptions.Prompt, genmFTOPrefCategory.pfcError)

        ' All six path preferences start at the path from GetDefaultPrefsPath. When no row is
        ' stored, ReadAllPrefs replaces the first five with the base directory, but
        ' fdcfgReportFilesPath keeps this default.
        AddFTOPref(genmFTO.fdcfgAHKScriptPath, genmPrefDataType.pldtString, strDefaultFTOPrefPath, genmFTOPrefCategory.pfcFTOPaths)
        AddFTOPref(genmFTO.fdcfgDBFScriptPath, genmPrefDataType.pldtString, strDefaultFTOPrefPath, genmFTOPrefCategory.pfcFTOPaths)
        AddFTOPref(genmFTO.fdcfgImageFilesPath, genmPrefDataType.pldtString, strDefaultFTOPrefPath, genmFTOPrefCategory.pfcFTOPaths)
        AddFTOPref(genmFTO.fdcfgTextFilesPath, genmPrefDataType.pldtString, strDefaultFTOPrefPath, genmFTOPrefCategory.pfcFTOPaths)
        AddFTOPref(genmFTO.fdcfgSoundFilesPath, genmPrefDataType.pldtString, strDefaultFTOPrefPath, genmFTOPrefCategory.pfcFTOPaths)
        AddFTOPref(genmFTO.fdcfgReportFilesPath, genmPrefDataType.pldtString, strDefaultFTOPrefPath, genmFTOPrefCategory.pfcFTOPaths)

        AddFTOPref(genmFTO.fdcfgShowStatusBar, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcFTOView)
        AddFTOPref(genmFTO.fdcfgShowGridLines, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcFTOView)
        AddFTOPref(genmFTO.fdcfgViewCenterView, genmPrefDataType.pldtInteger, genmViewCenterView.vcvCenter, genmFTOPrefCategory.pfcFTOView)
        AddFTOPref(genmFTO.fdcfgStayOnTop, genmPrefDataType.pldtInteger, genmStayOnTopPreference.sotAlways, genmFTOPrefCategory.pfcFTOView)
        ' The maximum is stored as a preference only; the nested list's MaxPrefHistoryCount is not
        ' set from it anywhere in this class.
        AddFTOPref(genmFTO.fdcfgMaximumRecentDocs, genmPrefDataType.pldtInteger, 15, genmFTOPrefCategory.pfcFTOView)

        ' Created here, between the view and logging groups; ReadAllPrefs clears and fills it for
        ' FTO and FTX.
        mobjRecentDocs = New CPrefs

        AddFTOPref(genmFTO.fdcfgLogDocActions, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcFTOLogging)
        AddFTOPref(genmFTO.fdcfgLogMasterActions, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcFTOLogging)

        AddFTOPref(genmFTO.fdcfgConfirmOnApp, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcFTOOperational)
        AddFTOPref(genmFTO.fdcfgConfirmOnDate, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcFTOOperational)
        AddFTOPref(genmFTO.fdcfgDelayWaitTime, genmPrefDataType.pldtInteger, 0, genmFTOPrefCategory.pfcFTOOperational)
        AddFTOPref(genmFTO.fdcfgConfirmOnExit, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcFTOOperational)
        AddFTOPref(genmFTO.fdcfgConfirmOnDelete, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcFTOOperational)

        AddFTOPref(genmFTO.fdcfgShowSelector, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcFTOSelector)
        AddFTOPref(genmFTO.fdcfgSelectorDelay, genmPrefDataType.pldtDouble, 0.5, genmFTOPrefCategory.pfcFTOSelector)
        AddFTOPref(genmFTO.fdcfgSelectorIcon, genmPrefDataType.pldtInteger, genmSelectorIcon.sicCrosshair, genmFTOPrefCategory.pfcFTOSelector)

        AddFTOPref(genmFTO.fdcfgTiming, genmPrefDataType.pldtInteger, genmTiming.tmgNormal, genmFTOPrefCategory.pfcFTOTiming)
        AddFTOPref(genmFTO.fdcfgTimingMultiplier, genmPrefDataType.pldtInteger, 1, genmFTOPrefCategory.pfcFTOTiming)

        AddFTOPref(genmFTO.fdcfgDefaultTaskVersion, genmPrefDataType.pldtString, 1, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultBoxColor, genmPrefDataType.pldtInteger, genmBoxColor.bclRed, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultBoxDisplayTime, genmPrefDataType.pldtDouble, 1.0, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultBoxDisplayTimeType, genmPrefDataType.pldtInteger, genmBoxDisplayTimeType.bdtSeconds, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultBoxThickness, genmPrefDataType.pldtInteger, genmBoxThickness.bthMedium, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultBoxTransparency, genmPrefDataType.pldtInteger, genmBoxTransparency.btrNone, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultAppActionType, genmPrefDataType.pldtInteger, 0, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultClearFieldClearType, genmPrefDataType.pldtInteger, genmClearFieldClearType.cfcClearAll, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultClearFieldTargetRecord, genmPrefDataType.pldtInteger, genmClearFieldTargetRecord.cfrCurrentRecord, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultClearFieldStartNumber, genmPrefDataType.pldtInteger, 1, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultClearFieldEndNumber, genmPrefDataType.pldtInteger, 1, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultClearVariableClearType, genmPrefDataType.pldtInteger, genmClearVariableClearType.cvtClearValue, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultClickHoldButton, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultClickType, genmPrefDataType.pldtInteger, genmClickActionClickType.catSingleClick, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultClipboardIncludeText, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultClipboardAppend, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgCloseAppSaveChangesOnClose, genmPrefDataType.pldtInteger, genmCloseAppSaveOptions.csoPrompt, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultCloseAppWaitForExit, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultCloseAppCloseAllInstances, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultCompanionScriptImageType, genmPrefDataType.pldtInteger, genmTargetImageType.itgBig, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultCompanionScriptMaximized, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFlipImageAfterTargeting, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultCompareMatchCase, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultCompareCaseAdjustment, genmPrefDataType.pldtInteger, genmCaseAdjustment.pcaUpperCase, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultCompareWholeWord, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultCompareTrim, genmPrefDataType.pldtInteger, genmTrim.trmTrimBoth, genmFTOPrefCategory.pfcActionDefaults)

        ' Each file action (copy, delete, move, file-exists, rename, list, zip, read) gets a block
        ' with the same layout. Include flags default to False and filter flags to True. The
        ' operators default to dopInRange and fopEqualTo, followed by begin and end dates and a
        ' day count stored as the string "0".
        AddFTOPref(genmFTO.fdcfgIncludeCopyFilesCreated, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeCopyFilesFilename, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeCopyFilesLastModified, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeCopyFilesSize, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeCopyFilesSourcePath, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeCopyFilesDestinationPath, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeCopyFilesAttributes, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeCopyFilesExtension, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeCopyFilesFilterCreated, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeCopyFilesFilterLastModified, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeCopyFilesFilterSize, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeCopyFilesFilterAge, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeCopyFilesFilterName, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeCopyFilesSubfolders, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeCopyFilesHiddenFiles, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeCopyFilesSystemFiles, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultDateOperatorCopyFiles, genmPrefDataType.pldtInteger, genmDateOperator.dopInRange, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFileAgeOperatorCopyFiles, genmPrefDataType.pldtInteger, genmDateOperator.dopInRange, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFileSizeOperatorCopyFiles, genmPrefDataType.pldtInteger, genmFileSizeOperator.fopEqualTo, genmFTOPrefCategory.pfcActionDefaults)
        ' Date.Now is evaluated once, when this method runs, and stored as the default.
        ' RestoreDefaultValues later sets these dates back to that moment, not to the current
        ' time.
        AddFTOPref(genmFTO.fdcfgDefaultBeginDateValueCopyFiles, genmPrefDataType.pldtDate, Date.Now, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultEndDateValueCopyFiles, genmPrefDataType.pldtDate, Date.Now, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultNumberOfDaysValueCopyFiles, genmPrefDataType.pldtString, "0", genmFTOPrefCategory.pfcActionDefaults)

        ' Delete files follows the copy layout without a DestinationPath include flag.
        AddFTOPref(genmFTO.fdcfgIncludeDeleteFilesCreated, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeDeleteFilesFilename, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeDeleteFilesLastModified, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeDeleteFilesSize, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeDeleteFilesSourcePath, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeDeleteFilesAttributes, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeDeleteFilesExtension, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeDeleteFilesFilterCreated, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeDeleteFilesFilterLastModified, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeDeleteFilesFilterSize, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeDeleteFilesFilterAge, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeDeleteFilesFilterName, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeDeleteFilesSubfolders, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeDeleteFilesHiddenFiles, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeDeleteFilesSystemFiles, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultDateOperatorDeleteFiles, genmPrefDataType.pldtInteger, genmDateOperator.dopInRange, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFileAgeOperatorDeleteFiles, genmPrefDataType.pldtInteger, genmDateOperator.dopInRange, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFileSizeOperatorDeleteFiles, genmPrefDataType.pldtInteger, genmFileSizeOperator.fopEqualTo, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultBeginDateValueDeleteFiles, genmPrefDataType.pldtDate, Date.Now, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultEndDateValueDeleteFiles, genmPrefDataType.pldtDate, Date.Now, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultNumberOfDaysValueDeleteFiles, genmPrefDataType.pldtString, "0", genmFTOPrefCategory.pfcActionDefaults)

        ' Count and delay defaults; the delay lengths are Doubles, so ReadPrefValue returns them
        ' through CDbl.
        AddFTOPref(genmFTO.fdcfgDefaultCountStartNumber, genmPrefDataType.pldtInteger, 1, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultDelayLength, genmPrefDataType.pldtDouble, 0.5, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultDelayRandomPercent, genmPrefDataType.pldtInteger, 100, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultDelayRandomLength, genmPrefDataType.pldtDouble, 0.5, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultDelayUnitsOfTime, genmPrefDataType.pldtInteger, genmDelayUnitsOfTime.dutSeconds, genmFTOPrefCategory.pfcActionDefaults)

        ' Move files uses the full copy layout, including DestinationPath.
        AddFTOPref(genmFTO.fdcfgIncludeMoveFilesCreated, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeMoveFilesFilename, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeMoveFilesLastModified, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeMoveFilesSize, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeMoveFilesSourcePath, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeMoveFilesDestinationPath, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeMoveFilesAttributes, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeMoveFilesExtension, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeMoveFilesFilterCreated, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeMoveFilesFilterLastModified, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeMoveFilesFilterSize, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeMoveFilesFilterAge, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeMoveFilesFilterName, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeMoveFilesSubfolders, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeMoveFilesHiddenFiles, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeMoveFilesSystemFiles, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultDateOperatorMoveFiles, genmPrefDataType.pldtInteger, genmDateOperator.dopInRange, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFileAgeOperatorMoveFiles, genmPrefDataType.pldtInteger, genmDateOperator.dopInRange, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFileSizeOperatorMoveFiles, genmPrefDataType.pldtInteger, genmFileSizeOperator.fopEqualTo, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultBeginDateValueMoveFiles, genmPrefDataType.pldtDate, Date.Now, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultEndDateValueMoveFiles, genmPrefDataType.pldtDate, Date.Now, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultNumberOfDaysValueMoveFiles, genmPrefDataType.pldtString, "0", genmFTOPrefCategory.pfcActionDefaults)

        ' File-exists follows the layout without a DestinationPath include flag.
        AddFTOPref(genmFTO.fdcfgIncludeFileExistsCreated, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeFileExistsFilename, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeFileExistsLastModified, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeFileExistsSize, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeFileExistsSourcePath, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeFileExistsAttributes, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeFileExistsExtension, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeFileExistsFilterCreated, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeFileExistsFilterLastModified, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeFileExistsFilterSize, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeFileExistsFilterAge, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeFileExistsFilterName, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeFileExistsSubfolders, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeFileExistsHiddenFiles, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeFileExistsSystemFiles, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultDateOperatorFileExists, genmPrefDataType.pldtInteger, genmDateOperator.dopInRange, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFileAgeOperatorFileExists, genmPrefDataType.pldtInteger, genmDateOperator.dopInRange, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFileSizeOperatorFileExists, genmPrefDataType.pldtInteger, genmFileSizeOperator.fopEqualTo, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultBeginDateValueFileExists, genmPrefDataType.pldtDate, Date.Now, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultEndDateValueFileExists, genmPrefDataType.pldtDate, Date.Now, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultNumberOfDaysValueFileExists, genmPrefDataType.pldtString, "0", genmFTOPrefCategory.pfcActionDefaults)

        AddFTOPref(genmFTO.fdcfgDefaultGeneralRecipient, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultGeneralSubject, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFormatText, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFormatTextFiles, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultGeneralCC, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFormatImages, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultGeneralBCC, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcActionDefaults)
        ' Priority and format are String preferences whose defaults are enum members; the value is
        ' converted to String when SetValue applies the data type.
        AddFTOPref(genmFTO.fdcfgDefaultGeneralPriority, genmPrefDataType.pldtString, genmEmailActionPriority.ParEmailActionPriorityNormal, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultGeneralFormat, genmPrefDataType.pldtString, genmEmailActionFormat.pfmtText, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgFTOClickNeedsFlip, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgFTOClickFlipDirection, genmPrefDataType.pldtInteger, 0, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgFTOClickFlipDegrees, genmPrefDataType.pldtInteger, 3, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFlipImageType, genmPrefDataType.pldtInteger, genmFlipImageType.fitVertical, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultGoToRecRecord, genmPrefDataType.pldtInteger, genmGoToRecRecord.rrbToBeginning, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultGoToRecLastPosition, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultGoToRecSkipRec, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultGoToRecRecPosition, genmPrefDataType.pldtInteger, genmGoToRecSkipRecOptions.srtFirst, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultJoinImagesBehaviorType, genmPrefDataType.pldtInteger, genmJoinImagesType.btyCopy, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultJoinImagesNumLines, genmPrefDataType.pldtInteger, 0, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultJoinImagesIsSpecifiedLine, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultJoinImagesSpecifiedLine, genmPrefDataType.pldtString, "Auto", genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultJoinImagesToClipboard, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultJoinImagesToSeparateImages, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultGoToRecSpecificRecord, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultLaunchMaximized, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultLoopType, genmPrefDataType.pldtInteger, genmLoopType.lptRecords, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultLoopStartAt, genmPrefDataType.pldtInteger, genmLoopStartAt.lsaFirstRecord, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultLoopEndAt, genmPrefDataType.pldtInteger, genmLoopEndAt.leaLastRecord, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultTargetNumberRepetitions, genmPrefDataType.pldtInteger, genmTargetRecord.First, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultTargetStartNumber, genmPrefDataType.pldtInteger, 1, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultTargetHoursMinutes, genmPrefDataType.pldtInteger, 1, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultTargetHoursTotal, genmPrefDataType.pldtInteger, 1, genmFTOPrefCategory.pfcActionDefaults)

        ' Rename files uses the full layout, including DestinationPath.
        AddFTOPref(genmFTO.fdcfgIncludeRenameFilesCreated, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeRenameFilesFilename, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeRenameFilesLastModified, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeRenameFilesSize, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeRenameFilesSourcePath, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeRenameFilesDestinationPath, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeRenameFilesAttributes, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeRenameFilesExtension, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeRenameFilesFilterCreated, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeRenameFilesFilterLastModified, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeRenameFilesFilterSize, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeRenameFilesFilterAge, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeRenameFilesFilterName, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeRenameFilesSubfolders, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeRenameFilesHiddenFiles, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeRenameFilesSystemFiles, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultDateOperatorRenameFiles, genmPrefDataType.pldtInteger, genmDateOperator.dopInRange, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFileAgeOperatorRenameFiles, genmPrefDataType.pldtInteger, genmDateOperator.dopInRange, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFileSizeOperatorRenameFiles, genmPrefDataType.pldtInteger, genmFileSizeOperator.fopEqualTo, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultBeginDateValueRenameFiles, genmPrefDataType.pldtDate, Date.Now, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultEndDateValueRenameFiles, genmPrefDataType.pldtDate, Date.Now, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultNumberOfDaysValueRenameFiles, genmPrefDataType.pldtString, "0", genmFTOPrefCategory.pfcActionDefaults)

        ' List files follows the layout without a DestinationPath include flag.
        AddFTOPref(genmFTO.fdcfgIncludeListFilesCreated, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeListFilesFilename, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeListFilesLastModified, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeListFilesSize, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeListFilesSourcePath, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeListFilesAttributes, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeListFilesExtension, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeListFilesFilterCreated, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeListFilesFilterLastModified, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeListFilesFilterSize, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeListFilesFilterAge, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeListFilesFilterName, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeListFilesSubfolders, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeListFilesHiddenFiles, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeListFilesSystemFiles, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultDateOperatorListFiles, genmPrefDataType.pldtInteger, genmDateOperator.dopInRange, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFileAgeOperatorListFiles, genmPrefDataType.pldtInteger, genmDateOperator.dopInRange, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFileSizeOperatorListFiles, genmPrefDataType.pldtInteger, genmFileSizeOperator.fopEqualTo, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultBeginDateValueListFiles, genmPrefDataType.pldtDate, Date.Now, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultEndDateValueListFiles, genmPrefDataType.pldtDate, Date.Now, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultNumberOfDaysValueListFiles, genmPrefDataType.pldtString, "0", genmFTOPrefCategory.pfcActionDefaults)

        AddFTOPref(genmFTO.fdcfgDefaultMoveHighlightVertical, genmPrefDataType.pldtInteger, genmMoveHighlight.mhlDown, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultMoveHighlightHorizontal, genmPrefDataType.pldtInteger, genmMoveHighlight.mhlDown, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultMoveToWindowHorizontalLocation, genmPrefDataType.pldtInteger, genmMoveWindowLocation.mwlLeft, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultMoveToWindowIncludeTitleBar, genmPrefDataType.pldtInteger, 0, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultMoveToWindowRestoreSize, genmPrefDataType.pldtInteger, 0, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultMoveToWindowMovePartialOffscreen, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultMuteUnmuteSoundType, genmPrefDataType.pldtInteger, genmMuteUnmuteType.MuteSound, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultNavigateWebType, genmPrefDataType.pldtInteger, genmNavigateWebType.NavigateDocExisting, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultPadImageType, genmPrefDataType.pldtInteger, genmPadImageType.NinetyDegrees, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultPadImageColor, genmPrefDataType.pldtInteger, genmPadImageColor.Black, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultPadImageCustomColorAlpha, genmPrefDataType.pldtInteger, 0, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultPadImageCustomColorBlue, genmPrefDataType.pldtInteger, 0, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultPadImageCustomColorGreen, genmPrefDataType.pldtInteger, 0, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultPadImageCustomColorRed, genmPrefDataType.pldtInteger, 0, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultPadImagePixels, genmPrefDataType.pldtInteger, 0, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultPixelExistsColorType, genmPrefDataType.pldtInteger, genmPixelExistsColorType.pctSimilar, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultPixelExistsColorPercentageSimilar, genmPrefDataType.pldtInteger, 75, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultPixelExistsRectangle, genmPrefDataType.pldtInteger, genmPixelExistsAnchor.canTopLeft, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultSounds, genmPrefDataType.pldtInteger, genmSounds.SndConnected, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultSoundLoop, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultReportTypeBehavior, genmPrefDataType.pldtInteger, genmReportType.rtySilent, genmFTOPrefCategory.pfcActionDefaults)

        ' Zip files uses the full layout, including DestinationPath.
        AddFTOPref(genmFTO.fdcfgIncludeZipFilesCreated, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeZipFilesFilename, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeZipFilesLastModified, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeZipFilesSize, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeZipFilesSourcePath, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeZipFilesDestinationPath, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeZipFilesAttributes, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeZipFilesExtension, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeZipFilesFilterCreated, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeZipFilesFilterLastModified, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeZipFilesFilterSize, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeZipFilesFilterAge, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeZipFilesFilterName, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeZipFilesSubfolders, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeZipFilesHiddenFiles, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeZipFilesSystemFiles, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultDateOperatorZipFiles, genmPrefDataType.pldtInteger, genmDateOperator.dopInRange, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFileAgeOperatorZipFiles, genmPrefDataType.pldtInteger, genmDateOperator.dopInRange, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFileSizeOperatorZipFiles, genmPrefDataType.pldtInteger, genmFileSizeOperator.fopEqualTo, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultBeginDateValueZipFiles, genmPrefDataType.pldtDate, Date.Now, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultEndDateValueZipFiles, genmPrefDataType.pldtDate, Date.Now, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultNumberOfDaysValueZipFiles, genmPrefDataType.pldtString, "0", genmFTOPrefCategory.pfcActionDefaults)

        ' Read files follows the layout without a DestinationPath include flag.
        AddFTOPref(genmFTO.fdcfgIncludeReadFilesCreated, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeReadFilesFilename, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeReadFilesLastModified, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeReadFilesSize, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeReadFilesSourcePath, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeReadFilesAttributes, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeReadFilesExtension, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeReadFilesFilterCreated, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeReadFilesFilterLastModified, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeReadFilesFilterSize, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeReadFilesFilterAge, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeReadFilesFilterName, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeReadFilesSubfolders, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeReadFilesHiddenFiles, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeReadFilesSystemFiles, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultDateOperatorReadFiles, genmPrefDataType.pldtInteger, genmDateOperator.dopInRange, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFileAgeOperatorReadFiles, genmPrefDataType.pldtInteger, genmDateOperator.dopInRange, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultFileSizeOperatorReadFiles, genmPrefDataType.pldtInteger, genmFileSizeOperator.fopEqualTo, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultBeginDateValueReadFiles, genmPrefDataType.pldtDate, Date.Now, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultEndDateValueReadFiles, genmPrefDataType.pldtDate, Date.Now, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultNumberOfDaysValueReadFiles, genmPrefDataType.pldtString, "0", genmFTOPrefCategory.pfcActionDefaults)

        AddFTOPref(genmFTO.fdcfgDefaultResizeImageType, genmPrefDataType.pldtInteger, genmResizeImageType.rsiPercentage, genmFTOPrefCategory.pfcActionDefaults)
        ' The width, height and rotation percentages are Short preferences, so ReadPrefValue
        ' returns them through CShort.
        AddFTOPref(genmFTO.fdcfgDefaultResizeImageWidthPercentage, genmPrefDataType.pldtShort, 100, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultResizeImageHeightPercentage, genmPrefDataType.pldtShort, 100, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultResizeImageBackgroundColor, genmPrefDataType.pldtInteger, genmPadImageColor.Black, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultResizeWindowSize, genmPrefDataType.pldtInteger, genmResizeWindowSize.rswRestoreCurrentSize, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultResizeWindowPixelWidth, genmPrefDataType.pldtInteger, 300, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultResizeWindowPixelHeight, genmPrefDataType.pldtInteger, 300, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultRotateImageType, genmPrefDataType.pldtInteger, genmRotateImageType.ria90Degrees, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultRotateImageDegrees, genmPrefDataType.pldtShort, 0, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeScreenshotCursorVisible, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultSaveImageType, genmPrefDataType.pldtInteger, genmTargetImageType.itgBig, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultSaveImageOverwrite, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultSetVariableClearFirst, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultSpeakText, genmPrefDataType.pldtString, "First Item", genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultSendKeysFormatText, genmPrefDataType.pldtInteger, genmCaseAdjustment.pcaNone, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultSendKeysTrim, genmPrefDataType.pldtInteger, genmTrim.trmNoTrim, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultSendKeysBehavior, genmPrefDataType.pldtInteger, genmSendBehavior.actNoBehavior, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultSendKeysFormatKeyboard, genmPrefDataType.pldtInteger, genmSendKeyboard.USEnglish, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultSendKeysKeyboard, genmPrefDataType.pldtInteger, genmSendKeyboardOverride.UseFormat, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultSendKeysKeepClipboard, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeKeyboardInputSendKeysKeepText, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgIncludeKeyboardInputSendKeysKeepKeyboard, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultSendResponseSound, genmPrefDataType.pldtString, "NONE", genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultSplitImageColumns, genmPrefDataType.pldtInteger, 1, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultSplitImageRows, genmPrefDataType.pldtInteger, 1, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultSplitImageToClipboard, genmPrefDataType.pldtBoolean, 1, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultStopTaskMsgType, genmPrefDataType.pldtInteger, genmStopTaskMsgType.stkNotify, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultTargetMouseButton, genmPrefDataType.pldtInteger, genmMouseButton.mbuLeft, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultTargetMouseClickType, genmPrefDataType.pldtInteger, 1, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultTargetMouseHoldTime, genmPrefDataType.pldtInteger, 10, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultTargetMouseSpeed, genmPrefDataType.pldtInteger, 50, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultTrimImageBasedOn, genmPrefDataType.pldtInteger, genmTrimImageBasedOnType.itby100Pct, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultTrimImageTop, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultTrimImageBottom, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultTrimImageLeft, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultTrimImageRight, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultPhoneCarrier, genmPrefDataType.pldtInteger, genmPhoneCarrier.pcaVerizon, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultPhoneAreaCode, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultPhoneExchange, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultUpdateTargetRecord, genmPrefDataType.pldtInteger, genmTargetRecord.First, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultUpdateStartNumber, genmPrefDataType.pldtInteger, 1, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultUpdateEndNumber, genmPrefDataType.pldtInteger, 1, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultUpdateIncrement, genmPrefDataType.pldtInteger, 1, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultWaitForCursorWaitType, genmPrefDataType.pldtInteger, genmWaitForCursorWaitType.wctUntilNormal, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultWaitForTargetWaitType, genmPrefDataType.pldtInteger, genmWaitForTargetWaitType.WaitForDisabled, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultGoToBrowserZoom, genmPrefDataType.pldtInteger, genmZoomBrowser.zbrtAuto, genmFTOPrefCategory.pfcActionDefaults)
        AddFTOPref(genmFTO.fdcfgDefaultGoToBrowserZoomPercentage, genmPrefDataType.pldtInteger, 100, genmFTOPrefCategory.pfcActionDefaults)
        AddFoxtrotFTOPrefs()
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Registers the three FTX preferences without a category. Both folder preferences default to
    ''' the same folder assigned just below.
    ''' </summary>
    Public Sub SetupFTXPrefs()

        '> Create the necessary FTXPrefs in the collection
        '> *** Default Value is set independently by the user (invidually)

        Dim strFTOMacrosFolderPath As String

        On Error GoTo database_error

        '> Common folder shared by all users
        strFTOMacrosFolderPath = "C:\ProgramData\Foxtrot Suite"

        AddFTXPref(genmFTX.fdcfgNotifyUpdates, genmPrefDataType.pldtBoolean, False)
        AddFTXPref(genmFTX.fdcfgCoreMacroPath, genmPrefDataType.pldtString, strFTOMacrosFolderPath)    ' FTX - Macros Folder
        AddFTXPref(genmFTX.fdcfgControlsPath, genmPrefDataType.pldtString, strFTOMacrosFolderPath)        ' FTX - Controls Folder
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Registers the LE preferences and creates the four nested LE collections. It must run before
    ''' ReadAllPrefs, LE_Add*, LE_Read* or LE_Write* on an LE or FTX instance, because those methods
    ''' use the collections created here.
    ''' </summary>
    Public Sub SetupLEPrefs()

        '> Create the necessary LEPrefs in the collection
        '> *** Default Value is set independently by the user (invidually)

        Dim strNoActionPath As String

        On Error GoTo database_error

        strNoActionPath = ""

        ' The five paths start empty here. ReadAllPrefs gives each the base directory when the
        ' database holds no value for it.
        AddLEPref(genmLE.pleWorkingPath, genmPrefDataType.pldtString, strNoActionPath)
        AddLEPref(genmLE.pleOpenPath, genmPrefDataType.pldtString, strNoActionPath)
        AddLEPref(genmLE.pleSavePath, genmPrefDataType.pldtString, strNoActionPath)
        AddLEPref(genmLE.plePrintPath, genmPrefDataType.pldtString, strNoActionPath)
        AddLEPref(genmLE.pleExportPath, genmPrefDataType.pldtString, strNoActionPath)

        AddLEPref(genmLE.pleEmulatorCount, genmPrefDataType.pldtInteger, 2)
        AddLEPref(genmLE.pleEmulatorCountTitle, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleDockOnClose, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleKeyMappingIndex, genmPrefDataType.pldtBoolean, True)

        ' The filter and text-string lists are created here. Running SetupLEPrefs again replaces
        ' them with empty ones, and likewise the toolbar and emulator-key collections below.
        mobjDatabaseFilters = New CPrefs
        mobjTextStrings = New CPrefs

        ' Each text area (toolbar, database filter, message, text string, database name) gets a
        ' font name, a size of 10, and bold and italic flags that default to False.
        AddLEPref(genmLE.pleToolbarTextFont, genmPrefDataType.pldtString, "Courier New")
        AddLEPref(genmLE.pleToolbarTextSize, genmPrefDataType.pldtInteger, 10)
        AddLEPref(genmLE.pleToolbarTextBold, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleToolbarTextItalic, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleDatabaseFilterFont, genmPrefDataType.pldtString, "Courier New")
        AddLEPref(genmLE.pleDatabaseFilterTextSize, genmPrefDataType.pldtInteger, 10)
        AddLEPref(genmLE.pleDatabaseFilterTextBold, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleDatabaseFilterTextItalic, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleMessageTextFont, genmPrefDataType.pldtString, "Courier New")
        AddLEPref(genmLE.pleMessageTextSize, genmPrefDataType.pldtInteger, 10)
        AddLEPref(genmLE.pleMessageTextBold, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleMessageTextItalic, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleTextStringFont, genmPrefDataType.pldtString, "Courier New")
        AddLEPref(genmLE.pleTextStringTextSize, genmPrefDataType.pldtInteger, 10)
        AddLEPref(genmLE.pleTextStringTextBold, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleTextStringTextItalic, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleDatabaseNameFont, genmPrefDataType.pldtString, "Courier New")
        AddLEPref(genmLE.pleDatabaseNameTextSize, genmPrefDataType.pldtInteger, 10)
        AddLEPref(genmLE.pleDatabaseNameTextBold, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleDatabaseNameTextItalic, genmPrefDataType.pldtBoolean, False)

        ' Toolbars are filled by LE_ReadToolbarPrefs; the three default toolbar preferences that
        ' follow are ordinary single values at index 0.
        mobjLEToolbars = New CLEToolbars

        AddLEPref(genmLE.pleDefaultToolbarPosition, genmPrefDataType.pldtInteger, 99)
        AddLEPref(genmLE.pleDefaultStartsNewToolbarRow, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleDefaultSystemToolbar, genmPrefDataType.pldtBoolean, False)

        ' Emulator keys are filled by LE_ReadEmulatorKeyPrefs.
        mobjEmulKeys = New CEmulatorKeys

        ' Key delays and intervals are Doubles, while timeouts and counts are Integers;
        ' ReadPrefValue converts stored text back with the matching function.
        AddLEPref(genmLE.pleHandheldEnabled, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleHandheldTimeout, genmPrefDataType.pldtInteger, 15)
        AddLEPref(genmLE.pleHandheldBeepOnScan, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleHandheldKeyDelay, genmPrefDataType.pldtDouble, 3)
        AddLEPref(genmLE.pleHandheldKeyInterval, genmPrefDataType.pldtDouble, 0.5)
        AddLEPref(genmLE.pleHandheldShowCursor, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleDesktopEnabled, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleDesktopKeyDelay, genmPrefDataType.pldtDouble, 3)
        AddLEPref(genmLE.pleDesktopKeyInterval, genmPrefDataType.pldtDouble, 0.5)
        AddLEPref(genmLE.pleDesktopShowCursor, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleEmulatorEnabled, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleEmulatorKeyDelay, genmPrefDataType.pldtDouble, 3)
        AddLEPref(genmLE.pleDateFormatIndex, genmPrefDataType.pldtInteger, 0)
        AddLEPref(genmLE.pleDateSeparator, genmPrefDataType.pldtString, "/")
        AddLEPref(genmLE.pleDefaultDate, genmPrefDataType.pldtString, "01/01/1950")
        AddLEPref(genmLE.pleMouseWheelEnabled, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleMouseWheelPresent, genmPrefDataType.pldtInteger, 1)
        AddLEPref(genmLE.pleMouseWheelPickup, genmPrefDataType.pldtInteger, 0)
        AddLEPref(genmLE.pleMouseWheelInterval, genmPrefDataType.pldtDouble, 0.5)
        AddLEPref(genmLE.pleMouseWheelInvert, genmPrefDataType.pldtBoolean, False)

        AddLEPref(genmLE.pleAutoStartEmulator, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleAutoCloseEmulator, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleConnectOnStart, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleSyncSwitchTo, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleSyncSwitchBack, genmPrefDataType.pldtBoolean, True)
        ' Window position and size start at 0 and are ordinary single values at index 0.
        AddLEPref(genmLE.pleWindowLeft, genmPrefDataType.pldtInteger, 0)
        AddLEPref(genmLE.pleWindowTop, genmPrefDataType.pldtInteger, 0)
        AddLEPref(genmLE.pleWindowWidth, genmPrefDataType.pldtInteger, 0)
        AddLEPref(genmLE.pleWindowHeight, genmPrefDataType.pldtInteger, 0)

        AddLEPref(genmLE.pleMessageStyle, genmPrefDataType.pldtInteger, 0)
        AddLEPref(genmLE.pleMessageDisplaySeconds, genmPrefDataType.pldtInteger, 5)
        AddLEPref(genmLE.pleMessageFadeSeconds, genmPrefDataType.pldtDouble, 2)
        AddLEPref(genmLE.pleMessagePosition, genmPrefDataType.pldtInteger, 0)
        AddLEPref(genmLE.pleMessageShowIcon, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleMessagePlaySound, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleMessageTopMost, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleMessageRequireClick, genmPrefDataType.pldtBoolean, False)
        AddLEPref(genmLE.pleMessageShowTitle, genmPrefDataType.pldtBoolean, True)

        AddLEPref(genmLE.pleShowMessageEmulatorAutoStart, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleShowMessageEmulatorAutoClose, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleShowMessageEmulatorConnected, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleShowMessageSyncedSwitchTo, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleShowMessageSyncedSwitchBack, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleShowMessageDatabaseOpen, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleShowMessageDatabaseFilter, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleShowMessageDatabaseSearch, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleShowMessageDatabaseSearchInProgress, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleShowMessageDatabaseSearchNextRecord, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleShowMessageDatabaseFindFirstRecord, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleShowMessageDatabaseGotoNumber, genmPrefDataType.pldtBoolean, True)
        AddLEPref(genmLE.pleShowMessageDatabaseAddNew, genmPrefDataType.pldtBoolean, True)
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Registers one preference at PrefIndex 0, using the given default both as the current value
    ''' and as DefaultValue; the category stays 0 and the item is appended.
    ''' </summary>
    Private Sub AddFTACPref(venmPrefType As genmFTAC, venmPrefDataType As genmPrefDataType, varDefaultValue As Object)

        '> Add a blank FTACPref item to the collection
        '> *** Default Value is set independently by the user (invidually)

        On Error GoTo database_error

        AddPref_DETAILED(venmPrefType, venmPrefDataType, varDefaultValue, varDefaultValue)
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Same registration as AddFTACPref, typed for genmFTAT members.
    ''' </summary>
    Private Sub AddFTATPref(venmPrefType As genmFTAT, venmPrefDataType As genmPrefDataType, varDefaultValue As Object)

        '> Add a blank FTATPref item to the collection
        '> *** Default Value is set independently by the user (invidually)

        On Error GoTo database_error

        AddPref_DETAILED(venmPrefType, venmPrefDataType, varDefaultValue, varDefaultValue)
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Registers one preference at PrefIndex 0 and passes the category in the tenth argument. The
    ''' other optional arguments keep their defaults: no instant save, no parent, appended at the
    ''' end.
    ''' </summary>
    Private Sub AddFTOPref(venmPrefType As genmFTO, venmPrefDataType As genmPrefDataType, varDefaultValue As Object, venmPrefCategory As genmFTOPrefCategory)

        '> Add a blank FTOPref item to the collection
        '> *** Default Value is set independently by the user (invidually)

        On Error GoTo database_error

        AddPref_DETAILED(venmPrefType, venmPrefDataType, varDefaultValue, varDefaultValue, , , , , , venmPrefCategory)
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Same registration as AddFTACPref, typed for genmFTX members.
    ''' </summary>
    Private Sub AddFTXPref(venmPrefType As genmFTX, venmPrefDataType As genmPrefDataType, varDefaultValue As Object)

        '> Add a blank FTXPref item to the collection
        '> *** Default Value is set independently by the user (invidually)

        On Error GoTo database_error

        AddPref_DETAILED(venmPrefType, venmPrefDataType, varDefaultValue, varDefaultValue)
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Same registration as AddFTACPref, typed for genmLE members; every LE preference therefore
    ''' has category 0.
    ''' </summary>
    Private Sub AddLEPref(venmPrefType As genmLE, venmPrefDataType As genmPrefDataType, varDefaultValue As Object)

        '> Add a blank LEPref item to the collection
        '> *** Default Value is set independently by the user (invidually)

        On Error GoTo database_error

        AddPref_DETAILED(venmPrefType, venmPrefDataType, varDefaultValue, varDefaultValue)
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Creates or updates the item for a type and PrefIndex pair. If one exists, only its value and
    ''' parent columns change; otherwise a new CPref is built with all the given details and added.
    ''' Reads from the database use this to overwrite the items registered by the Setup methods.
    ''' </summary>
    Public Sub AddPref_DETAILED(venmPrefType As Integer, venmPrefDataType As Integer, varValue As Object, Optional varDefaultValue As Object = "", Optional blnInstantSave As Boolean = False, Optional intPrefIndex As Integer = 0, Optional venmParentPrefType As Integer = 0, Optional intParentPrefIndex As Integer = 0, Optional intInsertAfter As Integer = -1, Optional intPrefCategory As Integer = 0)

        '> Add a fully detailed item to the collection
        '> *** Default Value is NOT set independently by the user; it's part of the 'Add' overload

        Dim objPref As CPref
        Dim blnAlreadyExists As Boolean

        On Error GoTo database_error

        ' Matching ignores the parent columns, so two items with the same type and index but
        ' different parents cannot coexist in one collection; LE_WriteToolbarPrefs uses a separate
        ' collection per toolbar's buttons for this reason.
        objPref = PrefByType(venmPrefType, intPrefIndex)
        If Not (objPref Is Nothing) Then
            blnAlreadyExists = True
        Else
            blnAlreadyExists = False
            objPref = New CPref
            With objPref
                .PrefType = venmPrefType
                .PrefDataType = venmPrefDataType
                .PrefCategory = intPrefCategory
                .PrefIndex = intPrefIndex
                ' The default and InstantSave are set only when the item is created. An existing
                ' item keeps its original default and category even when different ones are
                ' passed.
                .SetDefaultValue(varDefaultValue, .PrefDataType)
                .InstantSave = blnInstantSave
            End With
        End If

        With objPref
            ' The value is applied with the item's own data type and without marking it dirty, so
            ' values loaded from the database are not written back by WriteAllPrefs(False).
            .SetValue(varValue, .PrefDataType, False)
            .ParentPrefType = venmParentPrefType
            .ParentPrefIndex = intParentPrefIndex
        End With

        If blnAlreadyExists = False Then
            ' -1 appends through the one-argument Add. Any other value, including 0 from
            ' FTO_AddRecentDoc, goes to the positional overload. Both then enforce the history
            ' limit.
            If intInsertAfter = -1 Then
                Me.Add(objPref)
            Else
                Add(objPref, intInsertAfter)
            End If
        End If
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Removes items from the last position until Count is within the limit. For example, with a
    ''' limit of 3 and 5 items, positions 5 and 4 are removed. A negative limit means none are
    ''' removed, and a limit of 0 empties the collection.
    ''' </summary>
    Private Sub EnforceMaxPrefHistoryCount()

        On Error GoTo database_error

        If mintMaxPrefHistoryCount < 0 Then Exit Sub

        Do While Count > mintMaxPrefHistoryCount
            RemoveAt(Count)
        Loop
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Relays the nested recent-documents list's event to listeners of this instance.
    ''' </summary>
    Private Sub mobjRecentDocs_RefreshRecentDocs() Handles mobjRecentDocs.RefreshRecentDocs

        '> Send notification the RECENT DOCS menu has changed
        On Error GoTo database_error

        RaiseEvent RefreshRecentDocs()
        Exit Sub

database_error:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

#End Region

#Region "Property Procedures"

    Public Overrides ReadOnly Property Count As Integer
        Get
            ' Exposes the base count unchanged.
            Return MyBase.Count
        End Get
    End Property

    ''' <summary>Determines whether the preferences are treated as FTO, LE, or FTX preferences.</summary>
    Public Property CurrentProduct As genmProduct
        Get
            CurrentProduct = mvenmCurrentProduct
        End Get
        Set(value As genmProduct)
            mvenmCurrentProduct = value
        End Set
    End Property

    ''' <summary>
    ''' Default property: returns Nothing for a position the base collection does not hold, instead
    ''' of raising an error.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(intPositionIndex As Integer) As CPref
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Item = MyBase.ItemByIndex(intPositionIndex)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Must be set before ReadAllPrefs, WriteAllPrefs or any method that opens the file itself.
    ''' </summary>
    Public Property FTConfigFile_FullPath As String

        Get
            FTConfigFile_FullPath = mstrFTConfigFile_FullPath
        End Get
        Set(value As String)
            mstrFTConfigFile_FullPath = value
        End Set

    End Property

    ''' <summary>FTConfiguration: A collection of the most recently used documents (FTO).</summary>
    Public ReadOnly Property FTO_RecentDocs As CPrefs

        Get
            FTO_RecentDocs = mobjRecentDocs
        End Get

    End Property

    ''' <summary>FTConfiguration: A collection of filter text strings for databases (LE).</summary>
    Public ReadOnly Property LE_DatabaseFilters As CPrefs

        Get
            LE_DatabaseFilters = mobjDatabaseFilters
        End Get

    End Property

    ''' <summary>FTConfiguration: A collection of emulator keys (LE).</summary>
    Public ReadOnly Property LE_EmulatorKeys As CEmulatorKeys

        Get
            LE_EmulatorKeys = mobjEmulKeys
        End Get

    End Property

    ''' <summary>FTConfiguration: A collection of custom text strings (LE).</summary>
    Public ReadOnly Property LE_TextStrings As CPrefs

        Get
            LE_TextStrings = mobjTextStrings
        End Get

    End Property

    ''' <summary>FTConfiguration: A collection of toolbars, and contained toolbar buttons (LE).</summary>
    Public ReadOnly Property LEToolbars As CLEToolbars

        Get
            LEToolbars = mobjLEToolbars
        End Get

    End Property

    ''' <summary>
    ''' Limits how many items the collection keeps, removing from the last position.
    ''' </summary>
    Public Property MaxPrefHistoryCount As Integer

        '> Property: The Maximum Number of Items to Retain in the History Collection

        Get
            MaxPrefHistoryCount = mintMaxPrefHistoryCount
        End Get
        Set(value As Integer)
            ' Any negative value is stored as -1 and removes nothing. A value of 0 or more is
            ' stored and applied at once; for example, setting 2 on a collection of 4 removes
            ' positions 4 and 3.
            If value < 0 Then
                mintMaxPrefHistoryCount = -1 '--- no limit
            Else
                mintMaxPrefHistoryCount = value
                Call EnforceMaxPrefHistoryCount()
            End If
        End Set
    End Property

    Public ReadOnly Property PrefByKey(intKey As Integer) As CPref

        Get
            ' The integer is turned into its string form, so PrefByKey(7) finds an item added with
            ' the key "7".
            PrefByKey = ItemByKey(CStr(intKey))
        End Get

    End Property

    Public ReadOnly Property PrefByPositionIndex(intPositionIndex As Integer) As CPref

        Get
            Dim oPref As CPref = Nothing

            Try
                ' A failed lookup raises inside the Try and is swallowed, so an out-of-range
                ' position gives Nothing.
                oPref = MyBase.ItemByIndex(intPositionIndex)
            Catch excep As Exception
            End Try

            Return oPref

        End Get

    End Property

    Public ReadOnly Property PrefByPrefIndex(intPrefIndex As Integer) As CPref

        Get
            Dim oPref As CPref : oPref = Nothing
            Dim oChildPref As CPref

            Try

                ' Linear scan that returns the first item with this PrefIndex, whatever its type.
                ' It suits lists such as recent documents, where every item shares one type; it
                ' gives Nothing when there is no match.
                For Each oChildPref In Me
                    If oChildPref.PrefIndex = intPrefIndex Then
                        oPref = oChildPref
                        Exit For
                    End If
                Next

            Catch excep As Exception
            End Try

            Return oPref

        End Get

    End Property

    Public ReadOnly Property PrefByType(venmPrefType As Integer, Optional intPrefIndex As Integer = 0) As CPref

        Get
            Dim oPref As CPref : oPref = Nothing
            Dim oChildPref As CPref

            Try

                For Each oChildPref In Me
                    ' Linear scan for the first item with both this type and this index. The
                    ' default index 0 matches the single-valued preferences registered by the
                    ' Setup methods, and Nothing is returned when there is no match.
                    If oChildPref.PrefType = venmPrefType And oChildPref.PrefIndex = intPrefIndex Then
                        oPref = oChildPref
                        Exit For
                    End If
                Next

            Catch excep As Exception
            End Try

            Return oPref

        End Get

    End Property

    ''' <summary>
    ''' Part of the key of every row read or written; set it before any database call, as the LE
    ''' writers do on their temporary collections.
    ''' </summary>
    Public Property ProfileID As Integer

        Get
            ProfileID = mintProfileID
        End Get
        Set(value As Integer)
            mintProfileID = value
        End Set

    End Property

#End Region

End Class
