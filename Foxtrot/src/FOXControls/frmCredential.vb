Option Explicit On

Namespace Global.FOXControls

    ''' <summary>
    ''' Adds or edits a credential of the botflow: its name, user name and password (masked); a
    ''' locked credential's user name and password are not shown and cannot be changed (the items
    ''' view's credential Add and Edit). The controls are named (txtName, txtUserName, txtPassword,
    ''' btnOK, btnCancel).
    ''' </summary>
    Public Class frmCredential
        Inherits Form

        Private ReadOnly txtName As New TextBox With {.Name = "txtName"}
        Private ReadOnly txtUserName As New TextBox With {.Name = "txtUserName"}
        Private ReadOnly txtPassword As New TextBox With {.Name = "txtPassword", .UseSystemPasswordChar = True}
        Private WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "OK"}
        Private ReadOnly mlstExistingNames As New List(Of String)

        Public Sub New()
            Dim btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}
            frmVariable.LayOutFields(Me, "Credential", New Size(360, 150), {Tuple.Create("Name", CType(txtName, Control)), Tuple.Create("User name", CType(txtUserName, Control)), Tuple.Create("Password", CType(txtPassword, Control))})
            btnOK.SetBounds(190, 114, 75, 25)
            btnCancel.SetBounds(271, 114, 75, 25)
            Me.Controls.Add(btnOK)
            Me.Controls.Add(btnCancel)
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        ''' <summary>The names already used (a new or renamed credential may not take one of them).</summary>
        Public Sub SetExistingNames(ByVal lstNames As IEnumerable(Of String))
            mlstExistingNames.Clear()
            mlstExistingNames.AddRange(lstNames)
        End Sub

        Public Property CredentialName As String
            Get
                Return txtName.Text.Trim
            End Get
            Set(value As String)
                txtName.Text = value
            End Set
        End Property

        Public Property UserName As String
            Get
                Return txtUserName.Text
            End Get
            Set(value As String)
                txtUserName.Text = value
            End Set
        End Property

        Public Property Password As String
            Get
                Return txtPassword.Text
            End Get
            Set(value As String)
                txtPassword.Text = value
            End Set
        End Property

        ''' <summary>A locked credential: only its name may change.</summary>
        Public WriteOnly Property Locked As Boolean
            Set(value As Boolean)
                txtUserName.Enabled = Not value
                txtPassword.Enabled = Not value
            End Set
        End Property

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            Dim strName As String = CredentialName
            If strName = "" Then
                MsgBox("Please enter a name for the credential.", MsgBoxStyle.Exclamation, "Credential")
                Exit Sub
            End If
            If mlstExistingNames.Exists(Function(s) String.Equals(s, strName, StringComparison.OrdinalIgnoreCase)) Then
                MsgBox("There is already a credential named """ & strName & """.", MsgBoxStyle.Exclamation, "Credential")
                Exit Sub
            End If
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
