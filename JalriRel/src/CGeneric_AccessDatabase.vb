Imports System.IO
Imports System.Drawing
Imports DAO
Imports GalvoTra
Imports EvlaRo
Imports FTCollection
Imports FTEncryption
Imports FTWin32
Imports MiraRex
Imports FenreBex


'Generic functions for creating a new MS Access database
''' <summary>
''' Helper for Jet .mdb files through DAO. Each method traps its own errors, traces them when
''' mobjDiagnostics is set, and reports through a return value or a default. The delete,
''' extended-property and write methods also raise FTError.
''' </summary>
<ComClass()>
Public Class CGeneric_AccessDatabase
#Region "Class Variables"
    Private mobjDiagnostics As CDiag
    Private mobjFTWin32 As CWin32Helper
#End Region


#Region "Object Generation"
    ''' <summary>
    ''' If the Win32 helper cannot be built, the error is swallowed and mobjFTWin32 stays Nothing.
    ''' The Diagnostics setter and the image methods that use the helper then fail.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            mobjFTWin32 = New CWin32Helper()
        Catch exc As Exception
        End Try
    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' Raised for errors a method does not absorb. strMsgTitle carries the method signature text,
    ''' and intFlags is always 48 in this class.
    ''' </summary>
    Public Event FTError(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)
#End Region

#Region "Properties"
    Public Property Diagnostics() As CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(ByVal value As CDiag)
            mobjDiagnostics = value
            ' The Win32 helper shares the same trace object, so setting Nothing turns tracing off
            ' for both.
            mobjFTWin32.Diagnostics = value
        End Set
    End Property
#End Region

#Region "Methods"

    ''' <summary>
    ''' Appends a field only when the table has none by that name. Returns True only when a field
    ''' was added. An existing field, or any lookup error other than 3265, returns False without
    ''' tracing.
    ''' </summary>
    Public Function AppendAccessField(ByVal objTableDef As TableDef,
                                      ByVal strFieldName As String,
                                      ByVal intFieldType As DataTypeEnum,
                                      ByVal intFieldLen As Integer,
                                      Optional ByVal bAllowZeroLen As Boolean = True,
                                      Optional ByVal blnAutoNumber As Boolean = False) As Boolean

        Dim fldTemp As Field

        On Error GoTo ERR_HANDLER

        AppendAccessField = False

        'Ignore any errors, incase the field already exists
        On Error Resume Next

        Dim objTestField As Field
        ' Under Resume Next the lookup leaves Err set instead of jumping. 3265 (item not found) is
        ' the only code that leads to creating the field.
        objTestField = objTableDef.Fields(strFieldName)

        If Err.Number = 3265 Then

            'If there is no field then create one
            On Error GoTo ERR_HANDLER

            If blnAutoNumber Then

                ' An autonumber field is always a Long, whatever intFieldType and intFieldLen say.
                fldTemp = objTableDef.CreateField(strFieldName, DataTypeEnum.dbLong)

                fldTemp.Attributes = FieldAttributeEnum.dbAutoIncrField

                objTableDef.Fields.Append(fldTemp)

                objTableDef.Fields(strFieldName).AllowZeroLength = bAllowZeroLen
            Else
                objTableDef.Fields.Append(objTableDef.CreateField(strFieldName, intFieldType, intFieldLen))

                objTableDef.Fields(strFieldName).AllowZeroLength = bAllowZeroLen
            End If

            'Successful
            AppendAccessField = True

        End If

ERR_EXIT:
        'Ingore all Errors
        On Error Resume Next

        Exit Function

ERR_HANDLER:
        'trap error

        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If
        GoTo ERR_EXIT
    End Function

    ''' <summary>
    ''' Creates the .mdb when no file is at the path, or opens the existing one, then optionally
    ''' sets a password. The database is always closed before returning, and only True or False
    ''' comes back. Use OpenAccessDatabase to get an open object.
    ''' </summary>
    Public Function CreateDatabase(ByVal strFilePath As String,
                                   Optional ByVal blnPasswordProtected As Boolean = False,
                                   Optional ByVal strPassword As String = "",
                                   Optional ByVal blnRequireMDBFileExt As Boolean = True) As Boolean
        Dim dbsOpen As DAO.DBEngine
        Dim wrkDefault As DAO.Workspace
        Dim objDatabase As DAO.Database
        Dim strConnect As String
        Dim strDbsPath As String
        Dim strDbsFileName As String
        Dim strDbsExt As String
        Dim strFullPath As String
        Dim blnReturnValue As Boolean

        On Error GoTo Error_Handler

        blnReturnValue = False

        strDbsPath = System.IO.Path.GetDirectoryName(strFilePath)
        strDbsFileName = System.IO.Path.GetFileNameWithoutExtension(strFilePath)
        strDbsExt = System.IO.Path.GetExtension(strFilePath)

        ' When blnRequireMDBFileExt is True, or the path has no extension, the extension becomes
        ' .mdb. Example: "C:\data\proj.dat" becomes "C:\data\proj.mdb" by default, and
        ' "C:\data\proj" becomes "C:\data\proj.mdb" even with the flag False. "proj.MDB" keeps its
        ' case.
        If blnRequireMDBFileExt = True Or strDbsExt = "" Then
            If UCase(strDbsExt) <> UCase(".MDB") Then
                strDbsExt = ".mdb"
            End If
        End If

        strFullPath = FileIO.FileSystem.CombinePath(strDbsPath, strDbsFileName & strDbsExt)

        dbsOpen = New DAO.DBEngine
        ' A private Jet workspace under the admin account with a blank password. It is closed in
        ' Proc_Exit.
        wrkDefault = dbsOpen.CreateWorkspace("Temp", "admin", "", WorkspaceTypeEnum.dbUseJet)

        'Create new database within DAO WorkSpace object

        If blnPasswordProtected Then

            ' The connect string is used only when opening an existing file. A new file is created
            ' without it and gets its password from SetDatabasePassword below.
            strConnect = "MS Access;" & "PWD=" & strPassword

        Else

            strConnect = ""

        End If

        If Not System.IO.File.Exists(strFullPath) Then

            ' Gives the new file an explicit language and code page rather than the engine
            ' default.
            objDatabase = wrkDefault.CreateDatabase(strFullPath, ";LANGID=0x0409;CP=1252;COUNTRY=0")

        Else

            objDatabase = wrkDefault.OpenDatabase(strFullPath, False, False, strConnect)

        End If

        If blnPasswordProtected Then
            ' The password is set as a change from a blank old password, for existing files too.
            ' When the change is refused the result is False.
            If SetDatabasePassword("", strPassword, objDatabase) = False Then GoTo Proc_Exit
        End If

        blnReturnValue = True

Proc_Exit:
        On Error Resume Next

        If objDatabase IsNot Nothing Then
            objDatabase.Close()
            objDatabase = Nothing
        End If

        If wrkDefault IsNot Nothing Then
            wrkDefault.Close()
            wrkDefault = Nothing
        End If

        dbsOpen = Nothing

        CreateDatabase = blnReturnValue

        Exit Function

Error_Handler:

        'Trap Error
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If

        ' 3024 and 3420 resume at the next statement. Every other code returns False after closing
        ' what was opened.
        Select Case lngErrorNumber
            Case 3024 'Could not find db file
                'Ignore
                Resume Next
            Case 3051 'Could not open db file
                blnReturnValue = False
                GoTo Proc_Exit
            Case 3050 'Could not repair db
                blnReturnValue = False
                GoTo Proc_Exit
            Case 3420 'Object invalid
                'Ignore, object is no longer in memory
                Resume Next
            Case Else
                blnReturnValue = False
                GoTo Proc_Exit
        End Select
    End Function

    ''' <summary>
    ''' Compacts in place: the file is compacted to a free Temp&lt;n&gt;.mdb in the same folder,
    ''' then the original is deleted and the copy renamed over it. A missing file is left alone and
    ''' nothing is reported.
    ''' </summary>
    Public Sub CompressDatabase(ByVal strDatabasePath As String,
                                Optional ByVal strDatabasePassword As String = "")

        Dim dboEngine As DAO.DBEngine
        Dim strDirectoryPath As String
        Dim strDatabaseTemp As String
        Dim lngCounter As Integer
        Dim strConnect As String

        On Error GoTo Error_Handler

        'Leave if file does not exists
        If Not IO.File.Exists(strDatabasePath) Then Exit Sub

        'Get the directory path
        strDirectoryPath = System.IO.Path.GetDirectoryName(strDatabasePath)
        If (Not strDirectoryPath.EndsWith(IO.Path.DirectorySeparatorChar)) Then strDirectoryPath &= IO.Path.DirectorySeparatorChar

        ' Takes the first Temp<n>.mdb name that does not exist, starting at Temp1.mdb, because
        ' CompactDatabase will not write over an existing file. Example: with Temp1.mdb present,
        ' Temp2.mdb is used.
        Do

            lngCounter = lngCounter + 1
            strDatabaseTemp = strDirectoryPath & "Temp" & lngCounter.ToString & ".mdb"

        Loop While IO.File.Exists(strDatabaseTemp)

        dboEngine = New DAO.DBEngine
        If strDatabasePassword = "" Then
            strConnect = ""
        Else
            ' Passed to CompactDatabase to open the source. An empty password opens it without
            ' one.
            strConnect = ";pwd=" & strDatabasePassword
        End If

        dboEngine.CompactDatabase(strDatabasePath, strDatabaseTemp,,, strConnect)

        ' The original is deleted only when the compacted copy exists, so a failed compact leaves
        ' the original untouched.
        If IO.File.Exists(strDatabaseTemp) Then

            'Delete original file
            IO.File.Delete(strDatabasePath)

            'Rename temp file
            If Not IO.File.Exists(strDatabasePath) Then

                ' Runs only when the delete above succeeded. If the original is still there, the
                ' copy is deleted instead and the file stays as it was.
                IO.File.Move(strDatabaseTemp, strDatabasePath)

            Else

                'Removing Temp File
                IO.File.Delete(strDatabaseTemp)

            End If

        End If

Proc_Exit:
        On Error Resume Next

        dboEngine = Nothing

        Exit Sub

Error_Handler:

        'Trap Error
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If
        ' Every error resumes at the next statement, so the File.Exists checks above decide what
        ' happens after a failure.
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds the field if it is missing, else reuses the existing one. Then it applies
    ''' AllowZeroLength for text fields and the optional Description. A Nothing table or empty name
    ''' returns False. Because the handler resumes, a failure along the way still ends with True.
    ''' </summary>
    Public Function CreateField(ByRef objTableDef As TableDef,
                                ByVal strFieldName As String,
                                ByVal intFieldType As DataTypeEnum,
                                Optional ByVal intLength As Integer = 0,
                                Optional ByVal blnAllowZeroLength As Boolean = True,
                                Optional ByVal blnAutoNumber As Boolean = False,
                                Optional ByVal strFieldDescription As String = "") As Boolean
        On Error GoTo Error_Handler

        Dim fldTemp As Field
        Dim blnReturnValue As Boolean

        blnReturnValue = False

        If objTableDef Is Nothing Then Exit Function
        If strFieldName = "" Then Exit Function

        If objTableDef IsNot Nothing Then 'Table was found

            If strFieldName <> "" Then

                If Not FieldExists(objTableDef, strFieldName) Then 'create field

                    If blnAutoNumber Then
                        ' Autonumber fields are always Long. intFieldType still decides whether
                        ' the AllowZeroLength step below runs.
                        fldTemp = objTableDef.CreateField(strFieldName, DataTypeEnum.dbLong)
                        fldTemp.Attributes = FieldAttributeEnum.dbAutoIncrField

                    Else
                        fldTemp = objTableDef.CreateField(strFieldName, intFieldType, intLength)

                    End If

                    'Add the new field
                    objTableDef.Fields.Append(fldTemp)

                Else
                    'Get the field in case we need to add a description
                    fldTemp = objTableDef.Fields(strFieldName)

                End If

                'Set AllowZeroLength to zero
                If intFieldType = DataTypeEnum.dbText Then
                    objTableDef.Fields(strFieldName).AllowZeroLength = blnAllowZeroLength
                End If

                If strFieldDescription <> "" Then 'Let's add in these 2 new properties

                    'Force "Empty Properties" to skip the "OBJECT NOT EXISTS Detection Trap" and be forced to CREATE the "Empty Property" for use in this module
                    On Error Resume Next
                    Dim objProperty As DAO.Property
                    objProperty = fldTemp.Properties("Description")
                    If Err.Number <> 0 Then
                        ' A new property is created with the value and appended. The assignment
                        ' below then repeats it for a new property and updates an existing one.
                        objProperty = fldTemp.CreateProperty("Description", DataTypeEnum.dbText, strFieldDescription)
                        fldTemp.Properties.Append(objProperty)
                    End If

                    objProperty.Value = strFieldDescription

                    If objProperty IsNot Nothing Then
                        objProperty = Nothing
                    End If

                End If

                blnReturnValue = True

            End If

        End If

