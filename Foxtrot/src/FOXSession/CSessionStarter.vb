Option Explicit On

Imports System.Reflection

Namespace Global.FOXSession

    ''' <summary>
    ''' Builds the services of a session while the splash screen is up: paths and configuration
    ''' files, workstation and global settings, history log, users and login, the licence helper,
    ''' and finally the session's own objects (StartSession). The main form keeps one starter for
    ''' the life of the program.
    ''' </summary>
    Public Class CSessionStarter
        Implements IDisposable

#Region "Events"
        Public Event DisplayReleaseUpdateNotificationBar(ByVal venmProductVersionUpdate As FOXEnum.genmProductVersionUpdate, ByVal strIconKey As String, ByVal strNotificationBarText As String, strLinkText As String)
        Public Event HideReleaseUpdateNotificationBar()
        Public Event SessionInit()
        Public Event ShowLoginForm(ByVal strUserDatabasePath As String, ByVal intParentWindowHandle As Integer, ByVal objEdition As CEdition, ByVal blnUseLDAPAuth As Boolean, ByVal strTitlebarCaption As String, ByRef intProfileID As Integer, ByRef strUsername As String, blnRequireAdminPrivileges As Boolean, ByRef blnLoginSuccessful As Boolean)
        Public Event ShowOfflineMsg()
        Public Event ShowUnauthorizedVersionMsg(ByRef objCurrentVersionInfo As CVersionInfo, ByRef objLastAllowedOfficialVersionInfo As CVersionInfo)
        Public Event UserChangeCompleted()
#End Region

