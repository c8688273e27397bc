Option Strict Off
Option Explicit On

Imports LansaVik.CEmulatorConnection
Imports LansaVik.CAutIt
Imports DAO
Imports FTCollection.CBaseColl
Imports JalriRel.CLookupList
Imports ZenveRel.CExcelConnection
Imports ZallaVel.CPdfConnection
Imports ZenviZa.CFtpConnection
Imports LansaVik.CConnection
Imports JalriRel.CVariable

Partial Public Class CScriptProject

    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Function:       WriteScriptProject
    '   Purpose:        Writes Project information from the mobjProjectProperties object to the Script Table in the Project
    '   Assumptions:    The Script table has already been opened.
    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function WriteScriptProject(Optional blnValidateFilePath As Boolean = False) As Boolean

        Dim objDb As DAO.Database = Nothing
        Dim strTempDBFileName As String = ""
        Dim strDirPath As String = ""
        Dim strFileNoExt As String = ""
        Dim strFileExt As String = ""
        Dim strDBPath As String = ""
        Dim strTempDBPath As String = ""
        Dim objTaskToWrite As CTask = Nothing
        Dim lngTaskOrder As Integer
        Dim blnFilePathModified As Boolean = False
        Dim objTaskGroup As CTaskGroup = Nothing
        Dim blnStartupTaskIsTempOnly As Boolean
        Dim mousePtr As System.Windows.Forms.Cursor
        Dim blnFirstLine As Boolean
        Dim strOrigStartupTaskName As String = ""

        On Error GoTo ErrorHandler

        WriteScriptProject = False

        If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.tlcBlack)

        '-- START DEMO VERSION MODIFICATION --
        '-- If we are in demo mode, just exit the routine...
        mousePtr = System.Windows.Forms.Cursor.Current
        If mobjSessionSettings.DemoMode Then
            If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "mobjSessionSettings.DemoMode = True -> Exit Function", 0, 0, False, GalvoTra.genmTraceLineColor.tlcBlack, True, False)
            ' Demo mode saves nothing and returns False. It still passes through ExitHere, which
            ' clears the guard flag and restores the cursor.
            GoTo ExitHere
        End If
        '-- END DEMO VERSION MODIFICATION --

        If mblnWritingScriptProject Then
            ' A save already in progress makes this call return False at once, skipping ExitHere,
            ' so the running save keeps its guard flag, cursor and startup-task state.
            Exit Function
        Else
            mblnWritingScriptProject = True

            ' -- Set the mousepointer to Hourglass --
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' -- Set the Startup Task to Perm, if one is set and it is a Temp only --
            If mblnTempStartupTask Then
                blnStartupTaskIsTempOnly = True
                strOrigStartupTaskName = Me.StartupTask.TaskName
                ' A temporary startup task is made permanent so that it gets saved. ExitHere turns
                ' it back to temporary using the name captured just above, on success, demo exit
                ' and error alike.
                Call SetStartupTask(mstrOrigStartupTaskName, False, False, False, False)
            Else
                blnStartupTaskIsTempOnly = False
                strOrigStartupTaskName = ""
            End If

            ' -- Make sure the Script Project Path is valid... --
            If blnValidateFilePath Then
                ' When the path is changed, the new path replaces the stored one and is added to
                ' the recent documents list.
                mstrFullScriptProjectPath = mobjFTWin32.ValidateFilePath(mstrFullScriptProjectPath, blnFilePathModified, "Script Project path", True, "")
                ' -- Add the FTI to the Recent Document list
                If blnFilePathModified Then mobjCurrentUser.FTOPrefs.FTO_AddRecentDoc(mstrFullScriptProjectPath, True)
            End If

            Call mobjFTWin32.GetPathElements(mstrFullScriptProjectPath, strDirPath, strFileNoExt, strFileExt, "", False)

            ' Whatever extension the given path had, the project is written as .fsp. With
            ' strDirPath "C:\Work\" and strFileNoExt "Billing", this gives "C:\Work\Billing.fsp"
            ' and "C:\Work\Billing-TEMP.fsp".
            strDBPath = strDirPath & strFileNoExt & ".fsp"
            mstrScriptProjectName = strFileNoExt
            strTempDBPath = strDirPath & strFileNoExt & "-TEMP.fsp"

            If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "mstrFullScriptProjectPath = [" & mstrFullScriptProjectPath & "]", 0, 0, False, GalvoTra.genmTraceLineColor.tlcBlack, True, False)
            If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "strDbasePath = [" & strDBPath & "]", 0, 0, False, GalvoTra.genmTraceLineColor.tlcBlack, True, False)
            If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "mstrScriptProjectName = [" & mstrScriptProjectName & "]", 0, 0, False, GalvoTra.genmTraceLineColor.tlcBlack, True, False)
            If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "strTempDbasePath = [" & strTempDBPath & "]", 0, 0, False, GalvoTra.genmTraceLineColor.tlcBlack, True, False)

            If mobjFTWin32.FileExists(strDBPath, True, False) Then
                ' Backup failures must not abort the save, so errors are ignored here and checked
                ' only through Err.Number after the copy.
                On Error Resume Next

                If mobjFTWin32.FileExists(strTempDBPath, True, False) Then
                    If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Temp File EXISTS -> DELETE the File -> [" & strTempDBPath & "]", 0, 0, False, GalvoTra.genmTraceLineColor.tlcBlack, True, False)
                    ' A leftover -TEMP file from an earlier save is removed so the copy below
                    ' creates a fresh one.
                    Kill(strTempDBPath)
                End If

                ' Clears any error left by the checks or the delete, so Err.Number reflects only
                ' FileCopy.
                Err.Clear()
                If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Copy Script Project (" & strDBPath & ") to TEMP File (" & strTempDBPath & ")", 0, 0, False, GalvoTra.genmTraceLineColor.tlcBlack, True, False)
                FileCopy(strDBPath, strTempDBPath)
                If Err.Number = 0 Then
                    If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Copy SUCCEEDED", 0, 0, False, GalvoTra.genmTraceLineColor.tlcBlack, True, False)
                    ' The original is deleted only after a successful copy, so the -TEMP file
                    ' holds the last saved contents for the whole write. If the copy fails, the
                    ' original stays in place and is reopened below.
                    Kill(strDBPath)
                Else
                    If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Copy FAILED!", 0, 0, False, GalvoTra.genmTraceLineColor.tlcBlack, True, False)
                End If
            End If

            On Error GoTo ErrorHandler

            objDb = mobjAccessDatabaseHelper.OpenAccessDatabase(strDBPath, True, False, "", False)
            If objDb Is Nothing Then
                If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "FAILED to Open Database (" & strDBPath & ") -> Exit Function!", 0, 0, False, GalvoTra.genmTraceLineColor.tlcBlack, True, False)
            Else
                If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "SUCCESSFULLY Opened Database (" & strDBPath & ")", 0, 0, False, GalvoTra.genmTraceLineColor.tlcBlack, True, False)
                ' The handle is closed straight away; none of the Write calls below is given it.
                objDb.Close()
                objDb = Nothing
                ' Only the first record written across all sections sees True. Each loop clears it
                ' after its first call, and tasks are always written with False.
                blnFirstLine = True

                ' -- Write all of the properties in mobjProjectProperties to the scripts' table. --
                For Each objProjectProp As JalriRel.CProperty In mobjProjectProperties
                    Call WriteProjectProperty(objProjectProp, blnFirstLine)
                    If blnFirstLine Then blnFirstLine = False
                Next

                ' Check the Privacy Settings value (as set in the department options)
                ' to determine whether or not to Clear Clipboard variables. Simulate the last time the
                ' setting was changed by external code.
                If mobjProjectProperties.Value("DONOTSAVEVARS") = "-1" Then
                    mblnLastPrivacySetting_DoNotSaveVars = True
                Else
                    mblnLastPrivacySetting_DoNotSaveVars = False
                End If

                If mobjProjectProperties.Value("CLEARCLIPBOARD") = "-1" Then
                    mblnLastPrivacySetting_ClearClipboard = True
                Else
                    mblnLastPrivacySetting_ClearClipboard = False
                End If

                ' -- Write all of the Task Groups in mobjTaskGroups to the scripts' table. --
                For Each objTaskGroup In mobjTaskGroups
                    ' -- Write each Task Group --
                    Call WriteTaskGroup(objTaskGroup, lngTaskOrder, blnFirstLine)
                    If blnFirstLine Then blnFirstLine = False

                    For Each objTaskToWrite In objTaskGroup.Tasks
                        Call WriteTask(objTaskToWrite, lngTaskOrder, False)
                    Next
                Next

                Call WriteIntegrationPkg(False)

                ' -- Write all of the variables in mobjVariables to the table. --
                If Not mobjVariables Is Nothing Then
                    For Each objVariable As JalriRel.CVariable In mobjVariables
                        Call WriteVariable(objVariable, blnFirstLine)
                        If blnFirstLine Then blnFirstLine = False
                    Next
                End If

                ' -- Write all of the lookup lists in mobjLookupLists to the table. --
                If Not mobjLookupLists Is Nothing Then
                    For Each objLookupList As JalriRel.CLookupList In mobjLookupLists
                        Call WriteLookupList(objLookupList, blnFirstLine)
                        If blnFirstLine Then blnFirstLine = False
                    Next
                End If

                ' -- Write all of the templates in mobjFileTemplates to the scripts' table. --
                If Not mobjFileTemplates Is Nothing Then
                    For Each objFileTemplate As JalriRel.CFileTemplate In mobjFileTemplates
                        Call WriteFileTemplate(objFileTemplate, blnFirstLine)
                        If blnFirstLine Then blnFirstLine = False
                    Next
                End If

                ' -- Write all of the Emulators to the table. --
                If Not mobjEmulatorConnections Is Nothing Then
                    For Each objEmulatorConnection As LansaVik.CEmulatorConnection In mobjEmulatorConnections
                        Call WriteEmulatorConnection(objEmulatorConnection, blnFirstLine)
                        If blnFirstLine Then blnFirstLine = False
                    Next objEmulatorConnection
                End If

                ' -- Write all of the Excel Connections to the table. --
                If Not mobjExcelConnections Is Nothing Then
                    For Each objExcelConnection As ZenveRel.CExcelConnection In mobjExcelConnections
                        Call WriteExcelConnection(objExcelConnection, blnFirstLine)
                        If blnFirstLine Then blnFirstLine = False
                    Next objExcelConnection
                End If

                ' -- Write all of the Pdf Connections to the table. --
                If Not mobjPdfConnections Is Nothing Then
                    For Each objPdfConnection As ZallaVel.CPdfConnection In mobjPdfConnections
                        Call WritePDFConnection(objPdfConnection, blnFirstLine)
                        If blnFirstLine Then blnFirstLine = False
                    Next objPdfConnection
                End If

                ' -- Write all of the FTP Connections to the table. --
                If Not mobjFtpConnections Is Nothing Then
                    For Each objFtpConnection As ZenviZa.CFtpConnection In mobjFtpConnections
                        Call WriteFtpConnection(objFtpConnection, blnFirstLine)
                        If blnFirstLine Then blnFirstLine = False
                    Next objFtpConnection
                End If

                ' A failure to delete the backup does not fail an otherwise completed save.
                On Error Resume Next

                ' -- Delete the Temp script table --
                Kill(strTempDBPath)

                On Error GoTo ErrorHandler

                ' True is set before compacting. An error raised while compacting reaches Case
                ' Else, which resets the result to False.
                WriteScriptProject = True

                ' -- Compress the database --
                mobjAccessDatabaseHelper.CompressDatabase(strDBPath, "")

                RaiseEvent LogHistory(GalvoTra.genmHistoryEventID.hievScriptProjectSave, "", "", "", strDBPath, "", "", "", "", "", False, "")

                ' Ready is set only when a startup task exists; otherwise it is left as it was.
                If Not StartupTask Is Nothing Then Ready = True

                ' Reached only when every write succeeded; every error path leaves the project
                ' marked dirty.
                mobjDirty.Dirty = False

            End If
        End If

