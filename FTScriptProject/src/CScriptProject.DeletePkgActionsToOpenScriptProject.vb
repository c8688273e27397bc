Partial Public Class CScriptProject

#Region "Declarations"
    'Variables Relating to the Diagnostics object
    'be used by this script project.

    'Variables Relating to the Stack

    'variables relating to the FTP connections

    'script project identifier

#End Region '"DECLARATIONS" REGION


#Region "Script_Project_Methods__Public" 'Region for the Script_Project's Private Subroutines
    Private Function DeletePkgActionsFromRecordset(ByVal strParentGUID As String) As Boolean
        Dim objDb As DAO.Database = Nothing
        Dim objRs As DAO.Recordset = Nothing

        Dim strSQL As String = String.Empty
        Dim strObjectGUID As String = String.Empty
        Dim lngErrNumber As Integer
        Dim strErrDescription As String


        On Error GoTo Error_Handler

        'Return variable.
        DeletePkgActionsFromRecordset = False


        'Open the database.
        objDb = mobjAccessDatabaseHelper.OpenAccessDatabase(mstrFullScriptProjectPath, False, False, "", True)

        If objDb Is Nothing Then
            GoTo CleanUp
        End If

        strSQL = "SELECT * FROM Object_Property_Str WHERE PROPERTY_NAME = 'PKG_ACTION_PARENT_GUID' AND VALUE = '" & mobjFTWin32.FormatForSQL(strParentGUID) & "'"

        'Create a recordset object.
        objRs = objDb.OpenRecordset(strSQL, Type:=DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' On an empty match the recordset is closed here and again in CleanUp. CleanUp runs under
        ' On Error Resume Next, so the second Close is ignored.
        If mobjAccessDatabaseHelper.IsEmptyRecordset(objRs) Then
            objRs.Close()
            GoTo CleanUp
        Else
            With objRs
                'Move to the first record in the recordset.
                .MoveFirst()

                'Loop through each of the objects records.
                While Not .EOF
                    ' Each matching row links a child object by its GUID. That object's rows are
                    ' removed through the helpers before this linking row is deleted. The helpers
                    ' are given the file path, not objDb.
                    strObjectGUID = .Fields("GUID").Value
                    'Call the helper to remove the objects in the PKG.
                    'This helper will handled deleteing the action entries form the Object_Property and Object_Property_Str tables.
                    mobjAccessDatabaseHelper.DeleteFromObjectTable(mstrFullScriptProjectPath, strObjectGUID)
                    mobjAccessDatabaseHelper.DeleteObjectProperties(mstrFullScriptProjectPath, strObjectGUID)
                    ' In DAO a deleted row stays current but unusable until the cursor moves, so
                    ' MoveNext must follow Delete with no field reads in between.
                    .Delete()
                    .MoveNext()
                End While
            End With

            ' True only after at least one linked row was walked. An empty match, an unopened
            ' database or an early jump to CleanUp returns False, so False does not by itself mean
            ' FTError was raised.
            DeletePkgActionsFromRecordset = True

        End If

        GoTo CleanUp

Error_Handler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description

        ' Errors 94, 3021 and 3420 resume at the next statement, so one bad row does not stop the
        ' loop. Errors 3024, 3044 and 3078 end quietly without FTError. Any other code is traced,
        ' reported through FTError, and then falls through into CleanUp.
        Select Case lngErrNumber

            Case 94 'Invalid use of Null
                Resume Next

            Case 3021 'No current record
                Resume Next

            Case 3024 'file not found
                GoTo CleanUp

            Case 3044 'it is not a valid path
                GoTo CleanUp

            Case 3078 'Table does not exist
                GoTo CleanUp

            Case 3420 ' Evaluation Error
                Resume Next

            Case Else

        End Select

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.clrError)
        End If
        RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, lngErrNumber, 48)

