Option Explicit On

Namespace Global.FOXSession

    ''' <summary>
    ''' The users of the configuration database (FTConfiguration.mdb in the workstation's user
    ''' path) and the one signed in. ReadUser loads a profile and its preferences; SetCurrentUser
    ''' finds a profile by name ("" signs the current user out).
    ''' </summary>
    Public Class CUsers

        Public Const CONFIGURATION_FILE_NAME As String = "FTConfiguration.mdb"

        Private ReadOnly mobjStarter As CSessionStarter
        Private mobjCurrentUser As JalriRel.CUser

        Public Sub New(ByVal objStarter As CSessionStarter)
            mobjStarter = objStarter
        End Sub

        ''' <summary>The folder of the configuration database.</summary>
        Public ReadOnly Property UserCfgPath As String
            Get
                Return mobjStarter.Workstation.UserCfgPath
            End Get
        End Property

        ''' <summary>The full path of the configuration database.</summary>
        Public ReadOnly Property ConfigurationFilePath As String
            Get
                Return mobjStarter.FTWin32Helper.FinishPath(If(UserCfgPath, String.Empty), CONFIGURATION_FILE_NAME)
            End Get
        End Property

        ''' <summary>The security of the configuration database (profiles, passwords).</summary>
        Public ReadOnly Property AppSecurity As JalriRel.CAppSecurity
            Get
                Dim objSecurity As JalriRel.CAppSecurity = mobjStarter.Core.AppSecurity
                objSecurity.DatabasePath = ConfigurationFilePath
                Return objSecurity
            End Get
        End Property

        ''' <summary>The signed-in user (Nothing when nobody is).</summary>
        Public ReadOnly Property CurrentUser As JalriRel.CUser
            Get
                Return mobjCurrentUser
            End Get
        End Property

        ''' <summary>Loads profile intProfileID with its preferences and makes it the current user.</summary>
        Public Function ReadUser(ByVal intProfileID As Integer) As Boolean
            Dim strUserName As String = String.Empty
            Dim venmProfileType As genmProfileType
            Dim blnGroup As Boolean
            Dim strPassword As String = String.Empty
            Dim venmAccessLevel As genmUserAccessLevel
            Dim strUserGUID As String = String.Empty
            Dim strRecentDocPathsGUID As String = String.Empty
            Dim blnDisabled, blnLocked, blnSystemAccount, blnMustChangePW As Boolean
            Dim blnCannotChangePW As Boolean = True

            With mobjStarter.Core.AppSecurity
                .DatabasePath = ConfigurationFilePath
                If Not .ReadUserProfile(intProfileID, strUserName, venmProfileType, blnGroup, strPassword, venmAccessLevel, strUserGUID,
                                        strRecentDocPathsGUID, blnDisabled, blnLocked, blnSystemAccount, blnMustChangePW, blnCannotChangePW) Then
                    Return False
                End If
            End With

            Dim objUser As New JalriRel.CUser
            With objUser
                .FTConfigFile_FullPath = ConfigurationFilePath
                .InitializePrefs(genmProduct.FTO)
                .ProfileID = intProfileID
                .UserName = strUserName
                .ProfileType = venmProfileType
                .UserAccessLevel = venmAccessLevel
                .UserGUID = strUserGUID
                .RecentDocPathsGUID = strRecentDocPathsGUID
                .Disabled = blnDisabled
                .Locked = blnLocked
                .SystemAccount = blnSystemAccount
                .MustChangePasswordAtNextLogin = blnMustChangePW
                .CannotChangePassword = blnCannotChangePW
                .ReadAllPrefs()
            End With
            SetUser(objUser)
            Return True
        End Function

        ''' <summary>Makes the user named strUserName current; "" signs the current user out.</summary>
        Public Function SetCurrentUser(ByVal strUserName As String) As Boolean
            If String.IsNullOrEmpty(strUserName) Then
                SetUser(Nothing)
                Return True
            End If
            Dim intProfileID As Integer = mobjStarter.Core.AppSecurity.GetProfileIDFromUsername(ConfigurationFilePath, strUserName)
            If intProfileID <= 0 Then Return False
            Return ReadUser(intProfileID)
        End Function

        Private Sub SetUser(ByVal objUser As JalriRel.CUser)
            mobjCurrentUser = objUser
            If mobjStarter.Session IsNot Nothing Then mobjStarter.Session.CurrentUser = objUser
        End Sub

    End Class

End Namespace
