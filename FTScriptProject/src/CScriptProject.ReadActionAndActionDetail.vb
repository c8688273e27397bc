' Builds a CAction from the current row of a DAO actions recordset, then upgrades older stored
' actions in place. ReadActionDetails fills in the action's details, and a fixed series of checks
' then runs on it. Those checks map retired action types onto current ones, add missing properties
' with defaults, and move renamed properties. They also re-encrypt or retype some values and raise
' the action's version so the upgrade is recorded. ReadActionDetail reads one detail value: it
' filters the shared details recordset by property name, opens a snapshot of the match, and
' returns the stored value or the caller's default, always clearing the filter afterwards. Both
' functions report errors through the diagnostics trace, and ReadAction also raises its FTError
' event, instead of letting the errors propagate.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports FTCollection
Imports MiraRex
Imports EvlaRo
Imports FTEncryption
Imports GalvoTra
Imports FTIDs
Imports FTObjects
Imports LansaVik
Imports ZallaVel
Imports FTWin32
Partial Public Class CScriptProject
#Region "Declarations"
#End Region
#Region "CScriptProject_ReadAction"

    ''' <summary>
    ''' Reads only the row rsActions is currently on and never moves the cursor, so the caller
    ''' positions and advances the recordset. It returns Nothing when either argument is missing or
    ''' when an unhandled error stops it before the final assignment.
    ''' </summary>
    Private Function ReadAction(ByRef objScriptProjectDB As DAO.Database, ByRef rsActions As DAO.Recordset) As CAction
        Dim lngActionID As Long
        Dim lngLineNum As Long
        Dim lngParentLineNum As Long
        Dim lvntDefValue As Object
        Dim lstrPropertyName As String
        Dim lenmDataType As GalvoTra.genmPropertyDataType
        Dim lenmPropertyType As GalvoTra.genmPropertyType
        Dim lintActionType As Integer
        Dim lobjCurrentAction As CAction = Nothing
        Dim lobjActionDefs As CActionDefs = Nothing
        Dim lintMinorVer As Integer
        Dim lintRevisionVer As Integer
        Dim lstrAction As String
        Dim lstrRequiredValue As String = String.Empty
        Dim objEncrypt As FTEncryption.CEncryption = Nothing
        Dim objOldEncrypt As FTEncryption.CGeneric_Encryption_Legacy = Nothing
        Dim lstrNewEncrypt As String = String.Empty
        Dim lstrOldEncrypt As String
        Dim lintErrNumber As Integer
        Dim lstrErrDescription As String

        ' Error numbers 94 and 3420 resume at the next statement, so a null or stale field leaves
        ' only that one value at whatever it already held and reading continues. Any other error
        ' abandons the action.
        On Error GoTo ErrorHandler

        ReadAction = Nothing
        ' This check comes before anything is created, so a missing database or recordset costs
        ' nothing and yields Nothing.
        If objScriptProjectDB Is Nothing Or rsActions Is Nothing Then
            Return ReadAction
        End If

        ' The definitions object is used only to translate the stored ACTION_KEY into the action
        ' type enum, and it is released in the tidy-up block.
        lobjActionDefs = New CActionDefs
        lobjCurrentAction = New CAction

        With rsActions

            lobjCurrentAction.ActionID = .Fields("ACTION_ID").Value
            lobjCurrentAction.TaskId = .Fields("TASK_ID").Value
            lobjCurrentAction.ActionType = lobjActionDefs.RetrieveActionTypeFromActionKey(.Fields("ACTION_KEY").Value)
            lobjCurrentAction.Breakpoint = .Fields("BREAKPOINT").Value
            ' ACTIONLOCKED, ACTION_VER_MINOR and ACTION_VER_REV are checked for before use, so
            ' databases whose schema lacks these columns still load, as unlocked with minor and
            ' revision 0.
            If mobjAccessDatabaseHelper.FieldExistsInRecordset(rsActions, "ACTIONLOCKED") = True Then
                lobjCurrentAction.Locked = .Fields("ACTIONLOCKED").Value
            Else
                lobjCurrentAction.Locked = False
            End If

            ' A null NOTES value becomes an empty string, so Notes is never left unset.
            If Not IsDBNull(.Fields("NOTES").Value) Then
                lobjCurrentAction.Notes = CStr(.Fields("NOTES").Value)
            Else
                lobjCurrentAction.Notes = ""
            End If

            ' The SKIP column is what drives the Disabled flag.
            lobjCurrentAction.Disabled = .Fields("SKIP").Value
            lobjCurrentAction.Color = .Fields("COLOR").Value
            lobjCurrentAction.LineNum = .Fields("LINE_NUM").Value
            lobjCurrentAction.ParentLineNum = .Fields("PARENT_LINE_NUM").Value
            lobjCurrentAction.Version = .Fields("ACTION_VER").Value
            If mobjAccessDatabaseHelper.FieldExistsInRecordset(rsActions, "ACTION_VER_MINOR") = True Then
                lobjCurrentAction.VersionMinor = .Fields("ACTION_VER_MINOR").Value
            Else
                lobjCurrentAction.VersionMinor = 0
            End If

            If mobjAccessDatabaseHelper.FieldExistsInRecordset(rsActions, "ACTION_VER_REV") = True Then
                lobjCurrentAction.VersionRevision = .Fields("ACTION_VER_REV").Value
            Else
                lobjCurrentAction.VersionRevision = 0
            End If

            ' Any version from 5.4.4 through 5.4.7 inclusive is normalized to 5.4.1. For example,
            ' 5.4.6 becomes 5.4.1, while 5.4.3 and 5.4.8 are left alone. This runs before
            ' ReadActionDetails, so that call already sees the normalized version.
            If lobjCurrentAction.CompareVersion(genmActionVersion.genmActionVerGreaterThanOrEqual, 5, 4, 4) And lobjCurrentAction.CompareVersion(genmActionVersion.genmActionVerLessThanOrEqual, 5, 4, 7) Then
                lobjCurrentAction.Version = 5
                lobjCurrentAction.VersionMinor = 4
                lobjCurrentAction.VersionRevision = 1
            End If
            'Read the action's data from the ACTIONDETAILS table
            If mobjDiagnostics?.IsTraceOn Then
                Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod _
                        , "Bef call to -> ReadActionDetails(objScriptProjectDB, objNewAction)")
            End If
            ' Every upgrade step below works on the action as populated here, so this call must
            ' stay ahead of them.
            ReadActionDetails(objScriptProjectDB, lobjCurrentAction)
            If mobjDiagnostics?.IsTraceOn Then
                Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod _
                        , "Aft call to -> ReadActionDetails(objScriptProjectDB, objNewAction)")
            End If
        End With

        ' The blocks below run top to bottom and each one tests ActionType as it stands at that
        ' moment, so a type produced by one block is visible to the checks after it. A new mapping
        ' must therefore go after any block whose output it depends on.
        With lobjCurrentAction

            ' For HTML targets, the numeric CaptionCheckMode is turned into the
            ' ELEM_CAPTION_VALIDATION property. For example, mode 2 with CaptionCheckLen 5 gives
            ' LEADINGCHARS plus ELEM_CAPTION_LEADING_CHARS set to 5. Any other mode creates the
            ' property without a value. Nothing is done if the property already exists, so an
            ' action that was saved after upgrading is not overwritten.
            If .TargetTechnology = genmTechnology.genmTechnHTML Then
                If .ExtProp.PropertyExists("ELEM_CAPTION_VALIDATION") = False Then
                    .ExtProp.CreateProperty("ELEM_CAPTION_VALIDATION", genmPropertyDataType.genmEnmType, genmPropertyType.genmPropTypeExternal)
                    Select Case .CaptionCheckMode
                        Case 0
                            .ExtProp.SetValue("ELEM_CAPTION_VALIDATION", genmElemCaptionValidation.genmElemCaption_VALIDATIONTYPE_NONE)
                        Case 1
                            .ExtProp.SetValue("ELEM_CAPTION_VALIDATION", genmElemCaptionValidation.genmElemCaption_VALIDATIONTYPE_WHOLE)
                        Case 2
                            .ExtProp.SetValue("ELEM_CAPTION_VALIDATION", genmElemCaptionValidation.genmElemCaption_VALIDATIONTYPE_LEADINGCHARS)
                            .ExtProp.CreateProperty("ELEM_CAPTION_LEADING_CHARS", genmPropertyDataType.genmEnmType, genmPropertyType.genmPropTypeExternal)
                            .ExtProp.SetValue("ELEM_CAPTION_LEADING_CHARS", .CaptionCheckLen)
                    End Select
                End If
            End If

            ' A sequence action loads its sub-actions from the same database, after its own
            ' details are in place.
            If .ActionType = genmAction.genmActSequence Then
                Call Me.ReadSequenceSubActions(objScriptProjectDB, lobjCurrentAction)
            End If

            ' Keystroke actions from before these options existed get a default keyboard and two
            ' boolean options created only if absent, so stored settings are kept.
            If .ActionType = genmAction.genmActSendKeyStroke Then
                If .ExtProp.PropertyExists("KEYBOARD") = False Then
                    .ExtProp.CreateProperty("KEYBOARD", genmPropertyDataType.genmEnmType, genmPropertyType.genmPropTypeExternal)
                    .ExtProp.SetValue("KEYBOARD", genmSendKeyboard.genmKeyboardDefault)
                End If
                If .ExtProp.PropertyExists("CLICK_TARGET_BEFORE_SEND") = False Then
                    .ExtProp.CreateProperty("CLICK_TARGET_BEFORE_SEND", genmPropertyDataType.genmBoolType, genmPropertyType.genmPropClickTargetBeforeSend, False, False)
                End If
                If .ExtProp.PropertyExists("TAB_OUT_AFTER_SEND") = False Then
                    .ExtProp.CreateProperty("TAB_OUT_AFTER_SEND", genmPropertyDataType.genmBoolType, genmPropertyType.genmPropTabOutAfterSend, False, False)
                End If

                'Encryption 'v11 in version 16
                If .CompareVersion(genmActionVersion.genmActionVerLessThan, 11, 0, 0) And .CompareVersion(genmActionVersion.genmActionVerGreaterThan, 0, 0, 0, True) Then
                    ' encrypted data
                    If .ExtProp.Value("ENCRYPTED") Then
                        objEncrypt = New FTEncryption.CEncryption
                        objOldEncrypt = New FTEncryption.CGeneric_Encryption_Legacy
                        'text data
                        lstrNewEncrypt = .ExtProp.Value("DATA")
                        lstrNewEncrypt = objOldEncrypt.DecryptText(lstrNewEncrypt)
                        lstrNewEncrypt = objEncrypt.Encrypt(lstrNewEncrypt)

                        .ExtProp.SetValue("DATA", lstrNewEncrypt)

                        ' The modified version records the version of the running application that
                        ' performed the upgrade.
                        .ModifiedVersion = mobjFTWin32.VersionMajor
                        .ModifiedVersionMinor = mobjFTWin32.VersionMinor
                        .ModifiedVersionRevision = mobjFTWin32.VersionRevision

                        ' for encryption need to increase version
                        .Version = 11
                        .VersionMinor = 0
                        .VersionRevision = 11
                        objEncrypt = Nothing
                    End If
                End If
            End If

            ' For interactive window activation, ITEMA is compared upper-cased, so any casing of
            ' "the target's caption" is replaced. REMOVEACCELERATORAMPERSANDS is added as True
            ' only when missing.
            If .ActionType = genmAction.genmActWinActivate Then
                If .ExtProp.Value("INTERACTIVE") Then
                    If UCase(.ExtProp.Value("ITEMA")) = "THE TARGET'S CAPTION" Then
                        .ExtProp.SetValue("ITEMA", "the target's text")
                    End If
                    If .ExtProp.PropertyExists("REMOVEACCELERATORAMPERSANDS") = False Then
                        .ExtProp.CreateProperty("REMOVEACCELERATORAMPERSANDS", genmPropertyDataType.genmBoolType, genmPropertyType.genmPropTypeExternal)
                        .ExtProp.SetValue("REMOVEACCELERATORAMPERSANDS", True, True)
                    End If
                End If
            End If

            ' A deselect action becomes a screenshot action, and a missing IMAGETARGET defaults to
            ' the full window.
            If .ActionType = genmAction.genmActDeselect Then
                .ActionType = genmAction.genmActTakeScreenShot
                If .ExtProp.PropertyExists("IMAGETARGET") = False Then
                    .ExtProp.CreateProperty("IMAGETARGET", genmPropertyDataType.genmEnmType, genmPropertyType.genmPropTypeExternal)
                    .ExtProp.SetValue("IMAGETARGET", genmScreenShotImageTarget.genmImageTargetWindowFull)
                End If
            End If

            ' The three DCOM types are renamed to their .NET or application-property counterparts
            ' without touching any properties.
            If .ActionType = genmAction.genmActDCOMSetProperty Then
                .ActionType = genmAction.genmActDotNetSetProperty
            End If

            If .ActionType = genmAction.genmActDCOMCheckProperty Then
                .ActionType = genmAction.genmActCheckApplicationProperty
            End If

            If .ActionType = genmAction.genmActDCOMRunMethod Then
                .ActionType = genmAction.genmActDotNetRunMethod
            End If

            ' Lock-file actions become set-file-state actions. A missing LOCKTYPE is set to Lock,
            ' so the converted action still locks.
            If .ActionType = genmAction.genmActLockFile Then
                .ActionType = genmAction.genmActSetFileState
                If .ExtProp.PropertyExists("LOCKTYPE") = False Then
                    .ExtProp.CreateProperty("LOCKTYPE", genmPropertyDataType.genmEnmType, genmPropertyType.genmPropTypeExternal)
                    .ExtProp.SetValue("LOCKTYPE", genmLockType.genmLockTypeLock)
                End If
            End If

            If .ActionType = genmAction.genmActExcelSetContinuousRecalculation Then
                .ActionType = genmAction.genmActExcelSetCalculationType
            End If

            ' The LOG* values are copied into the new TEMPLATENAMES, MESSAGETYPE and CUSTOMMESSAGE
            ' properties before the old names are removed, so copy must precede remove. The new
            ' properties are created without an existence check.
            If .ActionType = genmAction.genmActGetDataFromUser Then
                .ActionType = genmAction.genmActShowTextToUser
                .ExtProp.CreateProperty("TEMPLATENAMES", genmPropertyDataType.genmStrType, genmPropertyType.genmPropTypeExternal)
                .ExtProp.CreateProperty("MESSAGETYPE", genmPropertyDataType.genmStrType, genmPropertyType.genmPropTypeExternal)
                .ExtProp.CreateProperty("CUSTOMMESSAGE", genmPropertyDataType.genmStrType, genmPropertyType.genmPropTypeExternal)
                .ExtProp.SetValue("TEMPLATENAMES", .ExtProp.Value("LOGNAMES"))
                .ExtProp.SetValue("MESSAGETYPE", .ExtProp.Value("LOGMESSAGETYPE"))
                .ExtProp.SetValue("CUSTOMMESSAGE", .ExtProp.Value("LOGMESSAGE"))
                .ExtProp.Remove("LOGNAMES")
                .ExtProp.Remove("LOGMESSAGETYPE")
                .ExtProp.Remove("LOGMESSAGE")
            End If

            ' Below version 10 (and above 0), the numeric ROWNUM and COLNUM values are read first,
            ' then the properties are removed and created again as strings, because only setting
            ' them would keep the old data type. For example, 7 becomes "7". The version is then
            ' set to 10.0.0, so this happens once.
            If .ActionType = genmAction.genmActExcelSetSelection Then
                If .CompareVersion(genmActionVersion.genmActionVerLessThan, 10, 0, 0) And .CompareVersion(genmActionVersion.genmActionVerGreaterThan, 0, 0, 0, True) Then
                    Dim llngRowNum As Long = .ExtProp.Value("ROWNUM")
                    Dim llngColNum As Long = .ExtProp.Value("COLNUM")
                    Dim lstrRowNum As String = llngRowNum.ToString
                    Dim lstrColNum As String = llngColNum.ToString

                    .ExtProp.Remove("ROWNUM")
                    .ExtProp.Remove("COLNUM")

                    .ExtProp.CreateProperty("ROWNUM", genmPropertyDataType.genmStrType, genmPropertyType.genmPropTypeExternal)
                    .ExtProp.CreateProperty("COLNUM", genmPropertyDataType.genmStrType, genmPropertyType.genmPropTypeExternal)

                    .ExtProp.SetValue("ROWNUM", lstrRowNum, True)
                    .ExtProp.SetValue("COLNUM", lstrColNum, True)

                    .ModifiedVersion = mobjFTWin32.VersionMajor
                    .ModifiedVersionMinor = mobjFTWin32.VersionMinor
                    .ModifiedVersionRevision = mobjFTWin32.VersionRevision

                    .Version = 10
                    .VersionMinor = 0
                    .VersionRevision = 0

                End If
            End If

            ' Below version 11, PWTOOPEN goes through OldDecrypt and then Encrypt whatever its
            ' content. The version is set to 11.0.0 so the password is not converted again on the
            ' next load.
            If .ActionType = genmAction.genmActOfficeSetPassword Then
                If .CompareVersion(genmActionVersion.genmActionVerLessThan, 11, 0, 0) And .CompareVersion(genmActionVersion.genmActionVerGreaterThan, 0, 0, 0, True) Then
                    objEncrypt = New FTEncryption.CEncryption
                    lstrNewEncrypt = .ExtProp.Value("PWTOOPEN")
                    lstrNewEncrypt = objEncrypt.OldDecrypt(lstrNewEncrypt, "")
                    lstrNewEncrypt = objEncrypt.Encrypt(lstrNewEncrypt)

                    .ExtProp.SetValue("PWTOOPEN", lstrNewEncrypt)

                    .ModifiedVersion = mobjFTWin32.VersionMajor
                    .ModifiedVersionMinor = mobjFTWin32.VersionMinor
                    .ModifiedVersionRevision = mobjFTWin32.VersionRevision

                    ' for encryption need to increase version
                    .Version = 11
                    .VersionMinor = 0
                    .VersionRevision = 0
                    objEncrypt = Nothing
                End If
            End If

            ' ROWPOS and COLPOS are each increased by one and stored as strings, for example 0
            ' becomes "1" and 4 becomes "5". The version is raised to 10.0.0, which stops the
            ' shift from being applied twice.
            If .ActionType = genmAction.genmActSSFontInRange Then
                If .CompareVersion(genmActionVersion.genmActionVerLessThan, 10, 0, 0) And .CompareVersion(genmActionVersion.genmActionVerGreaterThan, 0, 0, 0, True) Then
                    Dim llngRowPos As Long = .ExtProp.Value("ROWPOS")
                    Dim llngColPos As Long = .ExtProp.Value("COLPOS")
                    llngRowPos += 1
                    llngColPos += 1
                    Dim lstrRowPos As String = llngRowPos.ToString
                    Dim lstrColPos As String = llngColPos.ToString

                    .ExtProp.Remove("ROWPOS")
                    .ExtProp.Remove("COLPOS")

                    .ExtProp.CreateProperty("ROWPOS", genmPropertyDataType.genmStrType, genmPropertyType.genmPropTypeExternal)
                    .ExtProp.CreateProperty("COLPOS", genmPropertyDataType.genmStrType, genmPropertyType.genmPropTypeExternal)

                    .ExtProp.SetValue("ROWPOS", lstrRowPos, True)
                    .ExtProp.SetValue("COLPOS", lstrColPos, True)

                    .ModifiedVersion = mobjFTWin32.VersionMajor
                    .ModifiedVersionMinor = mobjFTWin32.VersionMinor
                    .ModifiedVersionRevision = mobjFTWin32.VersionRevision

                    .Version = 10
                    .VersionMinor = 0
                    .VersionRevision = 0

                End If
            End If

            ' Only DATANAMES is carried over into TEMPLATENAMES. MESSAGETYPE and CUSTOMMESSAGE are
            ' created without values.
            If .ActionType = genmAction.genmActDBGetDataFromDSN Then
                .ActionType = genmAction.genmActShowTextToUser
                .ExtProp.CreateProperty("TEMPLATENAMES", genmPropertyDataType.genmStrType, genmPropertyType.genmPropTypeExternal)
                .ExtProp.CreateProperty("MESSAGETYPE", genmPropertyDataType.genmStrType, genmPropertyType.genmPropTypeExternal)
                .ExtProp.CreateProperty("CUSTOMMESSAGE", genmPropertyDataType.genmStrType, genmPropertyType.genmPropTypeExternal)
                .ExtProp.SetValue("TEMPLATENAMES", .ExtProp.Value("DATANAMES"))
                .ExtProp.Remove("DATANAMES")
            End If

            ' The old single DATANAME value moves into TEMPLATENAMES under the new template action
            ' type.
            If .ActionType = genmAction.genmActGetDataFromTemplate Then
                .ActionType = genmAction.genmActGetDataFromNewTemplate
                .ExtProp.CreateProperty("TEMPLATENAMES", genmPropertyDataType.genmStrType, genmPropertyType.genmPropTypeExternal)
                .ExtProp.SetValue("TEMPLATENAMES", .ExtProp.Value("DATANAME"))
                .ExtProp.Remove("DATANAME")
            End If

            ' A log-file action is mapped onto the new template action, with LOGNAME moved into
            ' TEMPLATENAMES.
            If .ActionType = genmAction.genmActWriteToLogFile Then
                .ActionType = genmAction.genmActGetDataFromNewTemplate
                .ExtProp.CreateProperty("TEMPLATENAMES", genmPropertyDataType.genmStrType, genmPropertyType.genmPropTypeExternal)
                .ExtProp.SetValue("TEMPLATENAMES", .ExtProp.Value("LOGNAME"))
                .ExtProp.Remove("LOGNAME")
            End If

            ' The ACTION text is trimmed and upper-cased before matching, so " minimize " selects
            ' MinimizeWindow. An unrecognised value keeps the SetWindowPosition type. ACTION is
            ' removed in every case.
            If .ActionType = genmAction.genmActSetWindowPosition Then
                Select Case UCase(Trim(.ExtProp.Value("ACTION")))
                    Case "MINIMIZE"
                        .ActionType = genmAction.genmActMinimizeWindow

                    Case "MAXIMIZE"
                        .ActionType = genmAction.genmActMaximizeWindow

                    Case "RESTORE"
                        .ActionType = genmAction.genmActActivateWindow

                    Case "CLOSE"
                        .ActionType = genmAction.genmActCloseExcel

                End Select
                .ExtProp.Remove("ACTION")
            End If

            ' A menu selection without MENUTYPE gets the default menu type.
            If .ActionType = genmAction.genmActSelectMenuItem Then
                If .ExtProp.PropertyExists("MENUTYPE") = False Then
                    .ExtProp.CreateProperty("MENUTYPE", genmPropertyDataType.genmEnmType, genmPropertyType.genmPropTypeExternal)
                    .ExtProp.SetValue("MENUTYPE", genmMenuType.genmMenuTypeDefault)
                End If
            End If
            ' The ElseIf chain maps each old ControlWeb type to its Web equivalent, and only one
            ' branch can apply.
            If .ActionType = genmAction.genmActControlWebTransaction Then
                .ActionType = genmAction.genmActWebTransaction
            ElseIf .ActionType = genmAction.genmActControlWebActionDialog Then
                .ActionType = genmAction.genmActWebActionDialog
            ElseIf .ActionType = genmAction.genmActControlWebLogin Then
                .ActionType = genmAction.genmActWebLogin
            ElseIf .ActionType = genmAction.genmActControlWebLogout Then
                .ActionType = genmAction.genmActWebLogout
            ElseIf .ActionType = genmAction.genmActControlWebWaitFor Then
                .ActionType = genmAction.genmActWebWaitFor
            ElseIf .ActionType = genmAction.genmActControlWebOpenBrowser Then
                .ActionType = genmAction.genmActWebOpenBrowser
            End If

            ' A save-text action becomes a get-text action that clears the variable's contents,
            ' and CLEARVARIABLETYPE is created without an existence check.
            If .ActionType = genmAction.genmActSaveText Then
                .ActionType = genmAction.genmActGetTextApp
                .ExtProp.CreateProperty("CLEARVARIABLETYPE", genmPropertyDataType.genmEnmType, genmPropertyType.genmPropTypeExternal)
                .ExtProp.SetValue("CLEARVARIABLETYPE", genmClearVariableClearType.genmClearVariableClearTypeContents)

            End If

            ' HTML actions with a non-empty tag name gain name validation by tag name or ID, but
            ' only when the property is not already stored.
            If .TargetTechnology = genmTechnology.genmTechnHTML And .ElemTagName <> "" Then
                If .ExtProp.PropertyExists("ELEM_NAME_VALIDATION") = False Then
                    .ExtProp.CreateProperty("ELEM_NAME_VALIDATION", genmPropertyDataType.genmEnmType, genmPropertyType.genmPropTypeExternal)
                    .ExtProp.SetValue("ELEM_NAME_VALIDATION", genmElemNameValidation.genmElemNameValidationTagNameOrID)
                End If
            End If

            ' Actions that set multiple properties default to not allowing wildcards when the
            ' setting is missing.
            If .ActionType = genmAction.genmActSetMultipleProperties Then
                If .ExtProp.PropertyExists("ALLOWWILDCARDS") = False Then
                    .ExtProp.CreateProperty("ALLOWWILDCARDS", genmPropertyDataType.genmBoolType, genmPropertyType.genmPropTypeExternal)
                    .ExtProp.SetValue("ALLOWWILDCARDS", False)
                End If
            End If

            ' The version is not raised here, so every load of such an action below 11.0.7 creates
            ' ERRORHANDLING and sets it again.
            If .ActionType = genmAction.genmActOBDCShowDrivers Then
                If .CompareVersion(genmActionVersion.genmActionVerLessThan, 11, 0, 7) Then

                    .ExtProp.CreateProperty("ERRORHANDLING", genmPropertyDataType.genmEnmType, genmPropertyType.genmPropTypeExternal)
                    ' NOTE: Setting this as true because we don't want to change functionality.
                    ' As long as there is an data collected, it won't return an error so we shouldn't show it as a fail.
                    .ExtProp.SetValue("ERRORHANDLING", genmActionErrorHandlingOptions.genmErrorHandlingFailIfNoDataCollected, True)


                End If
            End If
        End With

        ' The result is assigned only after every upgrade step, so an error that reaches the
        ' handler earlier leaves the function returning Nothing.
        ReadAction = lobjCurrentAction

' Both the normal path and the error path end here. Resume Next keeps a failure while releasing
' references from re-entering the handler.
TidyUpAndExit:
        lobjActionDefs = Nothing

        On Error Resume Next

        objEncrypt = Nothing
        objOldEncrypt = Nothing

        Exit Function

ErrorHandler:
        ' The error number and description are saved before any other call can reset Err.
        lintErrNumber = Err.Number
        lstrErrDescription = Err.Description

        ' Resuming with the next statement for these two errors skips just the failing assignment
        ' or check and keeps building the action.
        Select Case lintErrNumber
            Case 94 ' Invalid use of Null
                Resume Next
            Case 3420 ' Object invalid or no longer set.
                Resume Next
        End Select

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lintErrNumber, lstrErrDescription)
            End If
        End If
        ' The FTError event carries the description, method name and number to the caller, after
        ' which cleanup runs and Nothing is returned.
        RaiseEvent FTError(Err.Description, MethodInfo.GetCurrentMethod.ToString, lintErrNumber, genmErrType.genmErrTypeError)
        GoTo TidyUpAndExit

    End Function
#End Region
#Region "CScriptProject_ReadActionDetail"
    ''' <summary>
    ''' Returns vntDefValue when an argument is missing, no row matches, VALUE is null or an error
    ''' occurs. blnPropertyExists is only ever set to False, when no row matches, so the caller
    ''' should pass it in as True.
    ''' </summary>
    Private Function ReadActionDetail(ByRef rsActionDetails As DAO.Recordset, ByRef objScriptProjectDB As DAO.Database, intActionID As Integer, venmActionDetailType As GalvoTra.genmActionDetailType, strPropertyName As String, vntDefValue As Object, Optional ByRef blnPropertyExists As Boolean = True) As Object
        On Error GoTo ErrorHandler
        Dim varTypeOfProperty As Object
        Dim ldtmDefDate As Date
        Dim rsActionDetail As DAO.Recordset

        ReadActionDetail = vntDefValue

        ' This early return happens before the filter is set, so there is nothing to clear.
        If objScriptProjectDB Is Nothing Or rsActionDetails Is Nothing Then
            Return ReadActionDetail
        End If

        'Set the filter so that only the row that we're interested in will be returned
        rsActionDetails.Filter = "PROPERTY_NAME = '" & mobjFTWin32.FormatForSQL(strPropertyName) & "'"

        If mobjDiagnostics?.IsTraceOn Then
            Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod _
                    , "Bef -> rsActionDetail = rsActionDetails.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)")
        End If
        ' A snapshot is a read-only copy holding only the filtered rows, which keeps the lookup
        ' separate from the shared recordset.
        rsActionDetail = rsActionDetails.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If mobjDiagnostics?.IsTraceOn Then
            Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod _
                    , "Aft -> rsActionDetail = rsActionDetails.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)")
        End If

        ' If several rows match, only the first record's VALUE is used.
        If mobjAccessDatabaseHelper.IsEmptyRecordset(rsActionDetail) = False Then

            With rsActionDetail.Fields("VALUE")

                If IsDBNull(.Value) = False Then
                    ReadActionDetail = .Value

                    ' A string longer than 254 characters is treated as a first part, and the text
                    ' ReadExtendedString returns for the same action, detail type and property is
                    ' appended to it. For example, a 255-character value gets its continuation
                    ' added, while one of exactly 254 is returned as it is.
                    If VarType(ReadActionDetail) = VariantType.String Then
                        Dim lstrString As String = ReadActionDetail
                        If Len(lstrString) > 254 Then
                            ReadActionDetail = lstrString & ReadExtendedString(objScriptProjectDB, intActionID, venmActionDetailType, strPropertyName, 2)
                        End If
                    End If
                End If

            End With

        Else
            ' No matching row means the property is absent, and the default stays as the result.
            blnPropertyExists = False
        End If

' Clearing the filter on every exit path means later users of rsActionDetails see all of its rows
' again.
TidyUpAndExit:
        'Clear the filter
        On Error Resume Next
        rsActionDetails.Filter = ""


        ' The snapshot is Nothing when opening it failed, so it is closed only if it was created.
        If Not rsActionDetail Is Nothing Then
            rsActionDetail.Close()
            rsActionDetail = Nothing
        End If
        If mobjDiagnostics?.IsTraceOn Then
            Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod _
                    , "EXIT Function")
        End If
        Exit Function

' The handler only traces the error, and the function returns whatever value it held when the
' error happened: the default or a value already read.
ErrorHandler:
        If mobjDiagnostics?.IsTraceOn Then
            Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod _
                    , "Error = '" & Err.ToString & "'")
        End If
        GoTo TidyUpAndExit

    End Function

#End Region
End Class