CleanUp:
        On Error Resume Next

        If Not objRs Is Nothing Then
            objRs.Close()
            objRs = Nothing
        End If

        If Not objDb Is Nothing Then
            objDb.Close()
            objDb = Nothing
        End If

        Return DeletePkgActionsFromRecordset
    End Function

    ''' <summary>This function will delete the records related to a specific compiled object from the Integration Package file.</summary>
    ''' <remarks></remarks>
    Private Function DeleteTargetAppInfoFromRecordset(ByVal strParentGUID As String) As Boolean
        Dim objDb As DAO.Database = Nothing
        Dim objRs As DAO.Recordset = Nothing

        Dim strSQL As String = String.Empty
        Dim strObjectGUID As String = String.Empty
        Dim lngErrNumber As Integer
        Dim strErrDescription As String


        On Error GoTo Error_Handler

        'Return variable.
        DeleteTargetAppInfoFromRecordset = False


        'Open the database.
        objDb = mobjAccessDatabaseHelper.OpenAccessDatabase(mstrFullScriptProjectPath, False, False, "", True)

        If objDb Is Nothing Then
            GoTo CleanUp
        End If

        ' This differs from DeletePkgActionsFromRecordset only in the property name matched,
        ' PKG_TARGETINFO_PARENT_GUID. The same walk, return value and error rules apply.
        strSQL = "SELECT * FROM Object_Property_Str WHERE PROPERTY_NAME = 'PKG_TARGETINFO_PARENT_GUID' AND VALUE = '" & mobjFTWin32.FormatForSQL(strParentGUID) & "'"

        'Create a recordset object.
        objRs = objDb.OpenRecordset(strSQL, Type:=DAO.RecordsetTypeEnum.dbOpenDynaset)

        If mobjAccessDatabaseHelper.IsEmptyRecordset(objRs) Then
            objRs.Close()
            GoTo CleanUp
        Else
            With objRs
                'Move to the first record in the recordset.
                .MoveFirst()

                'Loop through each of the objects records.
                While Not .EOF
                    strObjectGUID = .Fields("GUID").Value
                    'Call the helper to remove the objects in the PKG.
                    'This helper will handled deleteing the action entries form the Object_Property and Object_Property_Str tables.
                    mobjAccessDatabaseHelper.DeleteFromObjectTable(mstrFullScriptProjectPath, strObjectGUID)
                    mobjAccessDatabaseHelper.DeleteObjectProperties(mstrFullScriptProjectPath, strObjectGUID)
                    .Delete()
                    .MoveNext()
                End While
            End With

            DeleteTargetAppInfoFromRecordset = True

        End If

        GoTo CleanUp

Error_Handler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description

        Select Case lngErrNumber

            Case 94 'Invalid use of Null
                Resume Next

            Case 3021 'No current record
                Resume Next

            Case 3024 'file not found
                GoTo CleanUp

            Case 3044 'it is not a valid path
                GoTo CleanUp

            Case 3078 'Table does not exist
                GoTo CleanUp

            Case 3420 ' Evaluation Error
                Resume Next

            Case Else

        End Select

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.clrError)
        End If
        RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, lngErrNumber, 48)

