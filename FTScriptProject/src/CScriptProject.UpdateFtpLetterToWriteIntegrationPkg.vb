' Walks every action in every task group and task, rewriting one named extended property
' (FTP_LETTER, PDF_LETTER or EXCELLETTER) from an old letter to a new one, and sets the project's
' dirty flag once at the end if anything changed. WriteIntegrationPkg saves mobjIntegrationPkg
' into the project's Access database. For the package, each button, each button's target app info,
' each button action, each menu item and each menu-item action, it adds an Objects row (type plus
' GUID) and then writes that object's properties into typed property tables keyed by the same
' GUID. Each child points at its owner through a string PARENT_GUID property. Errors are traced
' through mobjDiagnostics only when it exists and tracing is on.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports DAO
Imports ADODB
Imports FTCollection
Imports JalriRel
Imports EvlaRo
Imports GalvoTra

Partial Public Class CScriptProject

    ''' <summary>
    ''' Changes the FTP_LETTER extended property on every action whose current value equals
    ''' strOldLetter; actions that lack the property or hold another value are left alone.
    ''' </summary>
    Public Sub UpdateFtpLetterInAllActions(ByVal strOldLetter As String, _
                                           ByVal strNewLetter As String)
        '-   Walk through and update any references

        On Error GoTo ErrorHandler

        ' Explicit enumerators walk three levels: the task groups in mobjTaskGroups, each group's
        ' Tasks, then the actions that each task enumerates directly.
        Dim enumTaskGroups  As IEnumerator
        Dim enumTasks       As IEnumerator
        Dim enumActions     As IEnumerator

        Dim objTaskGroup    As CTaskGroup
        Dim objTask         As CTask
        Dim objAction       As CAction

        Dim objProperties   As CProperties

        ' Collects whether any action was changed, so mobjDirty is touched once after the whole
        ' walk rather than once per action, and only when at least one value was replaced.
        Dim blnDirty        As Boolean

        '-   Don't bother if nothing's going to change
        If strOldLetter = strNewLetter Then GoTo CleanUp

        ' Wait cursor is set only after the equal-letters check; the CleanUp section puts the
        ' default cursor back on both the early-exit path and the normal path.
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        blnDirty = False

        enumTaskGroups = mobjTaskGroups.GetEnumerator
        Do While enumTaskGroups.MoveNext()
            objTaskGroup = CType(enumTaskGroups.Current, CTaskGroup)

            enumTasks = objTaskGroup.Tasks.GetEnumerator
            Do While enumTasks.MoveNext()
                objTask = CType(enumTasks.Current, CTask)

                enumActions = objTask.GetEnumerator
                Do While enumActions.MoveNext()
                    objAction = CType(enumActions.Current, CAction)

                    ' ExtProp holds each action's extended properties; an action without one makes
                    ' PropertyExists fail, and the handler's Resume Next carries the walk on to
                    ' the following statement.
                    objProperties = objAction.ExtProp
                    If objProperties.PropertyExists("FTP_LETTER") Then

                        ' Compared as strings after CStr, so with old "F" and new "G" an action
                        ' holding "F" becomes "G", while one holding "H" is skipped.
                        If CStr(objProperties.Value("FTP_LETTER")) = strOldLetter Then
                            objProperties.SetValue("FTP_LETTER", strNewLetter, True)
                            blnDirty = True
                        End If

                    End If
                    ' Drops the reference before the next action is fetched.
                    objProperties = Nothing

                Loop
                ' IEnumerator itself has no Dispose, so each enumerator is disposed only when its
                ' concrete type implements IDisposable, after its loop has finished.
                If TypeOf enumActions Is IDisposable Then
                    TryCast(enumActions, IDisposable).Dispose()
                End If
            Loop
            If TypeOf enumTasks Is IDisposable Then
                TryCast(enumTasks, IDisposable).Dispose()
            End If
        Loop
        If TypeOf enumTaskGroups Is IDisposable Then
            TryCast(enumTaskGroups, IDisposable).Dispose()
        End If

