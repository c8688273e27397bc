' Shows a login dialog that checks a username and password against the Profiles table of an Access
' user database, or against Active Directory when LDAP mode is set, and reports the outcome
' through read-only properties. The caller sets Core first, because the LDAP setter and every
' logging step use it, then sets UserDatabasePath, RequireAdminPrivileges and
' UseLDAPAuthentication, shows the form, and reads Authenticated, AuthenticatedUsername and
' AuthenticatedProfileID once it hides. Clicking OK runs Login, which fills the authenticated
' fields through HandleSuccessfulLogIn on success and logs and counts each failure. The dialog
' hides itself once a login succeeds or the attempt count reaches the limit, and Cancel clears the
' flag and hides it.
Imports System.Reflection
Imports DAO
Imports GalvoTra

Public Class frmLogin

    ''' <summary>
    ''' Number of counted attempts after which Login hides the dialog even though nobody is
    ''' authenticated; with 3, the third failed attempt brings mintLoginAttempt to 3, logs the
    ''' threshold event and hides the form.
    ''' </summary>
    Private Const mintMAX_ALLOWED_LOGIN_ATTEMPTS As Integer = 3

    ''' <summary>
    ''' Counts login attempts for this form instance. Login increments it only after the inputs pass
    ''' validation and the database opens, and undoes the increment for an unexplained directory
    ''' failure. The code here does not reset it between clicks, so failures add up toward the
    ''' limit.
    ''' </summary>
    Private mintLoginAttempt As Integer

    ''' <summary>
    ''' Set True only by HandleSuccessfulLogIn, and reset to False at the start of each Login and by
    ''' Cancel; the caller reads it through Authenticated after the form hides.
    ''' </summary>
    Private mblnAuthenticated As Boolean

    ''' <summary>
    ''' Holds the username trimmed and lower-cased, as Login passes it; stays empty unless the
    ''' latest attempt succeeded.
    ''' </summary>
    Private mstrAuthenticatedUsername As String
    Private mintAuthenticatedProfileID As Integer

    ''' <summary>
    ''' Supplies the history logger, AppSecurity and environment helpers; it must be set through
    ''' Core before UseLDAPAuthentication is set True or any login runs, since those paths
    ''' dereference it.
    ''' </summary>
    Private mobjCore As CCore

    ''' <summary>
    ''' When True, Login rejects any account whose access level from TranslateAccessCode is not
    ''' Admin.
    ''' </summary>
    Private mblnRequireAdminPrivileges As Boolean
    Private mstrUserDatabasePath As String
    ''' <summary>
    ''' Switches Login between checking the stored password and calling Active Directory, and
    ''' selects which ProfileType values the lookup accepts.
    ''' </summary>
    Private mblnUseLDAPAuthentication As Boolean

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        ' An error here is only printed and execution resumes at the next statement, so a failure
        ' while clearing the flag does not stop the hide.
        On Error GoTo ErrorHandler

        '---------------------------------------------------------------------------------------------

        'Set the authentication flag
        mblnAuthenticated = False

        'Hide the dialog
        Me.Hide()

        '---------------------------------------------------------------------------------------------

        Exit Sub
ErrorHandler:
        Call PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' Login traps and prints its own errors and decides itself whether to hide the dialog;
        ' this handler only catches errors raised by the call.
        On Error GoTo ErrorHandler

        '---------------------------------------------------------------------------------------------

        'Execute the login sequence
        Call Login()

        '---------------------------------------------------------------------------------------------

        Exit Sub