Proc_Exit:
        On Error Resume Next

        CreateField = blnReturnValue

        Exit Function

Error_Handler:

        'Trap Error
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & Err.Number() & ": '" & Err.Description()), 0, 0, False, 0, True, False)
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the TableDef for the named table, creating it when missing, with an optional
    ''' autonumber Long field. A Nothing database or empty name returns Nothing. An existing table
    ''' keeps its fields and only gains the autonumber field if it is absent.
    ''' </summary>
    Public Function CreateTable(ByRef objDatabase As Database,
                                ByVal strTableName As String,
                                ByVal strAutoIDFieldName As String) As TableDef

        On Error GoTo Error_Handler

        Dim tdfTable As DAO.TableDef
        Dim fldTemp As DAO.Field

        CreateTable = Nothing

        'User did not pass in a database object
        If objDatabase Is Nothing Then Exit Function

        'User did not pass in a table name
        If strTableName = "" Then Exit Function

        If TableExists(objDatabase, strTableName) = False Then

            tdfTable = New DAO.TableDef

            tdfTable.Name = strTableName

            If strAutoIDFieldName <> "" Then

                fldTemp = tdfTable.CreateField(strAutoIDFieldName, DataTypeEnum.dbLong)
                fldTemp.Attributes = FieldAttributeEnum.dbAutoIncrField
                tdfTable.Fields.Append(fldTemp)

            End If

            ' Appending saves the table in the database, and this appended object is what gets
            ' returned.
            objDatabase.TableDefs.Append(tdfTable)

        Else

            'Table Already Exists, should we try and add the column?
            tdfTable = objDatabase.TableDefs(strTableName) 'Get the ref

            If tdfTable IsNot Nothing Then

                If strAutoIDFieldName <> "" Then

                    ' This overload opens a recordset on the table to test for the field.
                    If FieldExists(objDatabase, strTableName, strAutoIDFieldName) = False Then

                        fldTemp = tdfTable.CreateField(strAutoIDFieldName, DataTypeEnum.dbLong)
                        fldTemp.Attributes = FieldAttributeEnum.dbAutoIncrField
                        tdfTable.Fields.Append(fldTemp)

                    End If

                End If

            End If

        End If

Proc_Exit:
        On Error Resume Next

        CreateTable = tdfTable

        Exit Function

Error_Handler:

        'Trap Error
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Drops a column with ALTER TABLE. Table and field names go into the SQL as given, so a name
    ''' with spaces or a reserved word must come already bracketed.
    ''' </summary>
    Public Function DeleteField(ByRef objDatabase As DAO.Database,
                                ByVal strTableName As String,
                                ByVal strFieldName As String) As Boolean

        Dim strSQL As String
        Dim blnReturnValue As Boolean

        On Error GoTo Error_Handler

        blnReturnValue = False
        strSQL = "ALTER TABLE " & strTableName & " DROP COLUMN " & strFieldName
        objDatabase.Execute(strSQL)
        blnReturnValue = True

Proc_Exit:
        On Error Resume Next

        'All done
        DeleteField = blnReturnValue
        Exit Function

Error_Handler:
        ' Every error, 3381 included, leaves through Proc_Exit, so the result is False when the
        ' column was not dropped. Only non-3381 errors are traced.
        Select Case Err.Number
            Case 3381
                'Ignore
                GoTo Proc_Exit
        End Select

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & Err.Number() & ": '" & Err.Description()), 0, 0, False, 0, True, False)
            End If
        End If
        GoTo Proc_Exit
    End Function

    ''' <summary>
    ''' Deletes every Objects row whose GUID matches, on its own connection to strFullPath, which is
    ''' closed before returning. An unknown GUID returns False with nothing changed.
    ''' </summary>
    Public Function DeleteFromObjectTable(ByVal strFullPath As String,
                                          ByVal strGUID As String) As Boolean

        Dim objSetting As DAO.Workspace
        Dim objDatabase As DAO.Database
        Dim objRecordSet As DAO.Recordset
        Dim strSql As String

        On Error GoTo Error_Handler

        DeleteFromObjectTable = False

        'Try to Open in Read and Write Mode
        objDatabase = OpenAccessDatabase(strFullPath, False, False, "")

        If objDatabase Is Nothing Then Exit Function

        'Create SQL Statement
        strSql = "SELECT * FROM Objects WHERE GUID = '" & Replace(strGUID, "'", "''") & "'"
        objRecordSet = objDatabase.OpenRecordset(strSql, RecordsetTypeEnum.dbOpenDynaset)

        'No Data?
        If IsEmptyRecordset(objRecordSet) Then
            objRecordSet.Close()
            GoTo Proc_Exit
        End If

        With objRecordSet

            .MoveFirst()

            Do While Not .EOF

                .Delete()
                .MoveNext()

            Loop

        End With

        DeleteFromObjectTable = True

Proc_Exit:
        On Error Resume Next

        If objRecordSet IsNot Nothing Then
            objRecordSet.Close()
            objRecordSet = Nothing
        End If

        If objDatabase IsNot Nothing Then
            objDatabase.Close()
            objDatabase = Nothing
        End If

        If objSetting IsNot Nothing Then
            objSetting.Close()
            objSetting = Nothing
        End If

        Exit Function

Error_Handler:

        'Trap Error
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        ' 3021, 94 and 3420 resume at the next statement. 3024, 3044 and 3078 leave quietly with
        ' False. Anything else is traced and raised as FTError.
        If lngErrorNumber = 3021 Then Resume Next
        If lngErrorNumber = 94 Then Resume Next
        If lngErrorNumber = 3024 Then GoTo Proc_Exit
        If lngErrorNumber = 3044 Then GoTo Proc_Exit
        If lngErrorNumber = 3078 Then GoTo Proc_Exit
        If lngErrorNumber = 3420 Then Resume Next

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If

        RaiseEvent FTError(Err.Description(), Reflection.MethodBase.GetCurrentMethod.ToString(), lngErrorNumber, 48)

        GoTo Proc_Exit
    End Function

    ''' <summary>
    ''' Removes all typed property rows for one GUID from the six Object_Property tables in turn, on
    ''' its own connection. If one of the tables is missing (3078), the run stops there and returns
    ''' False, and the tables after it are untouched.
    ''' </summary>
    Public Function DeleteObjectProperties(ByVal strFullPath As String,
                                           ByVal strGUID As String) As Boolean

        Dim objDatabase As DAO.Database
        Dim objRecordSet As DAO.Recordset
        Dim strSql As String

        On Error GoTo Error_Handler

        DeleteObjectProperties = False

        'Try to Open in Read and Write Mode
        objDatabase = OpenAccessDatabase(strFullPath, False, False, "")

        If objDatabase Is Nothing Then Exit Function

        'Create SQL Statement
        strSql = "SELECT * FROM Object_Property_Str WHERE GUID = '" & Replace(strGUID, "'", "''") & "'"
        ' Each recordset is closed inside DeleteRecordsetRecords, but this variable still refers
        ' to it. The Close in Proc_Exit therefore repeats on a closed object, and Resume Next
        ' absorbs it.
        objRecordSet = objDatabase.OpenRecordset(strSql, RecordsetTypeEnum.dbOpenDynaset)

        'No Data?
        DeleteRecordsetRecords(objRecordSet, True)

        'Create SQL Statement
        strSql = "SELECT * FROM Object_Property_Lng WHERE GUID = '" & Replace(strGUID, "'", "''") & "'"
        objRecordSet = objDatabase.OpenRecordset(strSql, RecordsetTypeEnum.dbOpenDynaset)

        'No Data?
        DeleteRecordsetRecords(objRecordSet, True)

        'Create SQL Statement
        strSql = "SELECT * FROM Object_Property_Dbl WHERE GUID = '" & Replace(strGUID, "'", "''") & "'"
        objRecordSet = objDatabase.OpenRecordset(strSql, RecordsetTypeEnum.dbOpenDynaset)

        'No Data?
        DeleteRecordsetRecords(objRecordSet, True)

        'Create SQL Statement
        strSql = "SELECT * FROM Object_Property_Date WHERE GUID = '" & Replace(strGUID, "'", "''") & "'"
        objRecordSet = objDatabase.OpenRecordset(strSql, RecordsetTypeEnum.dbOpenDynaset)

        'No Data?
        DeleteRecordsetRecords(objRecordSet, True)

        'Create SQL Statement
        strSql = "SELECT * FROM Object_Property_Bln WHERE GUID = '" & Replace(strGUID, "'", "''") & "'"
        objRecordSet = objDatabase.OpenRecordset(strSql, RecordsetTypeEnum.dbOpenDynaset)

        'No Data?
        DeleteRecordsetRecords(objRecordSet, True)

        'Create SQL Statement
        strSql = "SELECT * FROM Object_Property_Img WHERE GUID = '" & Replace(strGUID, "'", "''") & "'"
        objRecordSet = objDatabase.OpenRecordset(strSql, RecordsetTypeEnum.dbOpenDynaset)

        'No Data?
        DeleteRecordsetRecords(objRecordSet, True)


        DeleteObjectProperties = True