CleanUp:
        On Error Resume Next

        If Not objRs Is Nothing Then
            objRs.Close()
            objRs = Nothing
        End If

        If Not objDb Is Nothing Then
            objDb.Close()
            objDb = Nothing
        End If

        Return DeleteTargetAppInfoFromRecordset
    End Function

    ''' <summary>
    ''' Removes every Actions row of one task together with its rows in the five ActionDetails
    ''' tables. A positive intTaskID is used as is and strTaskName is ignored. With zero or less,
    ''' the ID is looked up by name. Returns False for a blank name, an unknown name or a task with
    ''' no actions.
    ''' </summary>
    Private Function DeleteTaskActionsFromFile(ByVal strTaskName As String, Optional ByVal intTaskID As Integer = 0) As Boolean
        Dim objDb As DAO.Database = Nothing
        Dim objRs As DAO.Recordset = Nothing
        Dim objActionDetailRs As DAO.Recordset = Nothing

        Dim lngTempTaskID As Integer
        Dim strSQL As String = String.Empty
        Dim lngErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo Error_Handler

        'Return variable.
        DeleteTaskActionsFromFile = False


        'Open the database.
        objDb = mobjAccessDatabaseHelper.OpenAccessDatabase(mstrFullScriptProjectPath, False, False, "", True)

        If objDb Is Nothing Then
            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "FAILED to Open Database (" & mstrFullScriptProjectPath & ") -> Exit Function!", 0, 0, False, GalvoTra.genmTraceLineColor.clrBlack, True, False)
            End If
            GoTo CleanUp
        End If

        If intTaskID <= 0 Then

            If Trim(strTaskName) = "" Then
                GoTo CleanUp
            End If

            'Get the Task ID.
            strSQL = "SELECT * FROM Tasks WHERE TASK_NAME = '" & mobjAccessDatabaseHelper.FormatForSQL(strTaskName) & "'"


            'Create a recordset object.
            objRs = objDb.OpenRecordset(strSQL, Type:=DAO.RecordsetTypeEnum.dbOpenDynaset)

            ' If several tasks share the name, only the TASK_ID of the first returned record is
            ' used.
            If Not mobjAccessDatabaseHelper.IsEmptyRecordset(objRs) Then
                'Set the Task ID.
                lngTempTaskID = objRs.Fields("TASK_ID").Value
            Else
                objRs.Close()
                GoTo CleanUp
            End If
            ' The lookup recordset is closed before objRs is reused for the Actions query.
            objRs.Close()
        Else

            lngTempTaskID = intTaskID

        End If

        ' Example: with intTaskID = 0 and a name found with TASK_ID 7, this gives "SELECT * FROM
        ' Actions WHERE TASK_ID = 7".
        strSQL = "SELECT * FROM Actions WHERE TASK_ID = " & lngTempTaskID

        'Create a recordset object.
        objRs = objDb.OpenRecordset(strSQL, Type:=DAO.RecordsetTypeEnum.dbOpenDynaset)

        If Not mobjAccessDatabaseHelper.IsEmptyRecordset(objRs) Then
            With objRs
                'Move to the first record in the recordset.
                .MoveFirst()

                'Loop through each of the objects records.
                While Not .EOF

                    'Get the Action's boolean details.
                    strSQL = "SELECT * FROM ActionDetails_Bln WHERE ACTION_ID = " & CInt(objRs.Fields("ACTION_ID").Value)

                    'Create a recordset object.
                    objActionDetailRs = objDb.OpenRecordset(strSQL, Type:=DAO.RecordsetTypeEnum.dbOpenDynaset)

                    ' For the current ACTION_ID, the detail rows are deleted from the _Bln, _Dbl,
                    ' _Lng, _Str and _Img tables before the action row itself. Each detail
                    ' recordset is closed before the variable is reopened for the next table.
                    With objActionDetailRs
                        If Not mobjAccessDatabaseHelper.IsEmptyRecordset(objActionDetailRs) Then
                            'Move to the first record in the recordset.
                            .MoveFirst()

                            'Loop through each of the objects records.
                            While Not .EOF
                                .Delete()
                                .MoveNext()
                            End While
                        End If
                    End With

                    'Close the recordset.
                    objActionDetailRs.Close()

                    'Get the Action's double details.
                    strSQL = "SELECT * FROM ActionDetails_Dbl WHERE ACTION_ID = " & CInt(objRs.Fields("ACTION_ID").Value)

                    'Create a recordset object.
                    objActionDetailRs = objDb.OpenRecordset(strSQL, Type:=DAO.RecordsetTypeEnum.dbOpenDynaset)

                    With objActionDetailRs
                        If Not mobjAccessDatabaseHelper.IsEmptyRecordset(objActionDetailRs) Then
                            'Move to the first record in the recordset.
                            .MoveFirst()

                            'Loop through each of the objects records.
                            While Not .EOF
                                .Delete()
                                .MoveNext()
                            End While
                        End If
                    End With

                    'Close the recordset.
                    objActionDetailRs.Close()

                    'Get the Action's long details.
                    strSQL = "SELECT * FROM ActionDetails_Lng WHERE ACTION_ID = " & CInt(objRs.Fields("ACTION_ID").Value)

                    'Create a recordset object.
                    objActionDetailRs = objDb.OpenRecordset(strSQL, Type:=DAO.RecordsetTypeEnum.dbOpenDynaset)

                    With objActionDetailRs
                        If Not mobjAccessDatabaseHelper.IsEmptyRecordset(objActionDetailRs) Then
                            'Move to the first record in the recordset.
                            .MoveFirst()

                            'Loop through each of the objects records.
                            While Not .EOF
                                .Delete()
                                .MoveNext()
                            End While
                        End If
                    End With

                    'Close the recordset.
                    objActionDetailRs.Close()

                    'Get the Action's string details.
                    strSQL = "SELECT * FROM ActionDetails_Str WHERE ACTION_ID = " & CInt(objRs.Fields("ACTION_ID").Value)

                    'Create a recordset object.
                    objActionDetailRs = objDb.OpenRecordset(strSQL, Type:=DAO.RecordsetTypeEnum.dbOpenDynaset)

                    With objActionDetailRs
                        If Not mobjAccessDatabaseHelper.IsEmptyRecordset(objActionDetailRs) Then
                            'Move to the first record in the recordset.
                            .MoveFirst()

                            'Loop through each of the objects records.
                            While Not .EOF
                                .Delete()
                                .MoveNext()
                            End While
                        End If
                    End With

                    'Close the recordset.
                    objActionDetailRs.Close()

                    'Get the Action's image details.
                    strSQL = "SELECT * FROM ActionDetails_Img WHERE ACTION_ID = " & CInt(objRs.Fields("ACTION_ID").Value)

                    'Create a recordset object.
                    objActionDetailRs = objDb.OpenRecordset(strSQL, Type:=DAO.RecordsetTypeEnum.dbOpenDynaset)

                    With objActionDetailRs
                        If Not mobjAccessDatabaseHelper.IsEmptyRecordset(objActionDetailRs) Then
                            'Move to the first record in the recordset.
                            .MoveFirst()

                            'Loop through each of the objects records.
                            While Not .EOF
                                .Delete()
                                .MoveNext()
                            End While
                        End If
                    End With

                    'Close the recordset.
                    objActionDetailRs.Close()

                    'Delete the record.
                    .Delete()

                    'Move to the next record.
                    .MoveNext()
                End While
            End With
        Else

            objRs.Close()

            GoTo CleanUp
        End If
        objRs.Close()


        ' Reached only when the task had at least one action. Errors resumed by the handler inside
        ' the loop still end here with True.
        DeleteTaskActionsFromFile = True

        GoTo CleanUp