ErrorHandler:
        Call PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Called only at the end of a Login that passed every check; records the identity the caller
    ''' reads back and logs the attempt number on which the login succeeded, for example "2" when
    ''' the first try failed.
    ''' </summary>
    Private Sub HandleSuccessfulLogIn(strUsername As String, intProfileID As Integer)

        ' With Resume Next, an error in the logging call is only printed, so the authentication
        ' recorded just before it stands.
        On Error GoTo ErrorHandler

        '---------------------------------------------------------------------------------------------

        'Set the authentication flag
        mblnAuthenticated = True

        'Set the username
        mstrAuthenticatedUsername = strUsername

        'Set the profile ID
        mintAuthenticatedProfileID = intProfileID

        'Log the successful login
        Call mobjCore.HistoryLogger.LogHistory(genmHistoryEventID.Security_Log_On, "", "", "", strUsername, "", "", mintLoginAttempt.ToString, "", "", False, "", False, "", 0)

        '---------------------------------------------------------------------------------------------

        Exit Sub
ErrorHandler:
        Call PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Runs one login attempt from the form's inputs. Control leaves through three labels:
    ''' PermitFailureThreshold for outcomes that count (success and counted failures), which may
    ''' hide the dialog; CleanUp for empty inputs, an unopened database and unexplained directory
    ''' errors, which leave the dialog open; and InvalidUsername, which logs and then joins
    ''' PermitFailureThreshold. Any runtime error is printed and resumes at CleanUp.
    ''' </summary>
    Private Sub Login()
        Dim objDatabaseUtility As CGeneric_AccessDatabase
        Dim objDatabase As Database
        Dim blnPasswordChangeRequired As Boolean
        Dim blnLastPasswordChangeAccepted As Boolean

        On Error GoTo ErrorHandler

        '---------------------------------------------------------------------------------------------

        'Reset the authentication flag
        mblnAuthenticated = False
        ' Clearing the identity up front means a failed attempt cannot leave values from an
        ' earlier one readable.
        mstrAuthenticatedUsername = ""
        mintAuthenticatedProfileID = 0

        'Get the username and password
        Dim strUsername As String = txtUsername.Text.Trim.ToLower
        Dim strPassword As String = txtPassword.Text
        Dim strDomain As String

        If mblnUseLDAPAuthentication = False Then
            strDomain = ""
        Else
            ' The domain is read only in LDAP mode and upper-cased; otherwise it stays empty and
            ' is never validated.
            strDomain = txtDomain.Text.Trim.ToUpper
        End If

        'Ensure the username is valid
        If strUsername = "" Then
            txtUsername.Focus()
            MsgBox("Please enter a username before continuing.", MsgBoxStyle.Exclamation, "Warning")
            ' Empty-field exits jump to CleanUp before the counter is incremented, so they do not
            ' count toward the attempt limit.
            GoTo CleanUp
        End If

        'Ensure the password is valid
        If strPassword = "" Then
            txtPassword.Focus()
            MsgBox("Please enter a password before continuing.", MsgBoxStyle.Exclamation, "Warning")
            GoTo CleanUp
        End If

        If mblnUseLDAPAuthentication = True Then
            'Ensure the domain name is valid
            If strDomain = "" Then
                txtDomain.Focus()
                MsgBox("Please enter a domain before continuing.", MsgBoxStyle.Exclamation, "Warning")
                GoTo CleanUp
            End If
        End If

        'Create a new UserDatabaseUtility object
        objDatabaseUtility = New CGeneric_AccessDatabase

        'Open the user database
        With objDatabaseUtility
            ' A Nothing result is treated as a failure to open and handled just below.
            objDatabase = .OpenAccessDatabase(mstrUserDatabasePath, True, True, gstrCORE_DB_PASSWORD, True)
        End With

        'Ensure the database connection is open
        If objDatabase Is Nothing Then

            'Log the error
            Call mobjCore.HistoryLogger.LogHistory(genmHistoryEventID.Error_Database_Failed_To_Open, "", "", "", mstrUserDatabasePath, "", "", "", "", "", False, "", False, "", 0)

            'Inform the user
            MsgBox("The user database is missing, inaccessible or corrupt.  Unable to log in.", MsgBoxStyle.Critical, "Error")
            ' An unopened database does not count as an attempt, because the increment comes after
            ' this check.
            GoTo CleanUp

        End If

        'Release object reference
        objDatabaseUtility = Nothing

        'Increment the login attempt counter
        mintLoginAttempt = mintLoginAttempt + 1

        Dim objSecurity As New CAppSecurity

        'Create a SQL statement to retrieve the user properties
        Dim strSQL As String

        If mblnUseLDAPAuthentication = False Then
            ' The username is bound as the prmUsername query parameter rather than joined into the
            ' text; only the numeric profile-type values are concatenated. System profiles match
            ' in both modes, so they can log in whether LDAP is on or off.
            strSQL = "SELECT * FROM Profiles WHERE Username = [prmUsername] AND (ProfileType = " & genmProfileType.App_User & " OR ProfileType = " & genmProfileType.System & ")"
        Else
            strSQL = "SELECT * FROM Profiles WHERE Username = [prmUsername] AND (ProfileType = " & genmProfileType.App_User_AD & " OR ProfileType = " & genmProfileType.System & ")"
        End If

        'Open a recordset containing the user's properties
        Dim objQuery As QueryDef = objDatabase.CreateQueryDef("", strSQL)
        objQuery.Parameters("prmUsername").Value = strUsername
        Dim objRecordSet As Recordset = objQuery.OpenRecordset()

        'If the recordset is not created then the username is invalid
        If objRecordSet Is Nothing Then GoTo InvalidUsername

        'Ensure a valid entry was found
        With objRecordSet

            'Move to the last record
            If .EOF = False Then .MoveLast()

            ' DAO reports an exact RecordCount only after the recordset has been traversed, hence
            ' the MoveLast above. With zero rows the username is rejected; with several rows the
            ' first one is used after MoveFirst.
            If .RecordCount <= 0 Then
                .Close()
                objDatabase.Close()
                GoTo InvalidUsername
            Else
                'Load the first record into focus
                If .BOF = False Then .MoveFirst()
            End If

        End With

        'Get the password that's on file for the user
        Dim strAccessCode As String
        Dim intProfileID As Integer

        With objRecordSet
            ' AccessCode is the encoded value that TranslateAccessCode unpacks below; ProfileID
            ' keys the system-account check, the password change and the value returned to the
            ' caller.
            strAccessCode = objRecordSet.Fields("AccessCode").Value.ToString
            intProfileID = CInt(objRecordSet.Fields("ProfileID").Value)
            .Close()
        End With

        'Release database objects
        objDatabase.Close()

        Dim strPasswordHash As String = ""
        Dim enmSecurityLevel As genmUserAccessLevel = genmUserAccessLevel.Read_Only
        Dim blnAccountIsDisabled As Boolean = False
        Dim blnAccountIsLockedOut As Boolean = False

        'Get the system account flag
        Dim enmProfileType As genmProfileType

        ' IsSystemAccount takes priority over the LDAP setting, so a system profile is always
        ' checked against its stored password even in LDAP mode; otherwise the mode picks the
        ' profile type.
        If mobjCore.AppSecurity.IsSystemAccount(mstrUserDatabasePath, intProfileID) = True Then
            enmProfileType = genmProfileType.System
        ElseIf mblnUseLDAPAuthentication = True Then
            enmProfileType = genmProfileType.App_User_AD
        Else
            enmProfileType = genmProfileType.App_User
        End If

        ' The variables passed for the password, access level, account flags and password-change
        ' flags are the ones every later check reads. A False result is treated as a corrupt
        ' account and counted as a failed attempt.
        With mobjCore.AppSecurity

            'Decrypt the user's password
            If .TranslateAccessCode(strAccessCode, strUsername, enmProfileType, False, strPasswordHash, enmSecurityLevel, "", "", blnAccountIsDisabled, blnAccountIsLockedOut, False, blnPasswordChangeRequired, blnLastPasswordChangeAccepted) = False Then
                Call mobjCore.HistoryLogger.LogHistory(genmHistoryEventID.Security_Log_On_Failure_Account_Corrupt, "", "", "", strUsername, "", "", mintLoginAttempt.ToString, "", "", False, "", False, "", 0)
                MsgBox("Login failed because the account is corrupt.", MsgBoxStyle.Critical, "Error")
                GoTo PermitFailureThreshold
            End If

        End With

        'Validate the user's credentials
        If enmProfileType = genmProfileType.App_User Or enmProfileType = genmProfileType.System Then

            'Ensure the password is correct
            If strPassword <> strPasswordHash Then
                ' For application and system profiles the typed password is compared directly with
                ' the value from TranslateAccessCode; on a mismatch the password box is cleared
                ' and the failure counts.
                Call mobjCore.HistoryLogger.LogHistory(genmHistoryEventID.Security_Log_On_Failure_Incorrect_Password, "", "", "", strUsername, "", "", mintLoginAttempt.ToString, "", "", False, "", False, "", 0)
                MsgBox("Access Denied.  The password entered is invalid.", MsgBoxStyle.Critical, "Access Denied")
                With txtPassword
                    .Text = ""
                    .Focus()
                    GoTo PermitFailureThreshold
                End With
            End If

        End If

        ' Directory accounts skip the stored-password comparison and are verified by
        ' AuthenticateUser with the domain, the lower-cased username and the typed password; each
        ' known failure reason gets its own history event and counts as an attempt.
        If enmProfileType = genmProfileType.App_User_AD Then

            'Attempt to authenticate the user against active directory
            Dim objActiveDirectory As New CGeneric_ActiveDirectory
            Dim enmAuthenticationFailure As genmActiveDirectoryAuthenticationResult
            Dim strAuthenticationError As String = ""

            If objActiveDirectory.AuthenticateUser(strDomain, strUsername, strPassword, enmAuthenticationFailure, strAuthenticationError) = False Then

                ' Login_Failure is logged as an invalid username, and it shows the same message as
                ' Password_Incorrect, so the user is not told which part was wrong.
                Select Case enmAuthenticationFailure

                    Case genmActiveDirectoryAuthenticationResult.Account_Disabled
                        Call mobjCore.HistoryLogger.LogHistory(genmHistoryEventID.Security_Log_On_Failure_AD_Account_Disabled, "", "", "", strUsername, "", "", mintLoginAttempt.ToString, "", "", False, "", False, "", 0)
                        MsgBox("Access Denied.  The account is disabled.", MsgBoxStyle.Critical, "Access Denied")
                        GoTo PermitFailureThreshold

                    Case genmActiveDirectoryAuthenticationResult.Account_Locked
                        Call mobjCore.HistoryLogger.LogHistory(genmHistoryEventID.Security_Log_On_Failure_AD_Account_Locked, "", "", "", strUsername, "", "", mintLoginAttempt.ToString, "", "", False, "", False, "", 0)
                        MsgBox("Access Denied.  The account is locked.", MsgBoxStyle.Critical, "Access Denied")
                        GoTo PermitFailureThreshold

                    Case genmActiveDirectoryAuthenticationResult.Login_Failure
                        Call mobjCore.HistoryLogger.LogHistory(genmHistoryEventID.Security_Log_On_Failure_Invalid_Username, "", "", "", strUsername, "", "", mintLoginAttempt.ToString, "", "", False, "", False, "", 0)
                        MsgBox("Access Denied.  The username or password is invalid.", MsgBoxStyle.Critical, "Access Denied")
                        GoTo PermitFailureThreshold

                    Case genmActiveDirectoryAuthenticationResult.Password_Incorrect
                        Call mobjCore.HistoryLogger.LogHistory(genmHistoryEventID.Security_Log_On_Failure_Incorrect_Password, "", "", "", strUsername, "", "", mintLoginAttempt.ToString, "", "", False, "", False, "", 0)
                        MsgBox("Access Denied.  The username or password is invalid.", MsgBoxStyle.Critical, "Access Denied")
                        GoTo PermitFailureThreshold

                    Case genmActiveDirectoryAuthenticationResult.Password_Expired
                        Call mobjCore.HistoryLogger.LogHistory(genmHistoryEventID.Security_Log_On_Failure_Password_Expired, "", "", "", strUsername, "", "", mintLoginAttempt.ToString, "", "", False, "", False, "", 0)
                        MsgBox("Access Denied.  The password is expired.", MsgBoxStyle.Critical, "Access Denied")
                        GoTo PermitFailureThreshold

                    Case Else
                        'Unexpected error, or a failure the directory gives no reason for (Success) -
                        'we still treat this as a login failure, not a valid login
                        mintLoginAttempt = mintLoginAttempt - 1
                        ' The decrement above leaves this attempt uncounted and CleanUp keeps the
                        ' dialog open; the directory's error text takes the place of the attempt
                        ' number in the log and is also shown to the user.
                        Call mobjCore.HistoryLogger.LogHistory(genmHistoryEventID.Security_Log_On_Failure_Unexpected_Error, "", "", "", strUsername, "", "", strAuthenticationError, "", "", False, "", False, "", 0)
                        MsgBox("An unexpected error occurred.  " & strAuthenticationError, MsgBoxStyle.Critical, "Access Denied")
                        GoTo CleanUp

                End Select

            End If

        End If

        'Ensure the account is not disabled
        If blnAccountIsDisabled = True Then
            ' The disabled flag from TranslateAccessCode is checked for every profile type,
            ' including directory accounts that just passed AuthenticateUser.
            Call mobjCore.HistoryLogger.LogHistory(genmHistoryEventID.Security_Log_On_Failure_Account_Disabled, "", "", "", strUsername, "", "", mintLoginAttempt.ToString, "", "", False, "", False, "", 0)
            MsgBox("Access Denied.  The account is disabled.", MsgBoxStyle.Critical, "Access Denied")
            GoTo PermitFailureThreshold
        End If

        'For application users only - ensure the account is not locked out
        If enmProfileType = genmProfileType.App_User Or enmProfileType = genmProfileType.System Then
            ' Lockout from the stored access code applies only to application and system profiles;
            ' directory lockout is reported by AuthenticateUser above.
            If blnAccountIsLockedOut = True Then
                Call mobjCore.HistoryLogger.LogHistory(genmHistoryEventID.Security_Log_On_Failure_Account_Locked, "", "", "", strUsername, "", "", mintLoginAttempt.ToString, "", "", False, "", False, "", 0)
                MsgBox("Access Denied.  The account is locked.", MsgBoxStyle.Critical, "Access Denied")
                GoTo PermitFailureThreshold
            End If
        End If

        'Ensure the user has sufficient rights
        If mblnRequireAdminPrivileges = True Then
            ' Applies only when the caller set RequireAdminPrivileges; a correct password with
            ' Read_Only or any other non-Admin level still fails and counts.
            If enmSecurityLevel <> genmUserAccessLevel.Admin Then
                Call mobjCore.HistoryLogger.LogHistory(genmHistoryEventID.Security_Log_On_Failure_Insufficient_Privileges, "", "", "", strUsername, "", "", mintLoginAttempt.ToString, "", "", False, "", False, "", 0)
                MsgBox("Access Denied.  The account does not have the required permission level.", MsgBoxStyle.Critical, "Access Denied")
                GoTo PermitFailureThreshold
            End If
        End If

        'Application users must specify a new password when a change is required
        If blnPasswordChangeRequired = True And blnLastPasswordChangeAccepted = False And enmProfileType = genmProfileType.App_User Then
            ' Only application profiles are forced to change their password, and only while the
            ' last change has not been accepted. ChangePassword receives this form's window
            ' handle; if it or clearing Password_Change_Required fails, the login is refused as a
            ' counted failure.
            If mobjCore.AppSecurity.ChangePassword(intProfileID, Me.Handle.ToInt32) = False Then
                GoTo PermitFailureThreshold
            Else
                If mobjCore.AppSecurity.UpdateUserProperty(intProfileID, genmUserPropertyType.Password_Change_Required, False) = False Then
                    GoTo PermitFailureThreshold
                End If
            End If
        End If

        'Log in accepted!
        Call HandleSuccessfulLogIn(strUsername, intProfileID)