Proc_Exit:
        On Error Resume Next

        If objRecordSet IsNot Nothing Then
            objRecordSet.Close()
            objRecordSet = Nothing
        End If

        If objDatabase IsNot Nothing Then
            objDatabase.Close()
            objDatabase = Nothing
        End If

        Exit Function

Error_Handler:

        'Trap Error
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        If lngErrorNumber = 3021 Then Resume Next
        If lngErrorNumber = 94 Then Resume Next
        If lngErrorNumber = 3024 Then GoTo Proc_Exit
        If lngErrorNumber = 3044 Then GoTo Proc_Exit
        If lngErrorNumber = 3078 Then GoTo Proc_Exit
        If lngErrorNumber = 3420 Then Resume Next

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If

        RaiseEvent FTError(Err.Description(), Reflection.MethodBase.GetCurrentMethod.ToString(), lngErrorNumber, 48)

        GoTo Proc_Exit
    End Function

    ''' <summary>
    ''' Deletes every row of a DAO recordset in place; the recordset must be updatable. Returns True
    ''' also for an empty recordset, and closes it when blnCloseRecordset is set.
    ''' </summary>
    Public Function DeleteRecordsetRecords(ByVal rsSource As Recordset,
                                           ByVal blnCloseRecordset As Boolean) As Boolean

        Dim rsLocal As Recordset

        On Error GoTo ERR_HANDLER

        DeleteRecordsetRecords = False

        If rsSource Is Nothing Then Exit Function

        ' A second reference to the same recordset, so deleting through it deletes from rsSource.
        rsLocal = rsSource

        If IsEmptyRecordset(rsSource) = False Then

            rsLocal.MoveFirst()

            Do While Not rsLocal.EOF

                ' The deleted row stays current until MoveNext, so MoveNext must follow Delete
                ' before the EOF test.
                rsLocal.Delete()
                rsLocal.MoveNext()

            Loop

        End If

        rsLocal = Nothing

        'Done
        DeleteRecordsetRecords = True

PROC_EXIT:
        'Ignore all Errors
        On Error Resume Next

        'Close and Discard Recordset
        If blnCloseRecordset Then

            If rsSource IsNot Nothing Then
                rsSource.Close()
                ' rsSource is ByVal, so this clears only the local reference; the caller's
                ' variable still points to the closed recordset.
                rsSource = Nothing
            End If

        End If

        Exit Function

ERR_HANDLER:
        'trap error

        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        Select Case lngErrorNumber
            Case 3021 'No Data
                Resume Next
            Case 3420 'Object invalid or no longer set
                Resume Next
        End Select

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If
        GoTo PROC_EXIT
    End Function

    ''' <summary>
    ''' True when the table exists and a dynaset opened on it has the field. A missing field raises
    ''' 3265, which returns False without tracing.
    ''' </summary>
    Public Function FieldExists(ByRef objDatabase As DAO.Database,
                                ByVal strTableName As String,
                                ByVal strFieldName As String) As Boolean

        '****************************************************************************
        'RETURNS True if the Field EXISTS
        '****************************************************************************

        Dim rsLocal As Recordset

        On Error GoTo ERR_HANDLER

        FieldExists = False

        If objDatabase Is Nothing Then Exit Function

        If Me.TableExists(objDatabase, strTableName) = False Then Exit Function

        rsLocal = objDatabase.OpenRecordset(strTableName, RecordsetTypeEnum.dbOpenDynaset)

        Dim objField As DAO.Field
        objField = rsLocal.Fields(strFieldName)

        FieldExists = True

PROC_EXIT:
        'Ignore all Errors
        On Error Resume Next

        If rsLocal IsNot Nothing Then
            rsLocal.Close()
            rsLocal = Nothing
        End If

        Exit Function

ERR_HANDLER:
        'trap error

        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        Select Case lngErrorNumber
            Case 3265 'Item not found in this collection
                'Ignore
                GoTo PROC_EXIT
        End Select

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If
        GoTo PROC_EXIT
    End Function

    ''' <summary>
    ''' A Nothing table gives False. A missing name raises 3265, which returns False without
    ''' tracing.
    ''' </summary>
    Public Function FieldExists(ByRef objTableDef As TableDef,
                                ByVal strFieldName As String) As Boolean

        '****************************************************************************
        'RETURNS True if the Field EXISTS
        '****************************************************************************

        On Error GoTo ERR_HANDLER

        FieldExists = False

        'If no table was passed in
        If objTableDef Is Nothing Then

            FieldExists = False

        Else

            Dim objTestField As DAO.Field

            'Get the field object
            objTestField = objTableDef.Fields(strFieldName)

            FieldExists = True

        End If

PROC_EXIT:
        'Ignore all Errors
        On Error Resume Next

        Exit Function

ERR_HANDLER:
        'trap error

        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        Select Case lngErrorNumber
            Case 3265 'Item not found in this collection
                'Ignore
                GoTo PROC_EXIT
        End Select

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If
        GoTo PROC_EXIT
    End Function

    ''' <summary>
    ''' Tests for the field by reading its Value. With no current record, for example on an empty
    ''' recordset, the read fails and the result is False even when the field exists.
    ''' </summary>
    Public Function FieldExistsInRecordset(ByRef rsRecordset As Recordset,
                                           ByVal strFieldName As String) As Boolean

        '****************************************************************************
        'RETURNS True if the Field EXISTS
        '****************************************************************************

        On Error GoTo ERR_HANDLER

        FieldExistsInRecordset = False

        If rsRecordset Is Nothing Then Exit Function

        'Will throw an error if the field is not found
        'DAO Object, can use with DAO 2.0 and 3.6
        Dim objValue As Object
        objValue = rsRecordset.Fields(strFieldName).Value

        FieldExistsInRecordset = True

PROC_EXIT:
        'Ignore all Errors
        On Error Resume Next

        Exit Function

