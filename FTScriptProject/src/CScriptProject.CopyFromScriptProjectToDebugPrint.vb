' Copies a whole script project or a single task into this CScriptProject, creates and first saves
' a new project file chosen through a save dialog, finds the loop that encloses an action of the
' current task, and builds debug listings of the project. CopyFromScriptProject resets the
' project, takes settings objects from the source, rebuilds every task group and task, and then
' fills each collection with new copies of the source's items. CopyTask relies on TaskExists,
' AddTaskObj and TaskByGUID so that a copied task gets its own name and its referenced sequence
' tasks are duplicated with it. Each method traces failures to mobjDiagnostics when tracing is on.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports FTEncryption.CEncryption
Imports GalvoTra
Imports FTCollection
Imports FTWin32
Imports FTWin32.CWin32Helper
Imports JalriRel
Imports JalriRel.CProperty
Imports JalriRel.CProperties
Imports JalriRel.CVariable
Imports JalriRel.CVariables
Imports EvlaRo
Imports EvlaRo.CDiag
Imports ZenveRel
Imports ZenveRel.CExcelConnection
Imports LansaVik
Imports LansaVik.CEmulatorConnection
Imports ZenviZa
Imports ZenviZa.CFtpConnection
Imports ZallaVel
Imports ZallaVel.CPdfConnection