Error_Handler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description

        Select Case lngErrNumber

            Case 94 'Invalid use of Null
                Resume Next

            Case 3021 'No current record
                Resume Next

            Case 3024 'file not found
                GoTo CleanUp

            Case 3044 'it is not a valid path
                GoTo CleanUp

            Case 3078 'Table does not exist
                GoTo CleanUp

            Case 3420 ' Evaluation Error
                Resume Next

            Case Else

        End Select

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.clrError)
        End If
        RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, lngErrNumber, 48)

CleanUp:
        On Error Resume Next

        If Not objRs Is Nothing Then
            objRs.Close()
            objRs = Nothing
        End If

        If Not objActionDetailRs Is Nothing Then
            objActionDetailRs.Close()
            objActionDetailRs = Nothing
        End If

        If Not objDb Is Nothing Then
            objDb.Close()
            objDb = Nothing
        End If

        Return DeleteTaskActionsFromFile
    End Function


    ''' <summary>This procedure will flag all Actions in the project that will not execute</summary>
    ''' <remarks></remarks>
    Public Sub FlagBlockedActions()
        Dim objGroup As CTaskGroup = Nothing
        Dim objTask As CTask = Nothing
        Dim objAction As CAction = Nothing

        On Error GoTo ErrHandler

        'Loop through each task group and make sure that all the Actions that are not allowed to be executed from where they are currently at are marked as blocked.
        For Each objGroup In mobjTaskGroups

            'Loop through each task within the group and check each action
            For Each objTask In objGroup.Tasks

                For Each objAction In objTask

                    ' Every action is reassigned, so actions that are no longer blocked are
                    ' cleared as well as new ones set. An error on one action is traced and Resume
                    ' Next moves on, so the rest are still checked.
                    objAction.Blocked = IsActionBlocked(objAction, 0, 0)

                Next objAction

            Next objTask

        Next objGroup