' Reached by the early exit when the letters match and by normal fall-through after the walk;
' blnDirty is still False on the early path, so nothing is marked dirty.
CleanUp:

        ' From here on any failure, including in mobjDirty or the cursor reset, is ignored so the
        ' method always reaches Exit Sub.
        On Error Resume Next

        If blnDirty Then mobjDirty.Dirty = True

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        Exit Sub

' Any error in the walk lands here: it is traced in red if diagnostics exist and tracing is on,
' and is otherwise silent; the caller sees no error.
ErrorHandler:

        Dim lngErrNumber As Integer
        Dim strErrDescription As String
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.genmTraceLineColorRed)
            End If
        End If
        ' Resumes at the statement after the one that failed, so one bad action does not stop the
        ' rest of the walk from being updated.
        Resume Next

    End Sub

    ''' <summary>
    ''' Same walk as the FTP variant, but matches and rewrites the PDF_LETTER extended property
    ''' instead.
    ''' </summary>
    Public Sub UpdatePDFConnectionLetterInAllActions(ByVal strOldLetter As String, _
                                          ByVal strNewLetter As String)
        '-   Walk through and update any references

        On Error GoTo ErrorHandler

        Dim enumTaskGroups  As IEnumerator
        Dim enumTasks       As IEnumerator
        Dim enumActions     As IEnumerator

        Dim objTaskGroup    As CTaskGroup
        Dim objTask         As CTask
        Dim objAction       As CAction

        Dim objProperties   As CProperties

        Dim blnDirty        As Boolean

        '-   Don't bother if nothing's going to change
        If strOldLetter = strNewLetter Then GoTo CleanUp

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        blnDirty = False

        enumTaskGroups = mobjTaskGroups.GetEnumerator
        Do While enumTaskGroups.MoveNext()
            objTaskGroup = CType(enumTaskGroups.Current, CTaskGroup)

            enumTasks = objTaskGroup.Tasks.GetEnumerator
            Do While enumTasks.MoveNext()
                objTask = CType(enumTasks.Current, CTask)

                enumActions = objTask.GetEnumerator
                Do While enumActions.MoveNext()
                    objAction = CType(enumActions.Current, CAction)

                    objProperties = objAction.ExtProp
                    ' Only actions that carry PDF_LETTER are considered; a matching value is
                    ' replaced and blnDirty is set.
                    If objProperties.PropertyExists("PDF_LETTER") Then

                        If CStr(objProperties.Value("PDF_LETTER")) = strOldLetter Then
                            objProperties.SetValue("PDF_LETTER", strNewLetter, True)
                            blnDirty = True
                        End If

                    End If
                    objProperties = Nothing

                Loop
                If TypeOf enumActions Is IDisposable Then
                    TryCast(enumActions, IDisposable).Dispose()
                End If
            Loop
            If TypeOf enumTasks Is IDisposable Then
                TryCast(enumTasks, IDisposable).Dispose()
            End If
        Loop
        If TypeOf enumTaskGroups Is IDisposable Then
            TryCast(enumTaskGroups, IDisposable).Dispose()
        End If

CleanUp:

        On Error Resume Next

        ' The dirty flag is raised only if at least one PDF_LETTER value was replaced.
        If blnDirty Then mobjDirty.Dirty = True

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        Exit Sub

