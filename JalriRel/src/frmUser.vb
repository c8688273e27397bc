' Adds or edits a user account through the CAppSecurity object handed in before the form loads.
' Load fills the access-level list in the order of menmAccessLevels. In EditMode it also reads the
' profile into the m...Orig fields and the controls. OK checks the entries, then in EditMode
' writes each changed property with its own UpdateUserProperty call; otherwise it creates the
' account with one AddUser call. WorkResult records the outcome, and the dialog closes with OK
' only when it is True.
Imports GalvoTra

''' <summary>
''' Adds a user (FormMode AddMode, with ProfileType) or edits one (EditMode, ProfileIDToEdit)
''' through AppSecurity. WorkResult is True once the account was written.
''' </summary>
Public Class frmUser

    ''' <summary>
    ''' Must be set through AppSecurity before the form loads; Load and OK use it without a check.
    ''' </summary>
    Private mobjAppSecurity As CAppSecurity
    Private mvenmFormMode As genmFormMode = genmFormMode.AddMode
    Private mvenmProfileType As genmProfileType = genmProfileType.ptUser
    ''' <summary>
    ''' Read only in EditMode: the profile read on load and the target of every update on OK.
    ''' </summary>
    Private mintProfileIDToEdit As Integer
    Private mintProfileIDOfModifyingUser As Integer
    Private mblnWorkResult As Boolean

    ' The profile as read in EditMode, to write only what changed.
    Private mstrOrigPassword As String = ""
    Private mvenmOrigAccessLevel As genmUserAccessLevel
    Private mblnOrigDisabled As Boolean
    Private mblnOrigLocked As Boolean
    Private mblnOrigMustChangePW As Boolean
    Private mblnOrigCannotChangePW As Boolean

    ''' <summary>The levels offered, in list order.</summary>
    Private ReadOnly menmAccessLevels As genmUserAccessLevel() = {genmUserAccessLevel.SysAdmin, genmUserAccessLevel.Scripter, genmUserAccessLevel.Operator, genmUserAccessLevel.User}

#Region "Properties"
    Public WriteOnly Property AppSecurity() As CAppSecurity
        Set(ByVal value As CAppSecurity)
            mobjAppSecurity = value
        End Set
    End Property

    Public Property FormMode() As genmFormMode
        Get
            Return mvenmFormMode
        End Get
        Set(ByVal value As genmFormMode)
            mvenmFormMode = value
        End Set
    End Property

    Public Property ProfileType() As genmProfileType
        Get
            Return mvenmProfileType
        End Get
        Set(ByVal value As genmProfileType)
            mvenmProfileType = value
        End Set
    End Property

    Public Property ProfileIDToEdit() As Integer
        Get
            Return mintProfileIDToEdit
        End Get
        Set(ByVal value As Integer)
            mintProfileIDToEdit = value
        End Set
    End Property

    Public Property ProfileIDOfModifyingUser() As Integer
        Get
            Return mintProfileIDOfModifyingUser
        End Get
        Set(ByVal value As Integer)
            mintProfileIDOfModifyingUser = value
        End Set
    End Property

    Public ReadOnly Property WorkResult() As Boolean
        Get
            Return mblnWorkResult
        End Get
    End Property
#End Region

    Private Sub frmUser_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cboAccessLevel.Items.Clear()
        For Each enmLevel As genmUserAccessLevel In menmAccessLevels
            cboAccessLevel.Items.Add(mobjAppSecurity.UserAccessLevelNameFromType(enmLevel))
        Next
        ' The last entry, User, is the default for a new account and stays selected when an edited
        ' profile's level is not in the list.
        cboAccessLevel.SelectedIndex = cboAccessLevel.Items.Count - 1

        If mvenmFormMode = genmFormMode.EditMode Then
            Dim strUsername As String = ""
            Dim blnSystemAccount As Boolean

            Me.Text = "Edit User"
            ' When the read fails, OK is disabled, so nothing is written against originals that
            ' were never read; the controls keep their defaults.
            If mobjAppSecurity.ReadUserProfile(mintProfileIDToEdit, strUsername, mvenmProfileType, False, mstrOrigPassword, mvenmOrigAccessLevel, "", "", mblnOrigDisabled, mblnOrigLocked, blnSystemAccount, mblnOrigMustChangePW, mblnOrigCannotChangePW) = False Then
                btnOK.Enabled = False
                Exit Sub
            End If

            txtUsername.Text = strUsername
            ' In EditMode the username is only shown and never sent back, so it cannot be edited.
            txtUsername.ReadOnly = True
            ' Both boxes get the stored password, so an untouched edit passes the match check and
            ' sends no password update.
            txtPassword.Text = mstrOrigPassword
            txtConfirmPassword.Text = mstrOrigPassword
            ' IndexOf returns -1 for a level missing from the list; the selection then stays on
            ' User, and OK writes User as a changed level.
            Dim intLevelIndex As Integer = Array.IndexOf(menmAccessLevels, mvenmOrigAccessLevel)
            If intLevelIndex >= 0 Then cboAccessLevel.SelectedIndex = intLevelIndex
            chkDisabled.Checked = mblnOrigDisabled
            chkLocked.Checked = mblnOrigLocked
            chkMustChangePW.Checked = mblnOrigMustChangePW
            chkCannotChangePW.Checked = mblnOrigCannotChangePW
        Else
            Me.Text = "Add User"
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim strUsername As String = txtUsername.Text.Trim
        ' SelectedIndex is -1 when nothing is selected; Math.Max turns that into index 0,
        ' SysAdmin.
        Dim venmLevel As genmUserAccessLevel = menmAccessLevels(Math.Max(cboAccessLevel.SelectedIndex, 0))

        If strUsername = "" Then
            MsgBox("Please enter a username.", MsgBoxStyle.Exclamation, Me.Text)
            txtUsername.Focus()
            Exit Sub
        End If
        If txtPassword.Text = "" Then
            MsgBox("Please enter a password.", MsgBoxStyle.Exclamation, Me.Text)
            txtPassword.Focus()
            Exit Sub
        End If
        If txtPassword.Text <> txtConfirmPassword.Text Then
            MsgBox("The password and its confirmation do not match.", MsgBoxStyle.Exclamation, Me.Text)
            txtConfirmPassword.Focus()
            Exit Sub
        End If

        If mvenmFormMode = genmFormMode.EditMode Then
            ' Starting True means an edit with no changes makes no call and still counts as saved.
            Dim blnSuccess As Boolean = True
            With mobjAppSecurity
                ' And does not short-circuit, so every changed property is still sent after an
                ' earlier update fails; any one failure leaves the result False.
                If txtPassword.Text <> mstrOrigPassword Then blnSuccess = blnSuccess And .UpdateUserProperty(mintProfileIDToEdit, genmUserPropertyType.Password, txtPassword.Text)
                If venmLevel <> mvenmOrigAccessLevel Then blnSuccess = blnSuccess And .UpdateUserProperty(mintProfileIDToEdit, genmUserPropertyType.UserAccessLevel, venmLevel)
                If chkDisabled.Checked <> mblnOrigDisabled Then blnSuccess = blnSuccess And .UpdateUserProperty(mintProfileIDToEdit, genmUserPropertyType.Disabled, chkDisabled.Checked)
                If chkLocked.Checked <> mblnOrigLocked Then blnSuccess = blnSuccess And .UpdateUserProperty(mintProfileIDToEdit, genmUserPropertyType.Locked, chkLocked.Checked)
                If chkMustChangePW.Checked <> mblnOrigMustChangePW Then blnSuccess = blnSuccess And .UpdateUserProperty(mintProfileIDToEdit, genmUserPropertyType.MustChangePW, chkMustChangePW.Checked)
                If chkCannotChangePW.Checked <> mblnOrigCannotChangePW Then blnSuccess = blnSuccess And .UpdateUserProperty(mintProfileIDToEdit, genmUserPropertyType.CannotChangePW, chkCannotChangePW.Checked)
            End With
            mblnWorkResult = blnSuccess
        Else
            Dim blnUsernameAlreadyExists As Boolean = False
            mblnWorkResult = mobjAppSecurity.AddUser(mvenmProfileType, strUsername, txtPassword.Text, venmLevel, chkDisabled.Checked, chkLocked.Checked, False, chkMustChangePW.Checked, chkCannotChangePW.Checked, blnUsernameAlreadyExists)
            ' A taken name keeps the form open with focus on the username and skips the generic
            ' failure message below.
            If blnUsernameAlreadyExists Then
                MsgBox("The username '" & strUsername & "' already exists.", MsgBoxStyle.Exclamation, Me.Text)
                txtUsername.Focus()
                Exit Sub
            End If
        End If

        ' Setting DialogResult closes the modal form; on failure the form stays open for another
        ' attempt.
        If mblnWorkResult Then
            Me.DialogResult = DialogResult.OK
        Else
            MsgBox("The user account could not be saved.", MsgBoxStyle.Critical, Me.Text)
        End If
    End Sub

End Class