NormalExit:
        On Error Resume Next
        objAction = Nothing
        objTask = Nothing
        objGroup = Nothing

        GoTo PROC_EXIT

ErrHandler:
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(
                System.Reflection.MethodBase.GetCurrentMethod(),
                "Error = '" & Err.ToString & "'",
                0, 0,
                False,
                GalvoTra.genmTraceLineColor.clrBlack,
                True, False)
        End If

        Resume Next

PROC_EXIT:

        Exit Sub

    End Sub

    ''' <summary>This procedure will initialize the Project. The only parameters set will be the
    '''   Task Group collection and the ScriptMain value.</summary>
    Private Sub InitializeProject(Optional blnCloseOpenDB As Boolean = True)
        ' <UDT COMPLETE="TRUE" RECVD="FALSE"></UDT>
        On Error GoTo INIT_ERROR
        ' The name and path are cleared first. The delete methods in this class open the database
        ' from mstrFullScriptProjectPath, so they depend on a path being set again.
        mstrScriptProjectName = ""
        mstrFullScriptProjectPath = ""
        Ready = False
        ' Unlike the members below, this one is not checked for Nothing. Any error in a step is
        ' traced, and Resume Next lets the remaining resets still run.
        mobjTaskGroups.InitializeTaskGroups()


        If Not mobjVariables Is Nothing Then
            mobjVariables.DeleteAllVariables(False)
        End If

        If Not mobjLookupLists Is Nothing Then
            mobjLookupLists.DeleteAllLookupLists(False)
        End If

        If Not mobjEmulatorConnections Is Nothing Then
            mobjEmulatorConnections.DeleteAllEmulatorConnections(False)
        End If


        If Not mobjExcelConnections Is Nothing Then
            mobjExcelConnections.DeleteAllExcelConnections(False)
        End If

        If Not mobjPdfConnections Is Nothing Then
            mobjPdfConnections.DeleteAllPDFConnections(False)
        End If


        If Not mobjFileTemplates Is Nothing Then
            mobjFileTemplates.RemoveAll(False)
        End If

        If Not mobjFtpConnections Is Nothing Then
            mobjFtpConnections.DeleteAllFtpConnections(False)
        End If

        ' With blnCloseOpenDB False, the engine database is left open while everything else is
        ' reset.
        If blnCloseOpenDB Then
            If Not mobjEngine_Database Is Nothing Then
                mobjEngine_Database.CloseDatabase(True)
            End If
        End If

        If Not mobjStack Is Nothing Then
            mobjStack.ClearStack()
        End If

        If Not mobjIntegrationPkg Is Nothing Then
            mobjIntegrationPkg = Nothing
        End If
        ' A fresh package replaces the old one. Because the field is WithEvents, Handles-bound
        ' handlers move to the new instance. It is given the project's own mobjDirty, so its
        ' changes are tracked by the same dirty object.
        mobjIntegrationPkg = New CPackage_IntegrationPackage
        mobjIntegrationPkg.Dirty = mobjDirty


        ' Done last, so the properties and mstrGUID are reset after every collection has been
        ' emptied.
        InitializeProjectProperties()


INIT_EXIT:
        Exit Sub

