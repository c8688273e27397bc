' Lists the session's email accounts in the items grid and, in the email panel below it, the inbox
' of the account on the current row. A selection change in the Emails view (handled in the main
' part of the class) calls ShowEmailMessages, which reads the inbox from the server into the
' panel. Account commands change the session's list and end in AfterEmailAccountsChanged, which
' marks the botflow changed, rebuilds the view and tells the main window. Message commands act on
' the panel's EmailAccountToDisplay and the unique IDs in the panel's first column, set a flag on
' the server, then read the inbox again. While rows are added, the mblnFilling flag shared with
' the main part keeps the panel's selection handler quiet.
Option Explicit On

Imports FOXTechEmail

Namespace Global.FOXControls

    ''' <summary>The email view of the items view: the session's email accounts, and the inbox of the account chosen in the email panel.</summary>
    Partial Public Class ucItemsView

        ''' <summary>
        ''' Menu names the main window looks up: the account menu opens through
        ''' ShowContextMenuByName, and the Disable message item is checked through SetMenuItemCheck.
        ''' </summary>
        Private Const mstrMENUKEY_EMAILACCOUNT As String = "mnuPopupEmailAccount"
        Private Const mstrMENUKEY_EMAILMESSAGE_DISABLE As String = "mnuPopupEmailMessageDisable"
        ''' <summary>
        ''' Labels for AskEmailAccount's dialog, in the same order as the values array it builds, so
        ''' index i of both is the same field.
        ''' </summary>
        Private Shared ReadOnly maryEmailAccountFields() As String = {"Name", "Email address", "SMTP server", "SMTP port", "IMAP server", "IMAP port", "User", "Password"}

        ''' <summary>
        ''' Nothing when no session is set; each caller checks for that before using the list.
        ''' </summary>
        Private Function EmailAccounts() As CEmailAccounts
            Return If(mobjSession Is Nothing, Nothing, mobjSession.EmailAccounts)
        End Function

        Private Sub FillEmailAccounts()
            ' Properties and headers pair by position. Letter comes first, so the key CurrentKey
            ' reads from the first column is the letter that EmailAccountOf looks up.
            Call FillObjects(EmailAccounts(), {"Letter", "DisplayName", "EmailAddress", "SmtpServer", "ImapServer"}, {"Letter", "Account", "Address", "SMTP server", "IMAP server"})
        End Sub

        ''' <summary>The account with this letter ("" = the selected one); Nothing when there is none.</summary>
        Private Function EmailAccountOf(ByVal strLetter As String) As CEmailAccount
            ' AndAlso binds tighter than OrElse. The function returns Nothing when there is no
            ' list, or when the selected account is asked for outside the Emails view, where the
            ' current row's key belongs to another kind of item. A named letter is looked up in
            ' any view.
            If EmailAccounts() Is Nothing OrElse menmView <> FOXEnum.genmViewCenterView.Emails AndAlso strLetter = "" Then Return Nothing
            Return EmailAccounts().ItemByLetter(If(strLetter = "", CurrentKey(), strLetter))
        End Function

        ''' <summary>Asks for an account's fields until it has a name (False when cancelled); the account takes them.</summary>
        Private Function AskEmailAccount(ByVal strTitle As String, ByVal objAccount As CEmailAccount) As Boolean
            With objAccount
                ' The ports become text for the dialog and are turned back into numbers below.
                Dim aryValues() As String = {.DisplayName, .EmailAddress, .SmtpServer, CStr(.SmtpPort), .ImapServer, CStr(.ImapPort), .UserName, .Password}
                ' The dialog comes back with what was typed until the name is not blank. A cancel
                ' returns False before anything is written, so the account keeps its old values.
                Do
                    If Not AskFields(Me.FindForm(), strTitle, maryEmailAccountFields, aryValues) Then Return False
                    If aryValues(0).Trim <> "" Then Exit Do
                    MsgBox("Please enter a name for the email account.", MsgBoxStyle.Exclamation, "Email accounts")
                Loop
                .DisplayName = aryValues(0).Trim
                .EmailAddress = aryValues(1).Trim
                .SmtpServer = aryValues(2).Trim
                ' Val reads leading digits and stops at the first other character, e.g. "587x"
                ' gives 587; text with no leading number, such as "abc", gives 0.
                .SmtpPort = CInt(Val(aryValues(3)))
                .ImapServer = aryValues(4).Trim
                .ImapPort = CInt(Val(aryValues(5)))
                ' The user name and password are stored as typed, without the trimming the other
                ' fields get.
                .UserName = aryValues(6)
                .Password = aryValues(7)
            End With
            Return True
        End Function

        Private Sub AfterEmailAccountsChanged()
            ' The account list is saved with the botflow, so it is marked changed. The Emails view
            ' is then rebuilt and the main window's project view refreshed.
            If mobjProject IsNot Nothing AndAlso mobjProject.Dirty IsNot Nothing Then mobjProject.Dirty.Dirty = True
            Call SwitchView(FOXEnum.genmViewCenterView.Emails, False)
            RaiseEvent RefreshProjectView()
        End Sub

        ''' <summary>Adds an email account under the first letter A-Z not used yet.</summary>
        Public Sub DoCmd_AddEmail()
            If EmailAccounts() Is Nothing Then Exit Sub
            ' Tries A to Z in order and takes the first letter no account holds, e.g. with A and B
            ' taken it gives "C". It is Nothing when all 26 are taken.
            Dim strLetter As String = Enumerable.Range(Asc("A"), 26).Select(Function(i) Chr(i).ToString).FirstOrDefault(Function(s) EmailAccounts().ItemByLetter(s) Is Nothing)
            If strLetter Is Nothing Then
                MsgBox("The email account could not be added (a letter A-Z not used yet is needed).", MsgBoxStyle.Exclamation, "Email accounts")
                Exit Sub
            End If
            ' The account is added to the list only after the dialog is confirmed, so a cancel
            ' leaves nothing behind.
            Dim objAccount As New CEmailAccount With {.Letter = strLetter}
            If Not AskEmailAccount("New email account", objAccount) Then Exit Sub
            EmailAccounts().Add(objAccount)
            Call AfterEmailAccountsChanged()
        End Sub

        Public Sub DoCmd_EditEmailAccount(ByVal strLetter As String)
            Dim objAccount As CEmailAccount = EmailAccountOf(strLetter)
            ' A cancelled dialog changes nothing, so the refresh is skipped as well.
            If objAccount Is Nothing OrElse Not AskEmailAccount("Email account " & objAccount.Letter, objAccount) Then Exit Sub
            Call AfterEmailAccountsChanged()
        End Sub

        ''' <summary>Deletes an email account ("" = the selected one), after asking unless blnSilent.</summary>
        Public Sub DoCmd_DeleteEmailAccount(ByVal strLetter As String, ByVal blnSilent As Boolean)
            Dim objAccount As CEmailAccount = EmailAccountOf(strLetter)
            If objAccount Is Nothing Then Exit Sub
            ' blnSilent skips the question; otherwise only a Yes goes on.
            If Not blnSilent AndAlso MsgBox("Delete the email account """ & objAccount.ToString & """?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Email accounts") <> MsgBoxResult.Yes Then Exit Sub
            ' The account is removed by its AccountGUID, not by its letter.
            EmailAccounts().Remove(objAccount.AccountGUID)
            ' The panel must not keep showing an account that is no longer in the list.
            If mobjEmailPanel.EmailAccountToDisplay Is objAccount Then mobjEmailPanel.EmailAccountToDisplay = Nothing
            Call AfterEmailAccountsChanged()
        End Sub

        Public Sub DoCmd_ShowEmailAccountDetails()
            Dim objAccount As CEmailAccount = EmailAccountOf("")
            If objAccount Is Nothing Then Exit Sub
            With objAccount
                ' The password appears as one asterisk per character, never as its text.
                Dim strDetails As String = String.Join(vbCrLf, {"Letter: " & .Letter, "Name: " & .DisplayName, "Sender: " & .EmailAddress,
                                                                "SMTP server: " & .SmtpServer & ", port " & CStr(.SmtpPort),
                                                                "IMAP server: " & .ImapServer & ", port " & CStr(.ImapPort),
                                                                "User: " & .UserName, "Password: " & New String("*"c, .Password.Length)})
                AskText(Me.FindForm(), "Email account " & .Letter, "Details:", strDetails, True)
            End With
        End Sub

        ''' <summary>Lists the inbox of the selected account in the email panel (what the server says, or why it could not).</summary>
        Private Sub ShowEmailMessages()
            Dim objAccount As CEmailAccount = EmailAccountOf("")
            ' The earlier value is restored, not False, so a caller that already set mblnFilling
            ' keeps it set. Meanwhile the panel's SelectionChanged handler stays quiet while rows
            ' are added.
            Dim blnFilling As Boolean = mblnFilling
            mblnFilling = True
            Try
                Call FillEmailMessages(objAccount)
            Finally
                mblnFilling = blnFilling
            End Try
        End Sub

        Private Sub FillEmailMessages(ByVal objAccount As CEmailAccount)
            ' Set even when Nothing, so the message commands, which read this property, then find
            ' no account and do nothing.
            mobjEmailPanel.EmailAccountToDisplay = objAccount
            mobjEmailPanel.Rows.Clear()
            ' The columns are made on the first fill only; later fills just clear the rows. Column
            ' 0 holds the unique ID read by SelectedEmailMessages, and column 4 the status read by
            ' the selection handler.
            If mobjEmailPanel.Columns.Count = 0 Then
                For Each strHeader As String In {"#", "From", "Subject", "Date", "Status"}
                    mobjEmailPanel.Columns.Add("col" & strHeader, strHeader)
                Next
            End If
            ' With no account, or one without an IMAP server, the panel is left with only its
            ' headers and the title is not changed.
            If objAccount Is Nothing OrElse objAccount.ImapServer = "" Then Exit Sub
            ' Reading the inbox talks to the server. A failure shows its message in the title
            ' instead of being raised, and the rows added before it stay.
            Try
                For Each objMessage As clsEmailMessage In objAccount.InboxMessages()
                    ' The date uses the "g" format (short date and short time) of the current
                    ' culture.
                    mobjEmailPanel.Rows.Add(CStr(objMessage.UniqueId), objMessage.From, objMessage.Subject, objMessage.DateSent.ToString("g"), objMessage.Status)
                Next
                lblTitle.Text = ViewTitle(menmView) & " - inbox of " & objAccount.ToString
            Catch ex As Exception
                lblTitle.Text = ViewTitle(menmView) & " - the inbox of " & objAccount.ToString & " could not be read: " & ex.Message
            End Try
        End Sub

        ''' <summary>The unique IDs of the messages selected in the email panel.</summary>
        Private Function SelectedEmailMessages() As List(Of UInteger)
            ' One ID per selected row, parsed from the first cell's text; the order is that of
            ' SelectedRows.
            Return mobjEmailPanel.SelectedRows.Cast(Of DataGridViewRow)().Select(Function(objRow) CUInt(objRow.Cells(0).Value)).ToList()
        End Function

        ''' <summary>Sets or clears a flag of the selected messages on the server, then lists the inbox again.</summary>
        Private Sub SetSelectedEmailMessagesFlag(ByVal strFlag As String, ByVal blnSet As Boolean, Optional ByVal blnExpunge As Boolean = False)
            ' Works on the account the panel shows, not on the grid's current row.
            Dim objAccount As CEmailAccount = mobjEmailPanel.EmailAccountToDisplay
            If objAccount Is Nothing Then Exit Sub
            Try
                ' A failure goes to the main window as SessionError, and the inbox is read again
                ' either way, so the rows show the server's state.
                objAccount.SetMessageFlag(SelectedEmailMessages(), strFlag, blnSet, blnExpunge)
            Catch ex As Exception
                RaiseEvent SessionError(ex.Message, "Email messages", 0, 0)
            End Try
            Call ShowEmailMessages()
        End Sub

        Public Sub DoCmd_MarkSelectedEmailMessages(ByVal blnRead As Boolean)
            ' "\Seen" is the IMAP read flag: setting it marks the messages read, clearing it marks
            ' them unread.
            Call SetSelectedEmailMessagesFlag("\Seen", blnRead)
        End Sub

        ''' <summary>Marks the selected messages deleted; blnPermanently removes them from the server.</summary>
        Public Sub DoCmd_DeleteSelectedEmailMessages(ByVal blnPermanently As Boolean)
            ' "\Deleted" is the IMAP deletion flag. blnExpunge is passed on so that, when set, the
            ' flagged messages are removed.
            Call SetSelectedEmailMessagesFlag("\Deleted", True, blnPermanently)
        End Sub

        ''' <summary>A disabled message keeps the disabled keyword on the server; the botflow passes it over.</summary>
        Public Sub DoCmd_DisableSelectedEmailMessages(ByVal blnDisable As Boolean)
            Call SetSelectedEmailMessagesFlag(CEmailAccount.DISABLED_KEYWORD, blnDisable)
            ' The menu check follows the state that was asked for; it is not read back from the
            ' server.
            RaiseEvent SetMenuItemCheck(mstrMENUKEY_EMAILMESSAGE_DISABLE, blnDisable)
        End Sub

        Public Sub DoCmd_ShowEmailMessageDetails()
            Dim objAccount As CEmailAccount = mobjEmailPanel.EmailAccountToDisplay
            Dim lstSelected As List(Of UInteger) = SelectedEmailMessages()
            ' With several messages selected, only the first ID in the list is shown.
            If objAccount Is Nothing OrElse lstSelected.Count = 0 Then Exit Sub
            Try
                Dim objMessage As MimeKit.MimeMessage = objAccount.GetMessage(lstSelected(0))
                Dim strDetails As String = String.Join(vbCrLf, {"From: " & objMessage.From.ToString, "To: " & objMessage.To.ToString,
                                                                "Date: " & objMessage.Date.LocalDateTime.ToString("g"), "Subject: " & objMessage.Subject,
                                                                "", If(objMessage.TextBody, String.Empty)})
                AskText(Me.FindForm(), "Email message", "Details:", strDetails, True)
            Catch ex As Exception
                RaiseEvent SessionError(ex.Message, "Email messages", 0, 0)
            End Try
        End Sub

        Private Sub mobjEmailPanel_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles mobjEmailPanel.CellMouseUp
            If e.Button <> MouseButtons.Right Then Exit Sub
            ' The menu's commands act on the view that has the focus: the right-click gives it.
            mobjEmailPanel.Focus()
            ' A right-click on a row that is not selected first makes it current, so the menu acts
            ' on it; a right-click inside the selection keeps a multi-selection. Column -1 becomes
            ' 0.
            If e.RowIndex >= 0 AndAlso Not mobjEmailPanel.Rows(e.RowIndex).Selected Then mobjEmailPanel.CurrentCell = mobjEmailPanel.Rows(e.RowIndex).Cells(Math.Max(0, e.ColumnIndex))
            ' Passing the current view (Emails) lets the main window pick the menu for the
            ' messages.
            RaiseEvent ShowContextMenu(Control.MousePosition, menmView)
        End Sub

        ''' <summary>The Disable menu item is checked when the selected message is disabled.</summary>
        Private Sub mobjEmailPanel_SelectionChanged(sender As Object, e As EventArgs) Handles mobjEmailPanel.SelectionChanged
            ' Skipped while the panel is filled, so filling does not move the menu check.
            If mblnFilling OrElse mobjEmailPanel.CurrentRow Is Nothing Then Exit Sub
            ' The Disable item is checked when the status text of the current row contains
            ' "disabled" (a case-sensitive match).
            RaiseEvent SetMenuItemCheck(mstrMENUKEY_EMAILMESSAGE_DISABLE, CStr(mobjEmailPanel.CurrentRow.Cells(4).Value).Contains("disabled"))
        End Sub

    End Class

    ''' <summary>The email panel of the items view: the inbox of the account it shows, one message a row (its unique ID first).</summary>
    Public Class CEmailPanel
        Inherits ucItemsGrid

        ''' <summary>
        ''' Set by FillEmailMessages, and cleared when the account it shows is deleted.
        ''' </summary>
        Public Property EmailAccountToDisplay As CEmailAccount

        Public Sub New()
            ' Hidden until RefreshView shows it for the Emails view. It is docked under the items
            ' grid at a fixed height of 200.
            Me.Name = "grdEmailMessages"
            Me.Dock = DockStyle.Bottom
            Me.Height = 200
            Me.Visible = False
        End Sub
    End Class

End Namespace