' Reached on success and on every counted failure. Example: failures on the first two clicks leave
' the counter at 1 and then 2 with the dialog open; a third failure makes it 3, which logs the
' threshold event and hides the form with Authenticated still False.
PermitFailureThreshold:

        'Determine whether to display the max login failure message
        If mblnAuthenticated = False Then
            If mintLoginAttempt >= mintMAX_ALLOWED_LOGIN_ATTEMPTS Then
                Call mobjCore.HistoryLogger.LogHistory(genmHistoryEventID.Security_Log_On_Failure_Threshold_Exceeded, "", "", "", strUsername, "", "", mintLoginAttempt.ToString, "", "", False, "", False, "", 0)
            End If
        End If

        'If the user has been successfully authenticated or failed to authenticate after 3 tries
        If mblnAuthenticated = True Or mintLoginAttempt >= mintMAX_ALLOWED_LOGIN_ATTEMPTS Then
            ' After the dialog hides, the caller decides from Authenticated whether the user got
            ' in.
            Me.Hide()
        End If

CleanUp:

        ' Errors while releasing references are ignored here so the method reaches Exit Sub.
        On Error Resume Next

        'Remove references to objects
        objDatabase = Nothing
        objDatabaseUtility = Nothing

        Exit Sub
' Reached only by GoTo after the counter was incremented, so an unknown username counts as an
' attempt just like a wrong password.
InvalidUsername:
        Call mobjCore.HistoryLogger.LogHistory(genmHistoryEventID.Security_Log_On_Failure_Invalid_Username, "", "", "", strUsername, "", "", mintLoginAttempt.ToString, "", "", False, "", False, "", 0)
        MsgBox("Access Denied.  The username or password is invalid.", MsgBoxStyle.Critical, "Access Denied")
        GoTo PermitFailureThreshold