INIT_ERROR:
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(
                System.Reflection.MethodBase.GetCurrentMethod(),
                "Error = '" & Err.ToString & "'",
                0, 0,
                False,
                GalvoTra.genmTraceLineColor.clrBlack,
                True, False)
        End If

        Resume Next

    End Sub

    ''' <summary>Initialized the project properties in preparation for opening a project file.
    '''    Properties are used for storing data that needs to (potentially) be known at run time.  It
    '''    is also used to store data that is configured by the user in design time that is changed
    '''    at run time but should be maintained when the project is saved.
    '''    This procedure should be called every time a new project is created or opened.</summary>
    Private Sub InitializeProjectProperties()
        ' <UDT COMPLETE="TRUE" RECVD="FALSE"></UDT>
        Const cstrPropName_EmailSmtpServerName As String = "EMAILSMTPSERVERNAME" 'The SMTP Server name property
        Const cstrPropName_EmailPort As String = "EMAILPORT"                     'The Port property for the SMTP Server
        Const cstrPropName_EmailUserName As String = "EMAILUSERNAME"             'The user name used in the SMTP Server
        Const cstrPropName_EmailPassword As String = "EMAILPASSWORD"             'The password used with the SMTP Server
        Const cstrPropName_EmailDisplayName As String = "EMAILDISPLAYNAME"      'The Display Name
        Const cstrPropName_EmailEnableSSL As String = "EMAILENABLESSL"          'Enable SSL


        On Error GoTo INIT_PROPERTIES_ERROR

        'Make sure the Project's Properties Object exists.
        If mobjProjectProperties Is Nothing Then
            ' Created on first use only. Later calls reuse the same object and rely on Clear below
            ' to drop old properties.
            mobjProjectProperties = New JalriRel.CProperties
            mobjProjectProperties.Diagnostics = mobjDiagnostics
        End If

        'Update the Project's Properties Object (for the Email Scripting Library use)
        With mobjProjectProperties
            'Before creating new properties delete all possible old and new properties
            .Clear()

            'The SMTP Server name property.
            .CreateProperty(cstrPropName_EmailSmtpServerName, GalvoTra.genmPropertyDataType.ptyDTString, GalvoTra.genmPropertyType.ptpNormal, Nothing, Nothing, False)
            'The Port property for the SMTP Server.
            .CreateProperty(cstrPropName_EmailPort, GalvoTra.genmPropertyDataType.ptyDTString, GalvoTra.genmPropertyType.ptpNormal, Nothing, Nothing, False)
            'Enable SSL property.
            .CreateProperty(cstrPropName_EmailEnableSSL, GalvoTra.genmPropertyDataType.ptyDTString, GalvoTra.genmPropertyType.ptpNormal, Nothing, Nothing, False)
            'Requires Authentication
            .CreateProperty("EMAILREQAUTH", GalvoTra.genmPropertyDataType.ptyDTString, GalvoTra.genmPropertyType.ptpNormal, Nothing, Nothing, False)
            'The user name used in the SMTP Server.
            .CreateProperty(cstrPropName_EmailUserName, GalvoTra.genmPropertyDataType.ptyDTString, GalvoTra.genmPropertyType.ptpNormal, Nothing, Nothing, False)
            'The password used with the SMTP Server.
            .CreateProperty(cstrPropName_EmailPassword, GalvoTra.genmPropertyDataType.ptyDTString, GalvoTra.genmPropertyType.ptpNormal, Nothing, Nothing, False)
            'The Display Name property (aka the email 'From' name)
            .CreateProperty(cstrPropName_EmailDisplayName, GalvoTra.genmPropertyDataType.ptyDTString, GalvoTra.genmPropertyType.ptpNormal, Nothing, Nothing, False)

            'Do Not Save VARIABLEs property
            .CreateProperty("DONOTSAVEVARS", GalvoTra.genmPropertyDataType.ptyDTString, GalvoTra.genmPropertyType.ptpNormal, Nothing, Nothing, False)

            'Clear ClipBoard property (Active-X, GUI Text Transfer Action)
            .CreateProperty("CLEARCLIPBOARD", GalvoTra.genmPropertyDataType.ptyDTString, GalvoTra.genmPropertyType.ptpNormal, Nothing, Nothing, False)
            'GUID for the script project
            .CreateProperty("SCRIPTPROJECTGUID", GalvoTra.genmPropertyDataType.ptyDTString, GalvoTra.genmPropertyType.ptpNormal, Nothing, Nothing, False)
            ' The cached GUID is reset together with its property, so no GUID from a previously
            ' opened project remains.
            mstrGUID = ""

            ' Every property here uses the string data type except SCRIPTPROJECTRL. It is the only
            ' boolean and the only one given an explicit default.
            .CreateProperty("PROPERTYSTRUCTUREVERSION", GalvoTra.genmPropertyDataType.ptyDTString, GalvoTra.genmPropertyType.ptpNormal, Nothing, Nothing, False)

            'Readonly property for Project
            .CreateProperty("SCRIPTPROJECTRL", GalvoTra.genmPropertyDataType.ptyDTBoolean, GalvoTra.genmPropertyType.ptpNormal, Nothing, Nothing, False)
            'SCRIPTPROJECTRL (default value "false")
            .SetValue("SCRIPTPROJECTRL", False, False)
            ' The botflow publishing state lives in these same properties (PUBLISH_*).
            mobjPublish = New CPublish(mobjProjectProperties)

        End With

INIT_PROPERTIES_EXIT:
        Exit Sub

INIT_PROPERTIES_ERROR:
        'Add the error code to the source
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.clrBlack, True, False)
        End If

        ' Resume Next means one failing CreateProperty does not stop the remaining properties from
        ' being created.
        Resume Next
    End Sub

    ''' <summary>
    ''' True only when the action at the top stack item's ActionPointer in the current task is
    ''' Selected. An empty stack or an out-of-range pointer raises an error that is traced. The
    ''' result was set to False first.
    ''' </summary>
    Private Function IsExecutionPtrSelected() As Boolean
        Dim lngActionPtr As Integer

        On Error GoTo ErrorHandler

        IsExecutionPtrSelected = False

        lngActionPtr = mobjStack.GetTopStackItem.ActionPointer

        If Me.CurrentTask(lngActionPtr).Selected Then
            IsExecutionPtrSelected = True
        End If

