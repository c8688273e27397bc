Option Explicit On

Imports System.Windows.Forms
Imports GalvoTra

Namespace Global.FTScriptProject

    ''' <summary>
    ''' FOXProject.CProject (FOXProject = FTScriptProject): the botflow project of a session, the
    ''' script project under the names the main form uses. The open/close/read/save members hand
    ''' on to CScriptProject's own (OpenScriptProject, CloseScriptProject, ReadScriptProject,
    ''' WriteScriptProject); what the script project has no notion of is kept here: a new project
    ''' that has never been saved (IsVirginNew), the manager's ID for a received project
    ''' (RemoteProjectID), the project's credentials and email accounts.
    ''' </summary>
    Public Class CProject
        Inherits CScriptProject

        Private Const mstrNEW_PROJECT_NAME As String = "New Botflow"
        Private Const mstrNEW_TASKGROUP_NAME As String = "General"
        Private Const mstrNEW_TASK_NAME As String = "New Task"
        Private Const mstrPROJECT_FILE_FILTER As String = "Foxtrot Project (*.fsp)|*.fsp|All Files (*.*)|*.*"

        Private mblnIsProjectOpen As Boolean
        Private mblnIsVirginNew As Boolean
        Private mstrRemoteProjectID As String = String.Empty
        Private mobjCredentials As New JalriRel.CCredentials
        Private mobjEmailAccounts As New FOXTechEmail.CEmailAccounts
        Private mobjCommand As FOXControls.CCommand

        ''' <summary>The project was written to its file (Save, Save As).</summary>
        Public Event AfterSaveProject()

#Region "Properties"
        ''' <summary>The project's name (the file name without its extension; "" when none is open).</summary>
        Public Property ProjectName As String
            Get
                Return ScriptProjectName
            End Get
            Set(value As String)
                ScriptProjectName = value
            End Set
        End Property

        ''' <summary>True from a successful open, read or new until the project is closed.</summary>
        Public ReadOnly Property IsProjectOpen As Boolean
            Get
                Return mblnIsProjectOpen
            End Get
        End Property

        ''' <summary>True for a project made by StartNewProject and never saved (it has no file yet).</summary>
        Public ReadOnly Property IsVirginNew As Boolean
            Get
                Return mblnIsVirginNew
            End Get
        End Property

        ''' <summary>The ID under which a bot's manager knows the project it sent ("" for a project opened here).</summary>
        Public Property RemoteProjectID As String
            Get
                Return mstrRemoteProjectID
            End Get
            Set(value As String)
                mstrRemoteProjectID = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>Undo and redo of the task editor's changes (FOXControls.CCommand: Undo, Execute = redo, ClearStacks).</summary>
        Public ReadOnly Property Command As FOXControls.CCommand
            Get
                If mobjCommand Is Nothing Then mobjCommand = New FOXControls.CCommand(Me)
                Return mobjCommand
            End Get
        End Property

        ''' <summary>The project's stored credentials (FOXCore.CCredentials).</summary>
        Public ReadOnly Property Credentials As JalriRel.CCredentials
            Get
                Return mobjCredentials
            End Get
        End Property

        ''' <summary>The project's email accounts (the session shows the same collection).</summary>
        Public Property EmailAccounts As FOXTechEmail.CEmailAccounts
            Get
                Return mobjEmailAccounts
            End Get
            Set(value As FOXTechEmail.CEmailAccounts)
                mobjEmailAccounts = value
            End Set
        End Property
#End Region

#Region "Open / close / read"
        ''' <summary>
        ''' Opens a project file ("" = the user picks one). blnResetStackPointer resets the run
        ''' position; blnResetDirtyFlags leaves the opened project clean; blnOpenAsCopy opens it
        ''' under no file, so the first save asks for a new one. The other flags (active users,
        ''' cursor, events after activation, external/mail caller, botflow licence model) have no
        ''' effect here. False when nothing was opened.
        ''' </summary>
        Public Function OpenProject(ByVal hwndOwner As IntPtr, ByVal strFullPath As String,
                                    Optional ByVal blnUpdateActiveUsers As Boolean = False,
                                    Optional ByVal blnUpdateCursor As Boolean = False,
                                    Optional ByVal blnResetDirtyFlags As Boolean = True,
                                    Optional ByVal blnProcessEventsAfterActivation As Boolean = True,
                                    Optional ByVal blnResetStackPointer As Boolean = True,
                                    Optional ByVal blnOpenAsCopy As Boolean = False,
                                    Optional ByVal blnCalledFromExternalAppOrMail As Boolean = False,
                                    Optional ByVal blnBotFlowModelLicense As Boolean = False) As Boolean
            Dim strPath As String = If(strFullPath, String.Empty)

            If strPath <> "" AndAlso Not System.IO.File.Exists(strPath) Then Return False
            If Not OpenScriptProject(hwndOwner.ToInt32(), strPath, False, False, True, True, blnResetStackPointer) Then Return False
            ' OpenScriptProject answers True once a file was chosen, even when its read failed.
            If Not Ready Then
                mblnIsProjectOpen = False
                Return False
            End If

            mblnIsProjectOpen = True
            mblnIsVirginNew = False
            mstrRemoteProjectID = String.Empty
            ReadCredentials(FullPath)
            If blnOpenAsCopy Then
                FullPath = String.Empty
                mblnIsVirginNew = True
            End If
            If blnResetDirtyFlags AndAlso Dirty IsNot Nothing Then Dirty.Dirty = False
            Return True
        End Function

        ''' <summary>
        ''' Closes the project (CloseScriptProject: asks to save a changed project when
        ''' blnPromptForDirtySave, saves it unasked when blnAutoSave). False when the user cancels.
        ''' </summary>
        Public Function CloseProject(Optional ByVal blnRaiseEvents As Boolean = False,
                                     Optional ByVal blnPromptForDirtySave As Boolean = True,
                                     Optional ByVal blnAutoSave As Boolean = False,
                                     Optional ByVal blnCloseOpenDB As Boolean = True,
                                     Optional ByVal blnResetStack As Boolean = True) As Boolean
            ' A never saved project has no file to write: ask for one first.
            If mblnIsVirginNew AndAlso Dirty IsNot Nothing AndAlso Dirty.Dirty AndAlso (blnPromptForDirtySave OrElse blnAutoSave) Then
                If blnPromptForDirtySave Then
                    Select Case MsgBox("Do you want to save changes to " & ProjectName & "?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Foxtrot")
                        Case MsgBoxResult.Cancel : Return False
                        Case MsgBoxResult.Yes : If Not SaveProjectAs() Then Return False
                    End Select
                End If
                Dirty.Dirty = False
            End If

            If Not CloseScriptProject(blnRaiseEvents, blnPromptForDirtySave, blnAutoSave, blnCloseOpenDB, blnResetStack) Then Return False
            mblnIsProjectOpen = False
            mblnIsVirginNew = False
            mstrRemoteProjectID = String.Empty
            mobjCredentials.Clear()
            Return True
        End Function

        ''' <summary>
        ''' Reads a project file into this project. The first fourteen flags are ReadScriptProject's
        ''' (prompt for dirty save, auto save, close open database, reset stack, then what to read:
        ''' task groups, integration package, variables, file templates, lookup lists, emulator,
        ''' Excel, FTP, PDF connections, actions); blnReadCredentials reads the project's
        ''' credentials, blnReadEmailAccounts names a part the project file does not hold yet.
        ''' venmReadType says who reads it (the default bot
        ''' project...); blnAddToRecentDocs puts the file on the user's recent list;
        ''' blnResetDirtyFlags leaves it clean.
        ''' </summary>
        Public Function ReadProject(ByVal strFullPath As String,
                                    ByVal blnPromptForDirtySave As Boolean, ByVal blnAutoSave As Boolean,
                                    ByVal blnCloseOpenDB As Boolean, ByVal blnResetStack As Boolean,
                                    ByVal blnReadTaskGroups As Boolean, ByVal blnReadIntegrationPkg As Boolean,
                                    ByVal blnReadVariables As Boolean, ByVal blnReadFileTemplates As Boolean,
                                    ByVal blnReadLookupLists As Boolean, ByVal blnReadEmulatorConnections As Boolean,
                                    ByVal blnReadExcelConnections As Boolean, ByVal blnReadFtpConnections As Boolean,
                                    ByVal blnReadPdfConnections As Boolean, ByVal blnReadActions As Boolean,
                                    ByVal blnReadEmailAccounts As Boolean, ByVal blnReadCredentials As Boolean,
                                    ByVal venmReadType As genmProjectReadType,
                                    ByVal blnAddToRecentDocs As Boolean, ByVal blnResetRunPosition As Boolean,
                                    ByVal blnResetDirtyFlags As Boolean) As Boolean
            If String.IsNullOrEmpty(strFullPath) OrElse Not System.IO.File.Exists(strFullPath) Then Return False
            If Not ReadScriptProject(strFullPath, blnPromptForDirtySave, blnAutoSave, blnCloseOpenDB, blnResetStack,
                                     blnReadTaskGroups, blnReadIntegrationPkg, blnReadVariables, blnReadFileTemplates,
                                     blnReadLookupLists, blnReadEmulatorConnections, blnReadExcelConnections,
                                     blnReadFtpConnections, blnReadPdfConnections, blnReadActions) Then
                Return False
            End If
            mblnIsProjectOpen = True
            mblnIsVirginNew = False
            If blnReadCredentials Then ReadCredentials(strFullPath) Else mobjCredentials.Clear()
            If blnResetRunPosition AndAlso Stack IsNot Nothing Then Stack.ResetToTopOfStartupTask()
            If blnAddToRecentDocs AndAlso CurrentUser IsNot Nothing Then CurrentUser.FTOPrefs.FTO_AddRecentDoc(strFullPath, True)
            If blnResetDirtyFlags AndAlso Dirty IsNot Nothing Then Dirty.Dirty = False
            Return True
        End Function

        ''' <summary>
        ''' Starts a new, empty botflow in memory (a "General" group with one startup task), under
        ''' no file: the first save asks where to put it. The current project is closed first
        ''' (asking to save it when blnPromptForDirtySave). False when that close was cancelled.
        ''' </summary>
        Public Function StartNewProject(ByVal blnPromptForDirtySave As Boolean, ByVal blnAutoSave As Boolean) As Boolean
            If Not CloseProject(True, blnPromptForDirtySave, blnAutoSave, True, True) Then Return False

            AddTaskGroup(mstrNEW_TASKGROUP_NAME, True, "", True, True)
            AddTask(mstrNEW_TASK_NAME, genmTaskType.ftTaskStartup, "", mstrNEW_TASKGROUP_NAME, "", False, True, False)
            If ProjectProperties IsNot Nothing Then
                ProjectProperties.SetValue("DONOTSAVEVARS", "0", True)
                ProjectProperties.SetValue("CLEARCLIPBOARD", "0", True)
                ProjectProperties.SetValue("SCRIPTPROJECTGUID", System.Guid.NewGuid().ToString("B").ToUpper(), True)
                ProjectProperties.SetValue("SCRIPTPROJECTRL", False, True)
            End If
            FullPath = String.Empty
            ScriptProjectName = mstrNEW_PROJECT_NAME
            SetCurrentTask(mstrNEW_TASK_NAME, True)
            If Stack IsNot Nothing Then Stack.ResetToTopOfStartupTask()
            If Dirty IsNot Nothing Then Dirty.Dirty = False

            mblnIsProjectOpen = True
            mblnIsVirginNew = True
            mstrRemoteProjectID = String.Empty
            ' Ready last: the project is open, as new, when its listeners hear of it.
            Ready = True
            Return True
        End Function
#End Region

#Region "Save"
        ''' <summary>
        ''' Saves the project to its file (a project with no file, as a new one, asks for one first). The whole file
        ''' is written, whatever the four part flags say (the script project writes it in one go).
        ''' Yes when written, Cancel when the user cancelled the file dialog, No when the write failed.
        ''' </summary>
        Public Function SaveProject(Optional ByVal blnIncludeGeneral As Boolean = True,
                                    Optional ByVal blnIncludeEvents As Boolean = True,
                                    Optional ByVal blnIncludeRoutines As Boolean = True,
                                    Optional ByVal blnIncludeSchedule As Boolean = True) As MsgBoxResult
            If String.IsNullOrEmpty(FullPath) Then
                Dim strPath As String = PromptForSavePath("Save")
                If strPath = "" Then Return MsgBoxResult.Cancel
                FullPath = strPath
            End If
            If Not WriteScriptProject(False) Then Return MsgBoxResult.No
            AfterWrite()
            Return MsgBoxResult.Yes
        End Function

        ''' <summary>Saves the project under a file the user picks. False when cancelled or not written.</summary>
        Public Function SaveProjectAs() As Boolean
            Dim strOldPath As String = FullPath
            Dim strPath As String = PromptForSavePath("Save As")
            If strPath = "" Then Return False
            FullPath = strPath
            If Not WriteScriptProject(False) Then
                FullPath = strOldPath
                Return False
            End If
            AfterWrite()
            Return True
        End Function

        ''' <summary>Writes the project's details to a text file (DiagnosticDump_SaveScriptProjectDetails).</summary>
        Public Sub DiagnosticDump_SaveProjectDetails(ByVal strFullPath As String,
                                                     Optional ByVal blnIncludeLineNumber As Boolean = False,
                                                     Optional ByVal blnIncludeTimeStamp As Boolean = False,
                                                     Optional ByVal blnIncludeModuleName As Boolean = False,
                                                     Optional ByVal blnIncludeProcedureName As Boolean = False,
                                                     Optional ByVal blnIncludeTaskDetails As Boolean = True,
                                                     Optional ByVal blnIncludeActionDetails As Boolean = True,
                                                     Optional ByVal blnIncludeIntegrationPkgDetails As Boolean = True,
                                                     Optional ByVal blnIncludeConnectionDetails As Boolean = True,
                                                     Optional ByVal blnIncludeFileTemplateDetails As Boolean = True,
                                                     Optional ByVal blnIncludeVariableDetails As Boolean = True,
                                                     Optional ByVal blnIncludeLookupListDetails As Boolean = True)
            DiagnosticDump_SaveScriptProjectDetails(strFullPath, blnIncludeLineNumber, blnIncludeTimeStamp, blnIncludeModuleName,
                                                    blnIncludeProcedureName, blnIncludeTaskDetails, blnIncludeActionDetails,
                                                    blnIncludeIntegrationPkgDetails, blnIncludeConnectionDetails,
                                                    blnIncludeFileTemplateDetails, blnIncludeVariableDetails, blnIncludeLookupListDetails)
        End Sub

        ''' <summary>
        ''' True when an action of this type can no longer be made: the action definitions (the
        ''' session's, else the built-in ones) have no entry for it. Such actions open read-only.
        ''' </summary>
        Public Function IsActionRetired(ByVal venmActionType As genmAction) As Boolean
            Static objActionDefs As CActionDefs
            If objActionDefs Is Nothing Then objActionDefs = New CActionDefs
            Return objActionDefs(venmActionType) Is Nothing
        End Function

        Private Function PromptForSavePath(ByVal strTitle As String) As String
            Dim strInitialDir As String = String.Empty
            Try
                If CurrentUser IsNot Nothing Then strInitialDir = CStr(CurrentUser.FTOPrefVal(genmFTO.ftoDefaultProjectFolder))
            Catch
                strInitialDir = String.Empty
            End Try
            Using dlg As New SaveFileDialog
                dlg.Title = strTitle
                dlg.Filter = mstrPROJECT_FILE_FILTER
                dlg.FilterIndex = 1
                dlg.InitialDirectory = strInitialDir
                dlg.FileName = If(String.IsNullOrEmpty(FullPath), ProjectName, System.IO.Path.GetFileName(FullPath))
                dlg.OverwritePrompt = True
                dlg.CheckPathExists = True
                If dlg.ShowDialog() <> DialogResult.OK OrElse dlg.FileName = "" Then Return String.Empty
                Dim strPath As String = dlg.FileName
                If Not strPath.EndsWith(".fsp", StringComparison.OrdinalIgnoreCase) Then strPath &= ".fsp"
                Return strPath
            End Using
        End Function

        Private Sub AfterWrite()
            mblnIsVirginNew = False
            mblnIsProjectOpen = True
            If Dirty IsNot Nothing Then
                ' A new botflow counted as unsaved while clean: the window hears that it is saved now.
                If Dirty.Dirty Then Dirty.Dirty = False Else Dirty.RaiseDirtyChangedEvent()
            End If
            Try
                If CurrentUser IsNot Nothing Then CurrentUser.FTOPrefs.FTO_AddRecentDoc(FullPath, True)
            Catch
            End Try
            RaiseEvent AfterSaveProject()
        End Sub
#End Region

#Region "Credentials in the project file"
        ' Each credential is an object of the project file (genmObjectType.Credential) whose
        ' properties hold its name, user name, encrypted password and whether it is unlocked.
        Private Const mstrCREDENTIAL_NAME As String = "CREDENTIAL_NAME"
        Private Const mstrCREDENTIAL_USERNAME As String = "CREDENTIAL_USERNAME"
        Private Const mstrCREDENTIAL_PASSWORD As String = "CREDENTIAL_PASSWORD"
        Private Const mstrCREDENTIAL_UNLOCKED As String = "CREDENTIAL_UNLOCKED"

        Private Sub ReadCredentials(ByVal strFullPath As String)
            mobjCredentials.Clear()
            Dim objHelper As New JalriRel.CGeneric_AccessDatabase
            Dim objDb As DAO.Database = objHelper.OpenAccessDatabase(strFullPath, False, False, "", True)
            If objDb Is Nothing Then Exit Sub
            Try
                Dim rsObjects As DAO.Recordset = objDb.OpenRecordset("SELECT GUID FROM Objects WHERE OBJECT_TYPE = " & CInt(genmObjectType.Credential), DAO.RecordsetTypeEnum.dbOpenDynaset)
                Do While Not rsObjects.EOF
                    Dim strGUID As String = CStr(rsObjects.Fields("GUID").Value)
                    Dim objCredential As New JalriRel.CCredential With {
                        .Name = CStr(objHelper.ReadObjectProperty(objDb, strGUID, genmObject_Property_Table.Str, mstrCREDENTIAL_NAME, "")),
                        .UserName = CStr(objHelper.ReadObjectProperty(objDb, strGUID, genmObject_Property_Table.Str, mstrCREDENTIAL_USERNAME, "")),
                        .EncryptedPassword = CStr(objHelper.ReadObjectProperty(objDb, strGUID, genmObject_Property_Table.Str, mstrCREDENTIAL_PASSWORD, "")),
                        .Unlocked = CBool(objHelper.ReadObjectProperty(objDb, strGUID, genmObject_Property_Table.Bln, mstrCREDENTIAL_UNLOCKED, True))}
                    mobjCredentials.Add(objCredential, objCredential.Name)
                    rsObjects.MoveNext()
                Loop
                rsObjects.Close()
            Catch ex As Exception
                If Diagnostics IsNot Nothing AndAlso Diagnostics.IsTraceOn Then Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, ex.Message)
            Finally
                objDb.Close()
            End Try
        End Sub

        ''' <summary>Every write of the project file (Save, Save As, the save on closing) writes the credentials into it.</summary>
        Private Sub CProject_LogHistory(venmHistoryEventID As genmHistoryEventID, strDescriptionParam1 As String, strDescriptionParam2 As String, strDescriptionParam3 As String,
                                        strDetail1Param1 As String, strDetail1Param2 As String, strDetail1Param3 As String, strDetail2Param1 As String,
                                        strDetail2Param2 As String, strDetail2Param3 As String, blnVerifyFile As Boolean, strAlternatePath As String) Handles MyBase.LogHistory
            If venmHistoryEventID <> genmHistoryEventID.hievScriptProjectSave OrElse mobjCredentials.Count = 0 Then Exit Sub
            Dim objHelper As New JalriRel.CGeneric_AccessDatabase
            Dim objDb As DAO.Database = objHelper.OpenAccessDatabase(strDetail1Param1, False, False, "", True)
            If objDb Is Nothing Then Exit Sub
            Try
                Dim rsObjects As DAO.Recordset = objDb.OpenRecordset("Objects", DAO.RecordsetTypeEnum.dbOpenDynaset)
                Dim rsStr As DAO.Recordset = objDb.OpenRecordset("Object_Property_Str", DAO.RecordsetTypeEnum.dbOpenDynaset)
                Dim rsBln As DAO.Recordset = objDb.OpenRecordset("Object_Property_Bln", DAO.RecordsetTypeEnum.dbOpenDynaset)
                For Each objCredential As JalriRel.CCredential In mobjCredentials
                    Dim strGUID As String = System.Guid.NewGuid().ToString("B").ToUpper()
                    rsObjects.AddNew()
                    rsObjects.Fields("OBJECT_TYPE").Value = genmObjectType.Credential
                    rsObjects.Fields("GUID").Value = strGUID
                    rsObjects.Update()
                    objHelper.WriteObjProperty(rsStr, strGUID, mstrCREDENTIAL_NAME, objCredential.Name)
                    objHelper.WriteObjProperty(rsStr, strGUID, mstrCREDENTIAL_USERNAME, objCredential.UserName)
                    objHelper.WriteObjProperty(rsStr, strGUID, mstrCREDENTIAL_PASSWORD, objCredential.EncryptedPassword)
                    objHelper.WriteObjProperty(rsBln, strGUID, mstrCREDENTIAL_UNLOCKED, objCredential.Unlocked)
                Next
                rsObjects.Close() : rsStr.Close() : rsBln.Close()
            Catch ex As Exception
                If Diagnostics IsNot Nothing AndAlso Diagnostics.IsTraceOn Then Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, ex.Message)
            Finally
                objDb.Close()
            End Try
        End Sub
#End Region

#Region "Events of the script project"
        Private Sub CProject_AfterOpenScriptProject(strScriptProjectName As String) Handles MyBase.AfterOpenScriptProject
            mblnIsProjectOpen = True
        End Sub

        Private Sub CProject_AfterCloseProject() Handles MyBase.AfterCloseProject
            mblnIsProjectOpen = False
            mblnIsVirginNew = False
        End Sub
#End Region

    End Class

End Namespace

Namespace Global.JalriRel

    ''' <summary>A project's stored credentials (FOXCore.CCredentials), 1-based, keyed by the credential's name.</summary>
    Public Class CCredentials
        Inherits FTCollection.CGeneric_Collection

        Default Public Shadows ReadOnly Property Item(ByVal intPositionIndex As Integer) As CCredential
            Get
                Return DirectCast(MyBase.ItemByIndex(intPositionIndex), CCredential)
            End Get
        End Property
    End Class

End Namespace