ERR_HANDLER:
        'trap error

        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        Select Case lngErrorNumber
            Case 3265 'Item not found in this collection
                'Ignore
                GoTo PROC_EXIT
        End Select

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If
        GoTo PROC_EXIT
    End Function

    ''' <summary>
    ''' Apostrophes become Chr(146) instead of being doubled, so a value containing one is matched
    ''' in that replaced form. The result is trimmed, and an empty result becomes one space.
    ''' Example: "  " gives " ", and "a'b " gives "a" &amp; Chr(146) &amp; "b".
    ''' </summary>
    Public Function FormatForSQL(ByVal strSQL As String) As String

        On Error GoTo Error_Handler

        FormatForSQL = Trim(Replace(strSQL, "'", Chr(146)))

        'Check for Zero Length String (not $4 zero length string to have a chr(0) embedded in it)
        If FormatForSQL = "" Then

            'Use a Blank String ($), instead
            FormatForSQL = " "

        End If

Proc_Exit:
        'Exit the procedure
        Exit Function

Error_Handler:

        'Trap Error
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' True for Nothing, a closed recordset (State 0) or an open one with no rows. Any error also
    ''' returns True.
    ''' </summary>
    Public Function IsEmptyADORecordset(ByVal objADORecordset As ADODB.Recordset) As Boolean

        On Error GoTo ERR_HANDLER

        IsEmptyADORecordset = False

        If objADORecordset Is Nothing Then
            IsEmptyADORecordset = True
            Exit Function
        End If

        If objADORecordset.State = 0 Then
            IsEmptyADORecordset = True
            Exit Function
        End If

        ' BOF and EOF are both True only when the recordset has no rows.
        If Not (objADORecordset.BOF And objADORecordset.EOF) Then Exit Function

        'If it gets to here, nothing is in the record, so return True
        IsEmptyADORecordset = True

PROC_EXIT:
        'Ignore all Errors
        On Error Resume Next

        Exit Function

ERR_HANDLER:
        'trap error

        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If

        IsEmptyADORecordset = True

        GoTo PROC_EXIT
    End Function

    ''' <summary>
    ''' True for Nothing or no rows. Otherwise the recordset is left on its first row. Errors are
    ''' traced and resumed, and a failure leaves the default False.
    ''' </summary>
    Public Function IsEmptyRecordset(ByVal objDAORecordset As Recordset) As Boolean

        On Error GoTo ERR_HANDLER

        If objDAORecordset Is Nothing Then

            IsEmptyRecordset = True

        Else
            If objDAORecordset.EOF = False Then

                ' A dynaset's RecordCount counts only the rows visited so far. MoveLast visits
                ' them all, so the test below sees the true total.
                objDAORecordset.MoveLast(0)

            End If

            If objDAORecordset.RecordCount = 0 Then

                IsEmptyRecordset = True

            End If

            ' Moves back so callers that read VALUE next start on the first row.
            If objDAORecordset.RecordCount > 0 Then objDAORecordset.MoveFirst()

        End If

PROC_EXIT:
        'Ignore all Errors
        On Error Resume Next

        Exit Function

ERR_HANDLER:
        'trap error

        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Returns an open DAO.Database or Nothing. The caller owns it and must close it. The file is
    ''' opened shared and read-write.
    ''' </summary>
    Public Function OpenAccessDatabase(ByVal strFilePath As String,
                                       Optional ByVal blnAutoCreate As Boolean = False,
                                       Optional ByVal blnPasswordProtected As Boolean = False,
                                       Optional ByVal strPassword As String = "",
                                       Optional ByVal blnRequireMDBFileExt As Boolean = True) As DAO.Database

        Const conDb_OpenExclusive As Boolean = False
        Const conDb_ReadOnly As Boolean = False 'False, because for back compatability we want to say False

        Dim dbsOpen As DAO.DBEngine
        Dim objDatabase As DAO.Database
        Dim strConnect As String
        Dim blnProtectionDetected As Boolean
        Dim strErrorDescription As String

        dbsOpen = New DAO.DBEngine
        objDatabase = Nothing

        On Error GoTo Error_Handler

        ' The file is created only when blnAutoCreate is set and the file is missing.
        ' CreateDatabase may add .mdb while the open below uses strFilePath as given. Pass a path
        ' that already ends in .mdb so both refer to the same file.
        If blnAutoCreate And Not System.IO.File.Exists(strFilePath) Then
            If CreateDatabase(strFilePath, blnPasswordProtected, strPassword, blnRequireMDBFileExt) = False Then
                GoTo Proc_Exit
            End If
        End If

        'Must determine if the incoming database is protected or NOT
        objDatabase = dbsOpen.OpenDatabase(strFilePath, conDb_OpenExclusive)

        ' The first open uses no password. A protected file fails it with 3031; the handler sets
        ' blnProtectionDetected and resumes, and the file is opened again here with strPassword.
        If blnProtectionDetected Then

            objDatabase = dbsOpen.OpenDatabase(strFilePath, conDb_OpenExclusive, conDb_ReadOnly, "MS ACCESS;PWD=" & strPassword)

        ElseIf blnPasswordProtected Then

            'Reopen exclusively and set the database password
            objDatabase.Close()
            ' Changing the password needs an exclusive open. The shared handle is closed and the
            ' file reopened exclusive, then reopened shared with the new password.
            objDatabase = dbsOpen.OpenDatabase(strFilePath, True)
            ' Reached only when the file opened without a password, so the old password is blank.
            ' The reopen below uses strPassword either way.
            SetDatabasePassword("", strPassword, objDatabase)

            'Reopen with the password
            objDatabase.Close()
            objDatabase = dbsOpen.OpenDatabase(strFilePath, conDb_OpenExclusive, conDb_ReadOnly, "MS ACCESS;PWD=" & strPassword)

        End If

Proc_Exit:
        'Not to worry, all errors get eaten up here
        On Error Resume Next

        ' Only the engine reference is dropped; the returned database is not closed here.
        dbsOpen = Nothing

        OpenAccessDatabase = objDatabase

        Exit Function

Error_Handler:

        'Trap Error
        Select Case Err.Number
            ' 3031 is expected from a protected file and is traced as handled. Every other error
            ' is traced and resumed at the next statement.
            Case 3031 'Invalid Password, Thrown if file password protected
                strErrorDescription = Err.Description
                strErrorDescription = "'" & strErrorDescription & "' -> This is a HANDLED Error ->" & _
                                          " Set blnProtectionDetected = True -> Retry opening with Password"
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & Err.Number() & ": " & strErrorDescription), 0, 0, False, 0, True, False)
                    End If
                End If
                blnProtectionDetected = True
                Resume Next
        End Select

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & Err.Number() & ": '" & Err.Description()), 0, 0, False, 0, True, False)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Opens the configuration database into the ByRef objDatabase, which the caller then closes. A
    ''' missing or read-only file returns False and leaves objDatabase unchanged.
    ''' </summary>
    Public Function OpenFTConfigurationFile(ByRef objDatabase As Database,
                                            ByVal strFTConfigFile_FullPath As String) As Boolean

        On Error GoTo Error_Handler

        OpenFTConfigurationFile = False

        If FileIO.FileSystem.FileExists(strFTConfigFile_FullPath) = False Then Exit Function

        'Check Security on FILE
        If FileIO.FileSystem.GetFileInfo(strFTConfigFile_FullPath).IsReadOnly Then Exit Function

        'Must determine if the incoming database is protected or NOT
        objDatabase = OpenAccessDatabase(strFTConfigFile_FullPath, False, True, gstrCORE_DB_PASSWORD)
        ' The call above passes blnPasswordProtected as True, so a file without a password gets
        ' one set during this open.
        If objDatabase Is Nothing Then Exit Function

        OpenFTConfigurationFile = True

Proc_Exit:
        'Not to worry, all errors get eaten up here
        On Error Resume Next

        Exit Function

Error_Handler:

        'Trap Error
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If
        GoTo Proc_Exit
    End Function

    ''' <summary>
    ''' Loads the EXTENDED rows for one GUID into objExtProperties: strings first, then booleans,
    ''' doubles and longs. Null values become "", False or 0. Returns True also when dbScriptPrj is
    ''' Nothing.
    ''' </summary>
    Public Function ReadExtendedObjectProperties(ByRef dbScriptPrj As DAO.Database,
                                                 ByRef objExtProperties As CProperties,
                                                 ByVal strGUID As String) As Boolean

        Dim rsLocal_Str As Recordset
        Dim rsLocal_Dbl As Recordset
        Dim rsLocal_Lng As Recordset
        Dim rsLocal_Date As Recordset
        Dim rsLocal_Bln As Recordset

        Dim strSql As String
        Dim strValue_Str As String
        Dim blnValue_Bln As Boolean
        Dim dblValue_Dbl As Double
        Dim lngValue_Lng As Integer

        On Error GoTo ERR_HANDLER

        ReadExtendedObjectProperties = True

        If dbScriptPrj Is Nothing Then

        Else

            'Open recordset of PropertyLines, based on this GUID
            strSql = "SELECT * FROM Object_Property_Bln WHERE GUID = '" & Replace(strGUID, "'", "''") _
                        & "' AND EXTENDED = TRUE"
            rsLocal_Bln = dbScriptPrj.OpenRecordset(strSql, RecordsetTypeEnum.dbOpenDynaset)

            strSql = "SELECT * FROM Object_Property_Dbl WHERE GUID = '" & Replace(strGUID, "'", "''") _
                        & "' AND EXTENDED = TRUE"
            rsLocal_Dbl = dbScriptPrj.OpenRecordset(strSql, RecordsetTypeEnum.dbOpenDynaset)

            strSql = "SELECT * FROM Object_Property_Lng WHERE GUID = '" & Replace(strGUID, "'", "''") _
                        & "' AND EXTENDED = TRUE"
            rsLocal_Lng = dbScriptPrj.OpenRecordset(strSql, RecordsetTypeEnum.dbOpenDynaset)

            strSql = "SELECT * FROM Object_Property_Str WHERE GUID = '" & Replace(strGUID, "'", "''") _
                        & "' AND EXTENDED = TRUE"
            rsLocal_Str = dbScriptPrj.OpenRecordset(strSql, RecordsetTypeEnum.dbOpenDynaset)

            With rsLocal_Str

                'Move to the first record
                If Not .BOF Then .MoveFirst()

                Do While Not .EOF

                    ' Names are used as stored, so a long string written by WriteObjProperty comes
                    ' back as several properties, "Name", "Name_2" and so on.
                    objExtProperties.CreateProperty(.Fields("PROPERTY_NAME").Value, genmPropertyDataType.STRING_DATA, GalvoTra.genmPropertyType.ENGINE, Nothing, Nothing, False)

                    If IsDBNull(.Fields("VALUE").Value) = True Then
                        strValue_Str = ""
                    Else
                        strValue_Str = .Fields("VALUE").Value
                    End If

                    objExtProperties.SetValue(.Fields("PROPERTY_NAME").Value, strValue_Str, True)

                    .MoveNext()

                Loop

            End With

            ' Runs once, after the string properties are created and before the boolean, double
            ' and long ones. Moving it changes which properties exist when it runs.
            objExtProperties.RebuildProperty()

            With rsLocal_Bln

                'Move to the first record
                If Not .BOF Then .MoveFirst()

                Do While Not .EOF

                    objExtProperties.CreateProperty(.Fields("PROPERTY_NAME").Value, genmPropertyDataType.BOOLEAN_DATA, GalvoTra.genmPropertyType.ENGINE, Nothing, Nothing, False)

                    If IsDBNull(.Fields("VALUE").Value) = True Then
                        blnValue_Bln = False
                    Else
                        blnValue_Bln = .Fields("VALUE").Value
                    End If

                    objExtProperties.SetValue(.Fields("PROPERTY_NAME").Value, blnValue_Bln, True)

                    .MoveNext()

                Loop

            End With

            With rsLocal_Dbl

                'Move to the first record
                If Not .BOF Then .MoveFirst()

                Do While Not .EOF

                    objExtProperties.CreateProperty(.Fields("PROPERTY_NAME").Value, genmPropertyDataType.DOUBLE_DATA, GalvoTra.genmPropertyType.ENGINE, Nothing, Nothing, False)

                    If IsDBNull(.Fields("VALUE").Value) = True Then
                        dblValue_Dbl = 0
                    Else
                        dblValue_Dbl = .Fields("VALUE").Value
                    End If

                    objExtProperties.SetValue(.Fields("PROPERTY_NAME").Value, dblValue_Dbl, True)

                    .MoveNext()

                Loop

            End With

            With rsLocal_Lng

                'Move to the first record
                If Not .BOF Then .MoveFirst()

                Do While Not .EOF

                    objExtProperties.CreateProperty(.Fields("PROPERTY_NAME").Value, genmPropertyDataType.LONG_DATA, GalvoTra.genmPropertyType.ENGINE, Nothing, Nothing, False)

                    If IsDBNull(.Fields("VALUE").Value) = True Then
                        lngValue_Lng = 0
                    Else
                        lngValue_Lng = .Fields("VALUE").Value
                    End If

                    objExtProperties.SetValue(.Fields("PROPERTY_NAME").Value, lngValue_Lng, True)

                    .MoveNext()

                Loop

            End With

            ReadExtendedObjectProperties = True

            GoTo PROC_EXIT

        End If

