' Drives the main window through BuilderFixture and FoxtrotHarness to check the botflow builder
' end to end. Each test opens a fixture, builds actions with Insert, AddAction or the Edit menu,
' then plays the run and checks captions, action types, variable values and run state.
' Harness.Click returns a list of strings: steps that should succeed expect it empty, and refused
' commands expect a single named entry. A dialog that a click opens is answered by a
' WhenFileDialogShown timer, a WhenShown timer or a DialogDriver. That object is created in a
' Using block before the click and disposed once the click returns.
Option Explicit On

Imports System.IO
Imports FTScriptProject
Imports GalvoTra
Imports Xunit

''' <summary>
''' The builder jobs of the main window behind the licence check: a botflow built through the task
''' editor and run through the run bar, pause / stop / breakpoints, undo, variables from the items
''' view used in tokens, search, the tasks report, data records turned off.
''' </summary>
Public Class BuilderTests

    ''' <summary>
    ''' Botflow > New (the fixture clicks it) opens the builder, with the toolbar's icons and the
    ''' views' titles; Botflow > Close shuts it again; the home screen's New Botflow opens it.
    ''' </summary>
    <Fact>
    Public Sub NewBotflowFromTheMenu_EnablesTheBuilder_CloseDisablesIt()
        Using objFixture As New BuilderFixture
            With objFixture
                ' Order matters: after Close, only the first three (task editor, builder bar, run
                ' bar) are checked disabled through Take(3), so the two run-bar buttons must stay
                ' last. Find with True searches nested controls, and (0) throws if no control has
                ' that name.
                Dim objBuilder() As Windows.Forms.Control = {.TaskEditor, .Member(Of Windows.Forms.Control)("ucBuilderBar1"), .RunBar,
                                                             .RunBar.Controls.Find("btnPlay", True)(0), .RunBar.Controls.Find("btnStep", True)(0)}
                ' The same keys are checked enabled now and disabled after Close, so a key added
                ' here must also turn off when the botflow closes.
                Dim aryKeys() As String = {"mnuProjectCloseProject", "mnuProjectSaveAs", "mnuDataOpenData", "mnuToolsRecordMouse", "SEARCH"}
                Assert.All(objBuilder, Sub(c) Assert.True(c.Enabled, c.Name))
                Assert.All(aryKeys, Sub(k) Assert.True(.Harness.ToolbarItem(k).Enabled, k))
                Assert.True(.Harness.ToolbarItem("SAVE").Enabled)   ' a new botflow is not saved yet
                Assert.EndsWith("New Botflow", .Harness.Form.Text)
                ' The views list is a ListBox nested inside the project bar; GetItemText gives the
                ' shown text of item 0, which must be Tasks.
                Dim objViews As Windows.Forms.ListBox = DirectCast(.Member(Of Windows.Forms.Control)("ucProjectBar1").Controls.Find("lstViews", True)(0), Windows.Forms.ListBox)
                Assert.Equal("Tasks", objViews.GetItemText(objViews.Items(0)))
                ' Each toolbar button shows its icon: an image with pixels that can be seen.
                For Each strKey In {"HOME", "SAVE", "UNDO", "REDO", "SEARCH"}
                    ' Copying the toolbar image into a new Bitmap gives GetPixel access whatever
                    ' kind of image the item holds.
                    Dim objIcon As New Drawing.Bitmap(.Harness.ToolbarItem(strKey).Image)
                    ' Walks the pixels as one flat index. For a 16x16 icon, i = 17 maps to column
                    ' 17 Mod 16 = 1 and row 17 \ 16 = 1. Any stops at the first pixel with alpha
                    ' above zero, so a fully transparent icon fails with its key as the message.
                    Assert.True(Enumerable.Range(0, objIcon.Width * objIcon.Height).Any(Function(i) objIcon.GetPixel(i Mod objIcon.Width, i \ objIcon.Width).A > 0), strKey)
                Next
                ' Saved as a file, the new botflow is saved: Save is off and the title names the file.
                Using objDialog As Windows.Forms.Timer = FoxtrotHarness.WhenFileDialogShown(Path.Combine(BuilderFixture.TempFolder(), "Orders.fsp"))
                    Assert.Empty(.Harness.Click("mnuProjectSaveAs"))
                End Using
                ' After the write, Save is off: the reverse of the unsaved new botflow's state.
                Assert.False(.Harness.ToolbarItem("SAVE").Enabled)
                Assert.EndsWith("Orders", .Harness.Form.Text)

                Assert.Empty(.Harness.Click("mnuProjectCloseProject"))
                ' Only the three builder controls are required to turn off; the run-bar buttons
                ' are not checked after Close.
                Assert.All(objBuilder.Take(3), Sub(c) Assert.False(c.Enabled, c.Name))
                Assert.All(aryKeys, Sub(k) Assert.False(.Harness.ToolbarItem(k).Enabled, k))

                ' The home screen's New Botflow opens the builder again.
                Assert.Empty(.Harness.Click("HOME"))
                ' ClickButton finds btnNewProject by name inside the home screen control. The pump
                ' follows so the builder is checked after the click has been handled.
                FoxtrotHarness.ClickButton(.Member(Of Windows.Forms.Control)("ucHomeScreen1"), "btnNewProject")
                FoxtrotHarness.Pump(100)
                Assert.All(objBuilder, Sub(c) Assert.True(c.Enabled, c.Name))
                Assert.True(.TaskEditor.Visible)
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Botflow > New as the default user (full access) and a scripter builds; an administrator is
    ''' refused with the code's warning; a read-only user finds it disabled.
    ''' </summary>
    <Theory>
    <InlineData(Nothing, "builds")>
    <InlineData(genmUserAccessLevel.Scripter, "builds")>
    <InlineData(genmUserAccessLevel.SysAdmin, "Warning")>
    <InlineData(genmUserAccessLevel.ReadOnlyUser, "disabled")>
    Public Sub NewBotflow_BuildersMayAdministratorsAndReadersMayNot(ByVal objLevel As Object, ByVal strOutcome As String)
        ' objLevel is typed Object so that InlineData can pass Nothing for the default user; any
        ' other value is cast back to genmUserAccessLevel.
        Using objHarness As New FoxtrotHarness
            ' With Nothing, no user is added. Otherwise a user with the given level is added and a
            ' session is started as that user, whose name is then checked.
            If objLevel Is Nothing Then
                objHarness.StartBehindLicence()
            Else
                objHarness.AddUser("someone", "Someone#1", CType(objLevel, genmUserAccessLevel))
                objHarness.StartSessionBehindLicence("someone")
                Assert.Equal("someone", objHarness.Session.CurrentUser.UserName)
            End If
            ' A read-only user's command is only checked as disabled and is never clicked.
            If strOutcome = "disabled" Then
                Assert.False(objHarness.ToolbarItem("mnuProjectNewProject").Enabled)
            Else
                ' The expected list is empty for builds and otherwise holds just the outcome text,
                ' so the SysAdmin case expects exactly one entry, Warning.
                Assert.Equal(If(strOutcome = "builds", {}, {strOutcome}), objHarness.Click("mnuProjectNewProject"))
            End If
            ' Only the builds outcome may leave a project open; both the refused case and the
            ' disabled case expect IsProjectOpen to be False.
            Assert.Equal(strOutcome = "builds", objHarness.Session.Project.IsProjectOpen)
        End Using
    End Sub

    ''' <summary>
    ''' A botflow built by a scripter with the window's own commands: actions from the builder bar,
    ''' cut, copy, paste, delete, move, disable and breakpoint from the Edit menu, undo and redo, a
    ''' second task; saved as a file, closed, and opened again through Botflow > Open's dialog.
    ''' </summary>
    <Fact>
    Public Sub BotflowBuiltWithTheWindowsCommands_SavedClosedAndOpenedAgain()
        ' This one path serves Save As, Open, the recent list and the folder checks at the end.
        Dim strFile As String = Path.Combine(BuilderFixture.TempFolder(), "Orders.fsp")
        Using objFixture As New BuilderFixture(genmUserAccessLevel.Scripter)
            With objFixture
                For Each strCaption In {"A", "B", "C"}
                    .AddAction(genmAction.actSetVariable, strCaption)
                Next
                Assert.Equal({"A", "B", "C"}, .Captions())
                Assert.Empty(.ClickOnLine(1, "mnuEditCopy"))
                Assert.Empty(.ClickOnLine(3, "mnuEditPaste"))
                Assert.Equal({"A", "B", "C", "A"}, .Captions())
                Assert.Empty(.ClickOnLine(2, "mnuEditCut"))
                Assert.Empty(.ClickOnLine(3, "mnuEditPaste"))
                Assert.Equal({"A", "C", "A", "B"}, .Captions())
                Assert.Empty(.ClickOnLine(2, "mnuEditDelete"))
                Assert.Equal({"A", "A", "B"}, .Captions())
                ' Renaming the second A straight on the model lets the two moves below be told
                ' apart.
                .MainTask.Action(2).Caption = "A2"
                Assert.Empty(.ClickOnLine(3, "mnuEditMoveUp"))
                Assert.Equal({"A", "B", "A2"}, .Captions())
                Assert.Empty(.ClickOnLine(1, "mnuEditMoveDown"))
                Assert.Equal({"B", "A", "A2"}, .Captions())
                Assert.Empty(.ClickOnLine(1, "mnuEditDisable"))
                Assert.Empty(.Harness.Click("mnuHotkeysExpertMode"))   ' breakpoints are for experienced users
                Assert.Empty(.ClickOnLine(2, "mnuEditBreakpoint"))
                ' Undo takes back only the last change, the breakpoint, and redo restores it, so
                ' the earlier disable survives both.
                Assert.Empty(.Harness.Click("UNDO"))
                Assert.False(.MainTask.Action(2).Breakpoint)
                Assert.Empty(.Harness.Click("REDO"))
                Assert.True(.MainTask.Action(1).Disabled AndAlso .MainTask.Action(2).Breakpoint)

                ' A second task, from the items view's Tasks, with an action of its own.
                .SelectView(genmViewCenterView.Tasks)
                .ItemsView.Focus()
                ' The driver answers the text prompt that the Add command opens by typing Invoices
                ' and pressing OK.
                Using objDriver As New DialogDriver(Of FOXControls.frmAskText)(
                        Sub(f)
                            DialogDriver(Of FOXControls.frmAskText).SetText(f, "txtValue", "Invoices")
                            DialogDriver(Of FOXControls.frmAskText).Click(f, "btnOK")
                        End Sub)
                    Assert.Empty(.Harness.Click("mnuPopupTasksAdd"))
                End Using
                ' The new task is the one the task editor shows, so the next AddAction lands in
                ' Invoices while the main task keeps B, A, A2.
                Assert.Equal("Invoices", .TaskEditor.TaskToDisplay.TaskName)
                .AddAction(genmAction.actSetVariable, "D")

                Using objDialog As Windows.Forms.Timer = FoxtrotHarness.WhenFileDialogShown(strFile)
                    Assert.Empty(.Harness.Click("mnuProjectSaveAs"))
                End Using
                Assert.True(File.Exists(strFile))
                Assert.Empty(.Harness.Click("mnuProjectCloseProject"))
                Assert.False(.Session.Project.IsProjectOpen)

                ' Reopened from the same file, the botflow must keep the second task, the order of
                ' the main task, the disable and the breakpoint.
                Using objDialog As Windows.Forms.Timer = FoxtrotHarness.WhenFileDialogShown(strFile)
                    Assert.Empty(.Harness.Click("mnuProjectOpenProject"))
                End Using
                ' The project name is the file name without its .fsp extension.
                Assert.Equal("Orders", .Session.Project.ProjectName)
                Assert.True(.TaskEditor.Enabled)
                Assert.Equal("D", .Session.Project.Task("Invoices").Action(1).Caption)
                Assert.Equal({"B", "A", "A2"}, .Captions())
                Assert.True(.MainTask.Action(1).Disabled AndAlso .MainTask.Action(2).Breakpoint)

                ' Closed again, and opened from the home screen's list of recent botflows.
                Assert.Empty(.Harness.Click("mnuProjectCloseProject"))
                Assert.Empty(.Harness.Click("HOME"))
                Dim objRecent As Windows.Forms.ListView = DirectCast(.Member(Of Windows.Forms.Control)("ucHomeScreen1").Controls.Find("lvwRecent", True)(0), Windows.Forms.ListView)
                ' Saved as and opened: listed once.
                objRecent.Items.Cast(Of Windows.Forms.ListViewItem)().Single(Function(i) CStr(i.Tag) = strFile).Selected = True
                Assert.Empty(.Harness.Click("mnuPopupRecentItemOpen"))
                Assert.True(.TaskEditor.Enabled)
                Assert.Equal({"B", "A", "A2"}, .Captions())

                ' Saved again into its folder: the save's compaction leaves the botflow alone in its folder, and no file beside it.
                .AddAction(genmAction.actSetVariable, "E")
                Assert.Empty(.Harness.Click("SAVE"))
                ' GetFiles returns full paths, which equal strFile because it was built with
                ' Path.Combine on this same folder; exactly one file may remain.
                Assert.Equal({strFile}, Directory.GetFiles(Path.GetDirectoryName(strFile)))
                ' Nothing in the system temp folder may start with the botflow folder's name, so
                ' no working copy is left beside it.
                Assert.Empty(Directory.GetFiles(Path.GetTempPath(), Path.GetFileName(Path.GetDirectoryName(strFile)) & "*"))
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Files that are no botflow, picked in Botflow > Open's dialog: one of another kind gets the
    ''' code's message and the botflow stays; an .fsp that does not read leaves no botflow open.
    ''' </summary>
    <Fact>
    Public Sub OpeningAFileThatIsNoBotflow_GivesTheCodesMessage_OrLeavesNoBotflowOpen()
        ' Both files are written into one folder before the fixture starts: a text file, and an
        ' .fsp whose content is plain text.
        Dim strFolder As String = BuilderFixture.TempFolder()
        File.WriteAllText(Path.Combine(strFolder, "Orders.txt"), "orders")
        File.WriteAllText(Path.Combine(strFolder, "Broken.fsp"), "not a botflow")
        Using objFixture As New BuilderFixture
            With objFixture
                Using objDialog As Windows.Forms.Timer = FoxtrotHarness.WhenFileDialogShown(Path.Combine(strFolder, "Orders.txt"))
                    ' The .txt is refused with one entry, Foxtrot, and the botflow the fixture
                    ' opened stays, its editor still enabled.
                    Assert.Equal({"Foxtrot"}, .Harness.Click("mnuProjectOpenProject"))
                End Using
                Assert.True(.TaskEditor.Enabled)

                Using objDialog As Windows.Forms.Timer = FoxtrotHarness.WhenFileDialogShown(Path.Combine(strFolder, "Broken.fsp"))
                    ' What this click returns is not checked; only the state afterwards is: no
                    ' project open, editor disabled and Close turned off.
                    .Harness.Click("mnuProjectOpenProject")
                End Using
                Assert.False(.Session.Project.IsProjectOpen)
                Assert.False(.TaskEditor.Enabled)
                Assert.False(.Harness.ToolbarItem("mnuProjectCloseProject").Enabled)
            End With
        End Using
    End Sub

    ''' <summary>Set Flag; loop 3 times: if Flag is yes, click the page's button.</summary>
    <Fact>
    Public Sub BuiltBotflow_RunsToItsEnd_LoopRanThreeTimes_PageSawTheClicks()
        Dim strPage As String = Path.Combine(BuilderFixture.TempFolder(), "click.html")
        ' A local page with a single button whose id and name are btnSave, which is the element
        ' the click action targets below.
        File.WriteAllText(strPage, "<html><head><title>Click</title></head><body><input type='button' id='btnSave' name='btnSave' value='Save'></body></html>")
        ' Declared outside the Using so that Quit can still reach the browser after the fixture is
        ' disposed.
        Dim objIE As SHDocVw.InternetExplorer
        Dim intClicks As Integer = 0
        Using objFixture As New BuilderFixture
            ' The page is opened while Foxtrot runs, as a user would, and is complete before the test touches its document.
            objIE = New SHDocVw.InternetExplorer
            objIE.Visible = True
            objIE.Navigate2(strPage)
            ' The wait is bounded: the loop ends when the browser is idle and complete, or after
            ' 15 seconds, whichever comes first.
            Dim dtmUntil As Date = Date.Now.AddSeconds(15)
            Do While (objIE.Busy OrElse objIE.ReadyState <> SHDocVw.tagREADYSTATE.READYSTATE_COMPLETE) AndAlso Date.Now < dtmUntil
                FoxtrotHarness.Pump(100)
            Loop
            FoxtrotHarness.Pump(300)
            ' The button's onclick becomes a delegate that counts each click in intClicks, which
            ' is later compared with the number of loop passes.
            CType(CType(objIE.Document, Object).getElementById("btnSave"), mshtml.IHTMLElement).onclick =
                New Func(Of Boolean)(Function()
                                         intClicks += 1
                                         Return True
                                     End Function)
            With objFixture
                .AddVariable("Flag")
                ' The type check below shows that Insert(n) puts actions after line n: the loop
                ' inserted at 1 lands after the set-variable. End-loop and end-if appear without
                ' being inserted on their own.
                .Insert(1, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "Flag", "VALUE", "yes"))
                .Insert(1, BuilderFixture.NewActions(genmAction.actLoop, "LOOPENDVALUE", "3"))
                ' [%Flag] is replaced by Flag's value and compared with yes on each pass; Flag is
                ' set before the loop, so every pass enters the If.
                .Insert(2, BuilderFixture.NewActions(genmAction.actIf, "ITEMA", "[%Flag]", "OPERATOR", "Is Equal To", "ITEMB", "yes"))
                ' The click as the recorder makes it on the page's button.
                Dim aryClick() As CAction = BuilderFixture.NewActions(genmAction.enmAction_Click,
                    "ELEM_ID_VALIDATION", CInt(genmElemIDValidation.CompleteMatch), "ELEM_NAME_VALIDATION", CInt(genmElemNameValidation.CompleteMatch),
                    "ELEM_CAPTION_VALIDATION", CInt(genmElemCaptionValidation.CompleteMatch), "TIMING", CInt(genmTiming.NoWait),
                    "BYPASSMOUSE", False)
                ' Tag, id, name and caption all match the button on the page written above, and
                ' each validation asks for a complete match.
                With aryClick(0)
                    .TargetTechnology = genmTechnology.Browser
                    .ElemTagName = "INPUT"
                    .ElemID = "btnSave"
                    .ElemName = "btnSave"
                    .Caption = "Save"
                End With
                .Insert(3, aryClick)
                Assert.Equal({genmAction.actSetVariable, genmAction.actLoop, genmAction.actIf, genmAction.enmAction_Click,
                              genmAction.actEndIf, genmAction.actEndLoop, genmAction.actEndTask}, .Types())

                Assert.Empty(.Harness.Click("mnuTechnology_IE_Refresh", "tbrDiag"))
                Dim intLoopBody As Integer = 0
                ' The If runs once per loop pass, so counting its executions counts passes; the
                ' handler reads only the action's type.
                AddHandler .Session.Run.ActionExecuting, Sub(a, t, l) If a.ActionType = genmAction.actIf Then intLoopBody += 1
                .Play()
                FoxtrotHarness.Pump(300)

                Assert.Equal("", .Session.Run.LastError)
                Assert.Equal(genmRunState.genRunStateFinished, .Session.Run.RunState)
                ' A loop end of 3 gives three passes, and each pass's click reached the page.
                Assert.Equal(3, intLoopBody)
                Assert.Equal(3, intClicks)
            End With
        End Using
        objIE.Quit()
    End Sub

    ''' <summary>
    ''' A set-variable inside a five-pass loop; the handler presses Pause on the second pass and
    ''' Stop on the fourth, each from within the run.
    ''' </summary>
    <Fact>
    Public Sub PauseHaltsTheRunAfterItsAction_StopEndsIt()
        Using objFixture As New BuilderFixture
            With objFixture
                .AddVariable("Count")
                .Insert(1, BuilderFixture.NewActions(genmAction.actLoop, "LOOPENDVALUE", "5"))
                .Insert(1, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "Count", "VALUE", "pass"))
                Dim intPasses As Integer = 0
                AddHandler .Session.Run.ActionExecuting,
                    Sub(a, t, l)
                        ' Only the set-variable is counted, so the count is the pass number.
                        If a.ActionType <> genmAction.actSetVariable Then Exit Sub
                        intPasses += 1
                        ' The first Play returns with the count at 2, so the pause takes hold
                        ' before a third pass starts.
                        If intPasses = 2 Then FoxtrotHarness.ClickButton(.RunBar, "btnPause")
                        If intPasses = 4 Then FoxtrotHarness.ClickButton(.RunBar, "btnStop")
                    End Sub

                .Play()
                Assert.Equal(2, intPasses)
                Assert.Equal(genmRunState.genmRunState_Pause, .Session.Run.RunState)

                .Play()
                Assert.Equal(4, intPasses)
                Assert.Equal(genmRunState.genRunStateReadyToRunNoError, .Session.Run.RunState)
                Assert.Equal(1, .Session.Run.Stack.GetTopStackItem().ActionPointer)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub BreakpointHaltsOnItsAction_ResumeRunsIt()
        Using objFixture As New BuilderFixture
            With objFixture
                .AddVariable("A")
                .AddVariable("B")
                .Insert(1, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "A", "VALUE", "1"))
                .Insert(1, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "B", "VALUE", "2"))
                Assert.Empty(.Harness.Click("mnuHotkeysExpertMode"))   ' breakpoints are for experienced users
                Assert.Empty(.ClickOnLine(2, "mnuEditBreakpoint"))
                Assert.True(.MainTask.Action(2).Breakpoint)

                .Play()
                Assert.Equal(genmRunState.genmRunState_Pause, .Session.Run.RunState)
                Assert.Equal(2, .Session.Run.Stack.GetTopStackItem().ActionPointer)
                Assert.Equal("1", .VariableValue("A"))
                Assert.Equal("", .VariableValue("B"))

                ' Play resumes at the breakpoint line, runs B and finishes.
                .Play()
                Assert.Equal(genmRunState.genRunStateFinished, .Session.Run.RunState)
                Assert.Equal("2", .VariableValue("B"))
            End With
        End Using
    End Sub

    <Fact>
    Public Sub UndoRestoresADeletedAction_RedoDeletesItAgain()
        Using objFixture As New BuilderFixture
            With objFixture
                .Insert(1, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "A", "VALUE", "1"))
                .Insert(1, BuilderFixture.NewActions(genmAction.actNote))
                .Insert(2, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "B", "VALUE", "2"))

                Assert.Empty(.ClickOnLine(2, "mnuEditDelete"))
                Assert.Equal({genmAction.actSetVariable, genmAction.actSetVariable, genmAction.actEndTask}, .Types())

                Assert.Empty(.Harness.Click("UNDO"))
                Assert.Equal({genmAction.actSetVariable, genmAction.actNote, genmAction.actSetVariable, genmAction.actEndTask}, .Types())
                Assert.Equal("B", CStr(.MainTask.Action(3).ExtProp.Value("VARIABLE")))
                ' The editor's list has one row per action, end-task included, so after the undo
                ' the view must match the model's count.
                Assert.Equal(.MainTask.ActionCount, .TaskEditor.ActionList.Items.Count)

                Assert.Empty(.Harness.Click("REDO"))
                Assert.Equal({genmAction.actSetVariable, genmAction.actSetVariable, genmAction.actEndTask}, .Types())
            End With
        End Using
    End Sub

    ''' <summary>A feature the edition does not make available is refused with the edition's message.</summary>
    <Fact>
    Public Sub FeatureNotAvailableInTheEdition_IsRefused()
        Using objFixture As New BuilderFixture
            With objFixture
                ' Entering the variable feature as constNotAvailable in the edition's list before
                ' the click is what makes Add refused.
                .Session.LicenseActivationHelper.Edition.Features.Add(genmFeatureID.constFID_VARIABLE, genmFeaturePermissionType2.constNotAvailable)
                .SelectView(genmViewCenterView.Variables)
                .ItemsView.Focus()
                ' The refusal is one entry, Foxtrot RPA, and no variable is added.
                Assert.Equal({"Foxtrot RPA"}, .Harness.Click("mnuPopupVariablesAdd"))
                Assert.Equal(0, .Session.Project.Variables.Count)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub VariableAddedInTheItemsView_IsUsedByATokenInAnAction()
        Using objFixture As New BuilderFixture
            With objFixture
                .AddVariable("Customer", "Ann")
                .AddVariable("Greeting")
                ' Customer is found on row 1 through column 1; after the run, Greeting's value is
                ' looked for in column 3 on row 2.
                Assert.Equal(1, .ItemsView.Grid.GetRowIndexByCellText("Customer", 1))
                .Insert(1, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "Greeting", "VALUE", "Hello [%Customer]"))

                .Play()
                ' The token is filled in at run time: Hello followed by Customer's value Ann gives
                ' Hello Ann.
                Assert.Equal("Hello Ann", .VariableValue("Greeting"))
                ' The Variables view, still shown, has the value the run set.
                Assert.Equal(2, .ItemsView.Grid.GetRowIndexByCellText("Hello Ann", 3))
            End With
        End Using
    End Sub

    <Fact>
    Public Sub ActionUsingAMissingVariable_StopsTheRunWithTheError_ErrorTaskRunsWhenThereIsOne()
        Using objFixture As New BuilderFixture
            With objFixture
                .AddVariable("Done")
                ' Nowhere is never added as a variable, so this action fails the run.
                .Insert(1, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "Nowhere", "VALUE", "x"))
                .Play()
                Assert.Equal(genmRunState.GenError, .Session.Run.RunState)
                Assert.Contains("Nowhere", .Session.Run.LastError)
                ' The failing action is item 0 of the editor's list, and its second column carries
                ' the error mark.
                Assert.Equal("!", .TaskEditor.ActionList.Items(0).SubItems(1).Text)   ' the error line's mark

                ' OnError is added as a secondary task in the current group and set as the error
                ' task; its single action sets Done, which shows it ran.
                .Session.Project.AddTask("OnError", genmTaskType.Secondary, "", .Session.Project.CurrentTaskGroup.TaskGroupName, "", True, False)
                .Session.Project.SetErrorTask("OnError", True, True)
                Dim objErrorTask As CTask = .Session.Project.Task("OnError")
                ucTaskEditorInsert(objErrorTask, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "Done", "VALUE", "handled"))
                ' The same failing action runs again, but now the run ends finished instead of in
                ' error, and Done holds the error task's value.
                .Play()
                Assert.Equal(genmRunState.genRunStateFinished, .Session.Run.RunState)
                Assert.Equal("handled", .VariableValue("Done"))
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Inserts actions into a task other than the one the editor shows: the task is first moved
    ''' with MoveTo(1, False), then handed with the actions to the task editor's shared
    ''' InsertActionsIntoTask.
    ''' </summary>
    Private Shared Sub ucTaskEditorInsert(ByVal objTask As CTask, ByVal aryActions() As CAction)
        objTask.MoveTo(1, False)
        FOXControls.ucTaskEditor.InsertActionsIntoTask(objTask, aryActions)
    End Sub

    <Fact>
    Public Sub SearchFindsAnActionByText_AndStepsToTheNext()
        Using objFixture As New BuilderFixture
            With objFixture
                .Insert(1, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "A", "VALUE", "apple pie"))
                .Insert(1, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "B", "VALUE", "banana"))
                .Insert(2, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "C", "VALUE", "apple juice"))
                .Insert(3, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "D", "VALUE", "cherry"))
                .Insert(4, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "E", "VALUE", "apple tart"))
                .TaskEditor.ActiveAction = 2
                Assert.Empty(.Harness.Click("SEARCH"))
                DirectCast(.Harness.ToolbarItem("txtSearch", "tbrSearch"), Windows.Forms.ToolStripControlHost).Control.Text = "apple"

                Assert.Empty(.Harness.Click("FINDNEXT", "tbrSearch"))
                Assert.Equal(3, .TaskEditor.ActiveAction)
                ' All three hits are kept in the search results, not just the one made active.
                Assert.Equal(3, .Session.Engine_Search.SearchResults.Count)

                Assert.Empty(.Harness.Click("FINDNEXT", "tbrSearch"))
                Assert.Equal(5, .TaskEditor.ActiveAction)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub TasksReport_ListsTheTasks()
        Using objFixture As New BuilderFixture
            With objFixture
                .Session.Project.AddTask("Invoices", genmTaskType.Secondary, "", .Session.Project.CurrentTaskGroup.TaskGroupName, "", True, False)
                .SelectView(genmViewCenterView.Tasks)
                ' Greater than zero checks only that the row exists, not where it is.
                Assert.True(.ItemsView.Grid.GetRowIndexByCellText("Invoices", 1) > 0)

                Dim strText As String = ""
                ' When the report form appears, its title and the text of its first control are
                ' captured, joined with a colon.
                Using objReport As Windows.Forms.Timer = FoxtrotHarness.WhenShown(Of Windows.Forms.Form)(Sub(f) strText = f.Text & ": " & f.Controls(0).Text)
                    Assert.Empty(.Harness.Click("mnuReportsTasks"))
                End Using
                Assert.StartsWith("Task Report: ", strText)
                Assert.Contains("Invoices", strText)
                Assert.Contains(.MainTask.TaskName, strText)
            End With
        End Using
    End Sub

    ''' <summary>Three records, the second turned off: a run once per record runs the other two.</summary>
    <Fact>
    Public Sub DataSourceOpened_RecordTurnedOff_RunPassesItOver()
        ' An Access database with a People table of three names is written and closed before the
        ' fixture opens it through Data > Open.
        Dim strData As String = Path.Combine(BuilderFixture.TempFolder(), "people.mdb")
        Dim objHelper As New JalriRel.CGeneric_AccessDatabase
        Dim objDb As DAO.Database = objHelper.OpenAccessDatabase(strData, True)
        Dim objTable As DAO.TableDef = objHelper.CreateTable(objDb, "People", "ID")
        objHelper.CreateField(objTable, "Name", DAO.DataTypeEnum.dbText, 50)
        Dim objRs As DAO.Recordset = objDb.OpenRecordset("People", DAO.RecordsetTypeEnum.dbOpenTable)
        For Each strName In {"Ann", "Ben", "Cid"}
            objRs.AddNew()
            objRs.Fields("Name").Value = strName
            objRs.Update()
        Next
        objRs.Close()
        objDb.Close()

        Using objFixture As New BuilderFixture
            With objFixture
                Using objDialog As Windows.Forms.Timer = FoxtrotHarness.WhenFileDialogShown(strData)
                    Assert.Empty(.Harness.Click("mnuDataOpenData"))
                End Using
                Assert.Equal(genmViewCenterView.Data, .ItemsView.CurrentView)
                Assert.Equal(3, .Session.DataEng.RecordCount)

                Using objDriver As New DialogDriver(Of FOXControls.frmGoToRecord)(
                        Sub(f)
                            ' Record 2 is Ben, who is then turned off.
                            CType(f.Controls.Find("numRecord", True)(0), Windows.Forms.NumericUpDown).Value = 2
                            DialogDriver(Of FOXControls.frmGoToRecord).Click(f, "btnOK")
                        End Sub)
                    Assert.Empty(.Harness.Click("mnuPopupDataFilterGoTo"))
                End Using
                Assert.Equal(2, .Session.DataEng.CurRecPtr)
                Assert.Empty(.Harness.Click("mnuDataTurnOffCurrentRecord"))
                Assert.Equal(1, .Session.DataEng.MarkedRecords())
                ' The grid's row 1 shows Off in its status column.
                Assert.Equal("Off", CStr(.ItemsView.Grid.Rows(1).Cells("colStatus").Value))

                .AddVariable("Names")
                ' Each pass appends the current record's Name to Names: [%Names] is the value so
                ' far and [!Name] is the record's field.
                .Insert(1, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "Names", "VALUE", "[%Names][!Name]"))
                ' Repeat per database record makes one Play run once for each record that is not
                ' turned off.
                With .Session.Run.RunSettings
                    .Repeat = True
                    .RepeatOption = genmRunRepeatOpt.PerDatabaseRec
                End With
                .Play()
                ' Ann then Cid: Ben, turned off, is passed over.
                Assert.Equal("AnnCid", .VariableValue("Names"))
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Tasks marked "run before" and "run after" in the items view's menu run around the startup
    ''' task; marked "don't run after", one no longer does.
    ''' </summary>
    <Fact>
    Public Sub TasksMarkedBeforeAndAfter_RunAroundThePass()
        Using objFixture As New BuilderFixture
            With objFixture
                .AddVariable("Log")
                ' Each task appends its own word and a semicolon to Log, so the order the tasks
                ' ran in can be read from the final value.
                .Insert(1, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "Log", "VALUE", "[%Log]main;"))
                Dim strGroup As String = .Session.Project.CurrentTaskGroup.TaskGroupName
                For Each strTask In {"Prepare", "Finish"}
                    .Session.Project.AddTask(strTask, genmTaskType.Secondary, "", strGroup, "", True, False)
                    ucTaskEditorInsert(.Session.Project.Task(strTask),
                                       BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "Log", "VALUE", "[%Log]" & strTask.ToLower & ";"))
                Next
                .SelectView(genmViewCenterView.Tasks)
                ' Focuses the items view, selects the task's row by its name in column 1, then
                ' clicks the popup command and returns what Click returns.
                Dim TaskMenu As Func(Of String, String, List(Of String)) =
                    Function(strTask, strKey)
                        objFixture.ItemsView.Focus()
                        objFixture.ItemsView.Grid.ActiveRow = objFixture.ItemsView.Grid.GetRowIndexByCellText(strTask, 1)
                        Return objFixture.Harness.Click(strKey)
                    End Function
                Assert.Empty(TaskMenu("Prepare", "mnuPopupTasksRunBefore"))
                Assert.Empty(TaskMenu("Finish", "mnuPopupTasksRunAfter"))

                .Play()
                Assert.Equal("", .Session.Run.LastError)
                Assert.Equal(genmRunState.genRunStateFinished, .Session.Run.RunState)
                Assert.Equal("prepare;main;finish;", .VariableValue("Log"))
                ' The before and after tasks run within a single pass.
                Assert.Equal(1, .Session.Run.PassesCompleted)

                ' No longer "after": the next run leaves it out.
                Assert.Empty(TaskMenu("Finish", "mnuPopupTasksDontRunAfter"))
                ' Log is emptied between runs, so the second value shows that run alone.
                .SetVariableValue("Log", "")
                .Play()
                Assert.Equal("prepare;main;", .VariableValue("Log"))
            End With
        End Using
    End Sub

    '''
    ''' The session asks for an action to be edited (frmMain's mouse-sequence search): the task editor
    ''' opens it. Its text property's Expression... opens the expression builder on the value, whose
    ''' expression OK puts in the property.
    '''
    <Fact>
    Public Sub EditActionRequested_OpensTheActionEditorOnThatLine()
        Using objFixture As New BuilderFixture
            With objFixture
                .AddVariable("Flag")
                .Insert(1, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "Flag", "VALUE", "yes"))
                Dim strShown As String = Nothing
                ' The action editor's driver sets the caption, selects the VALUE property's value
                ' cell and opens the expression builder. That builder's driver records the value
                ' it opened on and replaces it; the editor's OK then keeps both changes.
                Using objBuilder As New DialogDriver(Of FOXControls.frmExpressionBuilder)(
                        Sub(f)
                            strShown = f.Controls.Find("txtExpression", True)(0).Text
                            DialogDriver(Of FOXControls.frmExpressionBuilder).SetText(f, "txtExpression", "[%Flag] raised")
                            DialogDriver(Of FOXControls.frmExpressionBuilder).Click(f, "btnOK")
                        End Sub),
                      objDriver As New DialogDriver(Of FOXControls.frmActionProperties)(
                        Sub(f)
                            DialogDriver(Of FOXControls.frmActionProperties).SetText(f, "txtCaption", "Raise the flag")
                            Dim objGrid As Windows.Forms.DataGridView = DirectCast(f.Controls.Find("grdProperties", True)(0), Windows.Forms.DataGridView)
                            ' First throws if no row is named VALUE; column 1 holds the property's
                            ' value, the cell the builder opens on.
                            objGrid.CurrentCell = objGrid.Rows.Cast(Of Windows.Forms.DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "VALUE").Cells(1)
                            DialogDriver(Of FOXControls.frmActionProperties).Click(f, "btnExpression")
                            DialogDriver(Of FOXControls.frmActionProperties).Click(f, "btnOK")
                        End Sub)
                    .Session.RequestEditAction(.MainTask.TaskName, 1)
                End Using
                Assert.Equal("Raise the flag", .MainTask.Action(1).Caption)
                ' The main task's pointer is left on the edited line.
                Assert.Equal(1, .MainTask.ActionPointer)
                ' The builder opened on yes, the action's value before the edit.
                Assert.Equal("yes", strShown)
                Assert.Equal("[%Flag] raised", CStr(.MainTask.Action(1).ExtProp.Value("VALUE")))
            End With
        End Using
    End Sub

End Class