NormalExit:
        On Error Resume Next

        Exit Function

ErrorHandler:
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(
                System.Reflection.MethodBase.GetCurrentMethod(),
                "Error = '" & Err.ToString & "'",
                0, 0,
                False,
                GalvoTra.genmTraceLineColor.clrBlack,
                True, False)

        End If
        Resume Next
    End Function

    ''' <summary>Locks or unlocks all Actions in every Task of the project.</summary>
    Public Sub LockAllActions(ByVal blnLockOn As Boolean)
        'set the error handler
        On Error GoTo ERROR_RTN

        Dim blnDirtyProject As Boolean = False
        Dim blnDirty As Boolean = False

        'Get each task within each task group and set the lock state

        For Each objGroup As CTaskGroup In mobjTaskGroups

            'Lock all actions on a task-by-task basis
            blnDirty = objGroup.Tasks.LockAllActions(blnLockOn)
            ' A group returns True only when it changed something. One True is enough to mark the
            ' whole project dirty.
            If blnDirty Then
                blnDirtyProject = True
            End If
        Next objGroup


        ' When no group changed anything, neither the dirty flag nor LockAllActionsEvent is
        ' touched, so the UI is not repainted for a no-op.
        If blnDirtyProject Then
            mobjDirty.Dirty = True
            'Raise the lock all actions command as an event so the UI can do a re-paint
            RaiseEvent LockAllActionsEvent(blnLockOn)
        End If


NORMAL_EXIT:

        'used to prevent problems due to exiting a procedure from an error handler
        'Note: always used the syntax when redirecting code to exit a procedure
        On Error Resume Next

        'exit
        Exit Sub

ERROR_RTN:

        'handle errors that will interupt a script or executable application
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(
                System.Reflection.MethodBase.GetCurrentMethod(),
                "Error = '" & Err.ToString & "'",
                0, 0,
                False,
                GalvoTra.genmTraceLineColor.clrBlack,
                True, False)
        End If

        'resume execution with the statement following the one that failed
        Resume Next

    End Sub


#Region "OpenScriptProject"

    ''' <summary>
    ''' With strFullScriptProjectPath empty, the user picks a file. Otherwise the given path must
    ''' exist. Cancelling the dialog or giving a missing file returns False without reading
    ''' anything.
    ''' </summary>
    Public Function OpenScriptProject(Optional hwndOwnerWindow As Integer = 0, Optional strFullScriptProjectPath As String = "", Optional blnPromptForDirtySave As Boolean = True, Optional blnAutoSave As Boolean = False, Optional blnUpdateRecentDocList As Boolean = True, Optional blnCloseOpenDB As Boolean = True, Optional blnResetStack As Boolean = True) As Boolean

        Dim blnLogicalOnlyRestart As Boolean

        Dim strFilter As String = String.Empty
        Dim objCommonDlg        As System.Windows.Forms.OpenFileDialog = Nothing
        Dim blnResult           As Boolean

        Dim strProjectFileName  As String = String.Empty

        On Error GoTo ERROR_RTN

        OpenScriptProject = False

        RaiseEvent StopTaskEditorRedrawEvent(blnLogicalOnlyRestart)

        If strFullScriptProjectPath = "" Then

            objCommonDlg = New System.Windows.Forms.OpenFileDialog

            'Set up the openfile dialog
            strFilter = "Foxtrot Project (*" & LCase(".fsp") & ")|*" & LCase(".fsp") & "|All Files (*.*)|*.*"
            'Set the Open Dialog title
            With objCommonDlg
                .Title = "Open Project"
                .InitialDirectory = mobjCurrentUser.FTOPrefVal(GalvoTra.genmFTO.ftoDoScriptProjectDir)
                ' strFilter evaluates to "... (*.fsp)|*.fsp|All Files (*.*)|*.*". FilterIndex is
                ' 1-based, so 1 selects the .fsp entry.
                .Filter = strFilter
                .FilterIndex = 1
                .Multiselect = False
                .ShowReadOnly = False
                .CheckFileExists = True
                .CheckPathExists = True

                .SupportMultiDottedExtensions = False

                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    If .FileName <> "" Then
                        strProjectFileName = .FileName
                    End If
                Else
                    GoTo NORMAL_EXIT
                End If
            End With

        Else
            'The project file exists. Use it.
            If mobjFTWin32.FileExists(strFullScriptProjectPath, True, False) Then
                strProjectFileName = strFullScriptProjectPath
            Else
                GoTo NORMAL_EXIT
            End If
        End If

        ' The wait cursor is set only after any dialog has closed. NORMAL_EXIT restores the
        ' default cursor on every exit, including after an error.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Trim the Project File Name in case Null characters were contained in it.
        strProjectFileName = mobjFTWin32.StripNulls(Trim(strProjectFileName))

        'Read in the project file.
        blnResult = ReadScriptProject(strProjectFileName, blnPromptForDirtySave, blnAutoSave, blnCloseOpenDB, blnResetStack, True, True, True, True, True, True, True, True, True, True)

        If blnResult Then
            'Reset to the top of the Startup Task.
            mobjStack.ResetToTopOfStartupTask()

            If blnUpdateRecentDocList Then
                mobjCurrentUser.FTOPrefs.FTO_AddRecentDoc(strProjectFileName, True)
            End If
        End If

        ' This is set even when ReadScriptProject returns False, so True here means a file was
        ' chosen and a read was attempted, not that the project loaded. blnResult only gates the
        ' stack reset and the recent document list above, and the history entry below is logged
        ' either way.
        OpenScriptProject = True

        RaiseEvent LogHistory(GalvoTra.genmHistoryEventID.hstOpenProject, "", "", "", mobjFTWin32.StripNulls(Trim(strProjectFileName)), "", "", "", "", "", False, "")


NORMAL_EXIT:

        On Error Resume Next

        objCommonDlg = Nothing

        'raise the starttaskeditor redraw event
        If blnLogicalOnlyRestart Then
            ' The start event fires only when blnLogicalOnlyRestart is True. This method passes it
            ' to the stop event at entry and assigns it nowhere else.
            RaiseEvent StartTaskEditorRedrawEvent()
        End If

        'set the cursor to the default icon
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Exit Function

' Errors jump to NORMAL_EXIT instead of resuming, so the remaining steps are skipped. The result
' stays False unless it had already been set True.
ERROR_RTN:
        'handle errors that will interupt a script or executable application
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(
                System.Reflection.MethodBase.GetCurrentMethod(),
                "Error = '" & Err.ToString & "'",
                0, 0,
                False,
                GalvoTra.genmTraceLineColor.clrBlack,
                True, False)
        End If

        'go to the normal exit of the procedure
        GoTo NORMAL_EXIT

    End Function

#End Region

#End Region '"CScript_Project_Methods_Public" REGION

End Class