PROC_EXIT:
        'Ignore all Errors
        On Error Resume Next

        '08.02.2005 add 2-3 lines to error handling to close opened DAO recordsets
        If rsLocal_Bln IsNot Nothing Then
            rsLocal_Bln.Close()
            rsLocal_Bln = Nothing
        End If

        If rsLocal_Dbl IsNot Nothing Then
            rsLocal_Dbl.Close()
            rsLocal_Dbl = Nothing
        End If

        If rsLocal_Lng IsNot Nothing Then
            rsLocal_Lng.Close()
            rsLocal_Lng = Nothing
        End If

        If rsLocal_Str IsNot Nothing Then
            rsLocal_Str.Close()
            rsLocal_Str = Nothing
        End If

        If rsLocal_Date IsNot Nothing Then
            rsLocal_Date.Close()
            rsLocal_Date = Nothing
        End If

        Exit Function

ERR_HANDLER:
        'Trap Error
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        ' 3420 and 94 resume at the next statement. 3024, 3044 and 3078 return False without an
        ' event. Any other error is traced and raised as FTError.
        Select Case lngErrorNumber
            Case 3420 'Object invalid or no longer set
                Resume Next

            Case 94 'Invalid use of Null
                'Ignore, do not set the Code Window to .Script
                Resume Next

            Case 3024 'File not found
                'Ignore
                ReadExtendedObjectProperties = False
                GoTo PROC_EXIT

            Case 3044, 3078 ' Database is exclusive, table cannot be found
                'Ignore
                ReadExtendedObjectProperties = False
                GoTo PROC_EXIT

            Case Else
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
                    End If
                End If

                RaiseEvent FTError(Err.Description(), Reflection.MethodBase.GetCurrentMethod.ToString(), lngErrorNumber, 48)

                GoTo PROC_EXIT

        End Select

    End Function

    ''' <summary>
    ''' Rebuilds a StdPicture from the VALUE long binary field of the recordset's current row.
    ''' blnPropertyExists goes False only for an empty recordset.
    ''' </summary>
    Public Function ReadImageProperty(ByRef dbRecordSet As DAO.Recordset,
                                      Optional ByRef blnPropertyExists As Boolean = True) As stdole.StdPicture

        ' All four image methods use the same LORRITORTempImg.bmp path in the user temp folder, so
        ' image reads and writes must not overlap. Each method deletes the file before it returns.
        Dim strTempFilePath As String
        Dim intTransferBufferSize As Integer
        ' Filled with the whole field by one GetChunk call from offset 0 for FieldSize bytes, then
        ' written to the temporary file.
        Dim bteDataBuffer() As Byte
        Dim fstDataStream As FileStream = Nothing
        Dim bwtDataWriter As BinaryWriter = Nothing
        Dim imgFromFileStream As Image = Nothing
        Dim objConverter As CImageConverter

        On Error GoTo ERR_HANDLER

        ReadImageProperty = Nothing

        If Not IsEmptyRecordset(dbRecordSet) Then

            ' A Null VALUE returns Nothing and leaves blnPropertyExists as the caller set it.
            If IsDBNull(dbRecordSet.Fields("VALUE").Value) Then GoTo PROC_EXIT

            With dbRecordSet

                'Grab the size of the extract stream (min of 1 max of 10000)
                intTransferBufferSize = .Fields("VALUE").FieldSize

                'Set the buffer to the size of the data stream
                ReDim bteDataBuffer(intTransferBufferSize)

                'If there is at least one byte extract "BitStream" via several calls, or partial extracts
                If intTransferBufferSize > 0 Then

                    'Extract all bytes from our BitStream
                    bteDataBuffer = .Fields("VALUE").GetChunk(0, intTransferBufferSize)

                    'Rebuild bytes locally for SAVE to FILE
                    strTempFilePath = mobjFTWin32.FinishPath(System.IO.Path.GetTempPath, "LORRITORTempImg.bmp")

                    'Use the temp dir as a place to reconstitue the image from the bits
                    mobjFTWin32.DeleteFile(strTempFilePath)

                    'Create a filestream to write the image data to
                    fstDataStream = New FileStream(strTempFilePath, FileMode.Create, FileAccess.Write, FileShare.Write)

                    'Bind a BinaryWriter object to our FileStream object
                    bwtDataWriter = New BinaryWriter(fstDataStream)

                    'Write our buffer of bytes to this file stream
                    bwtDataWriter.Write(bteDataBuffer, 0, bteDataBuffer.Length)

                    'Close our file and file reader object to allow the FileStream to be manipulated
                    fstDataStream.Close()
                    bwtDataWriter.Close()

                    'Deallocate memory without waiting for the auto garbage collection thread
                    fstDataStream = Nothing
                    bwtDataWriter = Nothing

                    're-open passed in binary bmp file projection on our successfully image file on FILESYSTEM
                    fstDataStream = New FileStream(strTempFilePath, FileMode.Open, FileAccess.Read, FileShare.Read)

                    'grab an Image object based on the contents from the FILESTREAM object's data (getting the values from the file just written to the filesystem)
                    imgFromFileStream = Image.FromStream(fstDataStream)

                    'Now, convert the Image to an STD PICTURE object and return it
                    objConverter = New CImageConverter
                    ' Image.FromStream needs its stream open while the image is in use. The file
                    ' stream therefore stays open until the conversion has finished, and is closed
                    ' only after.
                    ReadImageProperty = objConverter.ImageToStdPicture(imgFromFileStream)

                    'Deallocate the conversion objects
                    imgFromFileStream = Nothing
                    objConverter = Nothing

                    'var closed to be used on DELETEFILE
                    fstDataStream.Close()
                    fstDataStream = Nothing

                    'DeAllocate the file from the file system
                    mobjFTWin32.DeleteFile(strTempFilePath)

                End If

            End With

        Else

            'No recordset was sent in
            blnPropertyExists = False

        End If

PROC_EXIT:

        ' Cleanup runs after success and after errors. Closing or deleting something that was
        ' never opened is absorbed by Resume Next.
        On Error Resume Next

        'This is compensating for a MSOFT bug, where the imgdisplay object would not let go of the associated FILE, if it was in the window.
        'Before, using disk IO to extract the image out of the DB, it would be IMPOSSIBLE to rebuild the image, as it would have the file's stream opened.

        ReDim bteDataBuffer(0)

        'Deallocate these objects from memory
        objConverter = Nothing
        imgFromFileStream = Nothing

        'Reclaim just in case this object was open
        If bwtDataWriter IsNot Nothing Then
            bwtDataWriter.Close()
            bwtDataWriter = Nothing
        End If

        'Free up the file pointer
        If fstDataStream IsNot Nothing Then
            fstDataStream.Close()
            fstDataStream = Nothing
        End If

        'Also, delete this file from the OS/FS
        mobjFTWin32.DeleteFile(strTempFilePath)

        Exit Function

