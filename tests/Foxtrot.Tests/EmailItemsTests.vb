Option Explicit On

Imports System.Windows.Forms
Imports GalvoTra
Imports Xunit

''' <summary>
''' Email accounts and their inbox's messages through the items view's own right-click menus
''' (Email accounts in the project bar), behind the licence: the accounts send the Email action's
''' mail to a real SMTP server, and their inbox is on a real IMAP server (dovecot).
''' </summary>
Public Class EmailItemsTests

    Private Shared Sub ShowEmailView(ByVal objFixture As BuilderFixture)
        objFixture.SelectView(genmViewCenterView.Emails)
        objFixture.ItemsView.Focus()
    End Sub

    ''' <summary>Clicks a row of a grid of the items view, as a user does before the right-click.</summary>
    Private Shared Sub SelectRow(ByVal objGrid As FOXControls.ucItemsGrid, ByVal intRow As Integer)
        objGrid.Focus()
        objGrid.ActiveRow = intRow
    End Sub

    ''' <summary>A right-click on a message through the list's own mouse handling (the right button down and up), the focus in the views' list first.</summary>
    Private Shared Sub RightClickMessage(ByVal objFixture As BuilderFixture, ByVal strSubject As String)
        Dim objMessages As FOXControls.ucItemsGrid = objFixture.ItemsView.EmailPanel
        objFixture.Member(Of Control)("ucProjectBar1").Controls.Find("lstViews", True)(0).Focus()
        Dim pntAt As Drawing.Point = objMessages.GetCellDisplayRectangle(2, objMessages.GetRowIndexByCellText(strSubject, 3) - 1, False).Location + New Drawing.Size(5, 5)
        objFixture.RightClick(objMessages, pntAt, "mnuPopupEmailMessage")
    End Sub

    ''' <summary>Fills the account dialog (name, address, SMTP server and port, IMAP server and port, user, password) and presses OK.</summary>
    Private Shared Function FillAccount(ByVal ParamArray aryValues() As String) As Action(Of FOXControls.frmAskFields)
        Return Sub(f)
                   For intIndex As Integer = 0 To aryValues.Length - 1
                       DialogDriver(Of FOXControls.frmAskFields).SetText(f, "txtField" & CStr(intIndex + 1), aryValues(intIndex))
                   Next
                   DialogDriver(Of FOXControls.frmAskFields).Click(f, "btnOK")
               End Sub
    End Function

    ''' <summary>Adds an account through the items view's Add.</summary>
    Private Shared Sub AddAccount(ByVal objFixture As BuilderFixture, ByVal ParamArray aryValues() As String)
        Using objDriver As New DialogDriver(Of FOXControls.frmAskFields)(FillAccount(aryValues))
            Assert.Empty(objFixture.Harness.Click("mnuPopupEmailAccountAdd"))
        End Using
    End Sub

    ''' <summary>The text a menu item's dialog (frmAskText) shows.</summary>
    Private Shared Function ShownText(ByVal objFixture As BuilderFixture, ByVal strKey As String) As String
        Dim strText As String = Nothing
        Using objDriver As New DialogDriver(Of FOXControls.frmAskText)(Sub(f)
                                                                                 strText = f.Controls("txtValue").Text
                                                                                 DialogDriver(Of FOXControls.frmAskText).Click(f, "btnOK")
                                                                             End Sub)
            Assert.Empty(objFixture.Harness.Click(strKey))
        End Using
        Return strText
    End Function

    <Fact>
    Public Sub EmailAccounts_AddEditDetailsDelete_TheEmailActionSendsThroughTheSendersAccount()
        Dim strFolder As String = BuilderFixture.TempFolder()
        Using objServer As New SmtpServer(strFolder), objFixture As New BuilderFixture
            With objFixture
                ShowEmailView(objFixture)
                ' A name is needed: the dialog says so and comes back.
                Using objDriver As New DialogDriver(Of FOXControls.frmAskFields)(FillAccount(""), FillAccount("Reports", "bot@example.test", objServer.Host, CStr(objServer.Port)))
                    Dim lstCaptions As List(Of String) = .Harness.Click("mnuPopupEmailAccountAdd")
                    Assert.Equal({"Email accounts"}, lstCaptions.Concat(objDriver.MessageCaptions))
                End Using
                Assert.Equal(1, .Session.EmailAccounts.Count)
                Assert.Equal("A", .ItemsView.Grid.Rows(0).Cells(0).Value)
                Assert.Same(.Session.EmailAccounts, .Session.Project.EmailAccounts)

                ' The botflow has no server of its own: the account of the sender sends the mail.
                .Insert(0, BuilderFixture.NewActions(genmAction.actEmail, "FROM", "bot@example.test", "TO", "ops@example.test", "SUBJECT", "Daily", "MESSAGE", "Done."))
                .Play()
                Assert.Equal("", .Session.Run.LastError)
                Assert.Contains("Subject: Daily", objServer.Mails().Single())

                ShowEmailView(objFixture)
                SelectRow(.ItemsView.Grid, 1)
                Using objDriver As New DialogDriver(Of FOXControls.frmAskFields)(Sub(f)
                                                                                   DialogDriver(Of FOXControls.frmAskFields).SetText(f, "txtField1", "Daily reports")
                                                                                   DialogDriver(Of FOXControls.frmAskFields).SetText(f, "txtField8", "pw")
                                                                                   DialogDriver(Of FOXControls.frmAskFields).Click(f, "btnOK")
                                                                               End Sub)
                    Assert.Empty(.Harness.Click("mnuPopupEmailAccountEdit"))
                End Using
                Assert.Equal("Daily reports", .ItemsView.Grid.Rows(0).Cells(1).Value)

                .Session.Diag.DiagToolsMode = genmDiagToolsMode.AdminAdvanced
                SelectRow(.ItemsView.Grid, 1)
                Dim strDetails As String = ShownText(objFixture, "mnuPopupEmailAccountDetails")
                Assert.Contains("Sender: bot@example.test", strDetails)
                Assert.Contains("SMTP server: " & objServer.Host & ", port " & CStr(objServer.Port), strDetails)
                Assert.Contains("Password: **", strDetails)

                ' Delete asks first; Yes deletes.
                Dim objYes As New Timer With {.Interval = 50}
                AddHandler objYes.Tick, Sub(s, e)
                                            Dim objBox As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm")
                                            If objBox Is Nothing Then Exit Sub
                                            objYes.Stop()
                                            objBox.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick()
                                        End Sub
                SelectRow(.ItemsView.Grid, 1)
                objYes.Start()
                .Harness.ToolbarItem("mnuPopupEmailAccountDelete").PerformClick()
                objYes.Dispose()
                Assert.Equal(0, .Session.EmailAccounts.Count)
                Assert.Equal(0, .ItemsView.Grid.Rows.Count)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub EmailMessages_TheInboxOnTheMailServer_MarkReadDeleteDisableDetails()
        Using objImap As New ImapServer(BuilderFixture.TempFolder()), objFixture As New BuilderFixture
            objImap.Deliver("ops@example.test", "First", "Hello one")
            objImap.Deliver("boss@example.test", "Second", "Hello two")
            With objFixture
                ShowEmailView(objFixture)
                AddAccount(objFixture, "Inbox", ImapServer.User, "", "25", objImap.Host, CStr(objImap.Port), ImapServer.User, ImapServer.Password)
                SelectRow(.ItemsView.Grid, 1)
                Dim objMessages As FOXControls.ucItemsGrid = .ItemsView.EmailPanel
                Assert.True(objMessages.Visible)
                ' The server's order is its own: the messages are found by their subject.
                Dim StatusOf As Func(Of String, String) = Function(strSubject) CStr(objMessages.Rows(objMessages.GetRowIndexByCellText(strSubject, 3) - 1).Cells(4).Value)
                Dim SelectMessage As Action(Of String) = Sub(strSubject) SelectRow(objMessages, objMessages.GetRowIndexByCellText(strSubject, 3))
                Assert.Equal(2, objMessages.Rows.Count)
                Assert.Equal({"Unread", "Unread"}, {StatusOf("First"), StatusOf("Second")})

                ' Right-clicked with the focus elsewhere (the views' list) and the other message current, a message's menu acts on it.
                SelectMessage("Second")
                RightClickMessage(objFixture, "First")
                Assert.Empty(.Harness.Click("mnuPopupEmailMessageMarkRead"))
                RightClickMessage(objFixture, "Second")
                Assert.Empty(.Harness.Click("mnuPopupEmailMessageDelete"))
                ' The server lists both: one read, one deleted.
                Assert.Equal({"Read", "Unread, deleted"}, {StatusOf("First"), StatusOf("Second")})
                Assert.Equal("S", objImap.Flags()("First"))
                Assert.Equal("T", objImap.Flags()("Second"))

                ' Disable toggles with the menu item's check.
                SelectMessage("First")
                Assert.Empty(.Harness.Click("mnuPopupEmailMessageDisable"))
                Assert.Equal("Read, disabled", StatusOf("First"))
                Assert.True(DirectCast(.Harness.ToolbarItem("mnuPopupEmailMessageDisable"), ToolStripMenuItem).Checked)
                SelectMessage("First")
                Assert.Empty(.Harness.Click("mnuPopupEmailMessageDisable"))
                Assert.Equal("Read", StatusOf("First"))

                .Session.Diag.DiagToolsMode = genmDiagToolsMode.AdminAdvanced
                SelectMessage("First")
                Dim strDetails As String = ShownText(objFixture, "mnuPopupEmailMessageDetails")
                Assert.Contains("Subject: First", strDetails)
                Assert.Contains("Hello one", strDetails)

                ' Deleted for good, the message leaves the server.
                SelectMessage("Second")
                Assert.Empty(.Harness.Click("mnuHotkeysPermanentlyDeleteEmailMessage"))
                Assert.Equal({"First"}, objMessages.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value)))
                Assert.Equal({"First"}, objImap.Flags().Keys)
            End With
        End Using
    End Sub

End Class
