' Loads parts of a script project from an open DAO database into this object's model: an action's
' target-window properties, the project-wide property list, the sub-actions of a sequence action,
' and the task groups with their tasks. Each function sets its result to False first and returns
' True only at the end of its normal path. Each function uses the same error pattern: Null-value
' and invalid-object errors are skipped with Resume Next, and other errors are traced and raised
' as FTError before cleanup at ErrorHandlerExit. Per-row work is passed on to ReadAction and
' ReadTasks, reads and writes go through the shared mobjAccessDatabaseHelper,
' mobjProjectProperties and mobjTaskGroups, and ReadTaskGroups finishes by calling
' FlagBlockedActions.
Imports VB = Microsoft.VisualBasic
Imports GalvoTra
Imports JalriRel
Imports EvlaRo
Imports DAO

Partial Public Class CScriptProject

    'Current variables, collections and events of this class:
    '-------------------------------------------------------

    'Default events of this class:
    '-----------------------------

    Private Function ReadPkgTargetInfoProperties(ByRef objScriptProjectDB As Database,
                                                 ByRef objAction As CAction) As Boolean
        'Description:   Reads the Action's Extended Properties from the Target Info Extended Properties section of the ScriptProject database
        '
        'Parameters:    objScriptProjectDB  - The current, open ScriptProject database object
        '               objAction           - The current Action object
        '
        'Called by:     ReadAction()

        On Error GoTo ErrorHandler

        ' Setting False first means the early exit for a missing database or action, and any error
        ' that jumps to ErrorHandlerExit, both return False.
        ReadPkgTargetInfoProperties = False

        ' blnContinue is the only exit condition of the parent loop below, and intX is the 1-based
        ' parent index appended to each parent key.
        Dim blnContinue As Boolean
        Dim intX As Integer
        Dim intErr As Integer, strErr As String

        'Ensure all required parameters have been passed
        If objScriptProjectDB Is Nothing Or objAction Is Nothing Then GoTo ErrorHandlerExit

        ' Every property read below is keyed by the action's GUID, so .GUID must already be set on
        ' objAction before this function runs.
        With objAction

            'Read the TargetInfo Properties from the database
            'NOTE: This could probably be encapsulated in a Key Value data type

            'NOTE: We need to pass MyBase.new command string here, togheter with
            'the captions used on the properties in deserialize function
            'NOTE: Check if we could use something better like a hierarchy table for
            'target info, and read that instead of using a CSV string...

            Call mobjAccessDatabaseHelper.ReadExtendedObjectProperties(objScriptProjectDB, .ExtProp,
                                                                       .GUID)

            ' Text values such as captions and class names are read with the Action table enum.
            ' The numeric length, mode, mouse and offset values are read with the Task table enum,
            ' so a new key must follow the same pairing.
            .Caption = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                   .GUID,
                                                                   genmObject_Property_Table.gco_Action,
                                                                   "PKG_TARGETINFO_CAPTION",
                                                                   "", True)

            ' Numeric properties pass 0 as the fifth argument, where text properties pass "",
            ' matching the type of the property being assigned.
            .CaptionCheckLen = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                           .GUID,
                                                                           genmObject_Property_Table.gco_Task,
                                                                           "PKG_TARGETINFO_CAPTION_LEN",
                                                                           0, True)

            .CaptionCheckMode = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                            .GUID,
                                                                            genmObject_Property_Table.gco_Task,
                                                                            "PKG_TARGETINFO_CAPTION_MODE",
                                                                            0, True)

            .MouseX = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                  .GUID,
                                                                  genmObject_Property_Table.gco_Task,
                                                                  "PKG_TARGETINFO_MOUSEX",
                                                                  0, True)

            .MouseY = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                  .GUID,
                                                                  genmObject_Property_Table.gco_Task,
                                                                  "PKG_TARGETINFO_MOUSEY",
                                                                  0, True)

            .WindowOffsetLeft = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                            .GUID,
                                                                            genmObject_Property_Table.gco_Task,
                                                                            "PKG_TARGETINFO_WINOFFSET_LEFT",
                                                                            0, True)

            .WindowOffsetTop = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                           .GUID,
                                                                           genmObject_Property_Table.gco_Task,
                                                                           "PKG_TARGETINFO_WINOFFSET_TOP",
                                                                           0, True)

            .WindowOffsetRight = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                             .GUID,
                                                                             genmObject_Property_Table.gco_Task,
                                                                             "PKG_TARGETINFO_WINOFFSET_RIGHT",
                                                                             0, True)

            .WindowOffsetBottom = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                              .GUID,
                                                                              genmObject_Property_Table.gco_Task,
                                                                              "PKG_TARGETINFO_WINOFFSET_BOTTOM",
                                                                              0, True)

            .ClassId = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                   .GUID,
                                                                   genmObject_Property_Table.gco_Action,
                                                                   "PKG_TARGETINFO_CLASS_ID",
                                                                   "", True)

            .ClassName = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                     .GUID,
                                                                     genmObject_Property_Table.gco_Action,
                                                                     "PKG_TARGETINFO_CLASS_NAME",
                                                                     "", True)

            .RootCaption = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                       .GUID,
                                                                       genmObject_Property_Table.gco_Action,
                                                                       "PKG_TARGETINFO_ROOT_CAPTION",
                                                                       "", True)

            .RootClassID = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                       .GUID,
                                                                       genmObject_Property_Table.gco_Action,
                                                                       "PKG_TARGETINFO_ROOT_CLASS_ID",
                                                                       "", True)

            .RootClassName = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                         .GUID,
                                                                         genmObject_Property_Table.gco_Action,
                                                                         "PKG_TARGETINFO_ROOT_CLASS_NAME",
                                                                         "", True)

            .RootOwnerCaption = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                            .GUID,
                                                                            genmObject_Property_Table.gco_Action,
                                                                            "PKG_TARGETINFO_ROOT_OWNER_CAPTION",
                                                                            "", True)

            .RootOwnerClassID = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                            .GUID,
                                                                            genmObject_Property_Table.gco_Action,
                                                                            "PKG_TARGETINFO_ROOT_OWNER_CLASS_ID",
                                                                            "", True)

            .RootOwnerClassName = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                              .GUID,
                                                                              genmObject_Property_Table.gco_Action,
                                                                              "PKG_TARGETINFO_ROOT_OWNER_CLASS_NAME",
                                                                              "", True)

            'Parents
            blnContinue = True
            ' intX starts at 0 and is incremented before its first use, so the first parent keys
            ' end in 1, for example PKG_TARGETINFO_PARENT_CAPTION1.
            intX = 0
            Do While blnContinue = True

                ' Parents are read in order 1, 2, 3 and so on. The indexes must run without gaps,
                ' because the loop stops at the first missing caption index.
                intX = intX + 1

                ' This probe only tests whether the numbered caption exists, and its return value
                ' is discarded. blnContinue is the only variable that can end the loop. For
                ' example, if CAPTION1 and CAPTION2 exist but CAPTION3 does not, two parents are
                ' stored and the loop stops with intX = 3; a CAPTION4 after that gap is never
                ' read.
                Call mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                 .GUID,
                                                                 genmObject_Property_Table.gco_Action,
                                                                 ("PKG_TARGETINFO_PARENT_CAPTION" & intX),
                                                                 "",
                                                                 blnContinue)

                ' Leaving here before any setter runs keeps the missing index from being stored as
                ' an empty parent.
                If blnContinue = False Then Exit Do

                ' The caption is read a second time, now for its value. These reads pass the
                ' literal True, so they cannot change blnContinue; only the probe above controls
                ' the loop.
                .SetParentCaption(intX, mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                                   .GUID,
                                                                                   genmObject_Property_Table.gco_Action,
                                                                                   ("PKG_TARGETINFO_PARENT_CAPTION" & intX),
                                                                                   "", True))

                .SetParentClassID(intX, mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                                    .GUID,
                                                                                    genmObject_Property_Table.gco_Action,
                                                                                    ("PKG_TARGETINFO_PARENT_CLASS_ID" & intX),
                                                                                    "", True))

                .SetParentClassName(intX, mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                                      .GUID,
                                                                                      genmObject_Property_Table.gco_Action,
                                                                                      ("PKG_TARGETINFO_PARENT_CLASS_NAME" & intX),
                                                                                      "", True))

                ' The parent rectangle (left, top, right, bottom) uses the Task table enum and 0,
                ' like the window offsets above.
                .SetParentLeft(intX, mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                                 .GUID,
                                                                                 genmObject_Property_Table.gco_Task,
                                                                                 ("PKG_TARGETINFO_PARENT_LEFT" & intX),
                                                                                 0, True))

                .SetParentTop(intX, mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                                .GUID,
                                                                                genmObject_Property_Table.gco_Task,
                                                                                ("PKG_TARGETINFO_PARENT_TOP" & intX),
                                                                                0, True))

                .SetParentRight(intX, mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                                  .GUID,
                                                                                  genmObject_Property_Table.gco_Task,
                                                                                  ("PKG_TARGETINFO_PARENT_RIGHT" & intX),
                                                                                  0, True))

                .SetParentBottom(intX, mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB,
                                                                                   .GUID,
                                                                                   genmObject_Property_Table.gco_Task,
                                                                                   ("PKG_TARGETINFO_PARENT_BOTTOM" & intX),
                                                                                   0, True))

            Loop

        End With

        ' This line is also reached after errors that were skipped with Resume Next, so True means
        ' no error forced an exit, not that every property was found.
        ReadPkgTargetInfoProperties = True

