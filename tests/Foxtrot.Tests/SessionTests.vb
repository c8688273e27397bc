Option Explicit On
Option Strict Off

Imports System.IO
Imports System.Windows.Forms
Imports GalvoTra
Imports Xunit

''' <summary>
''' Behind the licence check: the session started through the main window's own steps, its home
''' screen, a botflow made, saved, closed and opened again from the recent list, the user's
''' preferences and theme, and the diagnostics log.
''' </summary>
Public Class SessionTests

    <Fact>
    Public Sub SessionStartsAndTheHomeScreenListsRecentBotflows()
        Using h As New FoxtrotHarness
            Dim strOld As String = Path.Combine(h.Folder, "Invoices.fsp")
            File.WriteAllText(strOld, "")
            h.StartBehindLicence(Sub() h.Starter.Users.CurrentUser.FTOPrefs.FTO_AddRecentDoc(strOld, True))

            Assert.NotNull(h.Session)
            Assert.NotNull(h.Session.Project)
            Assert.Same(h.Starter.Users.CurrentUser, h.Session.CurrentUser)
            Assert.True(h.HomeScreen.Visible)
            Assert.Contains(strOld, h.HomeScreen.RecentProjects)
        End Using
    End Sub

    <Fact>
    Public Sub NewBotflowIsSavedClosedAndReopenedFromTheRecentList()
        Using h As New FoxtrotHarness
            h.StartBehindLicence()
            Dim strPath As String = Path.Combine(h.Folder, "Payroll.fsp")

            h.Invoke("DoCmd_NewProject")
            Assert.True(h.Session.Project.IsProjectOpen)
            Assert.True(h.Session.Project.IsVirginNew)
            Dim strTask As String = h.Session.Project.StartupTask.TaskName

            h.Session.Project.FullPath = strPath
            h.Invoke("DoCmd_SaveProject")
            Assert.True(File.Exists(strPath))
            Assert.False(h.Session.Project.IsVirginNew)

            h.Invoke("DoCmd_CloseProject")
            Assert.False(h.Session.Project.IsProjectOpen)

            h.HomeScreen.RefreshRecentList()
            Dim objItem As ListViewItem = h.HomeScreen.RecentList.Items.Cast(Of ListViewItem)().Single(Function(i) CStr(i.Tag) = strPath)
            objItem.Selected = True
            h.HomeScreen.OpenRecentProject(False)
            FoxtrotHarness.Pump(300)

            Assert.True(h.Session.Project.IsProjectOpen)
            Assert.Equal("Payroll", h.Session.Project.ProjectName)
            Assert.Equal(strPath, h.Session.Project.FullPath)
            Assert.True(h.Session.Project.TaskExists(strTask))
        End Using
    End Sub

    <Fact>
    Public Sub PreferencesAndThemeAreChangedAndKept()
        Dim strFolder As String
        Using h As New FoxtrotHarness
            strFolder = h.Folder
            h.StartBehindLicence()
            Dim intProfileID As Integer = h.Session.CurrentUser.ProfileID

            ' Preferences dialog: start with the last botflow.
            Using FoxtrotHarness.WhenShown(Of FOXControls.frmPreferences)(
                    Sub(f)
                        f.StartupViewCombo.SelectedItem = genmStartupView.LastDoc
                        CType(f.Controls.Find("btnOk", True)(0), Button).PerformClick()
                    End Sub)
                h.Invoke("DoCmd_ShowPreferencesForm")
            End Using

            ' Account panel, theme: dark.
            h.Invoke("ShowAccountPanel")
            h.Invoke("ShowThemePanel")
            h.Field(Of FOXControls.ucAccountSubPanel)("mobjThemePanel").Choose(genmAppThemes.Dark)
            Assert.Equal(genmAppThemes.Dark, h.Field(Of FOXThemes.CTheme)("mobjTheme").ThemeType)

            ' Kept: the user read again from the configuration database has them.
            Assert.True(h.Starter.Users.ReadUser(intProfileID))
            With h.Starter.Users.CurrentUser
                Assert.Equal(CInt(genmStartupView.LastDoc), CInt(.FTOPrefVal(genmFTO.Startup_View_Mode)))
                Assert.Equal(CInt(genmAppThemes.Dark), CInt(.FTOPrefVal(genmFTO.Current_Theme)))
            End With
        End Using
    End Sub

    <Fact>
    Public Sub DiagnosticsLogIsStartedLoggedStoppedAndSaved()
        Using h As New FoxtrotHarness
            h.StartBehindLicence()
            Dim strLog As String = Path.Combine(h.Folder, "diag.txt")
            Dim objDiag As EvlaRo.CDiag = h.Field(Of EvlaRo.CDiag)("mobjDiag")

            h.Invoke("DoCmd_DiagStartLog")
            Assert.True(objDiag.IsTraceOn)
            objDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "an item of the test")

            ' Stop shows the log viewer; its Save writes the log.
            Dim blnSaved As Boolean
            Using FoxtrotHarness.WhenShown(Of FOXControls.frmDiag_LogViewer)(Sub(f) blnSaved = f.SaveLog(strLog))
                h.Invoke("DoCmd_DiagStopLog")
            End Using
            Assert.False(objDiag.IsTraceOn)
            Assert.True(blnSaved)
            Assert.Contains("an item of the test", File.ReadAllText(strLog))
        End Using
    End Sub

End Class