ERR_HANDLER:

        'Trap Error
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If

        ' Every error is traced and resumed at the next statement. A failed step leaves the result
        ' Nothing unless the conversion line itself ran.
        Resume Next
    End Function

    ''' <summary>
    ''' Same rebuild as ReadImageProperty, but this one opens its own recordset on
    ''' Object_Property_Img for the GUID and name, and closes it. The name goes through
    ''' FormatForSQL, so it must match the stored name in that form.
    ''' </summary>
    Public Function ReadImageObjProperty(ByRef dbScriptPrj As DAO.Database,
                                         ByVal strGUID As String,
                                         ByVal strPropertyName As String,
                                         Optional ByRef blnPropertyExists As Boolean = True) As stdole.StdPicture

        Dim rsLocal As Recordset
        Dim strSql As String
        Dim strTempFilePath As String
        Dim intTransferBufferSize As Integer
        Dim bteDataBuffer() As Byte

        Dim fstDataStream_Renamed As FileStream = Nothing
        Dim bwtDataWriter As BinaryWriter = Nothing
        Dim imgFromFileStream As Image = Nothing
        Dim objConverter As CImageConverter

        On Error GoTo ERR_HANDLER

        ReadImageObjProperty = Nothing

        If dbScriptPrj Is Nothing Then Exit Function

        'Open recordset of PropertyLines, based on this GUID
        strSql = "SELECT * FROM Object_Property_Img WHERE GUID = '" & Replace(strGUID, "'", "''") & "' AND PROPERTY_NAME = '" & FormatForSQL(strPropertyName) & "'"
        rsLocal = dbScriptPrj.OpenRecordset(strSql, RecordsetTypeEnum.dbOpenDynaset)

        If Not IsEmptyRecordset(rsLocal) Then

            'Two Check is required to honer the optional passed 'blnPropertyExists' on return.
            If IsDBNull(rsLocal.Fields("VALUE").Value) Then GoTo PROC_EXIT

            With rsLocal

                'Grab the size of the extract stream (min of 1 max of 10000)
                intTransferBufferSize = .Fields("VALUE").FieldSize

                'Set the buffer to the size of the data stream
                ReDim bteDataBuffer(intTransferBufferSize)

                'If there is at least one byte extract "BitStream" via several calls, or partial extracts
                If intTransferBufferSize > 0 Then

                    'Extract all bytes from our BitStream
                    bteDataBuffer = .Fields("VALUE").GetChunk(0, intTransferBufferSize)

                    'Rebuild bytes locally for SAVE to FILE
                    strTempFilePath = mobjFTWin32.FinishPath(System.IO.Path.GetTempPath, "LORRITORTempImg.bmp")

                    'Use the temp dir as a place to reconstitue the image from the bits
                    mobjFTWin32.DeleteFile(strTempFilePath)

                    'Create a filestream to write the image data to
                    fstDataStream_Renamed = New FileStream(strTempFilePath, FileMode.Create, FileAccess.Write, FileShare.Write)

                    'Bind a BinaryWriter object to our FileStream object
                    bwtDataWriter = New BinaryWriter(fstDataStream_Renamed)

                    'Write our buffer of bytes to this file stream
                    bwtDataWriter.Write(bteDataBuffer, 0, bteDataBuffer.Length)

                    'Close our file and file reader object to allow the FileStream to be manipulated
                    fstDataStream_Renamed.Close()
                    bwtDataWriter.Close()

                    'Deallocate memory without waiting for the auto garbage collection thread
                    fstDataStream_Renamed = Nothing
                    bwtDataWriter = Nothing

                    're-open passed in binary bmp file projection on our successfully image file on FILESYSTEM
                    fstDataStream_Renamed = New FileStream(strTempFilePath, FileMode.Open, FileAccess.Read, FileShare.Read)

                    'grab an Image object based on the contents from the FILESTREAM object's data (getting the values from the file just written to the filesystem)
                    imgFromFileStream = Image.FromStream(fstDataStream_Renamed)

                    'Now, convert the Image to an STD PICTURE object and return it
                    objConverter = New CImageConverter
                    ReadImageObjProperty = objConverter.ImageToStdPicture(imgFromFileStream)

                    'Deallocate the conversion objects
                    imgFromFileStream = Nothing
                    objConverter = Nothing

                    'var closed to be used on DELETEFILE
                    fstDataStream_Renamed.Close()
                    fstDataStream_Renamed = Nothing

                    'DeAllocate the file from the file system
                    mobjFTWin32.DeleteFile(strTempFilePath)

                End If

                ' Closes early. The Close in PROC_EXIT then runs on a closed recordset and is
                ' absorbed by Resume Next.
                .Close()

            End With

        Else

            'No recordset was sent in
            blnPropertyExists = False

        End If

PROC_EXIT:

        On Error Resume Next

        'This is compensating for a MSOFT bug, where the imgdisplay object would not let go of the associated FILE, if it was in the window.
        'Before, using disk IO to extract the image out of the DB, it would be IMPOSSIBLE to rebuild the image, as it would have the file's stream opened.

        'Close and Discard Recordset
        If rsLocal IsNot Nothing Then
            rsLocal.Close()
            rsLocal = Nothing
        End If

        ReDim bteDataBuffer(0)

        'Deallocate these objects from memory
        objConverter = Nothing
        imgFromFileStream = Nothing

        'Reclaim just in case this object was open
        If bwtDataWriter IsNot Nothing Then
            bwtDataWriter.Close()
            bwtDataWriter = Nothing
        End If

        'Free up the file pointer
        If fstDataStream_Renamed IsNot Nothing Then
            fstDataStream_Renamed.Close()
            fstDataStream_Renamed = Nothing
        End If

        'Also, delete this file from the OS/FS
        mobjFTWin32.DeleteFile(strTempFilePath)

        Exit Function

ERR_HANDLER:

        'Trap Error
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Returns VALUE from the first matching row. It returns objDefValue when no row matches, VALUE
    ''' is Null, the table value is not listed, or an error occurs. blnPropertyExists goes False
    ''' only when no row matches.
    ''' </summary>
    Public Function ReadObjectProperty(ByRef dbScriptPrj As DAO.Database,
                                       ByVal strGUID As String,
                                       ByVal venmObjectPropertyTable As GalvoTra.genmObject_Property_Table,
                                       ByRef strPropertyName As String,
                                       ByVal objDefValue As Object,
                                       Optional ByRef blnPropertyExists As Boolean = True) As Object

        Dim rsLocal As Recordset
        Dim strSql As String
        On Error GoTo ERR_HANDLER

        ' Example: asking the LONG table for "Width" with default 100 gives 100 when no Width row
        ' exists, and also when that row's VALUE is Null.
        ReadObjectProperty = objDefValue

        If dbScriptPrj Is Nothing Then Exit Function

        'Open recordset of PropertyLines, based on this GUID
        Select Case venmObjectPropertyTable
            Case genmObject_Property_Table.BOOLEAN_PROPERTY_TABLE
                strSql = "SELECT * FROM Object_Property_Bln WHERE GUID = '" & Replace(strGUID, "'", "''") & "' AND PROPERTY_NAME = '" & FormatForSQL(strPropertyName) & "'"
            Case genmObject_Property_Table.DOUBLE_PROPERTY_TABLE
                strSql = "SELECT * FROM Object_Property_Dbl WHERE GUID = '" & Replace(strGUID, "'", "''") & "' AND PROPERTY_NAME = '" & FormatForSQL(strPropertyName) & "'"
            Case genmObject_Property_Table.LONG_PROPERTY_TABLE
                strSql = "SELECT * FROM Object_Property_Lng WHERE GUID = '" & Replace(strGUID, "'", "''") & "' AND PROPERTY_NAME = '" & FormatForSQL(strPropertyName) & "'"
            Case genmObject_Property_Table.STRING_PROPERTY_TABLE
                ' A string over 255 characters is stored as "Name", "Name_2" and so on, and this
                ' query returns only the first 255 characters.
                strSql = "SELECT * FROM Object_Property_Str WHERE GUID = '" & Replace(strGUID, "'", "''") & "' AND PROPERTY_NAME = '" & FormatForSQL(strPropertyName) & "'"
            Case genmObject_Property_Table.DATE_PROPERTY_TABLE
                strSql = "SELECT * FROM Object_Property_Date WHERE GUID = '" & Replace(strGUID, "'", "''") & "' AND PROPERTY_NAME = '" & FormatForSQL(strPropertyName) & "'"
            Case genmObject_Property_Table.IMAGE_PROPERTY_TABLE
                strSql = "SELECT * FROM Object_Property_Img WHERE GUID = '" & Replace(strGUID, "'", "''") & "' AND PROPERTY_NAME = '" & FormatForSQL(strPropertyName) & "'"
            Case Else
                ' An unlisted table value leaves both the default and blnPropertyExists unchanged.
                GoTo PROC_EXIT ' DO NOTHING
        End Select
        rsLocal = dbScriptPrj.OpenRecordset(strSql, RecordsetTypeEnum.dbOpenDynaset)

        If Not IsEmptyRecordset(rsLocal) Then

            'Two Check is required to honer the optional passed 'blnPropertyExists' on return.
            If Not IsDBNull(rsLocal.Fields("VALUE").Value) Then
                ReadObjectProperty = rsLocal.Fields("VALUE").Value
            End If

        Else

            'No recordset was sent in
            blnPropertyExists = False

        End If

PROC_EXIT:
        'Ignore all Errors
        On Error Resume Next

        'Close and Discard Recordset
        If rsLocal IsNot Nothing Then
            rsLocal.Close()
            rsLocal = Nothing
        End If

        Exit Function

ERR_HANDLER:
        'trap error

        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If
        GoTo PROC_EXIT
    End Function

    ''' <summary>
    ''' NewPassword needs objDatabase opened exclusively. A Nothing database or a refused change is
    ''' traced and returns False. A new password of "" removes the password.
    ''' </summary>
    Public Function SetDatabasePassword(ByVal strOldPassword As String,
                                        ByVal strNewPassword As String,
                                        Optional ByRef objDatabase As DAO.Database = Nothing) As Boolean

        On Error GoTo Error_Handler

        Dim blnReturnValue As Boolean

        blnReturnValue = False

        objDatabase.NewPassword(strOldPassword, strNewPassword)

        blnReturnValue = True

Proc_Exit:

        On Error Resume Next

        SetDatabasePassword = blnReturnValue

        Exit Function

Error_Handler:

        'Trap Error
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If
        GoTo Proc_Exit
    End Function

    ''' <summary>
    ''' Only error 3078 counts as a missing table. A table that opens, or any other error while
    ''' opening, returns True.
    ''' </summary>
    Public Function TableExists(ByRef objDatabase As DAO.Database,
                                ByVal strTableName As String) As Boolean

        '****************************************************************************
        'RETURNS True if the Table EXISTS
        '****************************************************************************

        Dim rsLocal As Recordset

        On Error GoTo ERR_HANDLER

        TableExists = False

        If objDatabase Is Nothing Then Exit Function

        'Reset ErrorNumber
        Err.Clear()

        'Ignore any errors, incase the table does not exist
        On Error Resume Next

        ' Err was cleared above, so the test below sees only this call's error. Under Resume Next
        ' the open does not jump to the handler.
        rsLocal = objDatabase.OpenRecordset(strTableName, RecordsetTypeEnum.dbOpenDynaset)

        If Err.Number = 3078 Then
            'Table cannot be found
            On Error GoTo PROC_EXIT
        Else
            'TABLE OPENED Successfully
            TableExists = True
        End If

PROC_EXIT:
        'Ignore all Errors
        On Error Resume Next

        If rsLocal IsNot Nothing Then
            rsLocal.Close()
            rsLocal = Nothing
        End If

        Exit Function