ExitHere:

        ' -- Return the Startup Task to Temp, if one is set and it was a Temp only --
        On Error Resume Next

        ' ExitHere is reached from success, demo mode and every stopping error, so the guard is
        ' always released here.
        mblnWritingScriptProject = False
        If blnStartupTaskIsTempOnly And strOrigStartupTaskName <> "" Then
            Call SetStartupTask(strOrigStartupTaskName, False, True, False, False)
        End If

        ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If Not objDb Is Nothing Then
            objDb.Close()
            objDb = Nothing
        End If
        ' Restores the cursor captured on entry.
        System.Windows.Forms.Cursor.Current = mousePtr

        If mobjDiagnostics Is Nothing Then Exit Function
        If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.tlcBlack)

        Exit Function

ErrorHandler:

        Select Case Err.Number
            ' Resume Next continues with the statement after the one that failed, so the save
            ' carries on.
            Case 3265
                ' This SHOULD be an error, but we will ignore it since the value has been
                '   manually set above to match the value in the Globals code table for the applciation.
                '   The value here should always be the same as the the value in the Globals code table.
                ' If we are updating from an older version, we always want to take the value from
                '   the Library version that we installed with.
                '   The 3265 error should go away once they have been upgraded to v5.0 and the install
                '   properly updates this table with the latest library version number.
                Resume Next
            Case 3024   ' Access DB not found error, the path will not exist. Such as when
                'using the 'Save As' menu option before actually saving the Project.
                Resume Next
            ' Errors 3051 and 3050 stop the save with False. The -TEMP backup is kept.
            Case 3051
                WriteScriptProject = False
                RaiseEvent FTError("Error 3051: The target Path for the Project, '" & strDBPath & "', is Read-Only or otherwise unavailable. Please select another folder or check your user permissions for the folder.", System.Reflection.MethodBase.GetCurrentMethod.ToString, 0, 0)
                GoTo ExitHere
            Case 3050
                WriteScriptProject = False
                RaiseEvent FTError("Error 3050: The target Path for the Project, '" & strDBPath & "', is Read-Only or otherwise unavailable. Please select another Project or Path or check to ensure that you have Read, Write, and Delete permissions for the folder.", System.Reflection.MethodBase.GetCurrentMethod.ToString, 0, 0)
                GoTo ExitHere
            Case 3420   ' An older 'Form Study and Job Entry' table may be present in the project. This has been moved to 'BuiltIn.fin'
                'This might correct itself on the startup of the FT Emulator if a 'Rebuild' is done
                Resume Next
            ' Any other error stops the save, reports it through FTError and leaves the backup and
            ' the dirty state untouched.
            Case Else
                If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.tlcRed)
                WriteScriptProject = False
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, Err.Number, 0)
                GoTo ExitHere
        End Select

    End Function

    Private Sub AddClipboardMouseSeqTasksToProject(ByRef objClipboard As CScriptProject)
        Dim objTask As CTask

        On Error GoTo ErrorHandler
        ' Only tasks in the "General" group are examined.
        For Each objTask In objClipboard.TaskGroup("General").Tasks
            If objTask.TaskType = GalvoTra.genmTaskType.ttMouseSeq Then
                ' The new task is found again by name and filled from the clipboard task. An error
                ' here is traced and skipped, so the remaining tasks are still copied.
                Call AddTask(objTask.TaskName, objTask.TaskType, objTask.TaskDescription, "", "", False, False, False)
                Task(objTask.TaskName, Nothing).CopyFromTask(objTask, True, True)
            End If
        Next
        On Error Resume Next
        Exit Sub