ErrorHandler:

        Dim lngErrNumber As Integer
        Dim strErrDescription As String
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.genmTraceLineColorRed)
            End If
        End If
        ' Resumes after the failing statement, so the walk continues past an action that raised an
        ' error.
        Resume Next

    End Sub

    ''' <summary>
    ''' Same walk for the EXCELLETTER property, but there is no early exit when the two letters are
    ''' equal, so an equal pair still rewrites every matching action with the same value and marks
    ''' the project dirty.
    ''' </summary>
    Public Sub UpdateWorkbookLetterInAllActions(ByVal strOldLetter As String, _
                                                    ByVal strNewLetter As String)
        '-   Walk through and update any references

        On Error GoTo ErrorHandler

        Dim enumTaskGroups As IEnumerator
        Dim enumTasks As IEnumerator
        Dim enumActions As IEnumerator

        Dim objTaskGroup As CTaskGroup
        Dim objTask As CTask
        Dim objAction As CAction

        Dim objProperties As CProperties

        Dim blnDirty As Boolean

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        ' Processes pending window messages so the wait cursor can take effect before the walk
        ' runs on the UI thread.
        System.Windows.Forms.Application.DoEvents()
        blnDirty = False

        enumTaskGroups = mobjTaskGroups.GetEnumerator
        Do While enumTaskGroups.MoveNext()
            objTaskGroup = CType(enumTaskGroups.Current, CTaskGroup)

            enumTasks = objTaskGroup.Tasks.GetEnumerator
            Do While enumTasks.MoveNext()
                objTask = CType(enumTasks.Current, CTask)

                enumActions = objTask.GetEnumerator
                Do While enumActions.MoveNext()
                    objAction = CType(enumActions.Current, CAction)

                    objProperties = objAction.ExtProp
                    ' Only actions that carry EXCELLETTER are considered; others pass through
                    ' unchanged.
                    If objProperties.PropertyExists("EXCELLETTER") Then

                        If CStr(objProperties.Value("EXCELLETTER")) = strOldLetter Then
                            objProperties.SetValue("EXCELLETTER", strNewLetter, True)
                            blnDirty = True
                        End If

                    End If
                    objProperties = Nothing

                Loop
                If TypeOf enumActions Is IDisposable Then
                    TryCast(enumActions, IDisposable).Dispose()
                End If
            Loop
            If TypeOf enumTasks Is IDisposable Then
                TryCast(enumTasks, IDisposable).Dispose()
            End If
        Loop
        If TypeOf enumTaskGroups Is IDisposable Then
            TryCast(enumTaskGroups, IDisposable).Dispose()
        End If

        ' There is no CleanUp label here; the normal path falls straight into this finish section,
        ' where errors are ignored.
        On Error Resume Next

        If blnDirty Then mobjDirty.Dirty = True

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        Exit Sub

ErrorHandler:

        Dim lngErrNumber As Integer
        Dim strErrDescription As String
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.genmTraceLineColorRed)
            End If
        End If
        ' Resumes after the failing statement; because no label separates the finish section,
        ' execution still ends at Exit Sub after the loops.
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns True only when every button, menu item and action has been written and the Objects
    ''' recordset closed; every early exit and every error routed to CloseAndExit leaves it False.
    ''' Passing False for blnVerifyTables skips the table check.
    ''' </summary>
    Public Function WriteIntegrationPkg(Optional ByVal blnVerifyTables As Boolean = True) As Boolean
        '--------------
        'If project has an Integration Package definition, write it into the project file.

        Dim lngErrNumber As Integer
        Dim strErrDescription As String

        Dim dbsProject As DAO.Database

        Dim rsObjects As DAO.Recordset
        Dim rsObjBlnProps As DAO.Recordset
        Dim rsObjDblProps As DAO.Recordset
        Dim rsObjLngProps As DAO.Recordset
        Dim rsObjStrProps As DAO.Recordset
        Dim rsObjDateProps As DAO.Recordset
        Dim rsObjImgProps As DAO.Recordset

        Dim objPkgButton As CPackage_Button
        Dim objPkgMenuItem As CPackage_MenuItem
        Dim objPkgAction As CPackage_Action

        Dim blnOK As Boolean

        On Error GoTo ErrorHandler

        '-   Assume failure
        WriteIntegrationPkg = False

        '-   Bail out quietly if caller didn't establish a new package
        If mobjIntegrationPkg Is Nothing Then GoTo CloseAndExit

        ' CreateProjectTables runs against the project path before the database is opened; if it
        ' reports failure the function leaves at once with False, since nothing has been opened
        ' yet that needs closing.
        If blnVerifyTables Then

            blnOK = CreateProjectTables(mstrFullScriptProjectPath)

            If Not blnOK Then
                Exit Function
            End If

        End If

        ' A Nothing result ends the write with False through the cleanup section.
        dbsProject = mobjAccessDatabaseHelper.OpenAccessDatabase(mstrFullScriptProjectPath, False, False, "", True)

        If dbsProject Is Nothing Then GoTo CloseAndExit

        rsObjects = dbsProject.OpenRecordset("Objects", DAO.RecordsetTypeEnum.dbOpenDynaset)

        If rsObjects Is Nothing Then GoTo CloseAndExit

        ' rsO is the same recordset object as rsObjects under a second name, so closing rsO at the
        ' end also closes rsObjects.
        Dim rsO As DAO.Recordset
        rsO = rsObjects

        ' Called with the package GUID before any new Objects row is added for this package.
        DeleteIntegrationPkgFromFile(mobjIntegrationPkg.GUID)

        With rsO
            ' The package's own Objects row goes in first; its properties below are keyed by the
            ' same GUID.
            .AddNew()
            .Fields("OBJECT_TYPE").Value = GalvoTra.genmObjectType.genmObjectTypeIntegrationPackage
            .Fields("GUID").Value = mobjIntegrationPkg.GUID
            .Update()
        End With

        ' One recordset per property value type; each WriteObjProperty call below picks the table
        ' matching its value's type (string, long, boolean or image).
        rsObjBlnProps = dbsProject.OpenRecordset("Object_Property_Bln", DAO.RecordsetTypeEnum.dbOpenDynaset)

        rsObjDblProps = dbsProject.OpenRecordset("Object_Property_Dbl", DAO.RecordsetTypeEnum.dbOpenDynaset)

        rsObjLngProps = dbsProject.OpenRecordset("Object_Property_Lng", DAO.RecordsetTypeEnum.dbOpenDynaset)

        rsObjStrProps = dbsProject.OpenRecordset("Object_Property_Str", DAO.RecordsetTypeEnum.dbOpenDynaset)

        rsObjDateProps = dbsProject.OpenRecordset("Object_Property_Date", DAO.RecordsetTypeEnum.dbOpenDynaset)

        rsObjImgProps = dbsProject.OpenRecordset("Object_Property_Img", DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' If any property table fails to open, nothing further is written and the function returns
        ' False, although the package's Objects row has already been added.
        If rsObjBlnProps Is Nothing _
            Or rsObjDblProps Is Nothing _
            Or rsObjLngProps Is Nothing _
            Or rsObjStrProps Is Nothing _
            Or rsObjDateProps Is Nothing _
            Or rsObjImgProps Is Nothing _
            Then
            GoTo CloseAndExit
        End If

        ' Package-level settings; image values go through WriteImageObjProperty into the image
        ' table, all other values through WriteObjProperty.
        With mobjIntegrationPkg
            mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "INTEGRATION_PKG_ABOUT_BOX_TITLE", .AboutBoxTitle, False, 1)
            mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "INTEGRATION_PKG_ABOUT_BOX_TEXT", .AboutBoxText, False, 1)
            mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "INTEGRATION_PKG_SYSTRAY_PRESET_ICON", CInt(.SysTrayPresetIcon), False, 1)
            mobjAccessDatabaseHelper.WriteObjProperty(rsObjBlnProps, .GUID, "INTEGRATION_PKG_ABOUT_BOX_LOGO_ONLY", .AboutBoxLogoOnly, False, 1)
            mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "INTEGRATION_PKG_ABOUT_BOX_LOGO_PATH", .AboutBoxLogoPath, False, 1)
            mobjAccessDatabaseHelper.WriteImageObjProperty(rsObjImgProps, .GUID, "INTEGRATION_PKG_ABOUT_BOX_LOGO", .AboutBoxLogo, False)
            mobjAccessDatabaseHelper.WriteImageObjProperty(rsObjImgProps, .GUID, "INTEGRATION_PKG_SYSTRAY_CUSTOM_ICON", .SysTrayCustomIcon, False)
            mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "INTEGRATION_PKG_DEPLOYMENT_NOTES", .DeploymentNotes, False, 1)
            mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "INTEGRATION_PKG_DEPLOYMENT_VERSION", .DeploymentVersion, False, 1)
        End With

        Dim enumPkgButtons As IEnumerator

        enumPkgButtons = mobjIntegrationPkg.PackageButtons.GetEnumerator

        ' Each button gets its Objects row, its own properties, then its target app info, its
        ' actions, and its menu items with their actions, in that order.
        Do While enumPkgButtons.MoveNext

            objPkgButton = CType(enumPkgButtons.Current, CPackage_Button)

            With rsO
                .AddNew()
                .Fields("OBJECT_TYPE").Value = GalvoTra.genmObjectType.genmObjectTypePackageButton
                .Fields("GUID").Value = objPkgButton.GUID
                .Update()
            End With

            With objPkgButton

                ' Links the button to its package; buttons carry no other reference to their
                ' owner.
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_BTN_PARENT_GUID", mobjIntegrationPkg.GUID, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_BTN_BUTTON_TYPE", CInt(.ButtonType), False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_BTN_BUTTON_STYLE", CInt(.ButtonStyle), False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_BTN_PRESET_ICON", CInt(.ButtonPresetIcon), False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_BTN_BUTTON_NAME", .ButtonName, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_BTN_BUTTON_DESC", .ButtonDescription, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_BTN_BUTTON_TEXT", .ButtonText, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_BTN_BUTTON_HEIGHT", .ButtonHeight, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_BTN_BUTTON_WIDTH", .ButtonWidth, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjBlnProps, .GUID, "PKG_BTN_ANCHOR_TOP", .AnchorTop, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjBlnProps, .GUID, "PKG_BTN_ANCHOR_LEFT", .AnchorLeft, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjBlnProps, .GUID, "PKG_BTN_ANCHOR_RIGHT", .AnchorRight, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjBlnProps, .GUID, "PKG_BTN_ANCHOR_BOTTOM", .AnchorBottom, False, 1)
                ' All three TOP_MARGIN keys receive the same TopMargin value.
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_BTN_TOP_MARGIN_APP", .TopMargin, False, 1) 'L-843
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_BTN_TOP_MARGIN_MENU", .TopMargin, False, 1) 'L-843
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_BTN_TOP_MARGIN_CLIENT", .TopMargin, False, 1) 'L-843
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_BTN_LEFT_MARGIN", .LeftMargin, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_BTN_RIGHT_MARGIN", .RightMargin, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_BTN_BOTTOM_MARGIN", .BottomMargin, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_BTN_SNAP_HEIGHT", .ButtonSnapHeight, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_BTN_SNAP_RIGHT", .ButtonSnapRight, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_BTN_SNAP_TOP", .ButtonSnapTop, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjBlnProps, .GUID, "PKG_BTN_AmIMDIWindow", .AmIMDIWindow, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_BTN_LOCATION", CInt(.ButtonLocation), False, 1)
                mobjAccessDatabaseHelper.WriteImageObjProperty(rsObjImgProps, .GUID, "PKG_BTN_BUTTON_CUSTOM_ICON", .ButtonCustomIcon, False)
                mobjAccessDatabaseHelper.WriteImageObjProperty(rsObjImgProps, .GUID, "PKG_BTN_BUTTON_CUSTOM_UP_IMG", .ButtonCustomUpImage, False)
                mobjAccessDatabaseHelper.WriteImageObjProperty(rsObjImgProps, .GUID, "PKG_BTN_BUTTON_CUSTOM_DOWN_IMG", .ButtonCustomDownImage, False)
                mobjAccessDatabaseHelper.WriteImageObjProperty(rsObjImgProps, .GUID, "PKG_BTN_BUTTON_CUSTOM_HOVER_IMG", .ButtonCustomHoverImage, False)
                mobjAccessDatabaseHelper.WriteImageObjProperty(rsObjImgProps, .GUID, "PKG_BTN_SCREENSHOT", .Screenshot, False)

            End With

            ' The target app info is stored as a separate object with its own GUID and an Objects
            ' row of its own.
            With rsO
                .AddNew()
                .Fields("OBJECT_TYPE").Value = GalvoTra.genmObjectType.genmObjectTypeApp_Info
                .Fields("GUID").Value = objPkgButton.TargetAppInfo.GUID
                .Update()
            End With

            With objPkgButton.TargetAppInfo

                ' Links the target info back to its button by the button's GUID.
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_TARGETINFO_PARENT_GUID", objPkgButton.GUID, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_TARGETINFO_CAPTION", .Caption, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_TARGETINFO_CAPTION_LEN", .CaptionCheckLen, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_TARGETINFO_CAPTION_MODE", .CaptionCheckMode, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_TARGETINFO_MOUSEX", .MouseX, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_TARGETINFO_MOUSEY", .MouseY, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_TARGETINFO_WINOFFSET_LEFT", .WindowOffsetLeft, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_TARGETINFO_WINOFFSET_TOP", .WindowOffsetTop, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_TARGETINFO_WINOFFSET_RIGHT", .WindowOffsetRight, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_TARGETINFO_WINOFFSET_BOTTOM", .WindowOffsetBottom, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_TARGETINFO_CLASS_ID", .ClassId, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_TARGETINFO_CLASS_NAME", .ClassName, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_TARGETINFO_ROOT_CAPTION", .RootCaption, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_TARGETINFO_ROOT_CLASS_ID", .RootClassID, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_TARGETINFO_ROOT_CLASS_NAME", .RootClassName, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_TARGETINFO_ROOT_OWNER_CAPTION", .RootOwnerCaption, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_TARGETINFO_ROOT_OWNER_CLASS_ID", .RootOwnerClassID, False, 1)
                mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_TARGETINFO_ROOT_OWNER_CLASS_NAME", .RootOwnerClassName, False, 1)

                Dim lngIndex As Integer
                ' Writes seven properties per parent level, with the level number appended to each
                ' key; a ParentageDepth of 2 gives PKG_TARGETINFO_PARENT_CAPTION1 and
                ' PKG_TARGETINFO_PARENT_CAPTION2 among 14 rows, while a depth of 0 or less writes
                ' none.
                For lngIndex = 1 To .ParentageDepth
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_TARGETINFO_PARENT_CAPTION" & lngIndex, .GetParentCaption(lngIndex), False, 1)
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_TARGETINFO_PARENT_CLASS_ID" & lngIndex, .GetParentClassID(lngIndex), False, 1)
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_TARGETINFO_PARENT_CLASS_NAME" & lngIndex, .GetParentClassName(lngIndex), False, 1)
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_TARGETINFO_PARENT_LEFT" & lngIndex, .GetParentLeft(lngIndex), False, 1)
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_TARGETINFO_PARENT_TOP" & lngIndex, .GetParentTop(lngIndex), False, 1)
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_TARGETINFO_PARENT_RIGHT" & lngIndex, .GetParentRight(lngIndex), False, 1)
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_TARGETINFO_PARENT_BOTTOM" & lngIndex, .GetParentBottom(lngIndex), False, 1)

                Next

                ' Extended properties are written through the open database rather than one of the
                ' typed recordsets, keyed by the target info's GUID.
                mobjAccessDatabaseHelper.WriteExtendedObjectProperties(dbsProject, .ExtProp, .GUID)

            End With

            Dim enumPkgActions As IEnumerator

            enumPkgActions = objPkgButton.PackageActions.GetEnumerator

            ' Actions attached directly to the button; each gets its own Objects row and a parent
            ' GUID pointing at the button.
            Do While enumPkgActions.MoveNext

                objPkgAction = CType(enumPkgActions.Current, CPackage_Action)

                With rsO
                    .AddNew()
                    .Fields("OBJECT_TYPE").Value = GalvoTra.genmObjectType.genmObjectTypePackageAction
                    .Fields("GUID").Value = objPkgAction.GUID
                    .Update()
                End With

                With objPkgAction
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_ACTION_PARENT_GUID", objPkgButton.GUID, False, 1)
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_ACTION_TYPE", CInt(.PackageActionType), False, 1)
                    ' Order is stored as a property; the row order in the tables carries no
                    ' sequence.
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_ACTION_ORDER", .Order, False, 1)

                    mobjAccessDatabaseHelper.WriteExtendedObjectProperties(dbsProject, .ExtProp, .GUID)

                End With

            Loop
            ' Disposed only if the enumerator's type implements IDisposable, after all of this
            ' button's actions are written.
            If TypeOf enumPkgActions Is IDisposable Then
                TryCast(enumPkgActions, IDisposable).Dispose()
            End If

            Dim enumPkgMenuItems As IEnumerator

            enumPkgMenuItems = objPkgButton.MenuItems.GetEnumerator

            ' Every menu item of the button is stored with the button as its parent; level and
            ' order are kept only as properties, not as parent links between items.
            Do While enumPkgMenuItems.MoveNext

                objPkgMenuItem = CType(enumPkgMenuItems.Current, CPackage_MenuItem)

                With rsO
                    .AddNew()
                    .Fields("OBJECT_TYPE").Value = GalvoTra.genmObjectType.genmObjectTypeMenuItem
                    .Fields("GUID").Value = objPkgMenuItem.GUID
                    .Update()
                End With

                With objPkgMenuItem
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_MENUITEM_PARENT_GUID", objPkgButton.GUID, False, 1)
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_MENUITEM_TYPE", CInt(.MenuItemType), False, 1)
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjBlnProps, .GUID, "PKG_MENUITEM_HIDEABLE", .ItemHideable, False, 1)
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjBlnProps, .GUID, "PKG_MENUITEM_VISIBLE", .Visible, False, 1)
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjBlnProps, .GUID, "PKG_MENUITEM_VISIBLE_DEFAULT", .VisibleDefault, False, 1)
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_MENUITEM_LEVEL", .ItemLevel, False, 1)
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_MENUITEM_ORDER", .ItemOrder, False, 1)
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_MENUITEM_TEXT", .ItemText, False, 1)
                    mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_MENUITEM_PRESET_ICON", CInt(.ItemPresetIcon), False, 1)
                    mobjAccessDatabaseHelper.WriteImageObjProperty(rsObjImgProps, .GUID, "PKG_MENUITEM_BUTTON_CUSTOM_ICON", .ItemCustomIcon, False)

                End With

                Dim enumMenuPkgActions As IEnumerator

                enumMenuPkgActions = objPkgMenuItem.PackageActions.GetEnumerator

                ' Menu-item actions use the same Objects type and the same PKG_ACTION keys as
                ' button actions; the only difference is that the parent GUID names the menu item
                ' instead of the button.
                Do While enumMenuPkgActions.MoveNext

                    objPkgAction = CType(enumMenuPkgActions.Current, CPackage_Action)

                    With rsO
                        .AddNew()
                        .Fields("OBJECT_TYPE").Value = GalvoTra.genmObjectType.genmObjectTypePackageAction
                        .Fields("GUID").Value = objPkgAction.GUID
                        .Update()
                    End With

                    With objPkgAction
                        mobjAccessDatabaseHelper.WriteObjProperty(rsObjStrProps, .GUID, "PKG_ACTION_PARENT_GUID", objPkgMenuItem.GUID, False, 1)
                        mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_ACTION_TYPE", CInt(.PackageActionType), False, 1)
                        mobjAccessDatabaseHelper.WriteObjProperty(rsObjLngProps, .GUID, "PKG_ACTION_ORDER", .Order, False, 1)

                        mobjAccessDatabaseHelper.WriteExtendedObjectProperties(dbsProject, .ExtProp, .GUID)

                    End With

                Loop
                If TypeOf enumMenuPkgActions Is IDisposable Then
                    TryCast(enumMenuPkgActions, IDisposable).Dispose()
                End If

            Loop
            If TypeOf enumPkgMenuItems Is IDisposable Then
                TryCast(enumPkgMenuItems, IDisposable).Dispose()
            End If

        Loop
        ' Disposed only if its type implements IDisposable, once every button has been written.
        If TypeOf enumPkgButtons Is IDisposable Then
            TryCast(enumPkgButtons, IDisposable).Dispose()
        End If

        ' Closing here also closes rsObjects, since both names refer to one recordset.
        rsO.Close()

        rsO = Nothing

        ' Success is recorded only after the full object tree has been written.
        WriteIntegrationPkg = True