Partial Public Class CScriptProject
    'The RunSettings Object the contains the Mode Setting for the Script Project
    
    'An instance of the CProperties Class containing the Script Project's Property Definitons
    
    'An instance the EvlaRo Class used for capturing Diagnostic information for the
    'current Script Project.
    
    'An instance of the CWin32Helper Class used almost as if it was a part of this CScriptProject class
    'since it contains methods that are truly global in nature (ex.. FileExists(),ListFilesInFolder()..etc.)
    
    'An instance of CUser that holds the details on the Current User.
    
    'An instance of the CEmulationSessions Class that is used to manage one or more EhlAPI Sessions for TN and 3270 type connections
    
    'An instance of the CStack Class that is used to maintain the state of Task References being called
    ' from other Tasks when using the 'GoToTaskByName()', 'ANOTHERPROGRAM', 'TASKGROUPCYCLE', 'SCRIPTPROJECTCYCLE' Actions..etc.
    
    'An instance of the CFileTemplates Class used to manage a collection of Template Files the Script Project can use to Write Records to
    
    'An instance of the CFtpConnections Class that is used to manage one or more Ftp connections for Ftp and Sftp type connections
    
    ' The Full Path of the Script Project stored in .FSP file(.fsp) typically stored in ...Documents\MyFACS folder by default.
    ' When a Script Project is toggled(see DLLHeader.bas ToggleToScriptProjectMode()), the Script Project path is then
    ' stored in a device specific folder.
    ' (ex.. C:\Users\<user>\AppData\Foxtrot\ScriptProjects\819DF57B5D634E0D81108B5CFF65B6DB)
    
    'The name of the specific Script Project
    ' (ex. Notes Inventory.fsp)
    
    ' Events

    Public Function CopyFromScriptProject(ByRef objSourceScriptProject As CScriptProject) As Boolean
        Dim objTask As CTask
        Dim objVariable As CVariable
        Dim objNewVariable As CVariable
        Dim objLookupList As CLookupList
        Dim objNewLookupList As CLookupList
        Dim objFileTemplate As CFileTemplate
        Dim objNewEmulatorConnection As CEmulatorConnection
        Dim objExcelConnection As CExcelConnection
        Dim objNewExcelConnection As CExcelConnection
        Dim objPdfConnection As CPdfConnection
        Dim objNewPdfConnection As CPdfConnection
        Dim objFtpConnection As CFtpConnection
        Dim objNewFtpConnection As CFtpConnection
        Dim lngErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorHandler

        CopyFromScriptProject = False

        ' A Nothing source returns False before InitializeProject runs, so the current project is
        ' left as it was.
        If objSourceScriptProject Is Nothing Then Exit Function

        ' InitializeProject(True) is called before any copying; the Nothing checks further down
        ' recreate any collection that is missing afterwards.
        InitializeProject(True)

        ' Settings, user, diagnostics, stack and the collection properties are taken from the
        ' source through their properties, while the name and path go straight into the backing
        ' fields.
        With objSourceScriptProject
            CurrentUser = .CurrentUser
            Dirty = .Dirty
            RunSettings = .RunSettings
            Diagnostics = .Diagnostics
            Stack = .Stack
            SessionSettings = .SessionSettings
            Variables = .Variables
            LookupLists = .LookupLists
            FileTemplates = .FileTemplates
            mstrScriptProjectName = .ScriptProjectName
            mstrFullScriptProjectPath = .FullPath
        End With

        ' Each task group is recreated by name, then each of its tasks is added to it and filled
        ' from the source task; the startup flag passed to AddTask is True exactly when the source
        ' task's type is startup.
        For Each objTaskGroup As CTaskGroup In objSourceScriptProject.TaskGroups
            AddTaskGroup(objTaskGroup.TaskGroupName, objTaskGroup.SystemGroup, "", False, False)
            For Each objTask In objTaskGroup.Tasks
                With objTask
                    AddTask(.TaskName, .TaskType, .TaskDescription, objTaskGroup.TaskGroupName, "", False, IIf(.TaskType = genmTaskType.ftTaskStartup, True, False), .IsErrorTask)
                    ' Task(.TaskName) relies on the name lookup finding the task that AddTask has
                    ' just created, so the copied content lands in that task.
                    Task(.TaskName).CopyFromTask(objTask, True, True)
                End With
            Next
        Next

        ' Each collection below is created when Nothing, then filled with new objects built by the
        ' item type's copy method, so the items added are not the source's own objects.
        If mobjVariables Is Nothing Then
            mobjVariables = New CVariables
        End If
        For Each objVariable In objSourceScriptProject.Variables
            objNewVariable = New CVariable
            objNewVariable.Copy(objVariable)
            mobjVariables.AddVariableByObject(objNewVariable)
        Next

        If mobjLookupLists Is Nothing Then
            mobjLookupLists = New CLookupLists
        End If
        For Each objLookupList In objSourceScriptProject.LookupLists
            objNewLookupList = New CLookupList
            objNewLookupList.CopyFromLookupList(objLookupList)
            mobjLookupLists.AddLookupListByObject(objNewLookupList)
        Next

        If mobjFileTemplates Is Nothing Then
            mobjFileTemplates = New CFileTemplates
        End If
        For Each objFileTemplate In objSourceScriptProject.FileTemplates
            ' File templates are duplicated with Clone instead of a constructor plus a copy call,
            ' and the loop variable is reused to hold the clone before it is added.
            objFileTemplate = objFileTemplate.Clone()
            mobjFileTemplates.AddFileTemplateByObject(objFileTemplate)
        Next

        If mobjEmulatorConnections Is Nothing Then
            mobjEmulatorConnections = New CEmulatorConnections
        End If
        For Each objEmulatorConnection As CEmulatorConnection In objSourceScriptProject.EmulatorConnections
            objNewEmulatorConnection = New CEmulatorConnection
            objNewEmulatorConnection.CopyFromEmulatorConnectionObject(objEmulatorConnection)
            mobjEmulatorConnections.AddEmulatorConnectionByObject(objNewEmulatorConnection)
        Next

        If mobjExcelConnections Is Nothing Then
            mobjExcelConnections = New CExcelConnections
        End If
        For Each objExcelConnection In objSourceScriptProject.ExcelConnections
            objNewExcelConnection = New CExcelConnection
            objNewExcelConnection.CopyFromExcelConnectionObject(objExcelConnection)
            mobjExcelConnections.AddExcelConnectionByObject(objNewExcelConnection)
        Next

        If mobjPdfConnections Is Nothing Then
            mobjPdfConnections = New CPdfConnections
        End If
        For Each objPdfConnection In objSourceScriptProject.PdfConnections
            objNewPdfConnection = New CPdfConnection
            objNewPdfConnection.CopyFromPdfConnectionObject(objPdfConnection)
            mobjPdfConnections.AddPdfConnectionByObject(objNewPdfConnection)
        Next

        ' A newly created Ftp collection is given this project's diagnostics and run settings; the
        ' other collections are not given these here.
        If mobjFtpConnections Is Nothing Then
            mobjFtpConnections = New CFtpConnections
            mobjFtpConnections.Diagnostics = mobjDiagnostics
            mobjFtpConnections.RunSettings = mobjRunSettings
        End If
        ' The source's Ftp collection is read through its private field, which Visual Basic allows
        ' between instances of the same class.
        For Each objFtpConnection In objSourceScriptProject.mobjFtpConnections
            objNewFtpConnection = New CFtpConnection
            objNewFtpConnection.CopyFromFtpConnectionObject(objFtpConnection)
            mobjFtpConnections.AddFtpConnectionByObject(objNewFtpConnection)
        Next

        ' Project properties and the integration package are copied into this project's existing
        ' objects last, after every collection is in place.
        mobjProjectProperties.Copy(objSourceScriptProject.ProjectProperties)
        mobjIntegrationPkg.Copy(objSourceScriptProject.IntegrationPackage)

        CopyFromScriptProject = True

