' Lets the user choose two folder names, one for sent mail and one for trash, from a list handed
' in through FolderNames. The constructor builds a fixed dialog with two drop-down lists and OK
' and Cancel buttons. Setting FolderNames refills both lists and keeps any current choice that is
' still in the new list. Setting SentFolder or TrashFolder selects a name, adding it to its list
' first when it is absent, so FolderNames should be set first: a later FolderNames drops a
' preselected name that is not in the new list.
Option Explicit On

Namespace Global.FOXControls

    ''' <summary>
    ''' Picks an email account's sent and trash folders from the folder names its server gave (the
    ''' session asks when it cannot tell them itself).
    ''' </summary>
    Public Class frmCommonFolders
        Inherits Form

        Private ReadOnly cboSent As New ComboBox
        Private ReadOnly cboTrash As New ComboBox
        ''' <summary>
        ''' Never Nothing, because the FolderNames setter replaces Nothing with an empty list.
        ''' </summary>
        Private mlstFolderNames As New List(Of String)

        Public Sub New()
            Dim lblSent As New Label With {.Text = "Sent folder"}
            Dim lblTrash As New Label With {.Text = "Trash folder"}
            Dim btnOK As New Button With {.Name = "btnOK", .Text = "OK", .DialogResult = DialogResult.OK}
            Dim btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Me.Text = "Email folders"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.ClientSize = New Size(320, 110)
            lblSent.SetBounds(10, 14, 80, 20)
            cboSent.Name = "cboSent"
            ' DropDownList stops the user from typing a name, so only items in the list can be
            ' chosen.
            cboSent.DropDownStyle = ComboBoxStyle.DropDownList
            cboSent.SetBounds(94, 12, 216, 22)
            lblTrash.SetBounds(10, 44, 80, 20)
            cboTrash.Name = "cboTrash"
            cboTrash.DropDownStyle = ComboBoxStyle.DropDownList
            cboTrash.SetBounds(94, 42, 216, 22)
            btnOK.SetBounds(154, 76, 75, 25)
            btnCancel.SetBounds(235, 76, 75, 25)
            Me.Controls.AddRange(New Control() {lblSent, cboSent, lblTrash, cboTrash, btnOK, btnCancel})
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        ''' <summary>The session (for its language and look); the dialog needs nothing else of it.</summary>
        Public Property ControlCore As Object

        ''' <summary>The account's folders the user can pick from.</summary>
        Public Property FolderNames As List(Of String)
            Get
                Return mlstFolderNames
            End Get
            Set(value As List(Of String))
                mlstFolderNames = If(value, New List(Of String))
                For Each cboFolder As ComboBox In {cboSent, cboTrash}
                    ' Saved before Clear, which also empties the selection. For example, a Sent
                    ' choice of "Sent Items" is selected again if the new list still holds it, and
                    ' is dropped otherwise.
                    Dim strKeep As String = CStr(cboFolder.SelectedItem)
                    cboFolder.Items.Clear()
                    cboFolder.Items.AddRange(mlstFolderNames.ToArray())
                    If strKeep IsNot Nothing AndAlso cboFolder.Items.Contains(strKeep) Then cboFolder.SelectedItem = strKeep
                Next
            End Set
        End Property

        Public Property SentFolder As String
            Get
                ' With nothing selected, CStr gives Nothing, which becomes an empty string here.
                Return If(CStr(cboSent.SelectedItem), String.Empty)
            End Get
            Set(value As String)
                Call SelectFolder(cboSent, value)
            End Set
        End Property

        Public Property TrashFolder As String
            Get
                Return If(CStr(cboTrash.SelectedItem), String.Empty)
            End Get
            Set(value As String)
                Call SelectFolder(cboTrash, value)
            End Set
        End Property

        Private Shared Sub SelectFolder(ByVal cboFolder As ComboBox, ByVal strFolder As String)
            ' Nothing or an empty name leaves the current selection as it is, so this setter
            ' cannot clear a choice.
            If String.IsNullOrEmpty(strFolder) Then Exit Sub
            ' A name missing from the server's list is added so that it can still be shown and
            ' selected.
            If Not cboFolder.Items.Contains(strFolder) Then cboFolder.Items.Add(strFolder)
            cboFolder.SelectedItem = strFolder
        End Sub

    End Class

End Namespace