ERR_HANDLER:
        'trap error

        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Returns 0 on success and the VB error number on failure. String and Date values are quoted
    ''' with apostrophes doubled; other values go in as invariant-culture text, and other keys
    ''' through ToString. Table, field and key names go into the SQL as given.
    ''' </summary>
    Public Function UpdateFieldValue(ByVal strTableName As String,
                                     ByVal strPrimaryKeyFieldName As String,
                                     ByVal varPrimaryKeyValue As Object,
                                     ByVal strFieldName As String,
                                     ByRef varFieldValue As Object,
                                     ByRef objDatabase As Database) As Integer

        Dim strSql As String
        Dim strPrimaryKeyValue As String
        Dim strFieldValue As String

        On Error GoTo ERR_HANDLER

        UpdateFieldValue = 0 's Return Value. NOTICE: calling routine checks if result <> 0

        If strTableName = "" Or strFieldName = "" Or objDatabase Is Nothing Then Exit Function

        'Check if the primary key is a string or date
        If varPrimaryKeyValue.GetType.FullName = "System.String" Or varPrimaryKeyValue.GetType.FullName = "System.DateTime" Then
            ' Example: "O'Neil" becomes 'O''Neil' and 42 stays 42. A key or value of Nothing fails
            ' on GetType and returns that error number.
            strPrimaryKeyValue = "'" & Replace(varPrimaryKeyValue.ToString, "'", "''") & "'"
        Else
            strPrimaryKeyValue = varPrimaryKeyValue.ToString
        End If

        'Check if the field value is a string or date
        If varFieldValue.GetType.FullName = "System.String" Or varFieldValue.GetType.FullName = "System.DateTime" Then
            strFieldValue = "'" & Replace(varFieldValue.ToString, "'", "''") & "'"
        Else
            strFieldValue = Convert.ToString(varFieldValue, System.Globalization.CultureInfo.InvariantCulture)
        End If

        strSql = "UPDATE " & strTableName & " SET " & strFieldName & " = " & strFieldValue
        strSql = strSql & " WHERE " & strPrimaryKeyFieldName & " = " & strPrimaryKeyValue

        ' Success leaves the result at 0 even when no row matched the key.
        objDatabase.Execute(strSql)

PROC_EXIT:
        'Ignore all Errors
        On Error Resume Next

        Exit Function

ERR_HANDLER:
        'trap error

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & Err.Number() & ": '" & Err.Description()), 0, 0, False, 0, True, False)
            End If
        End If
        UpdateFieldValue = Err.Number

        GoTo PROC_EXIT
    End Function

    ''' <summary>
    ''' Writes every property of objExtProperties as an EXTENDED row under strGUID, one table per
    ''' data type. Rows are always appended, and existing rows for the GUID stay in place. Other
    ''' data types are skipped. Returns True also when dbScriptPrj is Nothing.
    ''' </summary>
    Public Function WriteExtendedObjectProperties(ByVal dbScriptPrj As DAO.Database,
                                                  ByVal objExtProperties As CProperties,
                                                  ByVal strGUID As String) As Boolean

        Dim rsLocal_Bln As Recordset
        Dim rsLocal_Dbl As Recordset
        Dim rsLocal_Lng As Recordset
        Dim rsLocal_Str As Recordset
        Dim rsLocal_Date As Recordset
        Dim objProperty As CProperty

        On Error GoTo ERR_HANDLER

        WriteExtendedObjectProperties = True

        If dbScriptPrj Is Nothing Then

        Else

            'Open All Object_Property Tables as RECORDSET's
            rsLocal_Bln = dbScriptPrj.OpenRecordset("Object_Property_Bln", RecordsetTypeEnum.dbOpenDynaset)
            rsLocal_Dbl = dbScriptPrj.OpenRecordset("Object_Property_Dbl", RecordsetTypeEnum.dbOpenDynaset)
            rsLocal_Lng = dbScriptPrj.OpenRecordset("Object_Property_Lng", RecordsetTypeEnum.dbOpenDynaset)
            rsLocal_Str = dbScriptPrj.OpenRecordset("Object_Property_Str", RecordsetTypeEnum.dbOpenDynaset)
            rsLocal_Date = dbScriptPrj.OpenRecordset("Object_Property_Date", RecordsetTypeEnum.dbOpenDynaset)

            ' Each property becomes one row, or several for strings over 255 characters.
            For Each objProperty In objExtProperties

                With objProperty

                    Select Case .DataType
                        Case genmPropertyDataType.STRING_DATA

                            WriteObjProperty(rsLocal_Str, strGUID, .Name, .Value, blnExtendedProperty:=True)

                        Case genmPropertyDataType.BOOLEAN_DATA

                            WriteObjProperty(rsLocal_Bln, strGUID, .Name, .Value, blnExtendedProperty:=True)

                        Case genmPropertyDataType.LONG_DATA

                            WriteObjProperty(rsLocal_Lng, strGUID, .Name, .Value, blnExtendedProperty:=True)

                        Case genmPropertyDataType.DOUBLE_DATA

                            WriteObjProperty(rsLocal_Dbl, strGUID, .Name, .Value, blnExtendedProperty:=True)

                        Case genmPropertyDataType.DATE_DATA

                            WriteObjProperty(rsLocal_Date, strGUID, .Name, .Value, blnExtendedProperty:=True)

                    End Select

                End With

            Next

            'Done
            WriteExtendedObjectProperties = True

            GoTo PROC_EXIT

        End If

PROC_EXIT:
        'Ignore all Errors
        On Error Resume Next

        'Close and DisposeRecordset
        If rsLocal_Bln IsNot Nothing Then
            rsLocal_Bln.Close()
            rsLocal_Bln = Nothing
        End If
        If rsLocal_Dbl IsNot Nothing Then
            rsLocal_Dbl.Close()
            rsLocal_Dbl = Nothing
        End If
        If rsLocal_Lng IsNot Nothing Then
            rsLocal_Lng.Close()
            rsLocal_Lng = Nothing
        End If
        If rsLocal_Str IsNot Nothing Then
            rsLocal_Str.Close()
            rsLocal_Str = Nothing
        End If
        If rsLocal_Date IsNot Nothing Then
            rsLocal_Date.Close()
            rsLocal_Date = Nothing
        End If

        Exit Function

ERR_HANDLER:
        'trap error

        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        Select Case lngErrorNumber
            Case 3420 'Object invalid or no longer set
                Resume Next

            Case 94 'Invalid use of Null
                'Ignore, do not set the Code Window to .Script
                Resume Next

            Case 3024 'File not found
                'Ignore
                WriteExtendedObjectProperties = False
                GoTo PROC_EXIT

            Case 3044, 3078 ' Database is exclusive, table cannot be found
                'Ignore
                WriteExtendedObjectProperties = False
                GoTo PROC_EXIT

            Case Else

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
                    End If
                End If

                RaiseEvent FTError(Err.Description(), Reflection.MethodBase.GetCurrentMethod.ToString(), lngErrorNumber, 48)

                GoTo PROC_EXIT
        End Select
    End Function

    Public Function WriteImageProperty(ByVal rsObjectProperty As DAO.Recordset,
                                       ByVal intActionID As Integer,
                                       ByVal strPropertyName As String,
                                       ByVal objPicture As stdole.StdPicture,
                                       Optional ByVal blnExtendedProperty As Boolean = False) As Boolean
        Dim strTempFilePathName As String

        Dim fstDataStream_Renamed As FileStream
        Dim bwtDataReader As BinaryReader
        ' Long because FileStream.Length is a Long; the chunk count and remainder taken from it
        ' are Integers.
        Dim intFileLen As Long
        ' Number of full 10000-byte chunks in the temporary bitmap file; the remainder goes into
        ' one last, smaller chunk. Example: a 25,000-byte file gives 2 chunks of 10000 and
        ' intExcessBytes of 5000, written by three AppendChunk calls in file order.
        Dim intRecToProc As Integer
        Dim intExcessBytes As Integer
        Dim intCounter As Integer
        Dim bytValues As Byte()

        Dim imgFromStdPicture As Image
        Dim nthHandle As IntPtr
        Dim bmpFromImage As Bitmap

        On Error GoTo ERR_HANDLER

        WriteImageProperty = False

        'Exit if incorrect parameters are passed in
        If rsObjectProperty Is Nothing Or objPicture Is Nothing Then Exit Function

        With rsObjectProperty

            ' AddNew always inserts a row. A second call for the same ACTION_ID and name adds
            ' another row rather than replacing the first.
            .AddNew()

            ' This variant keys the row by ACTION_ID rather than GUID. The recordset passed in
            ' must have ACTION_ID, PROPERTY_NAME, EXTENDED and VALUE fields.
            .Fields("ACTION_ID").Value = intActionID 'autoincrement? only if not EXTENDED

            .Fields("PROPERTY_NAME").Value = strPropertyName
            .Fields("EXTENDED").Value = blnExtendedProperty

            'Convert stdPicture to Bitmap
            nthHandle = New System.IntPtr(objPicture.Handle)
            ' FromHbitmap makes a GDI+ copy of the bitmap behind the StdPicture handle. The copy
            ' is then saved to the temporary file, and the file's bytes are what gets stored.
            imgFromStdPicture = Image.FromHbitmap(nthHandle)
            bmpFromImage = New Bitmap(imgFromStdPicture)

            'Hardcoded temp dir based on pre-initialzed filesystem
            strTempFilePathName = mobjFTWin32.FinishPath(System.IO.Path.GetTempPath, "LORRITORTempImg.bmp")

            'Use the temp dir as a place to save the image/programming
            bmpFromImage.Save(strTempFilePathName)

            'Deallocate memory without waiting for the auto garbage collection thread
            bmpFromImage.Dispose()
            bmpFromImage = Nothing
            imgFromStdPicture.Dispose()
            imgFromStdPicture = Nothing
            nthHandle = Nothing

            'Up the stream reader
            fstDataStream_Renamed = New FileStream(strTempFilePathName, FileMode.Open, FileAccess.Read)

            'Address stream from BITMAP written out
            bwtDataReader = New BinaryReader(fstDataStream_Renamed)

            'Get the Length of the stream
            intFileLen = fstDataStream_Renamed.Length

            'Proc only items that are +'re
            If intFileLen > 0 Then

                'The bytes are iterator by MAXIMUM 10000 at a time.
                'So, how many full lots of data are handled (those in the MAX 10000 range)? Those equal to 10000 exactly, or > 10000 or 2 times the max tranfer size
                intRecToProc = Int(intFileLen / 10000)

                'Any left over data chunks are added to a smaller single chunck (MOD, of of each of the individual sets)
                intExcessBytes = intFileLen Mod 10000

                'Process the full chunks' bytes so passed in object is written completely
                For intCounter = 1 To intRecToProc

                    'Clear the bytes from the workspace
                    ReDim bytValues(9999)

                    'Read set amt of data off of stream
                    bytValues = bwtDataReader.ReadBytes(10000)

                    'Write the next set of 10000 to data
                    .Fields("VALUE").AppendChunk(bytValues)

                Next intCounter

                'Process MODed data chunks (smaller than 10000, 2*10000, 3*10000 sized chunks)
                If intExcessBytes > 0 Then

                    'Clear the bytes from the workspace
                    ReDim bytValues(0 To intExcessBytes - 1)

                    'Read the left over data in. size=MOD value
                    bytValues = bwtDataReader.ReadBytes(intExcessBytes)

                    'Write the left over chunck of data
                    .Fields("VALUE").AppendChunk(bytValues)

                End If

                'End of data transfer, close out the readeer and data stream
                bwtDataReader.Close()
                ' The streams are closed here only when the file had data. For an empty file
                ' PROC_EXIT closes them, and the row is still saved with VALUE unset.
                fstDataStream_Renamed.Close()

            End If

            'Write the data to the DB
            .Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)

        End With

        WriteImageProperty = True

PROC_EXIT:
        'Ignore Errors
        On Error Resume Next

        'Deallocate these objects from memory
        If bmpFromImage IsNot Nothing Then bmpFromImage.Dispose()
        bmpFromImage = Nothing 'Disposal of the referenced image
        If imgFromStdPicture IsNot Nothing Then imgFromStdPicture.Dispose()
        imgFromStdPicture = Nothing 'Disposal of the referenced image

        'Close the file IO objects
        If bwtDataReader IsNot Nothing Then
            bwtDataReader.Close()
            bwtDataReader = Nothing
        End If
        ' The temporary file is deleted after the reader and stream are closed, because the open
        ' stream would hold the file.
        If fstDataStream_Renamed IsNot Nothing Then
            fstDataStream_Renamed.Close()
            fstDataStream_Renamed = Nothing
        End If

        ReDim bytValues(0)

        'Also, delete this file from the OS/FS
        mobjFTWin32.DeleteFile(strTempFilePathName)
        Exit Function