' CleanUp is reached both on success and from the error handler, and it only releases local
' references.
CleanUp:
        On Error Resume Next
        objFileTemplate = Nothing
        objNewVariable = Nothing
        objVariable = Nothing
        objTask = Nothing
        Exit Function

' A failure at any step is traced in red when tracing is on and leaves the result False, while
' anything copied before the failure stays in this project.
ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, genmTraceLineColor.ftTraceRed)
        End If
        GoTo CleanUp
    End Function

    ''' <summary>
    ''' Adds a copy of objSourceTask under strNewTaskName; the optional arguments override its type,
    ''' description and error-task flag, and objSourceScriptProject names the project in which
    ''' referenced sequence tasks are looked up, defaulting to this one.
    ''' </summary>
    Public Function CopyTask(ByRef objSourceTask As CTask, ByVal strNewTaskName As String, Optional ByVal venmNewTaskType As genmTaskType = -1, Optional ByVal strNewTaskDescription As String = "", Optional ByVal blnRaiseEvents As Boolean = False, Optional ByVal strTaskGroupName As String = "", Optional ByVal blnSetAsCurrentTask As Boolean = False, Optional ByRef objSourceScriptProject As CScriptProject = Nothing, Optional ByVal blnIsErrorTask As Boolean = False) As Boolean
        Dim objNewTask As CTask = Nothing
        Dim objAction As CAction = Nothing
        Dim strSeqGUID As String = String.Empty
        Dim objNewSeqTask As CTask = Nothing
        Dim strNewSeqGUID As String = String.Empty
        Dim strNewSeqTaskName As String = String.Empty
        Dim objScriptProject As CScriptProject = Nothing

        On Error GoTo ErrorHandler

        CopyTask = False

        Dim lngErrNumber As Integer
        Dim strErrDescription As String

        ' A Nothing source task returns False without raising any event.
        If Not objSourceTask Is Nothing Then
            If objSourceScriptProject Is Nothing Then
                objScriptProject = Me
            Else
                objScriptProject = objSourceScriptProject
            End If

            ' The name is trimmed first, so the duplicate check and the new task both use the
            ' trimmed name.
            strNewTaskName = Trim(strNewTaskName)

            ' A duplicate name raises FTError with an information style and returns False; nothing
            ' is added.
            If TaskExists(strNewTaskName) Then
                RaiseEvent FTError("A Task with the name '" & strNewTaskName & "' already exists in the Script Project." & vbCrLf & "Please provide a unique name for the New Task.", "Copy Task", 0, genmMsgBoxStyle.vbInformation)
            Else
                objNewTask = New CTask
                ' The new task is only renamed and added when CopyFromTask reports success;
                ' otherwise the function returns False.
                If objNewTask.CopyFromTask(objSourceTask, True, False) Then
                    With objNewTask
                        .TaskName = strNewTaskName
                        ' A requested type from 0 to 2 replaces the copied one; with the default
                        ' of -1, a copy of the startup task becomes a standard task, so copying it
                        ' does not add a second startup task unless asked. Because And does not
                        ' short-circuit, all three tests are evaluated every time.
                        If Not venmNewTaskType = -1 And venmNewTaskType >= 0 And venmNewTaskType <= 2 Then
                            .TaskType = venmNewTaskType
                        ElseIf .TaskType = genmTaskType.ftTaskStartup Then
                            .TaskType = genmTaskType.ftTaskStandard
                        End If
                        ' When the copy is to be the error task, ClearErrorTask(True) runs before
                        ' the flag is set on it; otherwise any flag copied from the source is
                        ' cleared.
                        If Not blnIsErrorTask Then
                            .IsErrorTask = False
                        Else
                            ClearErrorTask(True)
                            .IsErrorTask = True
                        End If
                        ' An empty description keeps the one copied from the source task.
                        If strNewTaskDescription <> "" Then
                            .TaskDescription = strNewTaskDescription
                        End If
                    End With

                    ' If AddTaskObj fails, the function stops with False before any sequence task
                    ' is duplicated.
                    If Not AddTaskObj(objNewTask, "", blnRaiseEvents, strTaskGroupName, blnSetAsCurrentTask) Then GoTo CleanUp

                    ' For each action of type 1308, the task its SEQGUID property points to is
                    ' copied under a newly generated GUID and a 'Mouse Sequence ' name built from
                    ' that GUID, and the action is repointed to it, so the copy and the original
                    ' stop sharing that task. A SEQGUID with no matching task in objScriptProject
                    ' is left as it is.
                    For Each objAction In objNewTask
                        If objAction.ActionType = 1308 Then
                            strSeqGUID = CStr(objAction.ExtProp.Value("SEQGUID"))
                            If Not objScriptProject.TaskByGUID(strSeqGUID) Is Nothing Then
                                objNewSeqTask = New CTask
                                If objNewSeqTask.CopyFromTask(objScriptProject.TaskByGUID(strSeqGUID), True, False) Then
                                    strNewSeqGUID = mobjFTWin32.GenerateGUID(True, False)
                                    strNewSeqTaskName = "Mouse Sequence " & strNewSeqGUID
                                    With objNewSeqTask
                                        .TaskName = strNewSeqTaskName
                                        .TaskGUID = strNewSeqGUID
                                    End With
                                    ' The action is repointed before the new sequence task is
                                    ' added, so if AddTaskObj then fails the action already holds
                                    ' the new GUID and CopyTask returns False.
                                    objAction.ExtProp.SetValue("SEQGUID", strNewSeqGUID, True)
                                    If Not AddTaskObj(objNewSeqTask, "", False, "", False) Then GoTo CleanUp
                                End If
                            End If
                        End If
                    Next
                    ' True is set only after every action of the new task has been checked.
                    CopyTask = True
                End If
            End If
        End If

CleanUp:
        On Error Resume Next
        objScriptProject = Nothing
        objNewTask = Nothing
        objAction = Nothing
        objNewSeqTask = Nothing
        Exit Function

' Any error is traced and jumps to CleanUp, so CopyTask returns False; items already added stay.
ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, genmTraceLineColor.ftTraceRed)
        End If
        Resume CleanUp
    End Function

    ''' <summary>
    ''' Lets the user choose a .fsp file, closes the open project, in new mode seeds a General
    ''' group, a startup task and email properties from the user's preferences, and writes the
    ''' project to the chosen path.
    ''' </summary>
    Public Function CreateNewScriptProject(ByVal hwndOwnerWindow As Integer, ByVal blnSaveAsMode As Boolean, ByVal blnPromptForDirtySave As Boolean, ByVal blnAutoSave As Boolean) As Boolean
        Dim strFileName As String = String.Empty
        Dim intResponse As MsgBoxResult
        Dim objSaveFileDialog As SaveFileDialog = Nothing
        Dim strFilter As String = String.Empty
        Dim strFileTitle As String = String.Empty
        Dim strIgnore As String = String.Empty

        On Error GoTo ErrorHandler

        CreateNewScriptProject = False

        objSaveFileDialog = New SaveFileDialog
        strFilter = "Foxtrot Project (*" & LCase(".fsp") & ")|*" & LCase(".fsp") & "|All Files (*.*)|*.*"

        Dim blnWriteOk As Boolean
        Dim lngErrNumber As Integer
        Dim strErrDescription As String

        With objSaveFileDialog
            If Not blnSaveAsMode Then
                .Title = "New Project"
            Else
                .Title = "Save As"
            End If
            ' The dialog opens in the user's preferred default project folder.
            .InitialDirectory = CStr(mobjCurrentUser.FTOPrefVal(genmFTO.ftoDefaultProjectFolder))
            .Filter = strFilter
            .FilterIndex = 1
            .CheckFileExists = False
            .CheckPathExists = True
            ' The dialog's own overwrite prompt is off because the extension may be appended after
            ' the dialog closes; the existence check below runs on the final name instead.
            .OverwritePrompt = False
            ' Cancelling the dialog goes to CleanUp and returns False while the open project is
            ' still open.
            If .ShowDialog() <> DialogResult.OK Then GoTo CleanUp
            If .FileName <> "" Then
                strFileName = .FileName
            End If
        End With

        Cursor.Current = Cursors.WaitCursor

        If strFileName <> "" Then
            ' The extension check ignores case: 'Notes.FSP' is kept as it is, while 'Notes' and
            ' 'Notes.txt' become 'Notes.fsp' and 'Notes.txt.fsp'.
            If Right(UCase(strFileName), Len(".fsp")) <> UCase(".fsp") Then
                strFileName &= LCase(".fsp")
            End If

            ' Declining to overwrite an existing file returns False before the open project is
            ' closed.
            If mobjFTWin32.FileExists(strFileName, True, False) Then
                intResponse = MsgBox(strFileName & " already exists." & vbCrLf & "Would you like to overwrite it?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "Replace")
                If intResponse <> MsgBoxResult.Yes Then GoTo CleanUp
            End If

            ' The open project is closed only once the file name is settled; blnPromptForDirtySave
            ' and blnAutoSave are passed through to CloseScriptProject.
            CloseScriptProject(True, blnPromptForDirtySave, blnAutoSave, True, True)
            SetPropertyStructureVersion()

            ' In save-as mode the default group, task and properties below are not added.
            If Not blnSaveAsMode Then
                AddTaskGroup("General", True, "", True, True)
                AddTask("New Task", genmTaskType.ftTaskStartup, "", "General", "", False, True, False)
                With mobjCurrentUser
                    mobjProjectProperties.SetValue("EMAILSMTPSERVERNAME", .FTOPrefVal(genmFTO.ftoEmailSmtpServer), True)
                    mobjProjectProperties.SetValue("EMAILPORT", .FTOPrefVal(genmFTO.ftoEmailPort), True)
                    ' Boolean preferences are stored as the strings '-1' and '0'; the password is
                    ' stored only when authentication is required and is blanked otherwise.
                    If CBool(.FTOPrefVal(genmFTO.ftoEmailEnableSsl)) Then
                        mobjProjectProperties.SetValue("EMAILENABLESSL", "-1", True)
                    Else
                        mobjProjectProperties.SetValue("EMAILENABLESSL", "0", True)
                    End If
                    mobjProjectProperties.SetValue("EMAILDISPLAYNAME", .FTOPrefVal(genmFTO.ftoEmailDisplayName), True)
                    mobjProjectProperties.SetValue("EMAILUSERNAME", .FTOPrefVal(genmFTO.ftoEmailUserName), True)
                    If CBool(.FTOPrefVal(genmFTO.ftoEmailReqAuth)) Then
                        mobjProjectProperties.SetValue("EMAILREQAUTH", "-1", True)
                        mobjProjectProperties.SetValue("EMAILPASSWORD", .FTOPrefVal(genmFTO.ftoEmailPassword), True)
                    Else
                        mobjProjectProperties.SetValue("EMAILREQAUTH", "0", True)
                        mobjProjectProperties.SetValue("EMAILPASSWORD", "", True)
                    End If
                    mobjProjectProperties.SetValue("DONOTSAVEVARS", "0", True)
                    mobjProjectProperties.SetValue("CLEARCLIPBOARD", "0", True)
                    ' Each new project gets a newly generated GUID as its SCRIPTPROJECTGUID
                    ' property.
                    mobjProjectProperties.SetValue("SCRIPTPROJECTGUID", mobjFTWin32.GenerateGUID(True, True), True)
                    mobjProjectProperties.SetValue("SCRIPTPROJECTRL", False, True)
                End With
            End If

            ' The chosen path is stored before WriteScriptProject(False) runs.
            mstrFullScriptProjectPath = strFileName
            blnWriteOk = WriteScriptProject(False)
            ' The follow-up steps run only when the write succeeds: the file title from
            ' GetPathElements goes to AfterOpenScriptProject, 'New Task' becomes current, the
            ' stack is reset to the top of the startup task and the file is added to the recent
            ' documents.
            If blnWriteOk Then
                CreateNewScriptProject = True
                mobjFTWin32.GetPathElements(strFileName, strIgnore, strFileTitle, strIgnore, "", False)
                RaiseEvent AfterOpenScriptProject(strFileTitle)
                SetCurrentTask("New Task", True)
                mobjStack.ResetToTopOfStartupTask()
                mobjCurrentUser.FTOPrefs.FTO_AddRecentDoc(strFileName, True)
            End If
        End If

' CleanUp restores the cursor and disposes the dialog; every exit from the function passes through
' it.
CleanUp:
        On Error Resume Next
        Cursor.Current = Cursors.Default
        objSaveFileDialog.Dispose()
        objSaveFileDialog = Nothing
        Exit Function

' Errors are traced and execution resumes at the next statement, so one failing step does not stop
' the rest; a write that raises leaves blnWriteOk False and the result False.
ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, genmTraceLineColor.ftTraceRed)
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Reports whether an action position of the current task lies inside a loop, and returns the
    ''' loop's GUID, its type and, for list loops, the list name through the ByRef arguments.
    ''' </summary>
    Public Function CurrentlyInLoop(Optional ByRef strLoopGUID As String = "", Optional ByRef venmLoopType As genmLoopType = genmLoopType.ftLoopNone, Optional ByRef strListName As String = "", Optional ByVal intCurrentActionPtr As Integer = 0) As Boolean
        Dim objAction As CAction = Nothing

        On Error GoTo ErrorHandler

        ' The outputs are reset first so that no values from the caller survive when no loop start
        ' is found.
        strLoopGUID = ""
        strListName = ""
        venmLoopType = genmLoopType.ftLoopNone
        CurrentlyInLoop = False

        Dim blnInLoop As Boolean = False
        Dim intIndex As Integer
        Dim intEndLoopPosition As Integer
        Dim lngErrNumber As Integer
        Dim strErrDescription As String

        With CurrentTask
            ' A position of zero means the task's current action pointer is used.
            If intCurrentActionPtr = 0 Then
                intCurrentActionPtr = .ActionPointer
            End If
            ' The scan runs backward from the position, so the first loop start whose matching end
            ' lies after the position is the innermost enclosing loop. Example: position 7, with a
            ' loop opened at 5 ending at 6 and one opened at 3 ending at 10, skips the first
            ' because 7 is not below 6 and returns the loop at 3. A loop start at the position
            ' itself counts as inside its own loop.
            For intIndex = intCurrentActionPtr To 1 Step -1
                objAction = .Action(intIndex)
                If objAction.ActionType = 1213 Then
                    ' strLoopGUID is overwritten for each loop start examined, so when False is
                    ' returned it may hold the GUID of a loop that has already ended; check the
                    ' result before using it.
                    strLoopGUID = CStr(objAction.ExtProp.Value("LOOPGUID"))
                    intEndLoopPosition = .GetLoopActionsMatchingEndLoopPosition(strLoopGUID)
                    If intCurrentActionPtr < intEndLoopPosition Then
                        venmLoopType = DirectCast(objAction.ExtProp.Value("LOOPTYPE"), genmLoopType)
                        blnInLoop = True
                        ' Only list loops also return a list name; any other loop type leaves
                        ' strListName empty.
                        If venmLoopType = genmLoopType.ftLoopList Then
                            strListName = CStr(objAction.ExtProp.Value("LOOPLISTNAME"))
                            Exit For
                        Else
                            Exit For
                        End If
                    End If
                End If
            Next
        End With

        ' Both the normal path and the resumed error path reach this point, so the result is
        ' whatever blnInLoop holds.
        On Error Resume Next
        CurrentlyInLoop = blnInLoop
        objAction = Nothing
        Exit Function

