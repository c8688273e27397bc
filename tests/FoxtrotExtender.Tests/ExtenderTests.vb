' Drives the Extender in this process, as a user would: its listener form through the tray menu
' and the Options dialog, its panel form, its new-window queue and its helper's prefs and
' temp-file handling. The constructor writes a project with one Tools menu button holding Print
' and Mail, and a prefs text naming that project. Dispose removes the prefs, the autostart
' shortcut and the folder. ChangeOptions is the path most tests take: a tray click opens Options,
' a step changes it, OK is pressed, and the test waits for Options to hide before it asserts.
Option Strict Off
Option Explicit On

Imports System.IO
Imports FTScriptProject
Imports GalvoTra
Imports JalriRel
Imports Xunit

''' <summary>
''' The Extender's listener form in this process, driven through its tray menu (Options)
''' as a user drives it, with prefs naming a script project of one menu button: Options' Buttons tab
''' and Start with Windows.
''' </summary>
Public Class ExtenderTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own folder and its own
    ''' Orders.fsp; Dispose deletes the folder with all of its contents.
    ''' </summary>
    Private ReadOnly mstrFolder As String = NewTempFolder()
    Private ReadOnly mstrProject As String = Path.Combine(mstrFolder, "Orders.fsp")
    ''' <summary>
    ''' Dispose deletes this path even when a test never made the shortcut; File.Delete does not
    ''' throw for a missing file.
    ''' </summary>
    Private ReadOnly mstrShortcut As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "autostart", "Foxtrot Extender.lnk")
    Private ReadOnly mobjPrefs As SavedPrefs

    Public Sub New()
        WriteMenuProject(mstrProject, "Print", "Mail")
        ' The prefs lines are joined with CRLF: StartWithWindows off, the project written just
        ' above, and an empty update path.
        mobjPrefs = New SavedPrefs("StartWithWindows: 0" & vbCrLf & "ScriptProjectPath: " & mstrProject & vbCrLf & "ScriptProjectUpdatePath: " & vbCrLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjPrefs.Dispose()
        ' Deleting the shortcut here means a failed StartWithWindows test leaves no shortcut for
        ' the next test.
        File.Delete(mstrShortcut)
        Directory.Delete(mstrFolder, True)
    End Sub

#Region "Helpers"

    ''' <summary>A script project holding one menu button whose items (hideable, shown) have these texts.</summary>
    Private Shared Sub WriteMenuProject(ByVal strPath As String, ByVal ParamArray aryItems() As String)
        Dim objProject As CScriptProject = NewProject()
        objProject.AddTaskGroup("General", True, "", False, True)
        objProject.AddTask("Main", genmTaskType.Startup, "", "General", "", False, True)
        Dim objButton As New CPackage_Button With {.ButtonType = genmPackageButtonType.MenuButton, .ButtonText = "Tools", .ButtonDescription = "Tools menu"}
        ' Items are numbered from 1, so ("Print", "Mail") get ItemOrder 1 and 2. With no items
        ' UBound is -1 and the loop does not run.
        For intItem As Integer = 0 To UBound(aryItems)
            objButton.MenuItems.AddMenuItem(New CPackage_MenuItem With {.ItemText = aryItems(intItem), .ItemOrder = intItem + 1, .MenuItemType = genmPackageMenuItemType.RegularMenuItem, .ItemLevel = 1, .ItemHideable = True, .Visible = True}, True)
        Next
        objProject.IntegrationPackage.PackageButtons.AddButton(objButton)
        objProject.FullPath = strPath
        ' The test stops at once if the project could not be written.
        Assert.True(objProject.WriteScriptProject(False))
    End Sub

    Private Shared Function NewProject() As CScriptProject
        ' Writing and reading a project both go through an object built this way, with each of
        ' these settings objects attached.
        Return New CScriptProject With {.SessionSettings = New CSessionSettings, .CurrentUser = New CUser, .RunSettings = New CRunSettings With {.Core = New CCore},
                                        .Variables = New CVariables, .LookupLists = New CLookupLists, .FileTemplates = New CFileTemplates}
    End Function

    ''' <summary>Clicks an item of the listener's tray menu.</summary>
    Private Shared Sub ClickTrayMenu(ByVal frmListener As FoxtrotExtender.frmMain, ByVal strItem As String)
        ' The icon is read from a non-public instance property by reflection; if the property were
        ' renamed, GetProperty would return Nothing and this line would throw.
        Dim objIcon As NotifyIcon = GetType(FoxtrotExtender.frmMain).GetProperty("mobjNotifyIcon", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frmListener)
        ' Items are matched by their exact text, ellipsis included ("Options..."); First throws if
        ' no item matches.
        objIcon.ContextMenuStrip.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = strItem).PerformClick()
    End Sub

    ''' <summary>The listener with the prefs' project loaded, and what its tray menu opens.</summary>
    Private Shared Function OpenForm(Of T As Form)(ByVal frmListener As FoxtrotExtender.frmMain, ByVal strTrayItem As String) As T
        ClickTrayMenu(frmListener, strTrayItem)
        Dim frmOpen As T = Nothing
        ' The form is polled until a visible form of type T appears, so a hidden instance left
        ' from an earlier open is not taken for the new one.
        Assert.True(WaitFor(Function()
                                frmOpen = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                                Return frmOpen IsNot Nothing
                            End Function, 10000), strTrayItem & " did not open")
        Return frmOpen
    End Function

    Private Shared Function Find(Of T As Control)(ByVal frmOwner As Form, ByVal strName As String) As T
        ' Controls.Find searches all descendants. An unknown name fails at index 0, and a control
        ' of another type fails at the DirectCast.
        Return DirectCast(frmOwner.Controls.Find(strName, True)(0), T)
    End Function

    ''' <summary>Options opened from the tray menu; strStep is done in it, then OK.</summary>
    Private Shared Sub ChangeOptions(ByVal frmListener As FoxtrotExtender.frmMain, ByVal strStep As Action(Of FoxtrotExtender.frmOptions))
        Dim frmOpt As FoxtrotExtender.frmOptions = OpenForm(Of FoxtrotExtender.frmOptions)(frmListener, "Options...")
        ' The step runs before OK, so its changes are what OK applies.
        strStep(frmOpt)
        Find(Of Button)(frmOpt, "btnOK").PerformClick()
        ' The wait lets OK finish its saving before the caller checks files.
        Assert.True(WaitFor(Function() Not frmOpt.Visible, 10000), "Options stayed open")
    End Sub

#End Region

    <Fact>
    Public Sub OptionsButtonsTabUncheckedItemIsSavedInTheUsersProject()
        Using frmListener As New FoxtrotExtender.frmMain
            frmListener.Show()
            ChangeOptions(frmListener,
                Sub(frmOpt)
                    ' Selecting the first button fills the tree with that button's items; the next
                    ' assertion checks they come in ItemOrder order.
                    Find(Of ListView)(frmOpt, "lvwButtons").Items(0).Selected = True
                    Dim tvwItems As TreeView = Find(Of TreeView)(frmOpt, "tvwMenuItems")
                    Assert.Equal({"Print", "Mail"}, tvwItems.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                    tvwItems.Nodes(0).Checked = False
                End Sub)
            frmListener.Close()
        End Using

        ' A new project object read from disk shows what Options saved, not what is held in
        ' memory.
        Dim objRead As CScriptProject = NewProject()
        Assert.True(objRead.ReadScriptProject(mstrProject, False))
        Dim objItems As CPackage_MenuItems = objRead.IntegrationPackage.PackageButtons.ItemByIndex(1).MenuItems
        ' Item indexes start at 1 here, so item 1 is Print, the one unchecked above, and item 2 is
        ' Mail.
        Assert.False(objItems(1).Visible)
        Assert.True(objItems(2).Visible)
        objRead.CloseScriptProject()
        ' Options worked on the user's own file: no temporary copy was made beside it.
        Assert.Equal({mstrProject}, Directory.GetFiles(mstrFolder, "*.fsp"))
    End Sub

    <Fact>
    Public Sub OlderPrefsFileIsMovedWholeDespiteABlankLine()
        ' The older prefs path is the writable output path with backslashes turned into forward
        ' slashes, followed by FoxtrotXPrefs.txt.
        Dim strOld As String = New FTWin32.CWin32Helper().GetWritableOutputPath().Replace("\"c, "/"c) & "/FoxtrotXPrefs.txt"
        Using objPrefs As New SavedPrefs("")
            ' With the current prefs file gone, the read has only the older file to take its
            ' settings from.
            File.Delete(PrefsFilePath())
            ' A blank line sits between the two settings, so a move that stopped at the blank line
            ' would lose ScriptProjectPath and fail the assertion below.
            File.WriteAllText(strOld, "StartWithWindows: 0" & vbCrLf & vbCrLf & "ScriptProjectPath: " & mstrProject & vbCrLf)
            Try
                Dim objUser As New CUser
                Call New FoxtrotExtender.CHelper().ReadFoxtrotExtenderPrefs(objUser)
                Assert.Contains("ScriptProjectPath: " & mstrProject, File.ReadAllText(PrefsFilePath()))
            Finally
                ' The older file is removed even when the assertion fails.
                File.Delete(strOld)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NewWindowQueueGoesOnAfterAnErrorInHandlingAWindow()
        Dim strProject As String = Path.Combine(mstrFolder, "Register.fsp")
        WriteProject(strProject, "FtxQueueApp", "/bin/true", "http://localhost/")
        Dim objProject As CScriptProject = NewProject()
        Assert.True(objProject.ReadScriptProject(strProject, False))
        'In this process the windows' program reads as the test runner
        objProject.IntegrationPackage.PackageButtons.ItemByIndex(1).TargetAppInfo.ExtProp.SetValue("EXEPATH", Environment.GetCommandLineArgs()(0))
        Dim hwndFirst As IntPtr = OpenAppWindow("FtxQueueApp", "first")
        Dim hwndSecond As IntPtr = OpenAppWindow("FtxQueueApp", "second")
        Try
            ' A concurrent queue is used because the test thread reads it while the handler adds
            ' to it.
            Dim colSeen As New System.Collections.Concurrent.ConcurrentQueue(Of IntPtr)
            Dim objQueue As New FoxtrotExtender.CNewWindowQueueThread(Nothing, objProject)
            AddHandler objQueue.DetectedNewWindow,
                Sub(hwnd As IntPtr, ByRef objPkgBtn As CPackage_Button)
                    colSeen.Enqueue(hwnd)
                    ' Only the first window's handling throws; the test then checks that the queue
                    ' still handles the second one.
                    If hwnd = hwndFirst Then Throw New InvalidOperationException("the handler failed")
                End Sub
            objQueue.AddWindowHandle(hwndFirst)
            Assert.True(WaitFor(Function() colSeen.Contains(hwndFirst), 20000), "the first window was not handled")
            ' The second window is queued only once the first has been seen, so the handler's
            ' error has already been thrown by then.
            objQueue.AddWindowHandle(hwndSecond)
            Assert.True(WaitFor(Function() colSeen.Contains(hwndSecond), 20000), "the queue stopped after the error")
            objQueue.ProcessWindowHandles = False
        Finally
            CloseAppWindow(hwndFirst)
            CloseAppWindow(hwndSecond)
            objProject.CloseScriptProject()
        End Try
    End Sub

    <Fact>
    Public Sub NewWindowQueueMadeWithoutArgumentsTakesDiagnostics()
        Dim objDiag As New EvlaRo.CDiag
        Dim objQueue As New FoxtrotExtender.CNewWindowQueueThread()
        objQueue.Diagnostics = objDiag
        ' Assert.Same checks that the very object given is returned.
        Assert.Same(objDiag, objQueue.Diagnostics)
    End Sub

    <Fact>
    Public Sub PanelMenuItemInASubmenuRunsItsAction()
        Dim strOut As String = Path.Combine(mstrFolder, "app.txt")
        Dim objAction As New CPackage_Action With {.PackageActionType = genmPackageActionTypes.PackageActType_RunApp, .Order = 1}
        objAction.ExtProp.CreateProperty("EXEPATH", genmPropertyDataType.Str, genmPropertyType.genmPropTypeExternal)
        ' The action's EXEPATH is a recorder script, so a run of the action shows up as strOut
        ' appearing.
        objAction.ExtProp.SetValue("EXEPATH", NewRecorderScript(Path.Combine(mstrFolder, "app.sh"), strOut))
        ' Level 2 and order 2 put Print under More, which is level 1 and order 1.
        Dim objItem As New CPackage_MenuItem With {.ItemText = "Print", .ItemOrder = 2, .MenuItemType = genmPackageMenuItemType.RegularMenuItem, .ItemLevel = 2, .Visible = True}
        objItem.PackageActions.AddPackageAction(objAction)
        Dim objButton As New CPackage_Button With {.ButtonType = genmPackageButtonType.MenuButton, .ButtonText = "Tools", .ButtonDescription = "Tools menu"}
        objButton.MenuItems.AddMenuItem(New CPackage_MenuItem With {.ItemText = "More", .ItemOrder = 1, .MenuItemType = genmPackageMenuItemType.SubMenuItem, .ItemLevel = 1, .Visible = True}, True)
        objButton.MenuItems.AddMenuItem(objItem, True)

        Using frmPnl As New FoxtrotExtender.frmPanel With {.Diagnostics = New EvlaRo.CDiag, .Helper = New FoxtrotExtender.CHelper, .FTX_PkgBtn = objButton}
            frmPnl.Show()
            Find(Of Button)(frmPnl, "btnMain").PerformClick()
            ' Items(0) is the More submenu and its DropDownItems(0) is Print, so the click reaches
            ' an item that is only in a submenu.
            Dim objMore As ToolStripMenuItem = frmPnl.mobjMenuStrip.Items(0)
            objMore.DropDownItems(0).PerformClick()
            Assert.True(WaitFor(Function() File.Exists(strOut), 10000), "the submenu item's action did not run")
            frmPnl.mobjMenuStrip.Close()
        End Using
    End Sub

    <Fact>
    Public Sub OnlyNumberedTemporaryCopiesAreDeleted()
        ' Of these three files, only Orders_ESITEMP_2.fsp has a number suffix and the .fsp
        ' extension; the letter suffix and the .txt file must survive.
        For Each strName As String In {"Orders_ESITEMP_2.fsp", "Orders_ESITEMP_b.fsp", "Orders_ESITEMP_3.txt"}
            File.WriteAllText(Path.Combine(mstrFolder, strName), "")
        Next
        Dim objHelper As New FoxtrotExtender.CHelper
        For Each strFile As String In Directory.GetFiles(mstrFolder)
            ' Every file is passed, Orders.fsp included, so the helper must pick by name alone.
            objHelper.DeleteTempScriptProjectFile(strFile)
        Next
        ' An ordinal sort fixes the expected order: "." (0x2E) sorts before "_" (0x5F), and "3"
        ' (0x33) sorts before "b" (0x62).
        Assert.Equal({"Orders.fsp", "Orders_ESITEMP_3.txt", "Orders_ESITEMP_b.fsp"}, Directory.GetFiles(mstrFolder).Select(AddressOf Path.GetFileName).OrderBy(Function(s) s, StringComparer.Ordinal))
    End Sub

    <Fact>
    Public Sub StartWithWindowsOnMakesOneShortcutAndOffRemovesIt()
        Dim strAutostart As String = Path.GetDirectoryName(mstrShortcut)
        ' Starting with no shortcut means the shortcut checked below was made by this test.
        File.Delete(mstrShortcut)
        Using frmListener As New FoxtrotExtender.frmMain
            frmListener.Show()
            ChangeOptions(frmListener, Sub(frmOpt) Find(Of CheckBox)(frmOpt, "chkStartWithWindows").Checked = True)
            ' The wildcard also catches extra copies such as numbered duplicates, so matching a
            ' single path proves exactly one shortcut exists.
            Assert.Equal({mstrShortcut}, Directory.GetFiles(strAutostart, "Foxtrot Extender*"))
            Assert.Contains("TargetPath=" & GetType(FoxtrotExtender.frmMain).Assembly.Location, File.ReadAllText(mstrShortcut))

            ChangeOptions(frmListener, Sub(frmOpt) Find(Of CheckBox)(frmOpt, "chkStartWithWindows").Checked = False)
            Assert.Empty(Directory.GetFiles(strAutostart, "Foxtrot Extender*"))
            ' Turning the option off must also write it back as 0 in the prefs file.
            Assert.Contains("StartWithWindows: 0", File.ReadAllText(PrefsFilePath()))
            frmListener.Close()
        End Using
    End Sub

End Class
