Option Strict Off
Option Explicit On

Imports System.IO
Imports Xunit

''' <summary>
''' Foxtrot Extender run as a user runs it (mono FoxtrotExtender.exe, its own process, from a copy
''' of the folder the README starts it in, Foxtrot's build, its tray icon in a tray (trayer)), with a prefs file naming a
''' script project whose package button targets windows of the class "FtxTestApp".
''' </summary>
Public Class PanelTests
    Implements IDisposable

    Private Const TARGET_CLASS As String = "FtxTestApp"

    Private ReadOnly mstrFolder As String = NewTempFolder()
    Private ReadOnly mobjPrefs As SavedPrefs
    Private ReadOnly mstrApp As String = Path.Combine(mstrFolder, "app")
    Private ReadOnly mobjTray As Process
    Private ReadOnly mobjExtender As Process
    Private ReadOnly mcolWindows As New List(Of IntPtr)

    Public Sub New()
        'The folder the README starts it in (and its languages)
        Dim strApp As String = mstrApp
        Dim strBuild As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../../Foxtrot/src/bin/Debug"))
        Directory.CreateDirectory(Path.Combine(strApp, "Languages"))
        For Each strFile As String In Directory.GetFiles(strBuild).Concat(Directory.GetFiles(Path.Combine(strBuild, "Languages")))
            File.Copy(strFile, strFile.Replace(strBuild, strApp))
        Next

        'The project: its package button's actions start commands that leave a file behind
        WriteProject(Path.Combine(mstrFolder, "Register.fsp"), TARGET_CLASS,
                     NewRecorderScript(Path.Combine(mstrFolder, "app.sh"), Path.Combine(mstrFolder, "app.txt")),
                     NewRecorderScript(Path.Combine(mstrFolder, "url.sh"), Path.Combine(mstrFolder, "url.txt")))
        mobjPrefs = New SavedPrefs("StartWithWindows: 0" & vbCrLf & "ScriptProjectPath: " & Path.Combine(mstrFolder, "Register.fsp") & vbCrLf & "ScriptProjectUpdatePath: " & vbCrLf)

        mobjTray = Process.Start(New ProcessStartInfo("trayer", "--edge top --align right --widthtype request") With {.UseShellExecute = False})
        Dim objStart As New ProcessStartInfo("mono", """" & Path.Combine(strApp, "FoxtrotExtender.exe") & """") With {.UseShellExecute = False, .WorkingDirectory = strApp}
        objStart.EnvironmentVariables("MONO_IOMAP") = "all"
        mobjExtender = Process.Start(objStart)
        If Not WaitFor(Function() WindowExists(LISTENER_TITLE), 30000) Then
            Dispose()
            Throw New TimeoutException("the listener window did not come")
        End If
        'The listener registers for new windows as it loads, right after its window is made.
        Threading.Thread.Sleep(4000)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each hwnd As IntPtr In mcolWindows
            CloseAppWindow(hwnd)
        Next
        KillFoxtrots(mstrApp)
        For Each objProcess As Process In {mobjExtender, mobjTray}
            If Not objProcess.HasExited Then objProcess.Kill()
            objProcess.WaitForExit(5000)
        Next
        mobjPrefs.Dispose()
        Directory.Delete(mstrFolder, True)
    End Sub

    Private Function OpenWindow(ByVal strClass As String) As IntPtr
        Dim hwnd As IntPtr = OpenAppWindow(strClass, strClass & " window")
        mcolWindows.Add(hwnd)
        Return hwnd
    End Function

    <Fact>
    Public Sub PanelComesOnWindowOfButtonsClassOnlyAndGoesWhenItCloses()
        Dim hwndTarget As IntPtr = OpenWindow(TARGET_CLASS)
        Assert.True(WaitFor(Function() VisibleWindows(PANEL_TITLE).Count = 1, 20000), "no panel came on the target window")

        OpenWindow("FtxOtherApp")
        Threading.Thread.Sleep(4000)
        Assert.Equal(1, VisibleWindows(PANEL_TITLE).Count)

        CloseAppWindow(hwndTarget)
        mcolWindows.Remove(hwndTarget)
        Assert.True(WaitFor(Function() Not WindowExists(PANEL_TITLE), 10000), "the panel stayed after its window closed")
    End Sub

    <Fact>
    Public Sub PanelButtonLaunchesAppAndUrlAndRunsTaskInFoxtrot()
        OpenWindow(TARGET_CLASS)
        Assert.True(WaitFor(Function() VisibleWindows(PANEL_TITLE).Count = 1, 20000), "no panel came on the target window")
        Threading.Thread.Sleep(1000)

        ClickMiddleOf(VisibleWindows(PANEL_TITLE)(0))

        Assert.True(WaitFor(Function() File.Exists(Path.Combine(mstrFolder, "app.txt")), 10000), "the application was not launched")
        Assert.True(WaitFor(Function() File.Exists(Path.Combine(mstrFolder, "url.txt")), 10000), "the URL was not launched")
        'Foxtrot opens the user's own project (not a copy), then stops at its licence
        Assert.True(WaitFor(Function() LicenceRefusalShown(), 60000), "Foxtrot did not reach its licence refusal")
        Assert.Contains("Foxtrot.exe /FoxtrotX /Silent /Open " & Path.Combine(mstrFolder, "Register.fsp") & ", NORELOAD /SetStartup Ring Up /RunSpeed Full /Run",
                        FoxtrotCommandLines(mstrApp).Values.Single())
    End Sub

    <Fact>
    Public Sub TrayDiagnosticsShowFoxtrotStartsFoxtrot()
        'The tray icon's menu: Options..., Diagnostics..., ...
        Assert.True(WaitFor(Function() FindTopWindow("panel") <> IntPtr.Zero, 10000), "no tray")
        ClickMiddleOf(FindTopWindow("panel"), True)
        Threading.Thread.Sleep(1000)
        PressKeys(Keys.Down, Keys.Down, Keys.Enter)
        Dim hwndShow As IntPtr
        Assert.True(WaitFor(Function()
                                hwndShow = FindDescendant(FindTopWindow("Diagnostics"), Function(t) t = "Show Foxtrot")
                                Return hwndShow <> IntPtr.Zero
                            End Function, 10000), "Diagnostics did not open")
        Threading.Thread.Sleep(1000)
        ClickMiddleOf(hwndShow)

        'Foxtrot is not seen running, so Show Foxtrot asks first: the user answers Yes
        Dim hwndYes As IntPtr
        Assert.True(WaitFor(Function()
                                hwndYes = FindDescendant(FindTopWindow("Foxtrot Extender"), Function(t) t.Replace("&", "") = "Yes")
                                Return hwndYes <> IntPtr.Zero
                            End Function, 10000), "Show Foxtrot asked nothing")
        Threading.Thread.Sleep(500)
        ClickMiddleOf(hwndYes)

        Assert.True(WaitFor(Function() LicenceRefusalShown(), 60000), "Foxtrot did not reach its licence refusal")
        Assert.Contains("Foxtrot.exe /FoxtrotX /Silent /OPMODE INTERACTIVE", FoxtrotCommandLines(mstrApp).Values.Single())
    End Sub

End Class