ErrorHandlerExit:
        ' Cleanup and exit must not raise again once the function is already leaving.
        On Error Resume Next
        Exit Function

ErrorHandler:
        intErr = Err.Number
        strErr = Err.Description

        Select Case intErr
            ' Resume Next continues with the statement after the failing one. The property whose
            ' read failed keeps its previous value, and the remaining properties are still read.
            Case 3420 'Object invalid or no longer set
                Resume Next
            Case 94 'Invalid use of Null
                Resume Next
            ' File and path errors return False quietly, with no trace line and no FTError event.
            Case 3024 'Could not find file ' @test'
                ReadPkgTargetInfoProperties = False
                Resume ErrorHandlerExit
            Case 3044, 3078 'Path not found, Table '!MSysComplexColumns' specified in the SQL statement cannot be found
                ReadPkgTargetInfoProperties = False
                Resume ErrorHandlerExit
            Case Else
                ' The trace line is written only when a diagnostics object exists and tracing is
                ' on. The FTError event below is raised in every case of this branch.
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErr, 0, genmTraceLineColor.gco_Red)
                    End If
                End If

                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, intErr, MsgBoxStyle.Exclamation)
                Resume ErrorHandlerExit
        End Select

    End Function

    ''' <summary>
    ''' Copies each stored row into mobjProjectProperties and rebuilds multi-part values. It then
    ''' fills in a missing GUID, upgrades the stored email password when no structure version
    ''' exists, and copies the GUID, licence flag and privacy flags into module fields.
    ''' </summary>
    Private Function ReadProjectProperties(ByRef objScriptProjectDB As Database) As Boolean

        Dim strSQL As String = String.Empty
        Dim objRecordset As Recordset = Nothing
        Dim strProperty As String = String.Empty

        On Error GoTo ErrorHandler

        Dim intErr As Integer, strErr As String

        ReadProjectProperties = False

        ' Without a database the function returns False and none of the fields set at the end are
        ' updated.
        If objScriptProjectDB Is Nothing Then GoTo ErrorHandlerExit

        strSQL = "SELECT * FROM ProjectProperties"
        objRecordset = objScriptProjectDB.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenDynaset)

        With objRecordset

            ' The empty check is needed before MoveFirst, which raises an error on a DAO recordset
            ' with no rows.
            If mobjAccessDatabaseHelper.IsEmptyRecordset(objRecordset) = False Then

                .MoveFirst()

                Do While .EOF = False

                    Dim strPropertyName As String = String.Empty
                    ' The name variable is declared inside the loop with an empty initial value,
                    ' so a failed read cannot carry the previous row's name forward.
                    strPropertyName = .Fields.Item("PROPERTY_NAME").Value

                    'If the read propery exists in the propery definitions,
                    'set the value
                    If mobjProjectProperties.PropertyExists(strPropertyName) Then
                        ' A row whose name matches a defined property exactly replaces that
                        ' property's value.
                        mobjProjectProperties.SetValue(strPropertyName, .Fields.Item("VALUE").Value, True)
                    Else
                        'Look for a MultiValue property
                        'these properties should have a trailing _, separating the property
                        'name from the subnumber of the read property (eg. PROPERTY_1, PROPERTY_2)

                        '1. We first look for the trailing _
                        '   if it is not present, we ignore the property, since it is bogus

                        strProperty = strPropertyName

                        ' Characters are stripped from the right until an underscore is the last
                        ' character or nothing is left. For example, SIGNATURE_12 becomes
                        ' SIGNATURE_ after removing 2 and 1, while a name without any underscore
                        ' shrinks to "" and the row is ignored.
                        Do Until (Right(strProperty, 1) = "_" Or strProperty = "")
                            strProperty = Left(strProperty, Len(strProperty) - 1)
                        Loop

                        '2. If we found the trailing _
                        '   we remove it and check if what remains is a valid
                        '   property, if it is, we append the value to the main property
                        '   if not, we ignore the property

                        If Right(strProperty, 1) = "_" Then

                            ' Removing the underscore gives the base name, for example SIGNATURE.
                            ' Only the last underscore is treated as the separator, so A_B_3 gives
                            ' the base name A_B.
                            strProperty = Left(strProperty, Len(strProperty) - 1)

                            If strProperty <> "" Then
                                ' Each piece is appended to the base property's current value, so
                                ' rows SIGNATURE_1 = "Hel" and SIGNATURE_2 = "lo" give "Hello"
                                ' when the base starts empty. The pieces are joined in the order
                                ' the recordset returns the rows, because the SELECT sets no
                                ' ordering, and a value already in the base property stays in
                                ' front of them.
                                If mobjProjectProperties.PropertyExists(strProperty) Then
                                    'VERY IMPORTANT!
                                    'We need to use append to reconstruct the property from a multivalue
                                    mobjProjectProperties.SetValue(strProperty,
                                                                   (CStr(mobjProjectProperties.Value(strProperty)) & CStr(.Fields.Item("VALUE").Value)), True)
                                Else
                                    'Do nothing, property not found
                                End If
                            Else
                                'Do Nothing, property not found
                            End If
                        Else
                            'Do nothing, property not found
                        End If

                    End If

                    ' MoveNext is reached for every row, including ignored ones, so the loop
                    ' always moves forward toward EOF.
                    .MoveNext()

                Loop

            End If

            ' On the normal path the recordset is closed here, before the GUID and version checks
            ' run.
            .Close()

        End With

        'NOTE: Normally we should perform this check on the update process, not on validation
        If CStr(mobjProjectProperties.Value("SCRIPTPROJECTGUID")) = "" Then
            'GUID is missing, generate it.
            mobjProjectProperties.SetValue("SCRIPTPROJECTGUID", mobjFTWin32.GenerateGUID(True, True), True)
        End If

        ' The password conversion runs only when the version value is empty. A project that
        ' already has a structure version keeps its stored password as it is.
        If CStr(mobjProjectProperties.Value("PROPERTYSTRUCTUREVERSION")) = "" Then
            'PropertyStructureVersion is missing, generate it.

            'In this version, we need to decrypt and re-encrypt the password
            Dim strPassWord As String

            Dim objEncryption As New FTEncryption.CEncryption
            ' The password must be taken from the property list before the version is set, while
            ' it is still in the older encoding.
            strPassWord = mobjProjectProperties.Value("EMAILPASSWORD")

            ' The password is decoded with the older scheme first and then encoded with the
            ' current one. Reversing the order, or skipping the decode, would store text that the
            ' current scheme cannot turn back into the password.
            strPassWord = objEncryption.OldDecrypt(strPassWord, "")
            strPassWord = objEncryption.Encrypt(strPassWord)
            mobjProjectProperties.SetValue("EMAILPASSWORD", strPassWord, False)
            objEncryption = Nothing

            ' This is called only on the upgrade path, after the password has been rewritten.
            SetPropertyStructureVersion()
        End If

        ' The GUID is read after the missing-GUID step above, so it holds either the stored value
        ' or the one generated just before.
        mstrGUID = CStr(mobjProjectProperties.Value("SCRIPTPROJECTGUID"))
        ' A Null value raises error 94, which is skipped and leaves the field unchanged. Any other
        ' value that CBool cannot convert goes to the Case Else branch.
        mblnScriptProjectRequireLicense = CBool(mobjProjectProperties.Value("SCRIPTPROJECTRL"))

        'Read privacy settings from latest project file
        If CStr(mobjProjectProperties.Value("DONOTSAVEVARS")) = "-1" Then
            ' The stored flag is compared as the text "-1", the Visual Basic value of True. Any
            ' other text, including "1" or "True", gives False.
            mblnLastPrivacySetting_DoNotSaveVars = True
        Else
            mblnLastPrivacySetting_DoNotSaveVars = False
        End If

        If CStr(mobjProjectProperties.Value("CLEARCLIPBOARD")) = "-1" Then
            mblnLastPrivacySetting_ClearClipboard = True
        Else
            mblnLastPrivacySetting_ClearClipboard = False
        End If

        ReadProjectProperties = True

ErrorHandlerExit:
        ' This cleanup runs on every exit path, including the early exit, where the recordset is
        ' still Nothing.
        If Not objRecordset Is Nothing Then
            objRecordset.Close()
            objRecordset = Nothing
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        intErr = Err.Number
        strErr = Err.Description

        'NOTE: we check here for each number, to add a specifc handling per error number
        Select Case intErr
            ' A missing column, such as VALUE, skips only the statement that used it, and reading
            ' continues with the next statement.
            Case 3265 'Property not found in this collection
                Resume Next
            Case 3420 'Object invalid or no longer set
                Resume Next
            Case 94 'Invalid use of Null
                Resume Next
            Case 3024 'Could not find file ' @test'
                ReadProjectProperties = False
                Resume ErrorHandlerExit
            Case 3044, 3078 'Path not found, Table '!MSysComplexColumns' specified in the SQL statement cannot be found
                ReadProjectProperties = False
                Resume ErrorHandlerExit
            Case Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErr, 0, genmTraceLineColor.gco_Red)
                    End If
                End If

                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, intErr, MsgBoxStyle.Exclamation)
                Resume ErrorHandlerExit
        End Select

    End Function

    ''' <summary>
    ''' Fills objSequenceAction.SequenceActions with the actions stored as its sub-actions, building
    ''' each one through ReadAction.
    ''' </summary>
    Private Function ReadSequenceSubActions(ByRef objScriptProjectDB As Database,
                                            ByRef objSequenceAction As CAction) As Boolean

        Dim strSQL As String = String.Empty
        Dim objRecordset As Recordset = Nothing
        Dim objAction As CAction = Nothing

        On Error GoTo ErrorHandler

        Dim intErr As Integer, strErr As String

        ReadSequenceSubActions = False

        'Ensure all required parameters have been passed
        If objScriptProjectDB Is Nothing Or objSequenceAction Is Nothing Then GoTo ErrorHandlerExit

        ' The ID is joined directly into the SQL as a number. Sorting by
        ' SEQUENCE_SUBACTION_ORDER_NUM makes AddAction receive the sub-actions in their stored
        ' order, and IS_SEQUENCE_SUBACTION = -1 matches the value stored for True.
        strSQL = "SELECT * FROM Actions WHERE PARENT_SEQUENCE_ACTION_ID = " & objSequenceAction.ActionID & " AND IS_SEQUENCE_SUBACTION = -1 ORDER BY SEQUENCE_SUBACTION_ORDER_NUM ASC"
        objRecordset = objScriptProjectDB.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenDynaset)

        With objRecordset

            If mobjAccessDatabaseHelper.IsEmptyRecordset(objRecordset) = False Then

                .MoveFirst()

                Do While .EOF = False

                    ' ReadAction reads the row the recordset is currently on, so MoveNext must not
                    ' run before this call.
                    objAction = ReadAction(objScriptProjectDB, objRecordset)

                    ' A row that ReadAction returns as Nothing is skipped, and the remaining
                    ' sub-actions are still added in order.
                    If Not objAction Is Nothing Then

                        objSequenceAction.SequenceActions.AddAction(objAction)

                    End If

                    .MoveNext()
                Loop

            End If

            .Close()

        End With

        ' The result is True even when some rows produced no action.
        ReadSequenceSubActions = True

ErrorHandlerExit:

        ' Clearing objAction here drops the reference to the last action read, on both the normal
        ' and the error path.
        objAction = Nothing

        If Not objRecordset Is Nothing Then
            objRecordset.Close()
            objRecordset = Nothing
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        intErr = Err.Number
        strErr = Err.Description

        ' Only Null and invalid-object errors are resumed here. File and path errors go to Case
        ' Else, so unlike the other functions they are traced and raised as FTError.
        Select Case intErr
            Case 94 'Invalid use of Null
                Resume Next
            Case 3420 'Object invalid or no longer set
                Resume Next
            Case Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErr, 0, genmTraceLineColor.gco_Red)
                    End If
                End If

                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, intErr, MsgBoxStyle.Exclamation)
                Resume ErrorHandlerExit
        End Select

    End Function

    ''' <summary>
    ''' Builds a CTaskGroup for each TaskGroups row, loads its tasks, and adds it to mobjTaskGroups.
    ''' blnReadActions is passed on to ReadTasks.
    ''' </summary>
    Private Function ReadTaskGroups(ByRef objScriptProjectDB As Database,
                                    Optional ByVal blnReadActions As Boolean = True) As Boolean

        Dim strSQL As String = String.Empty
        Dim objRecordset As Recordset = Nothing
        Dim objTaskGroup As CTaskGroup = Nothing

        On Error GoTo ErrorHandler

        Dim intErr As Integer, strErr As String

        ReadTaskGroups = False

        strSQL = "SELECT * FROM TaskGroups"
        objRecordset = objScriptProjectDB.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenDynaset)

        With objRecordset

            If mobjAccessDatabaseHelper.IsEmptyRecordset(objRecordset) = False Then

                .MoveFirst()

                Do While .EOF = False

                    ' A new object is created for each row, so the groups added to the collection
                    ' do not share state, apart from the Dirty object assigned below.
                    objTaskGroup = New CTaskGroup

                    ' Every group receives the same mobjDirty reference as this project.
                    objTaskGroup.Dirty = mobjDirty

                    objTaskGroup.TaskGroupId = .Fields.Item("GROUP_ID").Value

                    ' A Null name is stored as "", so TaskGroupName is never left unset for a Null
                    ' field.
                    If Not IsDBNull(.Fields.Item("GROUP_NAME").Value) Then
                        objTaskGroup.TaskGroupName = .Fields.Item("GROUP_NAME").Value
                    Else
                        objTaskGroup.TaskGroupName = ""
                    End If

                    ' A Null SYSTEM value raises error 94, which is skipped, so SystemGroup keeps
                    ' the value the new object started with.
                    objTaskGroup.SystemGroup = CBool(.Fields.Item("SYSTEM").Value)
                    objTaskGroup.IconID = .Fields.Item("ICON_ID").Value
                    ' The tasks are read right after the group fields, before the group is added,
                    ' so the group placed in the collection already holds its tasks.
                    objTaskGroup.Version = .Fields.Item("GROUP_VER").Value

                    'Read the tasks associated to the task group
                    Call ReadTasks(objScriptProjectDB, objTaskGroup, blnReadActions)

                    ' The group is added only after ReadTasks returns. Its tasks are therefore
                    ' loaded before the next row is read.
                    Call mobjTaskGroups.AddTaskGroupObj(objTaskGroup, "", False)
                    objTaskGroup = Nothing

                    ' The result is set to True after each added group. If an unexpected error
                    ' later goes through Case Else to ErrorHandlerExit, the function still returns
                    ' True once at least one group was added. Only the file and path cases reset
                    ' it to False.
                    ReadTaskGroups = True

                    .MoveNext()
                Loop

                ' Here Close is inside the empty-recordset check, so an empty recordset is closed
                ' only by the cleanup at ErrorHandlerExit.
                .Close()

            End If

        End With

        ' This line is reached with True on both the empty-table and the filled-table paths.
        ReadTaskGroups = True

ErrorHandlerExit:

        If Not objRecordset Is Nothing Then
            objRecordset.Close()
            objRecordset = Nothing
        End If

        ' Code after ErrorHandlerExit runs on every exit, including errors and an empty table.
        ' FlagBlockedActions therefore runs once, after every group and its tasks that could be
        ' loaded are in place.
        objTaskGroup = Nothing

        'Now we can check all of the blocked actions, to make sure they
        'have no dependencies with other actions of the same task. If they
        'do, we must unblock these actions
        FlagBlockedActions()

        Exit Function

ErrorHandler:
        intErr = Err.Number
        strErr = Err.Description

        'NOTE: we check here for each number, to add a specifc handling per error number
        Select Case intErr
            ' A missing column skips only the failing statement. For example, a missing ICON_ID
            ' leaves IconID unset while the group is still read and added.
            Case 3265 'Property not found in this collection
                Resume Next
            Case 3420 'Object invalid or no longer set
                Resume Next
            Case 94 'Invalid use of Null
                Resume Next
            Case 3024 'Could not find file ' @test'
                ' File and path errors return False without a trace or event. The cleanup and
                ' FlagBlockedActions still run.
                ReadTaskGroups = False
                Resume ErrorHandlerExit
            Case 3044, 3078 'Path not found, Table '!MSysComplexColumns' specified in the SQL statement cannot be found
                ReadTaskGroups = False
                Resume ErrorHandlerExit
            Case Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErr, 0, genmTraceLineColor.gco_Red)
                    End If
                End If

                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, intErr, MsgBoxStyle.Exclamation)
                Resume ErrorHandlerExit
        End Select

    End Function

End Class
