' Drives the main window through a harness and a builder fixture, reaching private members by
' reflection and by field name, and checks what the diagnostics toolbar, the account panel,
' Preferences, the Reports menu and the search bar leave behind. Small shared helpers do the
' driving. PressKeys and ClickLabel call the protected ProcessCmdKey and OnClick and then pump
' messages. WhenTitled and ErrorLines wrap an action that opens a modal form or writes error
' lines. CopyFolder carries a harness's configuration folder into a new FoxtrotHarness, so that
' the restart tests can read stored choices back.
Option Explicit On
Option Strict Off

Imports System.IO
Imports System.Windows.Forms
Imports GalvoTra
Imports Xunit

''' <summary>
''' The main window's own tools behind the licence: the diagnostics toolbar (Ctrl+Alt+Shift+D) and
''' its log, stack, loop trackers and history; the experience level, theme and language chosen in
''' the account panel or Preferences; Reports > Credentials; the search bar.
''' </summary>
Public Class WindowTests

    ''' <summary>A key as the window takes it (its ProcessCmdKey).</summary>
    Private Shared Sub PressKeys(ByVal objHarness As FoxtrotHarness, ByVal venmKeys As Keys)
        ' ProcessCmdKey is protected on Form, so reflection calls it with an empty Message, and
        ' the key takes the window's own shortcut path.
        GetType(Form).GetMethod("ProcessCmdKey", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(objHarness.Form, New Object() {New Message(), venmKeys})
        FoxtrotHarness.Pump(100)
    End Sub

    ''' <summary>Runs objAction on the first shown form titled strTitle while a modal loop runs (a common dialog, a report).</summary>
    Friend Shared Function WhenTitled(ByVal strTitle As String, ByVal objAction As Action(Of Form)) As Timer
        ' A Windows Forms Timer ticks through the UI thread's message loop, so it still fires
        ' while a modal dialog's loop holds the caller; every 100 ms it looks for the form.
        Dim objTimer As New Timer With {.Interval = 100}
        AddHandler objTimer.Tick, Sub(s, e)
                                      ' Only a visible form whose title equals strTitle exactly
                                      ' matches; with several matches, the first in OpenForms
                                      ' wins.
                                      Dim objForm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Text = strTitle)
                                      If objForm Is Nothing Then Exit Sub
                                      ' Stopping before objAction runs means the action runs once,
                                      ' even if it pumps messages or the form is slow to close.
                                      objTimer.Stop()
                                      objAction(objForm)
                                  End Sub
        objTimer.Start()
        ' The caller disposes the timer with Using; if no form with that title ever shows, the
        ' timer keeps ticking until then.
        Return objTimer
    End Function

    Private Shared Function RowsText(ByVal objForm As FOXControls.frmDiag_Base) As String
        ' Gives one line per row, joined by line feeds, with each row's sub items joined by " | ";
        ' a row of cells 1, Main and 2 reads "1 | Main | 2".
        Return String.Join(vbLf, objForm.Rows.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join(" | ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(x) x.Text))))
    End Function

    Private Shared Function OpenDiagWindow(Of T As FOXControls.frmDiag_Base)() As T
        ' Single throws when no window of type T is open or more than one is, so a menu that
        ' opened nothing, or a duplicate, fails the test.
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    ''' <summary>Clicks a label of the account panel or its sub panels as a user does (the pointer on it, its Click handler).</summary>
    Private Shared Sub ClickLabel(ByVal objParent As Control, ByVal strName As String)
        ' Find searches every nested control; Single makes a missing or duplicated name fail.
        Dim objLabel As Control = objParent.Controls.Find(strName, True).Single()
        ' The pointer goes to the label's centre first, so the handler sees it where a user's
        ' click would leave it.
        Cursor.Position = objLabel.PointToScreen(New Drawing.Point(objLabel.Width \ 2, objLabel.Height \ 2))
        ' OnClick is protected on Control and is called by reflection, which raises the label's
        ' Click handlers.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(objLabel, New Object() {EventArgs.Empty})
        FoxtrotHarness.Pump(100)
    End Sub

    ''' <summary>Account (main toolbar) > a sub menu of the account panel, which opens its sub panel.</summary>
    Private Shared Function OpenAccountSubPanel(ByVal h As FoxtrotHarness, ByVal venmMenu As genmAccountPanelMenuType, ByVal strPanel As String) As FOXControls.ucAccountSubPanel
        ' The field is Nothing while the account panel is closed. Account is clicked only then,
        ' because a second Account click closes the panel, as the language test shows.
        If h.Field(Of Control)("mobjAccountPanel") Is Nothing Then h.Click("mnuAccount")
        ' The label is named "mnu" plus the enum member's name; ExperienceLevel gives
        ' mnuExperienceLevel.
        ClickLabel(h.Field(Of Control)("mobjAccountPanel"), "mnu" & venmMenu.ToString())
        ' The sub panel is read from the window's field after the click, and it is Nothing if the
        ' click opened none.
        Return h.Field(Of FOXControls.ucAccountSubPanel)(strPanel)
    End Function

    ''' <summary>Runs objAction with the program's error lines (modDiag.MyPrintErr) caught; returns them.</summary>
    Friend Shared Function ErrorLines(ByVal objAction As Action) As String
        Dim objErrors As New StringWriter
        Dim objOldError As TextWriter = Console.Error
        ' Console.Error is swapped for a StringWriter while objAction runs, so the lines it writes
        ' there are caught.
        Console.SetError(objErrors)
        Try
            objAction()
        Finally
            ' Finally puts the old writer back even when the action throws, so later code writes
            ' to the real error stream again.
            Console.SetError(objOldError)
        End Try
        Return objErrors.ToString()
    End Function

    <Fact>
    Public Sub DiagnosticsToolbar_CtrlAltShiftD_ItsLogToFileStackLoopTrackersAndHistoryShowTheRun()
        Dim strLog As String = Path.Combine(BuilderFixture.TempFolder(), "trace.txt")
        Using objFixture As New BuilderFixture
            With objFixture
                Dim h As FoxtrotHarness = .Harness
                Dim tbrDiag As Control = h.Field(Of Control)("tbrDiag")
                Dim objDiag As EvlaRo.CDiag = h.Field(Of EvlaRo.CDiag)("mobjDiag")
                ' The diagnostics toolbar starts hidden; the key combination sent through
                ' ProcessCmdKey shows it.
                Assert.False(tbrDiag.Visible)
                PressKeys(h, Keys.Control Or Keys.Alt Or Keys.Shift Or Keys.D)
                Assert.True(tbrDiag.Visible)

                ' Log > Start (to file): the save dialog takes the file, a message names it.
                Using WhenTitled("Save Log As", Sub(f)
                                                    ' The path goes into the first combo box that takes
                                                    ' typed text; drop-down-list combos are passed over.
                                                    f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = strLog
                                                    f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save").PerformClick()
                                                End Sub)
                    ' WhenTitled runs before the click because the click blocks in the dialog's
                    ' modal loop until Save closes it; the result is compared with a one-element
                    ' array.
                    Assert.Equal({"Diagnostics"}, h.Click("mnuLogStartToFile", "tbrDiag"))
                End Using
                Assert.True(objDiag.IsTraceOn)

                ' A loop of three, halted by a breakpoint in its second pass.
                .AddVariable("Count", "0")
                .Insert(1, BuilderFixture.NewActions(genmAction.actLoop, "LOOPENDVALUE", "3"))
                .Insert(1, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "Count", "VALUE", "[%Count]+1"))
                .TaskEditor.ActiveAction = 2
                ' The breakpoint goes on action 2, the position the stack row reports later.
                .TaskEditor.DoCmd_ToggleBreakpoint()
                .Play()
                ' The second Play resumes the run after the first stop, so the run pauses again at
                ' the breakpoint, in the loop's second pass.
                .Play()
                Assert.Equal(genmRunState.genmRunState_Pause, .Session.Run.RunState)

                ' Tools > Stack, Loop Trackers, History.
                h.Click("mnuToolsStack", "tbrDiag")
                h.Click("mnuToolsLoopTrackers", "tbrDiag")
                ' The start's own history line (its Shown step, which the harness leaves out).
                h.Starter.HistoryLogger.LogHistory(genmHistoryEventID.System_App_Start, "", "", "", "Foxtrot.exe")
                ' The history line is logged by hand before History opens, so the window has it to
                ' list.
                h.Click("mnuToolsHistory", "tbrDiag")
                ' The longer wait lets the windows opened by the three clicks finish showing
                ' before OpenDiagWindow looks for each one.
                FoxtrotHarness.Pump(300)
                Dim frmStack As FOXControls.frmDiag_Stack = OpenDiagWindow(Of FOXControls.frmDiag_Stack)()
                Assert.Equal("Diagnostics - Run Stack", frmStack.Text)
                ' The row ends with 2, the action that holds the breakpoint.
                Assert.Equal("1 | " & .MainTask.TaskName & " | 2", RowsText(frmStack))
                Assert.Equal("1 | 2 | 3 | 1", RowsText(OpenDiagWindow(Of FOXControls.frmDiag_LoopTrackers)()))
                Assert.Contains("Application started | Path: Foxtrot.exe", RowsText(OpenDiagWindow(Of FOXControls.frmDiag_History)()))
                ' Technology > Internet Explorer > View: its title names the view.
                h.Click("mnuTechnology_IE_ViewIEs", "tbrDiag")
                Assert.Equal("Diagnostics - Browsers", OpenDiagWindow(Of FOXControls.frmDiag_View)().Text)
                ' ToList copies the windows first, because closing a form while OpenForms is
                ' enumerated changes that collection.
                For Each objWindow As Form In Application.OpenForms.OfType(Of FOXControls.frmDiag_Base)().ToList()
                    objWindow.Close()
                Next

                ' Log > Stop: the log viewer shows the run (its header written without an error), and the file holds it.
                Dim strViewer As String = ""
                ' ErrorLines wraps the whole Stop, so error lines written while the viewer is
                ' built are caught; WhenShown reads the viewer's rows before its Using ends.
                Dim strErrors As String = ErrorLines(Sub()
                                                         Using FoxtrotHarness.WhenShown(Of FOXControls.frmDiag_LogViewer)(Sub(f) strViewer = RowsText(f))
                                                             h.Click("mnuLogStop", "tbrDiag")
                                                         End Using
                                                     End Sub)
                Assert.False(objDiag.IsTraceOn)
                Assert.DoesNotContain("Error", strErrors)
                Assert.Contains("AddLoopTracker", strViewer)
                ' The trace file at strLog holds the same loop tracker entry as the viewer.
                Assert.Contains("AddLoopTracker", File.ReadAllText(strLog))

                ' The key again: the start and close buttons only; Close hides the toolbar.
                PressKeys(h, Keys.Control Or Keys.Alt Or Keys.Shift Or Keys.D)
                Assert.True(tbrDiag.Visible)
                ' Available is checked rather than Visible, because Available is the item's own
                ' setting and does not depend on whether the strip is shown.
                Assert.False(h.ToolbarItem("mnuTools", "tbrDiag").Available)
                h.Click("CLOSE", "tbrDiag")
                Assert.False(tbrDiag.Visible)
            End With
        End Using
    End Sub

    ''' <summary>A copy of the harness's folder (its configuration files), for the next start.</summary>
    Private Shared Function CopyFolder(ByVal strFolder As String) As String
        ' A fresh GUID-named folder, so that copies never collide.
        Dim strCopy As String = Path.Combine(Path.GetTempPath(), "FoxtrotTests_" & Guid.NewGuid().ToString("N"))
        For Each strFile As String In Directory.GetFiles(strFolder, "*", SearchOption.AllDirectories)
            ' The relative part is the file's path less strFolder, with its leading separator
            ' trimmed: folder /tmp/a and file /tmp/a/cfg/x.txt give cfg/x.txt.
            Dim strTarget As String = Path.Combine(strCopy, strFile.Substring(strFolder.Length).TrimStart(Path.DirectorySeparatorChar))
            Directory.CreateDirectory(Path.GetDirectoryName(strTarget))
            ' The target tree is new, so File.Copy without overwrite meets no existing file.
            File.Copy(strFile, strTarget)
        Next
        Return strCopy
    End Function

    ''' <summary>Each level chosen in the account panel (which names the user's access level) reads back after a restart; one chosen in Preferences applies at once.</summary>
    <Fact>
    Public Sub ExperienceLevels_EachChosenInTheAccountPanel_ReadsBackAsChosenAfterARestart()
        ' While strFolder is Nothing the first harness starts on its own folder; each later pass
        ' starts from the copy made by the pass before.
        Dim strFolder As String = Nothing
        Dim strChosen As String = Nothing
        ' The final Nothing is the pass that picks the level in Preferences instead of the account
        ' panel.
        For Each strLevel As String In {"Beginner", "Intermediate", "Advanced", Nothing}
            Using h As New FoxtrotHarness(strFolder)
                h.StartBehindLicence()
                ' strChosen is Nothing only on the first pass, before any level has been picked.
                If strChosen IsNot Nothing Then
                    ' Edit > Lock is for the levels above Beginner.
                    Assert.Equal(strChosen <> "Beginner", h.ToolbarItem("mnuEditLock").Available)
                End If
                Dim objPanel As FOXControls.ucAccountSubPanel = OpenAccountSubPanel(h, genmAccountPanelMenuType.ExperienceLevel, "mobjExperienceLevelPanel")
                ' Each option's text starts with a two-character mark, such as "✓ " on the chosen
                ' one; Substring(2) removes it.
                Assert.Equal({"Beginner", "Intermediate", "Advanced"}, objPanel.Controls.Cast(Of Control)().Select(Function(c) c.Text.Substring(2).Trim()).ToArray())
                If strChosen IsNot Nothing Then Assert.Equal("✓ " & strChosen, objPanel.Controls("opt" & strChosen).Text)
                ' The access label reads Full Access whichever level is chosen.
                Assert.Equal("Full Access", h.Field(Of Control)("mobjAccountPanel").Controls("lblAccess").Text)
                If strLevel Is Nothing Then
                    ' The driver is created before the click that opens Preferences, so it is
                    ' ready to act on the modal dialog when it shows.
                    Using objDriver As New DialogDriver(Of FOXControls.frmPreferences)(
                            Sub(f)
                                f.ExperienceLevelCombo.SelectedItem = genmExperienceLevel.Beginner
                                DialogDriver(Of FOXControls.frmPreferences).Click(f, "btnOk")
                            End Sub)
                        ClickLabel(h.Field(Of Control)("mobjAccountPanel"), "lnkPreferences")
                    End Using
                    ' Beginner picked in Preferences removes Edit > Lock at once, with no restart;
                    ' this is the last pass, so the loop ends.
                    Assert.False(h.ToolbarItem("mnuEditLock").Available)
                    Exit For
                End If
                ClickLabel(objPanel, "opt" & strLevel)
                strChosen = strLevel
                ' The folder is copied while the harness is still open, after the click, so the
                ' next start reads the level just picked.
                strFolder = CopyFolder(h.Folder)
            End Using
        Next
    End Sub

    ''' <summary>
    ''' One harness picks Dark in Preferences, copies its folder, and then picks Light in the
    ''' account panel. A second harness started on the copy must come up Dark, because the copy was
    ''' taken before Light was picked.
    ''' </summary>
    <Fact>
    Public Sub Theme_ChosenInPreferencesOrTheAccountPanel_ColoursTheToolbarsAndHomeScreenAtOnce_AndAfterARestart()
        Dim strFolder As String = Nothing
        Using h As New FoxtrotHarness
            h.StartBehindLicence()
            Dim objTheme As FOXThemes.CTheme = h.Field(Of FOXThemes.CTheme)("mobjTheme")
            ' The colour is checked on the first ToolStrip inside the main toolbar control.
            Dim objStrip As ToolStrip = h.Field(Of Control)("tbrMain").Controls.OfType(Of ToolStrip)().First()

            Dim strShown As String = Nothing
            Using objDriver As New DialogDriver(Of FOXControls.frmPreferences)(
                    Sub(f)
                        f.ThemeCombo.SelectedItem = genmAppThemes.Dark
                        ' The combo's text is read inside the driver, while the dialog is still
                        ' open.
                        strShown = f.ThemeCombo.Text
                        DialogDriver(Of FOXControls.frmPreferences).Click(f, "btnOk")
                    End Sub)
                ' Account opens the panel first, because Preferences is reached through the
                ' panel's link.
                h.Click("mnuAccount")
                ClickLabel(h.Field(Of Control)("mobjAccountPanel"), "lnkPreferences")
            End Using
            Assert.Equal("Dark", strShown)
            Assert.Equal(genmAppThemes.Dark, objTheme.ThemeType)
            Assert.Equal(objTheme.HeaderBackcolor, objStrip.BackColor)
            Assert.Equal(objTheme.SecondaryHeaderBackcolor, h.HomeScreen.BackColor)
            strFolder = CopyFolder(h.Folder)

            ' The second choice of theme goes through the account panel instead of Preferences.
            ClickLabel(OpenAccountSubPanel(h, genmAccountPanelMenuType.Theme, "mobjThemePanel"), "optLight")
            Assert.Equal(genmAppThemes.eThemeLight_Foxtrot, objTheme.ThemeType)
            Assert.Equal(objTheme.HeaderBackcolor, objStrip.BackColor)
            Assert.Equal(objTheme.SecondaryHeaderBackcolor, h.HomeScreen.BackColor)
        End Using

        ' Started again with Dark stored.
        Using h As New FoxtrotHarness(strFolder)
            h.StartBehindLicence()
            Dim objTheme As FOXThemes.CTheme = h.Field(Of FOXThemes.CTheme)("mobjTheme")
            ' The restarted window reads Dark from the copied folder.
            Assert.Equal(genmAppThemes.Dark, objTheme.ThemeType)
            Assert.Equal(objTheme.HeaderBackcolor, h.Field(Of Control)("tbrMain").Controls.OfType(Of ToolStrip)().First().BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub Language_ChosenInTheAccountPanel_RecaptionsTheWindowAtOnce_ClosingThePanelLogsNoError()
        Using h As New FoxtrotHarness
            h.StartBehindLicence()
            ' The same ToolStripItem object is read before and after the switch, so the test shows
            ' the existing item is recaptioned in place.
            Dim objBotflow As ToolStripItem = h.ToolbarItem("mnuProject")
            Assert.Equal("Botflow", objBotflow.Text)
            ClickLabel(OpenAccountSubPanel(h, genmAccountPanelMenuType.Languages, "mobjLanguagePanel"), "optSpanish")
            Assert.Equal("Flujo", objBotflow.Text)
            Assert.Equal("Abrir flujo...", h.ToolbarItem("mnuProjectOpenProject").Text)

            ' Account again, with the language sub panel open and focused, closes both.
            Dim strErrors As String = ErrorLines(Sub()
                                                     ' The sub panel is focused, so that Account is
                                                     ' clicked while focus is inside it.
                                                     OpenAccountSubPanel(h, genmAccountPanelMenuType.Languages, "mobjLanguagePanel").Focus()
                                                     FoxtrotHarness.Pump(100)
                                                     h.Click("mnuAccount")
                                                 End Sub)
            ' Both fields are Nothing once the panels are closed.
            Assert.Null(h.Field(Of Control)("mobjAccountPanel"))
            Assert.Null(h.Field(Of Control)("mobjLanguagePanel"))
            Assert.DoesNotContain("Error", strErrors)
        End Using
    End Sub

    ''' <summary>Help > Help and Help > What's New ask for their pages (the log names the address: no browser opens one under Mono).</summary>
    <Fact>
    Public Sub HelpMenu_AsksForTheHelpPageAndWhatsNew()
        Using h As New FoxtrotHarness
            h.StartBehindLicence()
            ' Tracing is started first, so each Help click leaves a trace item whose Detail begins
            ' with the quoted address.
            h.ClickDiag("mnuLogStart")
            h.Click("mnuHelpHelp")
            h.Click("mnuHelpNewFeatures")
            Dim lstLog As List(Of String) = h.Session.Diag.TraceItems.Cast(Of EvlaRo.CDiagTraceItem)().Select(Function(i) i.Detail).ToList()
            Assert.Contains(lstLog, Function(t) t.StartsWith("Help 'https://help.rpa-vendor.example/en-US/rpa/Overview/Foxtrot.htm' "))
            Assert.Contains(lstLog, Function(t) t.StartsWith("Help 'https://community.vendor.example/t5/Release-Notes/tkb-p/Release_Notes' "))
        End Using
    End Sub

    <Fact>
    Public Sub ReportsCredentials_ShowsTheBotflowsCredentials()
        Using objFixture As New BuilderFixture
            With objFixture.Session.Project.Credentials
                ' The first credential is marked unlocked; the second does not set Unlocked, and
                ' the report lists it as locked.
                .Add(New JalriRel.CCredential With {.Name = "Payroll portal", .Unlocked = True}, "Payroll portal")
                .Add(New JalriRel.CCredential With {.Name = "Mainframe"}, "Mainframe")
            End With
            Dim strReport As String = Nothing
            Using WhenTitled("Credential Report", Sub(f)
                                                      strReport = FoxtrotHarness.AllText(f)
                                                      f.Close()
                                                  End Sub)
                ' The click blocks until the report closes; the WhenTitled action closes it after
                ' reading all its text.
                objFixture.Harness.Click("mnuReportsPasswords")
            End Using
            Assert.Contains("Payroll portal (unlocked)", strReport)
            Assert.Contains("Mainframe (locked)", strReport)
        End Using
    End Sub

    <Fact>
    Public Sub SearchBar_OpensWithoutAnError_FindsTheEndTaskActionByItsName()
        Using objFixture As New BuilderFixture
            With objFixture
                .AddVariable("Total")
                .Insert(1, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "Total", "VALUE", "1"))
                ' The search starts from action 1, the Set Variable, so Find Next moves to End
                ' Task at 2.
                .TaskEditor.ActiveAction = 1
                ' ErrorLines wraps only the click that opens the search bar.
                Assert.DoesNotContain("Error", ErrorLines(Sub() .Harness.Click("SEARCH")))
                Dim tbrSearch As FOXCommonControls.ccToolbar = .Harness.Field(Of FOXCommonControls.ccToolbar)("tbrSearch")
                Assert.True(tbrSearch.Visible)
                tbrSearch.Item("txtSearch").TextBox.Text = "End Task"
                Assert.Empty(.Harness.Click("FINDNEXT", "tbrSearch"))
                Assert.Equal(2, .TaskEditor.ActiveAction)
            End With
        End Using
    End Sub

End Class