' An error is traced and execution resumes at the next statement, so a failed lookup for one
' action does not end the scan.
ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, genmTraceLineColor.ftTraceRed)
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Dumps the project's details into a CDiag trace and prints that trace, using the caller's
    ''' CDiag when one is given or a temporary one with tracing switched on.
    ''' </summary>
    Public Sub Debug_PrintAllScriptProjectDetails(Optional ByRef objDiag As CDiag = Nothing)
        Dim objDiagnostics As CDiag = Nothing
        Dim strOutput As String = String.Empty

        On Error GoTo ErrorHandler

        If Not objDiag Is Nothing Then
            objDiagnostics = objDiag
        Else
            objDiagnostics = New CDiag
            objDiagnostics.IsTraceOn = True
        End If

        Dim lngErrNumber As Integer
        Dim strErrDescription As String

        ' The trace is filled by DiagnosticDump_ScriptProjectDetails before
        ' Debug_DumpDiagnosticTrace prints it, so these two calls must stay in this order.
        DiagnosticDump_ScriptProjectDetails("", True, True, True, True, True, True, True, Nothing, objDiagnostics, False, "", 0)
        objDiagnostics.Debug_DumpDiagnosticTrace(True, True, True, True)

        On Error Resume Next
        ' Only a temporary CDiag is cleared; a caller's CDiag keeps its trace and only the local
        ' reference to it is dropped.
        If Not objDiag Is Nothing Then
            objDiagnostics = Nothing
        Else
            If Not objDiagnostics Is Nothing Then
                objDiagnostics.Clear()
                objDiagnostics = Nothing
            End If
        End If
        Exit Sub