' Runs on success, on every early exit, and after handled errors; errors are ignored from here so
' every open recordset and the database get their turn to close.
CloseAndExit:

        On Error Resume Next

        objPkgAction = Nothing

        objPkgMenuItem = Nothing

        objPkgButton = Nothing

        ' Each property recordset is closed only if it was opened; the database itself is closed
        ' last, after all of its recordsets.
        If Not rsObjBlnProps Is Nothing Then
            rsObjBlnProps.Close()
            rsObjBlnProps = Nothing
        End If

        If Not rsObjDblProps Is Nothing Then
            rsObjDblProps.Close()
            rsObjDblProps = Nothing
        End If

        If Not rsObjLngProps Is Nothing Then
            rsObjLngProps.Close()
            rsObjLngProps = Nothing
        End If

        If Not rsObjStrProps Is Nothing Then
            rsObjStrProps.Close()
            rsObjStrProps = Nothing
        End If

        If Not rsObjDateProps Is Nothing Then
            rsObjDateProps.Close()
            rsObjDateProps = Nothing
        End If

        If Not rsObjImgProps Is Nothing Then
            rsObjImgProps.Close()
            rsObjImgProps = Nothing
        End If

        If Not rsObjects Is Nothing Then
            rsObjects.Close()
            rsObjects = Nothing
        End If

        If Not dbsProject Is Nothing Then
            dbsProject.Close()
            dbsProject = Nothing
        End If

        Exit Function

' Error handling for the write; the error number decides whether to skip one statement or abandon
' the whole write.
ErrorHandler:

        lngErrNumber = Err.Number
        strErrDescription = Err.Description

        ' Codes 3021, 94 and 3420 resume after the failing statement, so a skipped property does
        ' not stop the write and the function can still return True; codes 3044, 3078 and 3024 go
        ' straight to cleanup and return False without tracing or raising an event.
        Select Case lngErrNumber
            Case 3021
                Resume Next
            Case 94
                Resume Next
            Case 3044
                GoTo CloseAndExit
            Case 3078
                GoTo CloseAndExit
            Case 3420
                Resume Next
            Case 3024 '"could not find file" because of invalid screenshot path
                GoTo CloseAndExit
        End Select

        ' Any other error is traced in red when diagnostics exist and tracing is on.
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.genmTraceLineColorRed)
            End If
        End If

        ' Reports the error to listeners through FTError with the description, the method name,
        ' the error number and 48, then cleans up with the result still False.
        RaiseEvent FTError(Err.Description, MethodBase.GetCurrentMethod.ToString, lngErrNumber, 48)
        GoTo CloseAndExit

    End Function

End Class
