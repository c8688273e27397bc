' Tests the botflow's credentials through the items view's right-click menu and through saving and
' reopening the botflow. ShowCredentials switches the view, and MenuClick focuses the grid and
' clicks an entry. AddCredential answers the dialog that Add opens, and AnswerYes answers a
' question box from a timer. MenuClick and AnswerYes are Friend because ButtonsTests reuses them.
' The first test adds, locks, saves, closes, reopens and reports; the second checks refused names,
' Unlock's password prompt and Delete's question.
Option Explicit On
Option Strict Off

Imports System.IO
Imports System.Windows.Forms
Imports GalvoTra
Imports Xunit

''' <summary>
''' The botflow's credentials through the items view's own right-click menu (Add, Edit, Lock,
''' Unlock, Delete), saved with the botflow, reopened and listed by Reports > Credentials.
''' </summary>
Public Class CredentialsTests

    ''' <summary>Shows the credentials in the items view as the project bar does, with the focus in the view.</summary>
    Private Shared Sub ShowCredentials(ByVal objFixture As BuilderFixture)
        ' Selecting the entry in the bar's list switches views as a user does. The pump lets the
        ' switch finish before the assertion.
        Dim objBar As FOXControls.ucProjectBar = objFixture.Member(Of FOXControls.ucProjectBar)("ucProjectBar1")
        DirectCast(objBar.Controls.Find("lstViews", True)(0), ListBox).SelectedItem = genmViewCenterView.Credentials
        FoxtrotHarness.Pump(100)
        Assert.Equal(genmViewCenterView.Credentials, objFixture.ItemsView.CurrentView)
    End Sub

    ''' <summary>An item of the view's right-click menu (the right-click puts the focus in the view); the message boxes shown are returned.</summary>
    Friend Shared Function MenuClick(ByVal objFixture As BuilderFixture, ByVal strKey As String) As List(Of String)
        ' Menu entries act on the focused view, so focus goes to the grid before the click.
        objFixture.ItemsView.Grid.Focus()
        Return objFixture.Harness.Click(strKey)
    End Function

    ''' <summary>Right-click menu Add: fills the credential dialog and presses OK (Cancel when it stays open); the message boxes shown are returned.</summary>
    Private Shared Function AddCredential(ByVal objFixture As BuilderFixture, ByVal ParamArray aryFields() As String) As List(Of String)
        ' The driver exists before the click that opens the dialog, so the dialog is answered when
        ' it appears.
        Using objDriver As New DialogDriver(Of FOXControls.frmCredential)(
                Sub(f)
                    ' The fields go by position: name, user name, then password.
                    DialogDriver(Of FOXControls.frmCredential).SetText(f, "txtName", aryFields(0))
                    DialogDriver(Of FOXControls.frmCredential).SetText(f, "txtUserName", aryFields(1))
                    DialogDriver(Of FOXControls.frmCredential).SetText(f, "txtPassword", aryFields(2))
                    DialogDriver(Of FOXControls.frmCredential).Click(f, "btnOK")
                End Sub,
                Sub(f) DialogDriver(Of FOXControls.frmCredential).Click(f, "btnCancel"))
            Dim lstCaptions As List(Of String) = MenuClick(objFixture, "mnuPopupPasswordsAdd")
            ' The click's own captions come first, then those the driver collected.
            Return lstCaptions.Concat(objDriver.MessageCaptions).ToList()
        End Using
    End Function

    ''' <summary>Answers Yes to the next question box, as a user does.</summary>
    Friend Shared Function AnswerYes() As Timer
        ' The timer polls every 100 ms, presses Yes on the first visible message box, then stops.
        ' The caller may keep or dispose the returned timer.
        Dim objTimer As New Timer With {.Interval = 100}
        AddHandler objTimer.Tick, Sub(s, e)
                                      Dim objBox As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().FullName.Contains("MessageBox"))
                                      ' If no box is showing yet, the tick does nothing and the
                                      ' timer keeps polling.
                                      If objBox Is Nothing Then Exit Sub
                                      objTimer.Stop()
                                      ' The mnemonic ampersand is stripped so "&Yes" matches the
                                      ' button text.
                                      objBox.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick()
                                  End Sub
        objTimer.Start()
        Return objTimer
    End Function

    Private Shared Function Cell(ByVal objFixture As BuilderFixture, ByVal intRow As Integer, ByVal intColumn As Integer) As String
        ' Row and column here are 0-based grid indexes, unlike ActiveRow.
        Return CStr(objFixture.ItemsView.Grid.Rows(intRow).Cells(intColumn).Value)
    End Function

    <Fact>
    Public Sub TwoCredentialsAddedOneLocked_AreSavedWithTheBotflowReopenedAndReported()
        Dim strFolder As String = BuilderFixture.TempFolder()
        Dim strPath As String = Path.Combine(strFolder, "Signin.fsp")
        Using objFixture As New BuilderFixture
            With objFixture
                ShowCredentials(objFixture)
                Assert.Empty(AddCredential(objFixture, "Bank", "teller", "S3cret!"))
                Assert.Empty(AddCredential(objFixture, "Mail", "clerk", "Letters#2"))
                Assert.Equal({"Bank", "Mail"}, .Session.Project.Credentials.Cast(Of JalriRel.CCredential)().Select(Function(c) c.Name))
                ' The password is shown masked and kept encrypted.
                Assert.Equal("********", Cell(objFixture, 0, 2))
                ' The mask is eight characters for the seven-character "S3cret!", so it does not
                ' follow the password's length. Credentials is 1-based, so item 1 is Bank, the
                ' first added.
                Dim objBank As JalriRel.CCredential = .Session.Project.Credentials(1)
                ' The stored form differs from the typed text, while Password gives back the
                ' original.
                Assert.NotEqual("S3cret!", objBank.EncryptedPassword)
                Assert.Equal("S3cret!", objBank.Password)

                .ItemsView.Grid.ActiveRow = 1
                Assert.Empty(MenuClick(objFixture, "mnuPopupCredentialsLock"))
                Assert.Equal("Locked", Cell(objFixture, 0, 3))
                ' Locking also blanks the user name column.
                Assert.Equal("", Cell(objFixture, 0, 1))
                ' A locked credential offers Unlock, not Lock.
                Assert.False(.Harness.ToolbarItem("mnuPopupCredentialsLock").Available)
                Assert.True(.Harness.ToolbarItem("mnuPopupCredentialsUnlock").Available)

                ' The timer answers the save dialog with strPath and is disposed when the Using
                ' block ends.
                Using objDialog As Timer = FoxtrotHarness.WhenFileDialogShown(strPath)
                    Assert.Empty(.Harness.Click("mnuProjectSaveAs"))
                End Using
                Assert.Empty(.Harness.Click("mnuProjectCloseProject"))
                ' Closing empties the credentials, so the values below can only come from the
                ' file.
                Assert.Equal(0, .Session.Project.Credentials.Count)
                Using objDialog As Timer = FoxtrotHarness.WhenFileDialogShown(strPath)
                    Assert.Empty(.Harness.Click("mnuProjectOpenProject"))
                End Using
                ShowCredentials(objFixture)
                Assert.Equal({"Bank", "Mail"}, .Session.Project.Credentials.Cast(Of JalriRel.CCredential)().Select(Function(c) c.Name))
                Assert.Equal("Locked", Cell(objFixture, 0, 3))
                ' Credentials(2) is Mail, which is unlocked, so its user name and password read
                ' back as typed.
                Assert.Equal({"clerk", "Letters#2"}, {.Session.Project.Credentials(2).UserName, .Session.Project.Credentials(2).Password})

                ' Reports > Credentials lists them.
                Dim strReport As String = Nothing
                ' The handler reads the report window's text and closes it, so the click below
                ' returns.
                Using WindowTests.WhenTitled("Credential Report", Sub(f)
                                                                       strReport = FoxtrotHarness.AllText(f)
                                                                       f.Close()
                                                                   End Sub)
                    .Harness.Click("mnuReportsPasswords")
                End Using
                ' Bank keeps its lock from the file, while Mail was never locked.
                Assert.Contains("Bank (locked)", strReport)
                Assert.Contains("Mail (unlocked)", strReport)
            End With
        End Using
        Directory.Delete(strFolder, True)
    End Sub

    <Fact>
    Public Sub EmptyOrTakenName_GetsTheDialogsMessage_UnlockNeedsTheUsersPassword()
        Using objFixture As New BuilderFixture
            With objFixture
                ShowCredentials(objFixture)
                ' An empty name gets one box captioned "Credential" and nothing is added.
                Assert.Equal({"Credential"}, AddCredential(objFixture, "", "teller", "x"))
                Assert.Equal(0, .Session.Project.Credentials.Count)
                Assert.Empty(AddCredential(objFixture, "Bank", "teller", "S3cret!"))
                ' Names are compared without regard to case, so "bank" clashes with "Bank".
                Assert.Equal({"Credential"}, AddCredential(objFixture, "bank", "other", "y"))
                Assert.Equal(1, .Session.Project.Credentials.Count)

                .ItemsView.Grid.ActiveRow = 1
                MenuClick(objFixture, "mnuPopupCredentialsLock")
                ' A wrong password leaves the credential locked, while "Builder#1" unlocks it. So
                ' Unlocked is expected only on the second pass.
                For Each strPassword As String In {"wrong", "Builder#1"}
                    ' A new driver on each pass fills the password prompt's single field and
                    ' presses OK.
                    Using objDriver As New DialogDriver(Of FOXControls.frmAskFields)(
                            Sub(f)
                                DialogDriver(Of FOXControls.frmAskFields).SetText(f, "txtField1", strPassword)
                                DialogDriver(Of FOXControls.frmAskFields).Click(f, "btnOK")
                            End Sub)
                        MenuClick(objFixture, "mnuPopupCredentialsUnlock")
                    End Using
                    Assert.Equal(strPassword <> "wrong", .Session.Project.Credentials(1).Unlocked)
                Next

                ' Delete asks first.
                AnswerYes()
                MenuClick(objFixture, "mnuPopupPasswordsDelete")
                Assert.Equal(0, .Session.Project.Credentials.Count)
            End With
        End Using
    End Sub

End Class