' Errors are traced through the project's own diagnostics rather than objDiagnostics, and
' execution resumes at the next statement.
ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        strOutput = strOutput & "Error " & CStr(lngErrNumber) & ": '" & strErrDescription & "'"
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & CStr(lngErrNumber) & ": '" & strErrDescription & "'", 0, 0, False, genmTraceLineColor.ftTraceBlack, True, False)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns a text outline of the project: GUID, path and integration package GUID, then each
    ''' task group, task and action on its own line, indented by level.
    ''' </summary>
    Public Function Debug_PrintSummaryScriptProjectDetails() As String
        Dim strOutput As String = String.Empty

        On Error GoTo ErrorHandler

        Debug_PrintSummaryScriptProjectDetails = ""

        strOutput = "------------------------------------------------------------------------------------------------------------" & vbCrLf
        strOutput = strOutput & "ScriptProject:" & vbCrLf & "    GUID:'" & GUID & "'" & vbCrLf
        strOutput = strOutput & "    FullPath:'" & FullPath & "'" & vbCrLf
        strOutput = strOutput & "    Integration Pkg GUID:'" & IntegrationPackage.GUID & "'" & vbCrLf

        Dim intActionNum As Integer
        Dim lngErrNumber As Integer
        Dim strErrDescription As String
        Dim intSubActionNum As Integer

        For Each objTaskGroup As CTaskGroup In TaskGroups
            strOutput = strOutput & "    TaskGroup Name:'" & objTaskGroup.TaskGroupName & "'" & vbCrLf
            For Each objTask As CTask In objTaskGroup.Tasks
                strOutput = strOutput & "        Task Name:'" & objTask.TaskName & "'" & vbCrLf
                strOutput = strOutput & "        Task GUID:'" & objTask.TaskGUID & "'" & vbCrLf
                strOutput = strOutput & "            Action Count:'" & CStr(objTask.ActionCount) & "'" & vbCrLf
                ' Action numbers restart at 1 for each task and count every action, including
                ' those of type 1917.
                intActionNum = 0
                For Each objAction As CAction In objTask
                    intActionNum += 1
                    ' Actions of type 1917 are listed with their SequenceType and a numbered line
                    ' for each sub action instead of a caption.
                    If objAction.ActionType <> 1917 Then
                        strOutput = strOutput & "            Action #" & CStr(intActionNum) & ":'" & objAction.ActionType.ToString() & "' -> Caption:'" & objAction.Caption & "'" & vbCrLf
                    Else
                        strOutput = strOutput & "            Action #" & CStr(intActionNum) & ":'" & objAction.ActionType.ToString() & "' -> SequenceType:'" & objAction.SequenceType.ToString() & "'" & vbCrLf
                        intSubActionNum = 0
                        For Each objSubAction As CAction In objAction.SequenceActions
                            intSubActionNum += 1
                            strOutput = strOutput & "              Sequence SubAction #" & CStr(intSubActionNum) & ":'" & objSubAction.ActionType.ToString() & "'" & vbCrLf
                        Next
                    End If
                Next
            Next
        Next

        ' The closing rule is appended on every return, including after errors.
        On Error Resume Next
        strOutput &= "------------------------------------------------------------------------------------------------------------" & vbCrLf
        Debug_PrintSummaryScriptProjectDetails = strOutput
        Exit Function

' The error text is appended to the output and the walk resumes at the next statement, so the
' caller gets the partial outline with the error inline.
ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        strOutput = strOutput & "Error " & CStr(lngErrNumber) & ": '" & strErrDescription & "'"
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & CStr(lngErrNumber) & ": '" & strErrDescription & "'", 0, 0, False, genmTraceLineColor.ftTraceBlack, True, False)
        End If
        Resume Next
    End Function
End Class
