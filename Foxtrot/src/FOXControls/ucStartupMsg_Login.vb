' Builds a sign-in panel of labelled fields and two buttons, then checks what is typed against the
' Profiles table of an Access database opened through DAO. Login counts the attempts and calls
' Authenticate. Authenticate finds the profile, decodes its access code through the core's
' AppSecurity, checks the password (or asks the directory, for directory accounts) and then checks
' the account's flags, writing each refusal to the core's history log. Report turns the outcome
' into the SwitchUser or the UserLogon event, according to SwitchingUser. Core and
' UserDatabasePath must be set before Login is used: Authenticate refuses while Core is Nothing
' and opens the database at that path.
Option Explicit On

Imports DAO

Namespace Global.FOXControls

    ''' <summary>
    ''' The login panel of the start (and of Switch User): a user of the configuration database
    ''' (FTConfiguration.mdb) signs in with name and password (or a directory account with LDAP).
    ''' A refused login is told on the panel and may be tried again; after the third refusal, or
    ''' on Cancel, the panel reports a failed login.
    ''' </summary>
    Public Class ucStartupMsg_Login
        Inherits CStartupMessages

        ''' <summary>
        ''' Raised by Report when SwitchingUser is False; on a failed or cancelled login the name is
        ''' empty and the profile ID is 0.
        ''' </summary>
        Public Event UserLogon(ByVal blnAuthenticated As Boolean, ByVal strAuthenticatedUsername As String, ByVal intAuthenticatedProfileID As Int32)
        ''' <summary>
        ''' Raised by Report instead of UserLogon when SwitchingUser is True, with the same
        ''' arguments.
        ''' </summary>
        Public Event SwitchUser(ByVal blnAuthenticated As Boolean, ByVal strAuthenticatedUsername As String, ByVal intAuthenticatedProfileID As Int32)

        ''' <summary>
        ''' Login reports a failure once the attempt counter reaches this value, so with 3 the third
        ''' refused attempt ends the login.
        ''' </summary>
        Public Const MAX_ALLOWED_LOGIN_ATTEMPTS As Integer = 3

        Private ReadOnly mtxtUsername As TextBox
        Private ReadOnly mtxtPassword As TextBox
        Private ReadOnly mtxtDomain As TextBox
        Private ReadOnly mlblDomain As Label
        ''' <summary>
        ''' Used by Authenticate (AppSecurity) and by LogHistory (HistoryLogger); while it is
        ''' Nothing, every Authenticate returns False and nothing is logged.
        ''' </summary>
        Private mobjCore As JalriRel.CCore
        Private mstrUserDatabasePath As String = String.Empty
        Private mblnUseLDAPAuthentication As Boolean
        Private mblnRequireAdminPrivileges As Boolean
        Private mblnSwitchingUser As Boolean
        ''' <summary>
        ''' Counts only the attempts that reach Authenticate, for the life of the panel; refusals
        ''' for an empty field do not count. Its value is also written into each history entry, and
        ''' nothing in this class sets it back.
        ''' </summary>
        Private mintLoginAttempt As Integer

        Public Sub New()
            ' Three rows of label and field: a fixed 110-pixel label column, with the field column
            ' taking the rest of the width.
            Dim objFields As New TableLayoutPanel With {.Dock = DockStyle.Top, .Height = 110, .ColumnCount = 2, .RowCount = 3, .BackColor = Color.Transparent}
            objFields.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 110))
            objFields.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            mtxtUsername = New TextBox With {.Name = "txtUsername", .Dock = DockStyle.Fill}
            mtxtPassword = New TextBox With {.Name = "txtPassword", .Dock = DockStyle.Fill, .UseSystemPasswordChar = True}
            ' The domain row stays hidden until UseLDAPAuthentication is set to True.
            mtxtDomain = New TextBox With {.Name = "txtDomain", .Dock = DockStyle.Fill, .Visible = False}
            mlblDomain = FieldLabel("Domain")
            mlblDomain.Visible = False
            objFields.Controls.Add(FieldLabel("Username"), 0, 0)
            objFields.Controls.Add(mtxtUsername, 1, 0)
            objFields.Controls.Add(FieldLabel("Password"), 0, 1)
            objFields.Controls.Add(mtxtPassword, 1, 1)
            objFields.Controls.Add(mlblDomain, 0, 2)
            objFields.Controls.Add(mtxtDomain, 1, 2)
            Me.Controls.Add(objFields)
            ' Bringing the fields forward and then the base panel's message label changes their
            ' z-order, which decides where each docked control sits.
            objFields.BringToFront()
            mlblMessage.BringToFront()
            AddButton("btnCancel", "Cancel", Sub(s, e) Cancel())
            ' The Log In button is kept in a variable so that Enter in the password box can click
            ' it.
            Dim btnLogin As Button = AddButton("btnLogin", "Log In", Sub(s, e) Login())
            ' Enter in the password field clicks Log In, so it runs Login exactly as the button
            ' would.
            AddHandler mtxtPassword.KeyDown, Sub(s, e) If e.KeyCode = Keys.Enter Then btnLogin.PerformClick()
        End Sub

        Private Shared Function FieldLabel(ByVal strText As String) As Label
            Return New Label With {.Text = strText, .ForeColor = Color.White, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}
        End Function

#Region "Properties"
        Public Property Core As JalriRel.CCore
            Get
                Return mobjCore
            End Get
            Set(value As JalriRel.CCore)
                mobjCore = value
            End Set
        End Property

        ''' <summary>The configuration database that holds the user profiles.</summary>
        Public Property UserDatabasePath As String
            Get
                Return mstrUserDatabasePath
            End Get
            Set(value As String)
                mstrUserDatabasePath = value
            End Set
        End Property

        Public Property UseLDAPAuthentication As Boolean
            Get
                Return mblnUseLDAPAuthentication
            End Get
            Set(value As Boolean)
                mblnUseLDAPAuthentication = value
                ' The domain field is shown only in directory mode, the one mode whose sign-in
                ' uses a domain.
                mtxtDomain.Visible = value
                mlblDomain.Visible = value
            End Set
        End Property

        Public Property RequireAdminPrivileges As Boolean
            Get
                Return mblnRequireAdminPrivileges
            End Get
            Set(value As Boolean)
                mblnRequireAdminPrivileges = value
            End Set
        End Property

        ''' <summary>True when the panel serves Switch User (it then raises SwitchUser, not UserLogon).</summary>
        Public Property SwitchingUser As Boolean
            Get
                Return mblnSwitchingUser
            End Get
            Set(value As Boolean)
                mblnSwitchingUser = value
            End Set
        End Property

        Public ReadOnly Property Username As TextBox
            Get
                Return mtxtUsername
            End Get
        End Property

        Public ReadOnly Property Password As TextBox
            Get
                Return mtxtPassword
            End Get
        End Property

        Public ReadOnly Property Domain As TextBox
            Get
                Return mtxtDomain
            End Get
        End Property
#End Region

        ''' <summary>Checks the name and password entered; reports a login or tells why it was refused.</summary>
        Public Sub Login()
            ' The name is trimmed and lower-cased before the lookup, so " Admin " and "admin" find
            ' the same profile; the password is used exactly as typed.
            Dim strUsername As String = mtxtUsername.Text.Trim().ToLower()
            Dim strMsg As String = String.Empty
            Dim intProfileID As Integer = 0

            ' Empty fields are refused before the counter moves, so they never use up one of the
            ' allowed attempts.
            If strUsername = String.Empty Then
                Message = "Please enter a username before continuing."
                mtxtUsername.Focus()
                Exit Sub
            End If
            If mtxtPassword.Text = String.Empty Then
                Message = "Please enter a password before continuing."
                mtxtPassword.Focus()
                Exit Sub
            End If

            ' The counter is raised before Authenticate runs, so the history entries it writes
            ' carry this attempt's number (for example "2" on the second try).
            mintLoginAttempt += 1
            ' The domain is trimmed and upper-cased; Authenticate uses it only for directory
            ' accounts.
            If Authenticate(strUsername, mtxtPassword.Text, mtxtDomain.Text.Trim().ToUpper(), intProfileID, strMsg) Then
                LogHistory(genmHistoryEventID.Security_Log_On, strUsername)
                Report(True, strUsername, intProfileID)
                Exit Sub
            End If

            ' On a refusal the reason is shown and the password is cleared, ready for another try.
            Message = strMsg
            mtxtPassword.Text = String.Empty
            mtxtPassword.Focus()
            ' Example: a first and a second refused attempt only show the reason; the third logs
            ' the threshold event and reports a failed login.
            If mintLoginAttempt >= MAX_ALLOWED_LOGIN_ATTEMPTS Then
                LogHistory(genmHistoryEventID.Security_Log_On_Failure_Threshold_Exceeded, strUsername)
                Report(False, String.Empty, 0)
            End If
        End Sub

        Public Sub Cancel()
            Report(False, String.Empty, 0)
        End Sub

        ''' <summary>
        ''' Exactly one of the two events is raised, chosen by SwitchingUser, so the owner only
        ''' needs to handle the event for its own mode.
        ''' </summary>
        Private Sub Report(ByVal blnAuthenticated As Boolean, ByVal strUsername As String, ByVal intProfileID As Integer)
            If mblnSwitchingUser Then
                RaiseEvent SwitchUser(blnAuthenticated, strUsername, intProfileID)
            Else
                RaiseEvent UserLogon(blnAuthenticated, strUsername, intProfileID)
            End If
        End Sub

        ''' <summary>
        ''' True when strUsername is a user (or system) profile of the configuration database whose
        ''' password is strPassword (directory accounts: checked by the directory), that is neither
        ''' disabled nor locked and, when asked, an administrator. Else False with the reason.
        ''' </summary>
        Public Function Authenticate(ByVal strUsername As String, ByVal strPassword As String, ByVal strDomain As String,
                                     ByRef intProfileID As Integer, ByRef strReason As String) As Boolean
            Dim objDatabase As Database = Nothing
            Dim strAccessCode As String = String.Empty
            Dim venmProfileType As genmProfileType
            Dim strPasswordHash As String = String.Empty
            Dim venmAccessLevel As genmUserAccessLevel = genmUserAccessLevel.Read_Only
            Dim blnDisabled As Boolean = False
            Dim blnLocked As Boolean = False
            Dim blnChangeRequired As Boolean = False
            Dim blnChangeAccepted As Boolean = False

            ' Cleared first, so a call refused before the lookup never returns an old ID. Once the
            ' profile is found, the ID stays set even if a later check refuses the login.
            intProfileID = 0
            If mobjCore Is Nothing Then
                strReason = "The login is not ready."
                Return False
            End If

            ' OpenAccessDatabase returns Nothing when the file cannot be opened; that case is
            ' logged with the path and refused.
            objDatabase = New JalriRel.CGeneric_AccessDatabase().OpenAccessDatabase(mstrUserDatabasePath, True, True, JalriRel.gstrCORE_DB_PASSWORD, True)
            If objDatabase Is Nothing Then
                LogHistory(genmHistoryEventID.Error_Database_Failed_To_Open, mstrUserDatabasePath)
                strReason = "The user database is missing, inaccessible or corrupt.  Unable to log in."
                Return False
            End If
            Try
                ' The query accepts the profile type of the current mode plus system profiles. The
                ' name is passed as a query parameter, not joined into the SQL text.
                Dim venmAccountType As genmProfileType = If(mblnUseLDAPAuthentication, genmProfileType.App_User_AD, genmProfileType.App_User)
                Dim objQuery As QueryDef = objDatabase.CreateQueryDef("", "SELECT * FROM Profiles WHERE Username = [prmUsername] AND (ProfileType = " & CInt(venmAccountType) & " OR ProfileType = " & CInt(genmProfileType.System) & ")")
                objQuery.Parameters("prmUsername").Value = strUsername
                Dim objRecordset As Recordset = objQuery.OpenRecordset()
                ' An unknown name gets the same wording as a refused directory check.
                If objRecordset Is Nothing OrElse objRecordset.EOF Then
                    LogHistory(genmHistoryEventID.Security_Log_On_Failure_Invalid_Username, strUsername)
                    strReason = "Access Denied.  The username or password is invalid."
                    Return False
                End If
                ' Only the first matching row is read.
                strAccessCode = objRecordset.Fields("AccessCode").Value.ToString()
                intProfileID = CInt(objRecordset.Fields("ProfileID").Value)
                objRecordset.Close()
            Finally
                ' The database is closed on every way out of the Try, including the early Return
                ' for an unknown name.
                objDatabase.Close()
            End Try

            ' From here on, the profile type comes from AppSecurity for system accounts and from
            ' the mode otherwise, not from the row's ProfileType column.
            If mobjCore.AppSecurity.IsSystemAccount(mstrUserDatabasePath, intProfileID) Then
                venmProfileType = genmProfileType.System
            ElseIf mblnUseLDAPAuthentication Then
                venmProfileType = genmProfileType.App_User_AD
            Else
                venmProfileType = genmProfileType.App_User
            End If

            ' TranslateAccessCode fills the password value, the access level and the disabled,
            ' locked and change-required flags from the access code; False means the code could
            ' not be read.
            If Not mobjCore.AppSecurity.TranslateAccessCode(strAccessCode, strUsername, venmProfileType, False, strPasswordHash, venmAccessLevel, "", "",
                                                             blnDisabled, blnLocked, False, blnChangeRequired, blnChangeAccepted) Then
                LogHistory(genmHistoryEventID.Security_Log_On_Failure_Account_Corrupt, strUsername)
                strReason = "Login failed because the account is corrupt."
                Return False
            End If

            ' Directory accounts are checked by the directory with the typed domain; every other
            ' type compares the typed password with the value taken from the access code.
            If venmProfileType = genmProfileType.App_User_AD Then
                Dim venmResult As genmActiveDirectoryAuthenticationResult
                Dim strError As String = String.Empty
                If Not New JalriRel.CGeneric_ActiveDirectory().AuthenticateUser(strDomain, strUsername, strPassword, venmResult, strError) Then
                    LogHistory(genmHistoryEventID.Security_Log_On_Failure_Invalid_Username, strUsername)
                    strReason = "Access Denied.  The username or password is invalid."
                    Return False
                End If
            ElseIf strPassword <> strPasswordHash Then
                LogHistory(genmHistoryEventID.Security_Log_On_Failure_Incorrect_Password, strUsername)
                strReason = "Access Denied.  The password entered is invalid."
                Return False
            End If

            ' The account flags are checked only after the password, in this order: disabled,
            ' locked, admin level, password change.
            If blnDisabled Then
                LogHistory(genmHistoryEventID.Security_Log_On_Failure_Account_Disabled, strUsername)
                strReason = "Access Denied.  The account is disabled."
                Return False
            End If
            ' The locked flag is not applied to directory accounts.
            If blnLocked AndAlso venmProfileType <> genmProfileType.App_User_AD Then
                LogHistory(genmHistoryEventID.Security_Log_On_Failure_Account_Locked, strUsername)
                strReason = "Access Denied.  The account is locked."
                Return False
            End If
            ' With RequireAdminPrivileges set, any access level other than Admin is refused, even
            ' with the right password.
            If mblnRequireAdminPrivileges AndAlso venmAccessLevel <> genmUserAccessLevel.Admin Then
                LogHistory(genmHistoryEventID.Security_Log_On_Failure_Insufficient_Privileges, strUsername)
                strReason = "Access Denied.  The account does not have the required permission level."
                Return False
            End If
            If blnChangeRequired AndAlso Not blnChangeAccepted AndAlso venmProfileType = genmProfileType.App_User Then
                ' Only plain application users are made to change a flagged password. The flag is
                ' cleared only after the change succeeds, and if either call fails the login is
                ' refused.
                If Not mobjCore.AppSecurity.ChangePassword(intProfileID, Me.Handle.ToInt32()) OrElse
                   Not mobjCore.AppSecurity.UpdateUserProperty(intProfileID, genmUserPropertyType.Password_Change_Required, False) Then
                    strReason = "The password must be changed before logging in."
                    Return False
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' Writes one history entry with the event, the detail (the username or the database path)
        ''' and the current attempt count; skipped when Core is not set.
        ''' </summary>
        Private Sub LogHistory(ByVal venmEvent As genmHistoryEventID, ByVal strDetail As String)
            If mobjCore Is Nothing Then Exit Sub
            mobjCore.HistoryLogger.LogHistory(venmEvent, "", "", "", strDetail, "", "", mintLoginAttempt.ToString(), "", "", False, "", False, "", 0)
        End Sub

    End Class

End Namespace
