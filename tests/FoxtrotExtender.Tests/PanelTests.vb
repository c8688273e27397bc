Option Strict Off
Option Explicit On

Imports System.IO
Imports Xunit

''' <summary>
''' Foxtrot Extender run as a user runs it (mono FoxtrotExtender.exe, its own process, from a copy
''' of the build beside a stand-in Foxtrot.exe that records its command line), with a prefs file
''' naming a script project whose package button targets windows of the class "FtxTestApp".
''' </summary>
Public Class PanelTests
    Implements IDisposable

    Private Const TARGET_CLASS As String = "FtxTestApp"

    Private ReadOnly mstrFolder As String = NewTempFolder()
    Private ReadOnly mobjPrefs As SavedPrefs
    Private ReadOnly mobjExtender As Process
    Private ReadOnly mcolWindows As New List(Of IntPtr)

    Public Sub New()
        'The program beside a Foxtrot.exe that records what it is given
        Dim strApp As String = Path.Combine(mstrFolder, "app")
        Directory.CreateDirectory(strApp)
        For Each strFile As String In Directory.GetFiles(AppContext.BaseDirectory)
            File.Copy(strFile, Path.Combine(strApp, Path.GetFileName(strFile)))
        Next
        NewRecorderScript(Path.Combine(strApp, "Foxtrot.exe"), Path.Combine(mstrFolder, "foxtrot.txt"))

        'The project: its package button's actions start commands that leave a file behind
        WriteProject(Path.Combine(mstrFolder, "Register.fsp"), TARGET_CLASS,
                     NewRecorderScript(Path.Combine(mstrFolder, "app.sh"), Path.Combine(mstrFolder, "app.txt")),
                     NewRecorderScript(Path.Combine(mstrFolder, "url.sh"), Path.Combine(mstrFolder, "url.txt")))
        mobjPrefs = New SavedPrefs("StartWithWindows: 0" & vbCrLf & "ScriptProjectPath: " & Path.Combine(mstrFolder, "Register.fsp") & vbCrLf & "ScriptProjectUpdatePath: " & vbCrLf)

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
        If Not mobjExtender.HasExited Then mobjExtender.Kill()
        mobjExtender.WaitForExit(5000)
        mobjPrefs.Dispose()
        Directory.Delete(mstrFolder, True)
        'The project's temporary database is made as "<folder>\Temp1.mdb" beside the folder
        For Each strFile As String In Directory.GetFiles(Path.GetTempPath()).Where(Function(f) Path.GetFileName(f).StartsWith(Path.GetFileName(mstrFolder) & "\"))
            File.Delete(strFile)
        Next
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
        Assert.True(WaitFor(Function() File.Exists(Path.Combine(mstrFolder, "foxtrot.txt")), 10000), "Foxtrot was not started")
        Dim strArgs As String = File.ReadAllText(Path.Combine(mstrFolder, "foxtrot.txt")).Trim()
        Assert.StartsWith("/FoxtrotX /Silent /Open ", strArgs)
        Assert.EndsWith(".fsp, NORELOAD /SetStartup Ring Up /RunSpeed Full /Run", strArgs)
    End Sub

End Class
