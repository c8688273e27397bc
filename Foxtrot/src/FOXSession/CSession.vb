' Holds one session's services and objects and hands them to the rest of the main window. The
' starter assigns the services through the settable properties, and CreateSessionObjects then
' builds whatever is still missing and gives the project the session's diagnostics, user,
' settings, data engine and lists. Diag, Core, CurrentUser and SessionSettings should therefore be
' set before that call. The project's and data engine's events are handled here and raised again
' as the session's own events. This part and the session's other parts raise those events as
' requests to the main form, and Dispose releases the target and drops the session's references.
Option Explicit On

Imports System.Reflection

Namespace Global.FOXSession

    ''' <summary>
    ''' One running session of the main window: the open project, the core services (user,
    ''' preferences, history, database engine), the licence helper and the run. The main form
    ''' builds it (New CSession), CSessionStarter fills it while the start steps run, and every
    ''' bar and panel of the form reads it.
    ''' </summary>
    Partial Public Class CSession
        Implements IDisposable

#Region "Events"
        ''' <summary>
        ''' Each event is a notice or a request to whatever handles it. A ByRef parameter lets the
        ''' handler hand an answer back, as RequestPrompt reads blnSuccess after ShowPrompt.
        ''' </summary>
        Public Event AfterCloseDatabase(ByVal strTableName As String)
        Public Event AfterCloseProject(ByVal blnShowHomeScreen As Boolean)
        Public Event AfterOpenDatabase(ByVal strNewTableName As String)
        Public Event AfterOpenProject(ByVal strProjectName As String)
        Public Event AfterSaveProject()
        Public Event BasicTargetingToggled()
        Public Event BeforeOpenProject(ByVal strScriptProjectName As String)
        Public Event BeforeSaveProject()
        Public Event BotflowUnPublished(ByVal blnPublish As Boolean, ByVal blnNewProject As Boolean)
        Public Event BringTinyFormToFront()
        Public Event ClearCurrentTask(ByRef objTask As FOXProject.CTask)
        Public Event ClipboardAvailable()
        Public Event ClipboardUnavailable()
        Public Event CloseRPABot()
        Public Event DirtyChanged()
        Public Event EmailAccountPromptForCommonFolders(ByRef objEmailAccount As FOXTechEmail.CEmailAccount, lstFolderNames As System.Collections.Generic.List(Of String))
        Public Event EnableRedoButton(ByVal blnEnabled As Boolean)
        Public Event EnableUndoButton(ByVal blnEnabled As Boolean)
        Public Event ModeChanged(ByVal venmMode As FOXEnum.genmMode)
        Public Event OpenProjectLocationOnMainThread(ByVal strRemoteID As String, ByVal strProjectName As String)
        Public Event PrefsSaved()
        Public Event ProjectPublishChanged(ByVal blnPublish As Boolean, ByVal blnNewProject As Boolean, ByVal blnRaiseEvents As Boolean)
        Public Event PromptUserToAddProjectItemEvent(ByVal venmItemTypeToAdd As genmViewCenterView)
        Public Event RecordingStarted()
        Public Event RefreshView()
        Public Event RequestCloseImagePreviewForm()
        Public Event RequestCloseImageViewerForm()
        Public Event RequestEditPhotoEvent()
        Public Event RequestMainFormStateChangeEvent(venmNewState As FormWindowState)
        Public Event RequestOpenImagePreviewForm()
        Public Event RequestOpenImageViewerForm()
        Public Event RequestResetFoxtrot()
        Public Event RequestViewChangeEvent(venmNewView As FOXEnum.genmViewCenterView)
        Public Event SelectorTargetingStartedEvent()
        Public Event SelectorTargetingStoppedEvent(ByVal blnAnimateBuilderBar As Boolean)
        Public Event SessionTerminate(blnPromptForDirtySave As Boolean, blnAutoSave As Boolean)
        Public Event ShowConvertProjectAgainNotice(ByRef venmProjectAlreadyConvertedResponse As FOXEnum.genmProjectAlreadyConvertedNoticeResponse)
        Public Event ShowConvertProjectNotice(ByRef blnOkayToProceed As Boolean, ByVal venmProjectType As genmProjectReadType)
        Public Event ShowDeclareForm(ByVal strNameToDeclair As String, ByVal strSignatureToDeclair As String, ByVal blnIsEmbeddedBrowser As Boolean, ByVal blnIsBotFlow As Boolean)
        Public Event ShowDeclaredLimitReachedMsg(ByVal blnIsBotFlow As Boolean)
        ''' <summary>
        ''' RequestExpressionBuilder passes blnResult in as False, so with no handler attached it
        ''' stays False and the request counts as cancelled.
        ''' </summary>
        Public Event ShowExpressionBuilderEvent(ByRef objExpBldrArgs As FOXControls.CExpBldrArgs, ByRef blnResult As Boolean)
        Public Event ShowFileFolderPromptDialog(ByRef objAction As CAction, ByRef strUserSelection As String, ByRef blnSuccess As Boolean)
        Public Event ShowManageDeclarationFormEvent(ByVal blnIsBotFlow As Boolean)
        ''' <summary>
        ''' With no handler attached, RaiseEvent does nothing, blnSuccess keeps the False that
        ''' RequestPrompt gave it, and the prompt counts as failed.
        ''' </summary>
        Public Event ShowPrompt(ByRef objAction As CAction, ByRef strValue As String, ByRef Response As genmMsgBoxResult, ByRef blnSuccess As Boolean)
        Public Event ShowPromptCredential(ByRef objAction As CAction, ByRef strCredential As String, ByRef strUsername As String, ByRef strPassword As String, ByRef Response As genmMsgBoxResult, ByRef blnSuccess As Boolean)
        Public Event ShowVariableContextMenuEvent(ByVal pntContextMenuLoc As System.Drawing.Point, ByVal blnSelectionExists As Boolean, ByVal blnPasteAvailable As Boolean)
        Public Event StartRecordingEvent()
        Public Event StayOnTopChanged(ByVal blnNewStayOnTopValue As Boolean)
        Public Event StopRecordingEvent(ByVal blnCancelRecording As Boolean)
        Public Event UpdatePublisheBotflow(ByVal intBotflowIndex As Integer, ByVal intProductKeyId As Integer)
#End Region

#Region "Private members"
        Private mobjOwner As Object
        Private mobjMainForm As Form
        Private mobjDiag As CDiag
        Private mobjCore As JalriRel.CCore
        Private mobjSessionSettings As JalriRel.CSessionSettings
        Private mobjCurrentUser As JalriRel.CUser
        Private mobjFTWin32Helper As FTWin32.CWin32Helper
        Private mobjScreenInfo As FTWin32.CScreenInfo
        Private mobjLookupLists As JalriRel.CLookupLists
        ''' <summary>
        ''' Because the field is WithEvents, assigning another engine moves the mobjDataEng handlers
        ''' to it, and the previous engine's open and close no longer reach the session.
        ''' </summary>
        Private WithEvents mobjDataEng As JalriRel.CEngine_Database
        Private mobjActionDefs As FTScriptProject.CActionDefs
        ''' <summary>
        ''' Because the field is WithEvents, the mobjProject handlers below follow whichever project
        ''' is in the field, whether it came through the Project setter or through
        ''' CreateSessionObjects. Setting it to Nothing detaches them.
        ''' </summary>
        Private WithEvents mobjProject As FTScriptProject.CProject
        Private mobjRun As CRun
        Private mobjTarget As CSessionTarget
        Private mobjEngineSearch As CEngine_Search
        Private mobjEngineEncryption As FOXEncryptionHelper.CEngine_Encryption
        Private mobjLicenseActivationHelper As FOXClientLicense.CLicenseActivationHelper
        Private mobjCommandLine As CCommandLine
        Private mobjBuildDef As JalriRel.CBuildDef
        Private mobjBotRunState As FOXConstants.clsBotRunState
        Private mobjLanguageEngine As FOXLanguage.CLang
        Private mobjHubClient As Object
        Private mobjServiceClient As Object
        Private mblnBotMode As Boolean
        Private mblnStayOnTop As Boolean
        Private mblnDeclarationAdded As Boolean
        Private mblnExplodeFormLayoutEngines As Boolean
        Private mobjFoxtrotAppIcon As Object
        ''' <summary>
        ''' Starts as an empty rectangle, so the getter returns an object even before targeting has
        ''' saved a position, unless the setter is given Nothing.
        ''' </summary>
        Private mrectMainFormPosBeforeTargeting As New FTWin32.CRect
        Private mvenmDiagnosticView As genmDiagnosticViewDisplayType
        ''' <summary>
        ''' Set on the first Dispose, so any later call returns at once.
        ''' </summary>
        Private mblnDisposed As Boolean
#End Region

        ''' <summary>
        ''' objOwner: the object that owns the session (the main form passes Nothing and sets
        ''' MainForm afterwards).
        ''' </summary>
        Public Sub New(ByVal objOwner As Object)
            mobjOwner = objOwner
            ' Built here rather than by the starter, so CommandLine is never Nothing, while the
            ' service properties stay Nothing until they are assigned.
            mobjCommandLine = New CCommandLine(Me)
        End Sub

#Region "Properties"
        Public Property MainForm As Form
            Get
                Return mobjMainForm
            End Get
            Set(value As Form)
                mobjMainForm = value
            End Set
        End Property

        Public Property Diag As CDiag
            Get
                Return mobjDiag
            End Get
            Set(value As CDiag)
                mobjDiag = value
            End Set
        End Property

        Public Property Core As JalriRel.CCore
            Get
                Return mobjCore
            End Get
            Set(value As JalriRel.CCore)
                mobjCore = value
            End Set
        End Property

        Public Property SessionSettings As JalriRel.CSessionSettings
            Get
                Return mobjSessionSettings
            End Get
            Set(value As JalriRel.CSessionSettings)
                mobjSessionSettings = value
            End Set
        End Property

        Public Property CurrentUser As JalriRel.CUser
            Get
                Return mobjCurrentUser
            End Get
            Set(value As JalriRel.CUser)
                ' A user set before any project exists is passed on later, when
                ' CreateSessionObjects copies mobjCurrentUser into the project it builds.
                mobjCurrentUser = value
                ' The project writes the user's recent botflows and reads its preferences.
                If mobjProject IsNot Nothing Then mobjProject.CurrentUser = value
            End Set
        End Property

        Public Property FTWin32Helper As FTWin32.CWin32Helper
            Get
                Return mobjFTWin32Helper
            End Get
            Set(value As FTWin32.CWin32Helper)
                mobjFTWin32Helper = value
            End Set
        End Property

        Public Property ScreenInfo As FTWin32.CScreenInfo
            Get
                Return mobjScreenInfo
            End Get
            Set(value As FTWin32.CScreenInfo)
                mobjScreenInfo = value
            End Set
        End Property

        Public Property LookupLists As JalriRel.CLookupLists
            Get
                Return mobjLookupLists
            End Get
            Set(value As JalriRel.CLookupLists)
                mobjLookupLists = value
            End Set
        End Property

        ''' <summary>The data source engine that runs go through (records on/off, go to record).</summary>
        Public Property DataEng As JalriRel.CEngine_Database
            Get
                Return mobjDataEng
            End Get
            Set(value As JalriRel.CEngine_Database)
                mobjDataEng = value
            End Set
        End Property

        ''' <summary>The script control (VBScript) that formulas and Run VBScript go through.</summary>
        Public ReadOnly Property Engine_ScriptControl As JalriRel.CEngine_ScriptControl

        Public Property ActionDefs As FTScriptProject.CActionDefs
            Get
                Return mobjActionDefs
            End Get
            Set(value As FTScriptProject.CActionDefs)
                mobjActionDefs = value
            End Set
        End Property

        ''' <summary>The botflow being built (FOXProject.CProject = FTScriptProject.CScriptProject).</summary>
        Public Property Project As FTScriptProject.CProject
            Get
                Return mobjProject
            End Get
            Set(value As FTScriptProject.CProject)
                ' This setter only stores the project, and gives it none of the session's
                ' services. CreateSessionObjects is the method that copies them in.
                mobjProject = value
                ' Points the undo and redo handler at the new project's command, so
                ' EnableUndoButton and EnableRedoButton follow that project. With Nothing, the
                ' handler is cleared.
                WireProjectCommand()
            End Set
        End Property

        Public Property Run As CRun
            Get
                Return mobjRun
            End Get
            Set(value As CRun)
                mobjRun = value
            End Set
        End Property

        ''' <summary>The session's target (FOXTarget.CTarget with its Slack slot typed).</summary>
        Public Property Target As CSessionTarget
            Get
                Return mobjTarget
            End Get
            Set(value As CSessionTarget)
                mobjTarget = value
            End Set
        End Property

        Public Property Engine_Search As CEngine_Search
            Get
                Return mobjEngineSearch
            End Get
            Set(value As CEngine_Search)
                mobjEngineSearch = value
            End Set
        End Property

        Public Property Engine_Encryption As FOXEncryptionHelper.CEngine_Encryption
            Get
                Return mobjEngineEncryption
            End Get
            Set(value As FOXEncryptionHelper.CEngine_Encryption)
                mobjEngineEncryption = value
            End Set
        End Property

        Public Property LicenseActivationHelper As FOXClientLicense.CLicenseActivationHelper
            Get
                Return mobjLicenseActivationHelper
            End Get
            Set(value As FOXClientLicense.CLicenseActivationHelper)
                mobjLicenseActivationHelper = value
            End Set
        End Property

        Public ReadOnly Property CommandLine As CCommandLine
            Get
                Return mobjCommandLine
            End Get
        End Property

        Public Property BuildDef As JalriRel.CBuildDef
            Get
                Return mobjBuildDef
            End Get
            Set(value As JalriRel.CBuildDef)
                mobjBuildDef = value
            End Set
        End Property

        Public Property BotRunState As FOXConstants.clsBotRunState
            Get
                Return mobjBotRunState
            End Get
            Set(value As FOXConstants.clsBotRunState)
                mobjBotRunState = value
            End Set
        End Property

        Public Property LanguageEngine As FOXLanguage.CLang
            Get
                Return mobjLanguageEngine
            End Get
            Set(value As FOXLanguage.CLang)
                mobjLanguageEngine = value
            End Set
        End Property

        Public Property BotMode As Boolean
            Get
                Return mblnBotMode
            End Get
            Set(value As Boolean)
                mblnBotMode = value
            End Set
        End Property

        ''' <summary>Keeps the main form above other windows; raises StayOnTopChanged on a change.</summary>
        Public Property StayOnTop As Boolean
            Get
                Return mblnStayOnTop
            End Get
            Set(value As Boolean)
                ' Compared before the field is overwritten. For example, True set while already
                ' True gives blnChanged = False.
                Dim blnChanged As Boolean = (value <> mblnStayOnTop)
                mblnStayOnTop = value
                ' TopMost is applied on every set, even an unchanged one, while StayOnTopChanged
                ' below is raised only on a real change.
                If mobjMainForm IsNot Nothing Then mobjMainForm.TopMost = value
                If blnChanged Then RaiseEvent StayOnTopChanged(value)
            End Set
        End Property

        Public Property DeclarationAdded As Boolean
            Get
                Return mblnDeclarationAdded
            End Get
            Set(value As Boolean)
                mblnDeclarationAdded = value
            End Set
        End Property

        Public Property ExplodeFormLayoutEngines As Boolean
            Get
                Return mblnExplodeFormLayoutEngines
            End Get
            Set(value As Boolean)
                mblnExplodeFormLayoutEngines = value
            End Set
        End Property

        Public Property FoxtrotAppIcon As Object
            Get
                Return mobjFoxtrotAppIcon
            End Get
            Set(value As Object)
                mobjFoxtrotAppIcon = value
            End Set
        End Property

        Public Property MainFormPosBeforeTargeting As FTWin32.CRect
            Get
                Return mrectMainFormPosBeforeTargeting
            End Get
            Set(value As FTWin32.CRect)
                mrectMainFormPosBeforeTargeting = value
            End Set
        End Property

        Public Property DiagnosticView As genmDiagnosticViewDisplayType
            Get
                Return mvenmDiagnosticView
            End Get
            Set(value As genmDiagnosticViewDisplayType)
                mvenmDiagnosticView = value
            End Set
        End Property

        Public Property HubClient As Object
            Get
                Return mobjHubClient
            End Get
            Set(value As Object)
                mobjHubClient = value
            End Set
        End Property

        Public Property ServiceClient As Object
            Get
                Return mobjServiceClient
            End Get
            Set(value As Object)
                mobjServiceClient = value
            End Set
        End Property

        ''' <summary>The program's version, "major.minor.build.revision".</summary>
        Public ReadOnly Property Version As String
            Get
                Return Assembly.GetEntryAssembly()?.GetName().Version?.ToString()
            End Get
        End Property
#End Region

#Region "Methods"
        ''' <summary>
        ''' Builds the session's own objects once the starter has given it its services: lookup
        ''' lists, data source engine, action definitions, the project, the run and the target.
        ''' </summary>
        Public Sub CreateSessionObjects()
            ' Each object is created only when missing. The starter can supply its own beforehand,
            ' and a second call keeps the existing ones.
            If mobjLookupLists Is Nothing Then mobjLookupLists = New JalriRel.CLookupLists
            If mobjDataEng Is Nothing Then mobjDataEng = New JalriRel.CEngine_Database
            If mobjActionDefs Is Nothing Then mobjActionDefs = New FTScriptProject.CActionDefs
            If mobjScreenInfo Is Nothing Then mobjScreenInfo = New FTWin32.CScreenInfo
            If _Engine_ScriptControl Is Nothing Then _Engine_ScriptControl = New JalriRel.CEngine_ScriptControl

            ' The project is built only when none was assigned, but the assignments below run on
            ' every call, so the project always gets the session's current diagnostics, user,
            ' settings, data engine and lookup lists.
            If mobjProject Is Nothing Then mobjProject = New FTScriptProject.CProject
            With mobjProject
                .Diagnostics = mobjDiag
                .CurrentUser = mobjCurrentUser
                .SessionSettings = mobjSessionSettings
                .Engine_Database = mobjDataEng
                .LookupLists = mobjLookupLists
                ' File templates and the connection lists are created only when the project has
                ' none, so a second call keeps the project's existing ones.
                If .FileTemplates Is Nothing Then .FileTemplates = New JalriRel.CFileTemplates
                ' Hands the project the session's own email account list, the one that the
                ' EmailAccounts property returns.
                .EmailAccounts = mobjEmailAccounts
                ' These connection lists take mobjCore and mobjDiag as they are at this moment. A
                ' Core or Diag set after this call does not reach lists that already exist.
                If .FtpConnections Is Nothing Then .FtpConnections = New ZenviZa.CFtpConnections With {.Core = mobjCore, .Diagnostics = mobjDiag}
                If .PdfConnections Is Nothing Then .PdfConnections = New ZallaVel.CPdfConnections With {.Core = mobjCore, .Diagnostics = mobjDiag}
                If .ExcelConnections Is Nothing Then .ExcelConnections = New ZenveRel.CExcelConnections With {.Core = mobjCore, .Diagnostics = mobjDiag}
                ' Cut, copy and paste of the task editor go through the project's own clipboards.
                If Not .HasClipboard Then .HasClipboard = True
            End With
            ' Needed here because a project created just above went into the field directly, not
            ' through the Project setter that otherwise wires the undo and redo handler.
            WireProjectCommand()

            ' Run and target both receive the session itself. The target exists before JoinSession
            ' runs.
            If mobjRun Is Nothing Then mobjRun = New CRun(Me)
            If mobjTarget Is Nothing Then mobjTarget = New CSessionTarget(Me)
            ' Runs on every call, even when the run already existed and has joined before.
            mobjRun.JoinSession()
            ' The search engine is created last, once the project, run and target it is given the
            ' session for are in place.
            If mobjEngineSearch Is Nothing Then mobjEngineSearch = New CEngine_Search(Me)
        End Sub

        ''' <summary>Opens a botflow file into the session's project. False when it does not open.</summary>
        Public Function OpenProject(ByVal strFullPath As String) As Boolean
            ' Does not create a project. CreateSessionObjects (or the Project setter) must have
            ' run first, or the open fails.
            If mobjProject Is Nothing Then Return False
            ' Opens the file itself, not a copy, resets the dirty flags and the stack pointer, and
            ' leaves the cursor and active users untouched. The project's ReadyChange, raised
            ' while it opens, is what sends AfterOpenProject to the main window.
            If Not mobjProject.OpenProject(IntPtr.Zero, strFullPath,
                                           blnUpdateActiveUsers:=False, blnUpdateCursor:=False,
                                           blnResetDirtyFlags:=True, blnProcessEventsAfterActivation:=True,
                                           blnResetStackPointer:=True, blnOpenAsCopy:=False,
                                           blnCalledFromExternalAppOrMail:=False, blnBotFlowModelLicense:=False) Then
                ' The project's own failure is turned into False here. Any message it shows
                ' reaches the user through its FTError event and SessionError.
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' The project's own open, new, close, save and dirty changes reach the main window as the
        ''' session's events, whichever way they were asked (the session, the main window's commands,
        ''' the command line). A project is open once it is Ready: a new one counts as unsaved.
        ''' </summary>
        Private Sub mobjProject_ReadyChange() Handles mobjProject.ReadyChange
            ' ReadyChange also fires when the project stops being ready, and that case raises
            ' nothing here. A close is reported by AfterCloseProject instead.
            If Not mobjProject.Ready Then Exit Sub
            RaiseEvent AfterOpenProject(mobjProject.ProjectName)
            ' Raised after every open so that the main window shows the dirty state of the botflow
            ' just opened, for example an unsaved new one.
            RaiseEvent DirtyChanged()
        End Sub

        Private Sub mobjProject_BeforeOpenScriptProject(ByVal strScriptProjectName As String) Handles mobjProject.BeforeOpenScriptProject
            RaiseEvent BeforeOpenProject(strScriptProjectName)
        End Sub

        ''' <summary>
        ''' The session's DirtyChanged carries no value, so blnDirty is dropped and a listener has
        ''' to read the state from the project.
        ''' </summary>
        Private Sub mobjProject_DirtyChanged(ByVal blnDirty As Boolean) Handles mobjProject.DirtyChanged
            RaiseEvent DirtyChanged()
        End Sub

        Private Sub mobjProject_AfterCloseProject() Handles mobjProject.AfterCloseProject
            ' A close that the project reports always passes False for blnShowHomeScreen.
            RaiseEvent AfterCloseProject(False)
        End Sub

        Private Sub mobjProject_AfterSaveProject() Handles mobjProject.AfterSaveProject
            RaiseEvent AfterSaveProject()
        End Sub

        Private Sub mobjProject_ClipboardAvailable() Handles mobjProject.ClipboardAvailable
            RaiseEvent ClipboardAvailable()
        End Sub

        ''' <summary>The project's errors (a file that does not read...) reach the user as the session's own do.</summary>
        Private Sub mobjProject_FTError(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer) Handles mobjProject.FTError
            ' SessionError traces the message when tracing is on, and shows it unless the session
            ' is in silent mode. An empty title is replaced by the product name.
            SessionError(strMsg, strMsgTitle, intErrNum, intFlags)
        End Sub

        ''' <summary>Text of a language key in the session's language (the key itself when none is set).</summary>
        Public Function Lang(ByVal strKey As String, Optional ByVal venmLanguage As genmLanguage = genmLanguage.Current) As String
            ' With no language engine, the key comes back unchanged, so Lang("abc") returns "abc".
            If mobjLanguageEngine Is Nothing Then Return strKey
            Return mobjLanguageEngine.Lang(strKey, venmLanguage)
        End Function

        ''' <summary>Tells the listeners that the user's preferences were saved.</summary>
        Public Sub OnPrefsSaved()
            ' Lets the writer of the preferences notify every listener through the session without
            ' holding a reference to each one.
            RaiseEvent PrefsSaved()
        End Sub

        ''' <summary>The data source engine's open/close reach the main window as the session's events (builder).</summary>
        Private Sub mobjDataEng_AfterOpenDatabase(ByVal strNewTableName As String) Handles mobjDataEng.AfterOpenDatabase
            ' Relays the engine's open, so the main window listens to the session only and not to
            ' whichever engine is in mobjDataEng.
            RaiseEvent AfterOpenDatabase(strNewTableName)
        End Sub

        Private Sub mobjDataEng_AfterCloseDatabase(ByVal strTableName As String) Handles mobjDataEng.AfterCloseDatabase
            ' Relays the engine's close in the same way, with the name of the table that closed.
            RaiseEvent AfterCloseDatabase(strTableName)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If mblnDisposed Then Return
            ' Set before any work, so a call that arrives again while the target is disposing
            ' returns at once.
            mblnDisposed = True
            ' The target ends its browser thread (and the thread's window) when disposed.
            If mobjTarget IsNot Nothing Then
                ' An exception from the target's disposal is swallowed, so that the references
                ' below are still dropped.
                Try
                    mobjTarget.Dispose()
                Catch ex As Exception
                End Try
            End If
            ' Clearing the WithEvents field detaches the project's handlers. The project, run and
            ' main form are dropped here but not disposed by this method.
            mobjProject = Nothing
            mobjRun = Nothing
            mobjMainForm = Nothing
        End Sub
#End Region

    End Class

End Namespace