ErrorHandler:
        Call PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        ' Resuming at CleanUp skips PermitFailureThreshold, so an unexpected error does not reach
        ' the hide logic and the dialog stays open.
        Resume CleanUp
    End Sub

    ''' <summary>
    ''' False after Cancel, after the attempt limit is reached, and whenever the latest Login did
    ''' not succeed.
    ''' </summary>
    Public ReadOnly Property Authenticated As Boolean
        Get

            '-------------------------------------------------------------------------------------------

            Authenticated = mblnAuthenticated

            '-------------------------------------------------------------------------------------------

        End Get
    End Property

    ''' <summary>
    ''' Zero unless the latest Login succeeded.
    ''' </summary>
    Public ReadOnly Property AuthenticatedProfileID As Integer
        Get

            '-------------------------------------------------------------------------------------------

            AuthenticatedProfileID = mintAuthenticatedProfileID

            '-------------------------------------------------------------------------------------------

        End Get
    End Property

    Public ReadOnly Property AuthenticatedUsername As String
        Get

            '-------------------------------------------------------------------------------------------

            AuthenticatedUsername = mstrAuthenticatedUsername

            '-------------------------------------------------------------------------------------------

        End Get
    End Property

    ''' <summary>
    ''' Must be set first, because the LDAP setter, the database failure path and all history
    ''' logging use this object.
    ''' </summary>
    Public WriteOnly Property Core As CCore
        Set(value As CCore)

            '-------------------------------------------------------------------------------------------

            mobjCore = value

            '-------------------------------------------------------------------------------------------

        End Set
    End Property

    Public WriteOnly Property RequireAdminPrivileges As Boolean
        Set(value As Boolean)

            '-------------------------------------------------------------------------------------------

            mblnRequireAdminPrivileges = value

            '-------------------------------------------------------------------------------------------

        End Set
    End Property

    ''' <summary>
    ''' Setting True shows and enables the domain field and fills it with the environment's domain
    ''' name, which needs Core already set. Setting False hides the field but leaves its text, which
    ''' Login ignores in that mode.
    ''' </summary>
    Public WriteOnly Property UseLDAPAuthentication As Boolean
        Set(value As Boolean)

            '-------------------------------------------------------------------------------------------

            mblnUseLDAPAuthentication = value

            'Show/hide/enable/disable the domain
            With lblDomain
                .Visible = mblnUseLDAPAuthentication
                .Enabled = mblnUseLDAPAuthentication
            End With

            With txtDomain
                .Visible = value
                .Enabled = value
            End With

            'Note that if LDAP authentication is changed, then reload the domain input control
            If value = True Then
                txtDomain.Text = mobjCore.Generic_Environment.GetDomainName()
            End If

            '-------------------------------------------------------------------------------------------

        End Set
    End Property

    Public WriteOnly Property UserDatabasePath As String
        Set(value As String)

            '-------------------------------------------------------------------------------------------

            mstrUserDatabasePath = value

            '-------------------------------------------------------------------------------------------

        End Set
    End Property

    ''' <summary>
    ''' Normalizes the username the same way Login does, so the name on screen matches the one that
    ''' will be looked up.
    ''' </summary>
    Private Sub txtUsername_LostFocus(sender As Object, e As EventArgs) Handles txtUsername.LostFocus

        On Error GoTo ErrorHandler

        '----------------------------------------------------------------------------------------------------

        'Trim the username
        txtUsername.Text = txtUsername.Text.Trim.ToLower

        'If LDAP authentication is used, then disable the domain control when the two default usernames are used
        If mblnUseLDAPAuthentication = True Then

            ' Only the enabled state changes for these two names; the domain field stays visible
            ' and its text is untouched.
            Select Case txtUsername.Text
                Case "default user", "admin"
                    'Disable the domain controls - these accounts are excluded from using
                    'LDAP logins
                    lblDomain.Enabled = False
                    txtDomain.Enabled = False

                Case Else
                    'Enable the domain controls
                    lblDomain.Enabled = True
                    txtDomain.Enabled = True

            End Select
        End If

        '-----------------------------------------------------------------------------------------------------

        Exit Sub
ErrorHandler:
        Call PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        ' Errors are printed and skipped, so leaving the field raises nothing to the user.
        Resume Next
    End Sub

End Class