ERR_HANDLER:
        'trap error

        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        'trap some errors
        Select Case lngErrorNumber
            ' Error 94 resumes at the next statement. Any other error is traced, raised as FTError
            ' and returns False.
            Case 94 'Invalid use of Null, Before called Resume, However, this thwarted the VB error handlerr when callee REMOVED call to this method
                'Ignore, do not set the Code Window to .Script
                Resume Next
        End Select

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If

        RaiseEvent FTError(Err.Description(), Reflection.MethodBase.GetCurrentMethod.ToString(), lngErrorNumber, 48)

        GoTo PROC_EXIT
    End Function

    ''' <summary>
    ''' Same as WriteImageProperty but keyed by GUID, with the same 10000-byte chunking. A file of
    ''' exactly 20000 bytes gives 2 chunks and no remainder.
    ''' </summary>
    Public Function WriteImageObjProperty(ByVal rsObjectProperty As DAO.Recordset,
                                          ByVal strGUID As String,
                                          ByVal strPropertyName As String,
                                          ByVal objPicture As stdole.StdPicture,
                                          Optional ByVal blnExtendedProperty As Boolean = False) As Boolean
        Dim strTempFilePathName As String

        Dim fstDataStream_Renamed As FileStream
        Dim bwtDataReader As BinaryReader
        Dim intFileLen As Long
        Dim intRecToProc As Integer
        Dim intExcessBytes As Integer
        Dim intCounter As Integer
        Dim bytValues As Byte()

        Dim imgFromStdPicture As Image
        Dim nthHandle As IntPtr
        Dim bmpFromImage As Bitmap

        On Error GoTo ERR_HANDLER

        WriteImageObjProperty = False

        'Exit if incorrect parameters are passed in
        If rsObjectProperty Is Nothing Or objPicture Is Nothing Then Exit Function

        With rsObjectProperty

            .AddNew()

            .Fields("GUID").Value = strGUID
            .Fields("PROPERTY_NAME").Value = strPropertyName
            .Fields("EXTENDED").Value = blnExtendedProperty

            'Convert stdPicture to Bitmap
            nthHandle = New System.IntPtr(objPicture.Handle)
            imgFromStdPicture = Image.FromHbitmap(nthHandle)
            bmpFromImage = New Bitmap(imgFromStdPicture)

            'Hardcoded temp dir based on pre-initialzed filesystem
            strTempFilePathName = mobjFTWin32.FinishPath(System.IO.Path.GetTempPath, "LORRITORTempImg.bmp")

            'Use the temp dir as a place to save the image/programming
            bmpFromImage.Save(strTempFilePathName)

            'Deallocate memory without waiting for the auto garbage collection thread
            bmpFromImage = Nothing
            imgFromStdPicture = Nothing
            nthHandle = Nothing

            'Up the stream reader
            fstDataStream_Renamed = New FileStream(strTempFilePathName, FileMode.Open, FileAccess.Read)

            'Address stream from BITMAP written out
            bwtDataReader = New BinaryReader(fstDataStream_Renamed)

            'Get the Length of the stream
            intFileLen = fstDataStream_Renamed.Length

            'Proc only items that are +'re
            If intFileLen > 0 Then

                'The bytes are iterator by MAXIMUM 10000 at a time.
                'So, how many full lots of data are handled (those in the MAX 10000 range)? Those equal to 10000 exactly, or > 10000 or 2 times the max tranfer size
                intRecToProc = Int(intFileLen / 10000)

                'Any left over data chunks are added to a smaller single chunck (MOD, of of each of the individual sets)
                intExcessBytes = intFileLen Mod 10000

                'Process the full chunks' bytes so passed in object is written completely
                For intCounter = 1 To intRecToProc

                    'Clear the bytes from the workspace
                    ReDim bytValues(9999)

                    'Read set amt of data off of stream
                    bytValues = bwtDataReader.ReadBytes(10000)

                    'Write the next set of 10000 to data
                    .Fields("VALUE").AppendChunk(bytValues)

                Next intCounter

                'Process MODed data chunks (smaller than 10000, 2*10000, 3*10000 sized chunks)
                If intExcessBytes > 0 Then

                    'Clear the bytes from the workspace
                    ReDim bytValues(0 To intExcessBytes - 1)

                    'Read the left over data in. size=MOD value
                    bytValues = bwtDataReader.ReadBytes(intExcessBytes)

                    'Write the left over chunck of data
                    .Fields("VALUE").AppendChunk(bytValues)

                End If

                'End of data transfer, close out the readeer and data stream
                bwtDataReader.Close()
                fstDataStream_Renamed.Close()

            End If

            'Write the data to the DB
            .Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)

        End With

        WriteImageObjProperty = True

PROC_EXIT:
        'Ignore Errors
        On Error Resume Next

        'Deallocate these objects from memory
        bmpFromImage = Nothing 'Disposal of the referenced image
        imgFromStdPicture = Nothing 'Disposal of the referenced image

        'Close the file IO objects
        If bwtDataReader IsNot Nothing Then
            bwtDataReader.Close()
            bwtDataReader = Nothing
        End If
        If fstDataStream_Renamed IsNot Nothing Then
            fstDataStream_Renamed.Close()
            fstDataStream_Renamed = Nothing
        End If

        ReDim bytValues(0)

        'Also, delete this file from the OS/FS
        mobjFTWin32.DeleteFile(strTempFilePathName)
        Exit Function

ERR_HANDLER:
        'trap error

        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        'trap some errors
        Select Case lngErrorNumber
            Case 94 'Invalid use of Null, Before called Resume, However, this thwarted the VB error handlerr when callee REMOVED call to this method
                'Ignore, do not set the Code Window to .Script
                Resume Next
        End Select

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If

        RaiseEvent FTError(Err.Description(), Reflection.MethodBase.GetCurrentMethod.ToString(), lngErrorNumber, 48)

        GoTo PROC_EXIT
    End Function

    ''' <summary>
    ''' Appends one row per call, or several for a long string, to an open updatable recordset.
    ''' Existing rows are never updated. The result is True once the first row is written; the
    ''' result of the continuation call is not checked.
    ''' </summary>
    Public Function WriteObjProperty(ByVal rsObjectProperty As Recordset,
                                     ByVal strGUID As String,
                                     ByVal strPropertyName As String,
                                     ByVal objValue As Object,
                                     Optional ByVal blnExtendedProperty As Boolean = False,
                                     Optional ByVal intIndex As Integer = 1) As Boolean

        On Error GoTo ERR_HANDLER

        WriteObjProperty = False

        Dim intLength As Integer
        Dim strName As String
        Dim blnSplitRequired As Boolean

        blnSplitRequired = False

        'Exit if no recordset was passed in
        If rsObjectProperty Is Nothing Then Exit Function

        strName = strPropertyName

        'Add in the index is > 1, to ensure unique PROPERTY_NAME, regardless of doing ADAVANCED SEARCHES using MCK_AND_OR SELECT LOGIC
        If intIndex > 1 Then strName = strName & "_" & intIndex


        With rsObjectProperty

            .AddNew()

            .Fields("GUID").Value = strGUID
            .Fields("PROPERTY_NAME").Value = strName

            'v5.2.3 Strongly Typed Boolean, v Integer and Managed C in this method to prevent CLS errors at RUN-TIME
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
                Case "System.DateTime"
                    .Fields("VALUE").Value = CDate(objValue)
                Case "System.String"
                    intLength = Len(objValue.ToString)

                    If intLength > 0 Then
                        ' Each row holds at most 255 characters. A longer string keeps its first
                        ' 255 here and sets blnSplitRequired, so the follow-up call runs after
                        ' Update. An empty string leaves VALUE unset.
                        If intLength <= 255 Then
                            .Fields("VALUE").Value = objValue.ToString
                        Else
                            blnSplitRequired = True
                            .Fields("VALUE").Value = Left(objValue.ToString, 255)
                        End If
                    End If
                ' For a type not listed above, and for an enum whose value is not numeric, the row
                ' is still added and updated with VALUE unset. Only the trace records the
                ' unsupported type.
                Case Else
                    'v5.2.3 do sub class checks after string comparison
                    If InStr(objValue.GetType.FullName, "CEnum") > 0 Then
                        'v5.2.3 For ADVANCED CLS support, we would have to take the full object and it's BASE VALS and MAP it to the target OBJECTS PROPERTY datatype (ie. string to int 'strip'/'append' formats) THINK/CHECK THIS TOO
                        If IsNumeric(objValue) Then
                            'v5.2.3 Everything Good, simply set property
                            .Fields("VALUE").Value = CInt(objValue)
                        End If
                    Else
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Failed to WRITE Object Property Value -> Value Data Type is UNSUPPORTED -> strPropertyName = '" & strPropertyName & "' -> objValue.GetType.FullName = '" & objValue.GetType.FullName & "' -> objValue = '" & CStr(objValue) & "'"), 0, 0, False, 0, True, False)
                            End If
                        End If
                    End If
            End Select

            ' EXTENDED is set on every row, including the continuation rows of a split string.
            .Fields("EXTENDED").Value = blnExtendedProperty


            'Write the data to the DB
            .Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)

        End With

        'Recurrsive Call to loop back and add the next block of (up to 255) characters
        'No higher call is recurrsive call, the highest call is 1, then number up until False if
        'there is no additional text.
        If blnSplitRequired = True Then
            ' A string longer than 255 characters is stored as several rows. This call writes the
            ' rest, from character 256 on, under the name with the next index. Example: 600
            ' characters give "Name" with 1-255, "Name_2" with 256-510 and "Name_3" with the last
            ' 90.
            WriteObjProperty(rsObjectProperty, strGUID, strPropertyName, Mid(CStr(objValue), 256), blnExtendedProperty, intIndex + 1)
        End If

        'Success
        WriteObjProperty = True

PROC_EXIT:
        Exit Function

ERR_HANDLER:
        'trap error

        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        Select Case lngErrorNumber
            ' Error 94 resumes at the next statement, so the row is still completed. Any other
            ' error is traced and returns False without raising FTError.
            Case 94 'Invalid use of Null
                'Ignore, do not set the Code Window to .Script
                Resume Next
        End Select

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), ("Error " & lngErrorNumber & ": '" & strErrorDescription), 0, 0, False, 0, True, False)
            End If
        End If
        GoTo PROC_EXIT
    End Function

#End Region
End Class