#Region "Private members"
        Private mobjSession As CSession
        Private mobjDiag As CDiag
        Private mobjTheme As FOXThemes.CTheme
        Private mobjImageList As ImageList
        Private mobjCore As JalriRel.CCore
        Private mobjSessionSettings As JalriRel.CSessionSettings
        Private mobjFTWin32Helper As FTWin32.CWin32Helper
        Private mobjGlobals As JalriRel.CGlobals
        Private mobjWorkstation As JalriRel.CWorkstation
        Private mobjUsers As CUsers
        Private WithEvents mobjLicActivationHelper As FOXClientLicense.CLicenseActivationHelper
        Private mobjEncryptonEngine As FOXEncryptionHelper.CEngine_Encryption
        Private mobjBuildDef As JalriRel.CBuildDef
        Private mstrAppExeName As String = String.Empty
        Private mstrHelpFilePath As String = String.Empty
        Private mstrFTSessionControlPath As String = String.Empty
        Private mptrFTAppHandle As IntPtr = IntPtr.Zero
        Private mblnBotMode As Boolean
        Private mblnFoxtrotX As Boolean
        Private mblnSilentMode As Boolean
        Private mblnRequireLogin As Boolean
        Private mblnOverrideProductVersionMaintenanceFlag As Boolean
        Private mblnDisposed As Boolean

        ''' <summary>The system database (history log) in the machine configuration path.</summary>
        Public Const SYSTEM_FILE_NAME As String = "FTSystem.mdb"

        ''' <summary>The session control file (paths of the workstation's configuration files).</summary>
        Public Const SESSION_CONTROL_FILE_NAME As String = "FTSessionControl.cfg"
#End Region

        Public Sub New(ByVal objSession As CSession, ByVal objDiag As CDiag, ByVal objTheme As FOXThemes.CTheme, ByVal objImageList As ImageList)
            mobjSession = objSession
            mobjDiag = objDiag
            mobjTheme = objTheme
            mobjImageList = objImageList

            mobjCore = New JalriRel.CCore
            mobjSessionSettings = New JalriRel.CSessionSettings
            mobjSessionSettings.Core = mobjCore
            mobjSessionSettings.ExePath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
            mobjFTWin32Helper = New FTWin32.CWin32Helper
            mobjGlobals = New JalriRel.CGlobals
            mobjGlobals.Diagnostics = objDiag
            mobjWorkstation = New JalriRel.CWorkstation
            mobjWorkstation.Diagnostics = objDiag
            mobjUsers = New CUsers(Me)
            mobjEncryptonEngine = New FOXEncryptionHelper.CEngine_Encryption
            mobjEncryptonEngine.Win32Helper = mobjFTWin32Helper
            mobjEncryptonEngine.Diag = objDiag
            mobjEncryptonEngine.Users = mobjUsers
            mobjLicActivationHelper = New FOXClientLicense.CLicenseActivationHelper(objDiag)

            If objSession IsNot Nothing Then
                With objSession
                    .Diag = objDiag
                    .Core = mobjCore
                    .SessionSettings = mobjSessionSettings
                    .FTWin32Helper = mobjFTWin32Helper
                    .LicenseActivationHelper = mobjLicActivationHelper
                End With
            End If
        End Sub

#Region "Properties"
        Public ReadOnly Property Session As CSession
            Get
                Return mobjSession
            End Get
        End Property

        Public ReadOnly Property Diag As CDiag
            Get
                Return mobjDiag
            End Get
        End Property

        ''' <summary>The program's theme (the one the main form applies).</summary>
        Public ReadOnly Property Theme As FOXThemes.CTheme
            Get
                Return mobjTheme
            End Get
        End Property

        Public ReadOnly Property Core As JalriRel.CCore
            Get
                Return mobjCore
            End Get
        End Property

        Public ReadOnly Property SessionSettings As JalriRel.CSessionSettings
            Get
                Return mobjSessionSettings
            End Get
        End Property

        Public ReadOnly Property FTWin32Helper As FTWin32.CWin32Helper
            Get
                Return mobjFTWin32Helper
            End Get
        End Property

        Public ReadOnly Property Globals As JalriRel.CGlobals
            Get
                Return mobjGlobals
            End Get
        End Property

        Public ReadOnly Property Workstation As JalriRel.CWorkstation
            Get
                Return mobjWorkstation
            End Get
        End Property

        Public ReadOnly Property HistoryLogger As JalriRel.CHistoryLogger
            Get
                Return mobjCore.HistoryLogger
            End Get
        End Property

        Public ReadOnly Property Users As CUsers
            Get
                Return mobjUsers
            End Get
        End Property

        Public ReadOnly Property LicActivationHelper As FOXClientLicense.CLicenseActivationHelper
            Get
                Return mobjLicActivationHelper
            End Get
        End Property

        ''' <summary>The licence (activation server side) that the helper verifies against.</summary>
        Public ReadOnly Property LicenseActivation As FOXClientLicense.CLicense
            Get
                Return mobjLicActivationHelper.LicenseActivation
            End Get
        End Property

        Public ReadOnly Property EncryptonEngine As FOXEncryptionHelper.CEngine_Encryption
            Get
                Return mobjEncryptonEngine
            End Get
        End Property

        Public Property BuildDef As JalriRel.CBuildDef
            Get
                Return mobjBuildDef
            End Get
            Set(value As JalriRel.CBuildDef)
                mobjBuildDef = value
                If mobjSession IsNot Nothing Then mobjSession.BuildDef = value
            End Set
        End Property

        Public Property AppExeName As String
            Get
                Return mstrAppExeName
            End Get
            Set(value As String)
                mstrAppExeName = value
                mobjSessionSettings.AppExeName = value
            End Set
        End Property

        Public Property HelpFilePath As String
            Get
                Return mstrHelpFilePath
            End Get
            Set(value As String)
                mstrHelpFilePath = value
                If mobjSession IsNot Nothing Then mobjSession.HelpFilePath = value
            End Set
        End Property

        ''' <summary>The session control file (ini) that InitializePaths sets.</summary>
        Public ReadOnly Property FTSessionControlPath As String
            Get
                Return mstrFTSessionControlPath
            End Get
        End Property

        Public Property FTAppHandle As IntPtr
            Get
                Return mptrFTAppHandle
            End Get
            Set(value As IntPtr)
                mptrFTAppHandle = value
                mobjSessionSettings.FTAppHandle = value
            End Set
        End Property

        Public Property BotMode As Boolean
            Get
                Return mblnBotMode
            End Get
            Set(value As Boolean)
                mblnBotMode = value
                If mobjSession IsNot Nothing Then mobjSession.BotMode = value
            End Set
        End Property

        Public Property FoxtrotX As Boolean
            Get
                Return mblnFoxtrotX
            End Get
            Set(value As Boolean)
                mblnFoxtrotX = value
            End Set
        End Property

        Public Property SilentMode As Boolean
            Get
                Return mblnSilentMode
            End Get
            Set(value As Boolean)
                mblnSilentMode = value
                mobjSessionSettings.SilentMode = value
            End Set
        End Property

        ''' <summary>True when the global settings demand a login (read by InitializePaths).</summary>
        Public Property RequireLogin As Boolean
            Get
                Return mblnRequireLogin
            End Get
            Set(value As Boolean)
                mblnRequireLogin = value
            End Set
        End Property

        Public Property OverrideProductVersionMaintenanceFlag As Boolean
            Get
                Return mblnOverrideProductVersionMaintenanceFlag
            End Get
            Set(value As Boolean)
                mblnOverrideProductVersionMaintenanceFlag = value
            End Set
        End Property
#End Region

#Region "Start steps"
        ''' <summary>
        ''' Sets the paths of the session (must follow BuildDef and AppExeName): the session control
        ''' file, the workstation's configuration paths, and the core files (configuration, globals
        ''' and system databases, created when missing). Then reads the global settings, which say
        ''' whether a login is demanded.
        ''' </summary>
        Public Sub InitializePaths()
            Dim strFolder As String

            ' The session control file lives in the session control folder (the program's folder,
            ' or the program data folder when the program's folder is write-protected).
            strFolder = mobjFTWin32Helper.GetFTSessionControlPath()
            If String.IsNullOrEmpty(strFolder) Then strFolder = mobjFTWin32Helper.GetFoxtrotProgramDataFolder()
            InitializePaths(strFolder)
        End Sub

        ''' <summary>
        ''' InitializePaths with the session control file in strFolder (the configuration files
        ''' follow it unless the file names other folders).
        ''' </summary>
        Public Sub InitializePaths(ByVal strFolder As String)
            Dim blnRecoveredDefaultUser As Boolean = False
            Dim blnRecoveredAdmin As Boolean = False

            System.IO.Directory.CreateDirectory(strFolder)
            mstrFTSessionControlPath = mobjFTWin32Helper.FinishPath(strFolder, SESSION_CONTROL_FILE_NAME)

            With mobjWorkstation
                .FTSessionControlPath = mstrFTSessionControlPath
                .ReadWorkstationCFGPaths(False, mobjSessionSettings.ExePath)
                For Each strPath As String In {.UserCfgPath, .GlobalSettingsPath, .MachineCfgPath}
                    If Not String.IsNullOrEmpty(strPath) Then System.IO.Directory.CreateDirectory(strPath)
                Next
            End With
            mobjSessionSettings.LicensePath = mobjWorkstation.LicenseSvrPath

            Dim objCorePrep As New JalriRel.CCorePrep
            objCorePrep.Core = mobjCore
            objCorePrep.PrepAllCoreFiles(mobjUsers.ConfigurationFilePath,
                                         mobjFTWin32Helper.FinishPath(mobjWorkstation.GlobalSettingsPath, "FTGlobals.mdb"),
                                         mobjFTWin32Helper.FinishPath(mobjWorkstation.MachineCfgPath, SYSTEM_FILE_NAME),
                                         blnRecoveredDefaultUser, blnRecoveredAdmin)
            mobjCore.AppSecurity.DatabasePath = mobjUsers.ConfigurationFilePath

            mobjGlobals.GlobalPath = mobjWorkstation.GlobalSettingsPath
            mobjGlobals.ReadGlobals()
            mobjWorkstation.ReadWorkstationSettings(mobjGlobals)
            mblnRequireLogin = mobjGlobals.RequireLogins

            mobjLicActivationHelper.LicenseActivation.ReadSettings(mobjFTWin32Helper, mstrFTSessionControlPath)
        End Sub

        ''' <summary>Opens this start's record in the history log (with the system session the program runs in).</summary>
        Public Sub StartSessionHistoryRecord()
            Dim strUser As String = If(mobjUsers.CurrentUser Is Nothing, String.Empty, mobjUsers.CurrentUser.UserName)
            Dim strSystemSessionID As String
            Try
                strSystemSessionID = Process.GetCurrentProcess().SessionId.ToString()
            Catch ex As Exception
                strSystemSessionID = "0"
            End Try
            Dim intID As Integer = mobjCore.HistoryLogger.StartSessionHistoryRecord(mobjCore.HistoryLogger.HistoryLogPath, mstrAppExeName,
                                                                                    VersionOfProgram(), strSystemSessionID,
                                                                                    mobjWorkstation.LicenseType, strUser)
            mobjSessionSettings.SessionHistoryID = intID
        End Sub

        ''' <summary>
        ''' blnUseDefaultUser True: signs in the system's default user (no login). False: nobody is
        ''' signed in until the login (SecurityLogin) succeeds.
        ''' </summary>
        Public Sub SetUsers(ByVal blnUseDefaultUser As Boolean)
            If blnUseDefaultUser Then
                mobjUsers.SetCurrentUser(MiraRex.modConstants_Strings.gstrSYSACCTNAME_DEFAULTUSER)
            Else
                mobjUsers.SetCurrentUser(String.Empty)
            End If
            RaiseEvent UserChangeCompleted()
        End Sub

        ''' <summary>
        ''' Asks the main form to show the login against the configuration database (ShowLoginForm).
        ''' Returns True when the login ended successfully at once; the main form's login panel
        ''' reports later logins itself.
        ''' </summary>
        Public Function SecurityLogin(ByVal objEdition As FOXClientLicense.CEdition) As Boolean
            Dim intProfileID As Integer = 0
            Dim strUserName As String = String.Empty
            Dim blnLoginSuccessful As Boolean = False
            Dim blnUseLDAP As Boolean = (mobjGlobals.AuthMethod = genmAuthenticationMethods.LDAP)
            RaiseEvent ShowLoginForm(mobjUsers.ConfigurationFilePath, mptrFTAppHandle.ToInt32(), objEdition, blnUseLDAP,
                                     FOXConstants.modConstants_ProductInfo.gstrPRODUCT_NAME_FOXTROT & " Login", intProfileID, strUserName, False, blnLoginSuccessful)
            If blnLoginSuccessful AndAlso intProfileID > 0 Then
                mobjUsers.ReadUser(intProfileID)
                RaiseEvent UserChangeCompleted()
            End If
            Return blnLoginSuccessful
        End Function

        ''' <summary>
        ''' After a login or sign-out: blnUpdateHistoryRecord writes the current user into this start's
        ''' history record; blnUpdateSessionUser gives the session (and its project) the current user.
        ''' </summary>
        Public Sub UpdateSessionRecord(ByVal blnUpdateHistoryRecord As Boolean, ByVal blnUpdateSessionUser As Boolean)
            Dim objUser As JalriRel.CUser = mobjUsers.CurrentUser
            If blnUpdateSessionUser AndAlso mobjSession IsNot Nothing Then
                mobjSession.CurrentUser = objUser
                If mobjSession.Project IsNot Nothing Then mobjSession.Project.CurrentUser = objUser
            End If
            If blnUpdateHistoryRecord Then
                mobjCore.HistoryLogger.UpdateSessionHistoryRecord(If(objUser Is Nothing, String.Empty, objUser.UserName))
            End If
        End Sub

        ''' <summary>
        ''' Starts the session: takes a semaphore licence for it (the licence stays in force: none is
        ''' granted without a verified licence), then builds the session's objects
        ''' (CreateSessionObjects). False, with the reason in strMsg and LicenseError as the next
        ''' step, when no licence is granted.
        ''' </summary>
        Public Function StartSession(ByRef strMsg As String, ByRef venmStartupStep As menmStartupStep) As Boolean
            If Not mobjLicActivationHelper.Licensed Then
                mobjLicActivationHelper.AppendMsg(strMsg, FOXConstants.modConstants_ProductInfo.gstrPRODUCT_NAME_FOXTROT & " has no verified licence on this computer.")
                venmStartupStep = menmStartupStep.LicenseError
                Return False
            End If
            If Not mobjLicActivationHelper.ObtainSemaphoreLicense(Global.Foxtrot.modPCLicense.gptrSemaphoreFileHandle, strMsg) Then
                venmStartupStep = menmStartupStep.LicenseError
                Return False
            End If
            Return CreateSessionObjects(strMsg, venmStartupStep)
        End Function

        ''' <summary>
        ''' The part of StartSession that follows a granted licence: gives the session its user,
        ''' services, project, run and target, then raises SessionInit.
        ''' </summary>
        Public Function CreateSessionObjects(ByRef strMsg As String, ByRef venmStartupStep As menmStartupStep) As Boolean
            If mobjSession Is Nothing Then
                mobjLicActivationHelper.AppendMsg(strMsg, "There is no session to start.")
                Return False
            End If
            With mobjSession
                .Diag = mobjDiag
                .Core = mobjCore
                .SessionSettings = mobjSessionSettings
                .FTWin32Helper = mobjFTWin32Helper
                .LicenseActivationHelper = mobjLicActivationHelper
                .CurrentUser = mobjUsers.CurrentUser
                .BuildDef = mobjBuildDef
                .BotMode = mblnBotMode
                .CreateSessionObjects()
            End With
            RaiseEvent SessionInit()
            Return True
        End Function

        Private Function VersionOfProgram() As String
            Dim objVersion As Version = System.Reflection.Assembly.GetEntryAssembly()?.GetName().Version
            Return If(objVersion Is Nothing, String.Empty, objVersion.ToString())
        End Function

        Private Sub mobjLicActivationHelper_DisplayReleaseUpdateNotificationBar(ByVal venmProductVersionUpdate As genmProductVersionUpdate, ByVal strIconKey As String, ByVal strNotificationBarText As String, ByVal strLinkText As String) Handles mobjLicActivationHelper.DisplayReleaseUpdateNotificationBar
            RaiseEvent DisplayReleaseUpdateNotificationBar(venmProductVersionUpdate, strIconKey, strNotificationBarText, strLinkText)
        End Sub
#End Region

        Public Sub Dispose() Implements IDisposable.Dispose
            If mblnDisposed Then Return
            mblnDisposed = True
            On Error Resume Next
            If mobjCore IsNot Nothing Then mobjCore.HistoryLogger.StopSessionHistoryRecord()
            If mobjSession IsNot Nothing Then mobjSession.Dispose()
            mobjSession = Nothing
        End Sub

    End Class

End Namespace