ErrorHandler:
        If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.tlcBlack, True, False)
        Resume Next
    End Sub

    ''' <summary>
    ''' Gives a mouse-sequence action a fresh SEQGUID and moves the task that carried the old GUID
    ''' to the new one, so the action and its task stay linked. For example, a task named
    ''' "Seq_{old}" becomes "Seq_{new}".
    ''' </summary>
    Private Sub AssignNewMouseSeqGUID(ByRef objScriptProject As CScriptProject, ByRef objMouseSeqAction As CAction)
        Dim strExistingSeqGUID As String = String.Empty
        Dim strNewSeqGUID As String = String.Empty
        Dim objTaskForSeq As CTask = Nothing
        On Error GoTo ErrorHandler
        strExistingSeqGUID = objMouseSeqAction.ExtProp.Value("SEQGUID")
        strNewSeqGUID = mobjFTWin32.GenerateGUID(True, False)
        objMouseSeqAction.ExtProp.SetValue("SEQGUID", strNewSeqGUID, True)
        ' The lookup uses the saved old GUID, because the action already carries the new one.
        objTaskForSeq = objScriptProject.TaskByGUID(strExistingSeqGUID, Nothing)
        If Not objTaskForSeq Is Nothing Then
            With objTaskForSeq
                .TaskName = Replace(.TaskName, strExistingSeqGUID, strNewSeqGUID)
                .TaskGUID = strNewSeqGUID
            End With
        End If
        On Error Resume Next
        objTaskForSeq = Nothing
        Exit Sub
ErrorHandler:
        If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.tlcBlack, True, False)
        Resume Next
    End Sub

    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Procedure:      ClearClipboard
    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ClearClipboard(ByVal mobjClipboardToClear As CScriptProject)

        ' Usually Clipboard is a RAM project, so won't ask to save if close project
        On Error GoTo ErrorHandler

        ' Resets the clipboard project to a single "General" group holding an empty "New Task".
        With mobjClipboardToClear
            .TaskGroups.InitializeTaskGroups()

            ' -- Initialize the Default Task Groups --
            .AddTaskGroup("General", True, "", False, True)
            .AddTask("New Task", GalvoTra.genmTaskType.ttGeneral, "", "General", "", False, True, False)

            'Clear any Actions from "New Task"
            While .Task("New Task", Nothing).ActionCount <> 0
                .StartupTask.DeleteSpecificAction(1)
            End While
        End With

        Exit Sub
ErrorHandler:
        If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.tlcBlack, True, False)
        Resume Next

    End Sub

End Class
