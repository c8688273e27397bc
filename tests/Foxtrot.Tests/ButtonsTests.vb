' Drives button editing in the builder end to end, then checks the saved botflow in a separate
' extender process. StartProgram and StopProgram start and stop an outside program whose window is
' titled "panel". FillButton opens the button dialog from the items view's menu and collects the
' message captions. The test adds, edits and saves a button, reads the file back with a fresh
' project object, deletes the button and stops the program. Only then does it launch the extender
' on that file and restart the program, expecting a panel on the new window.
Option Explicit On
Option Strict Off

Imports System.IO
Imports System.Windows.Forms
Imports GalvoTra
Imports Xunit

''' <summary>
''' The botflow's integration-package buttons through the items view's own right-click menu (Add,
''' Edit, Delete); the botflow saved in Foxtrot gives Foxtrot Extender (its own process, started as
''' a user starts it) its panel on the button's window.
''' </summary>
Public Class ButtonsTests

    ''' <summary>A program a user has running (another process): Debian's trayer, its window "panel".</summary>
    Private Shared Function StartProgram() As Process
        ' UseShellExecute is False, so the process starts directly and its Process object can be
        ' killed later. The test fails after ten seconds if no "panel" window appears.
        Dim objProgram As Process = Process.Start(New ProcessStartInfo("trayer", "--edge top --align right --widthtype request") With {.UseShellExecute = False})
        Assert.True(WaitFor(Function() WindowExists("panel"), 10000), "the program's window did not come")
        Return objProgram
    End Function

    Private Shared Sub StopProgram(ByVal objProgram As Process)
        ' Kill only runs while the process is still alive. The wait is capped at five seconds so
        ' teardown cannot hang.
        If Not objProgram.HasExited Then objProgram.Kill()
        objProgram.WaitForExit(5000)
    End Sub

    ''' <summary>Right-click menu Add or Edit: fills the button dialog and presses OK (Cancel when it stays open); the message boxes shown are returned.</summary>
    Private Shared Function FillButton(ByVal objFixture As BuilderFixture, ByVal strMenuKey As String, ByVal strText As String, ByVal strWindow As String,
                                       ByVal strMenuItem As String, ByVal strTask As String) As List(Of String)
        Using objDriver As New DialogDriver(Of FOXControls.frmPackageButton)(
                Sub(f)
                    DialogDriver(Of FOXControls.frmPackageButton).SetText(f, "txtText", strText)
                    DirectCast(f.Controls.Find("cboWindow", True)(0), ComboBox).SelectedItem = strWindow
                    DialogDriver(Of FOXControls.frmPackageButton).SetText(f, "txtMenuItem", strMenuItem)
                    DirectCast(f.Controls.Find("cboTask", True)(0), ComboBox).SelectedItem = strTask
                    DialogDriver(Of FOXControls.frmPackageButton).Click(f, "btnOK")
                End Sub,
                Sub(f) DialogDriver(Of FOXControls.frmPackageButton).Click(f, "btnCancel"))
            ' MenuClick opens the dialog while objDriver is alive, so the driver's lambdas answer
            ' it. The click's own captions come first, then those the driver saw.
            Return CredentialsTests.MenuClick(objFixture, strMenuKey).Concat(objDriver.MessageCaptions).ToList()
        End Using
    End Function

    <Fact>
    Public Sub ButtonWithAMenuItemMadeInFoxtrot_IsAPanelInFoxtrotExtender()
        Dim strFolder As String = NewTempFolder()
        Dim strPath As String = Path.Combine(strFolder, "Tray.fsp")
        Dim objProgram As Process = StartProgram()
        Using objFixture As New BuilderFixture
            With objFixture
                FoxtrotHarness.Pump(300)
                Dim objBar As FOXControls.ucProjectBar = .Member(Of FOXControls.ucProjectBar)("ucProjectBar1")
                DirectCast(objBar.Controls.Find("lstViews", True)(0), ListBox).SelectedItem = genmViewCenterView.Buttons
                FoxtrotHarness.Pump(100)

                ' Empty button text is refused with one box captioned "Button" and adds nothing,
                ' so the next Add makes the only button.
                Assert.Equal({"Button"}, FillButton(objFixture, "mnuPopupButtonsAdd", "", "panel", "", ""))
                Assert.Empty(FillButton(objFixture, "mnuPopupButtonsAdd", "Ring", "panel", "", "New Task"))
                ' ActiveRow is 1-based, while Rows(0) below is the same first row.
                .ItemsView.Grid.ActiveRow = 1
                Assert.Empty(FillButton(objFixture, "mnuPopupButtonsEdit", "Sales", "panel", "Ring up sale", "New Task"))
                Dim objButton As FTScriptProject.CPackage_Button = .Session.Project.IntegrationPackage.PackageButtons(1)
                Assert.Equal({"Sales", "panel", "Ring up sale"}, Enumerable.Range(0, 3).Select(Function(i) CStr(.ItemsView.Grid.Rows(0).Cells(i).Value)))
                ' Giving a button a menu item makes it a menu button whose own action list stays
                ' empty. The task hangs on the menu item's action instead, as the saved file shows
                ' below.
                Assert.Equal(genmPackageButtonType.MenuButton, objButton.ButtonType)
                Assert.Equal(0, objButton.PackageActions.Count)

                Using objDialog As Timer = FoxtrotHarness.WhenFileDialogShown(strPath)
                    Assert.Empty(.Harness.Click("mnuProjectSaveAs"))
                End Using

                ' The Extender's own reading of the saved botflow: the button, its menu item and the task it runs.
                Dim objSaved As New FTScriptProject.CScriptProject With {.CurrentUser = New JalriRel.CUser, .RunSettings = New JalriRel.CRunSettings}
                ' A new project object reads the file, so nothing comes from the open session. The
                ' file must also not require a license.
                Assert.True(objSaved.ReadScriptProject(strPath, , , True, , True, True) AndAlso Not objSaved.RequireLicense)
                Dim objMenuItem As FTScriptProject.CPackage_MenuItem = objSaved.IntegrationPackage.PackageButtons(1).MenuItems(1)
                Assert.Equal("Ring up sale", objMenuItem.ItemText)
                ' The task is looked up by the GUID stored in the menu item's first action, so the
                ' name proves the link survived saving.
                Assert.Equal("New Task", objSaved.TaskByGUID(CStr(objMenuItem.PackageActions(1).ExtProp.Value("TASKGUID"))).TaskName)

                .ItemsView.Grid.ActiveRow = 1
                ' The Yes timer starts before the click, because the delete question is modal and
                ' the click returns only once it is answered.
                CredentialsTests.AnswerYes()
                CredentialsTests.MenuClick(objFixture, "mnuPopupButtonsDelete")
                Assert.Equal(0, .Session.Project.IntegrationPackage.PackageButtons.Count)
            End With
        End Using
        ' Stopping the program here means the window the extender must find is one created after
        ' the extender is running.
        StopProgram(objProgram)

        ' Foxtrot Extender with the saved botflow: the program started again, its new window gets the panel.
        Using objPrefs As New SavedPrefs("StartWithWindows: 0" & vbCrLf & "ScriptProjectPath: " & strPath & vbCrLf & "ScriptProjectUpdatePath: " & vbCrLf)
            ' The executable runs under mono, with its path quoted so a folder with spaces still
            ' works.
            Dim objStart As New ProcessStartInfo("mono", """" & Path.Combine(AppContext.BaseDirectory, "FoxtrotExtender.exe") & """") With {.UseShellExecute = False, .WorkingDirectory = AppContext.BaseDirectory}
            Dim objExtender As Process = Process.Start(objStart)
            Try
                Assert.True(WaitFor(Function() WindowExists(LISTENER_TITLE), 30000), "the listener window did not come")
                Threading.Thread.Sleep(4000)
                objProgram = StartProgram()
                ' Exactly one visible panel window is required, so two panels on the same window
                ' would fail too.
                Assert.True(WaitFor(Function() VisibleWindows(PANEL_TITLE).Count = 1, 20000), "no panel came on the button's window")
            Finally
                ' The Finally block stops the restarted program and the extender even when an
                ' assertion above fails.
                StopProgram(objProgram)
                If Not objExtender.HasExited Then objExtender.Kill()
                objExtender.WaitForExit(5000)
            End Try
        End Using
        Directory.Delete(strFolder, True)
    End Sub

End Class
