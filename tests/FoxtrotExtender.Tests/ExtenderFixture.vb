' Gives the Extender tests their shared tools. OpenAppWindow and CloseAppWindow make and remove
' real X11 windows with a chosen class and title. Calls into user32 find, read and click windows
' and press keys, and /proc reads find and kill the processes started from a folder. WriteProject
' saves a script project with one hot button whose three actions run an app, open a URL and run a
' task, and SavedPrefs writes a test's prefs file and restores the earlier one on Dispose. The
' single display connection is opened lazily by OpenAppWindow and kept in a module field that
' CloseAppWindow reuses, so a window must be opened before one is closed.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports FTScriptProject
Imports GalvoTra
Imports JalriRel
Imports Xunit

''' <summary>
''' What the Foxtrot Extender tests share: windows of the test's own on the X display (Xlib, with
''' the class a package button names), the Windows API stand-in for finding and clicking the
''' Extender's panels, a script project file with one package button, and the Extender's prefs
''' file (saved and put back around each test).
''' </summary>
Public Module ExtenderFixture

    ''' <summary>
    ''' Titles compared exactly by the title lookups below.
    ''' </summary>
    Public Const PANEL_TITLE As String = "Foxtrot Extender Panel"
    Public Const LISTENER_TITLE As String = "Foxtrot Extender Listener"

#Region "X windows (libX11)"

    ''' <summary>
    ''' Sequential layout matches Xlib's XClassHint: two char pointers, res_name then res_class.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure XClassHint
        Public res_name As IntPtr
        Public res_class As IntPtr
    End Structure

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (ByVal dpy As IntPtr) As IntPtr
    Private Declare Function XCreateSimpleWindow Lib "libX11.so.6" (ByVal dpy As IntPtr, ByVal parent As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal width As UInteger, ByVal height As UInteger, ByVal border_width As UInteger, ByVal border As IntPtr, ByVal background As IntPtr) As IntPtr
    Private Declare Function XSetClassHint Lib "libX11.so.6" (ByVal dpy As IntPtr, ByVal w As IntPtr, ByRef hint As XClassHint) As Integer
    Private Declare Function XStoreName Lib "libX11.so.6" (ByVal dpy As IntPtr, ByVal w As IntPtr, ByVal name As String) As Integer
    Private Declare Function XMapWindow Lib "libX11.so.6" (ByVal dpy As IntPtr, ByVal w As IntPtr) As Integer
    Private Declare Function XDestroyWindow Lib "libX11.so.6" (ByVal dpy As IntPtr, ByVal w As IntPtr) As Integer
    Private Declare Function XFlush Lib "libX11.so.6" (ByVal dpy As IntPtr) As Integer

    ''' <summary>
    ''' The X display connection; it stays IntPtr.Zero until the first OpenAppWindow call.
    ''' </summary>
    Private mptrDisplay As IntPtr

    ''' <summary>Shows a new top-level window of the given class (WM_CLASS) and title; returns its handle.</summary>
    Public Function OpenAppWindow(ByVal strClass As String, ByVal strTitle As String) As IntPtr
        ' XOpenDisplay with a null name connects to the display named by the DISPLAY environment
        ' variable.
        If mptrDisplay = IntPtr.Zero Then mptrDisplay = XOpenDisplay(IntPtr.Zero)
        ' Makes a borderless 400 by 300 window at 100,100 on the root window, with background
        ' pixel &HFFFFFF.
        Dim hwnd As IntPtr = XCreateSimpleWindow(mptrDisplay, XDefaultRootWindow(mptrDisplay), 100, 100, 400, 300, 0, IntPtr.Zero, New IntPtr(&HFFFFFF))
        ' res_name is the class in lower case and res_class is the class as given, so "Notepad"
        ' gives notepad and Notepad, as ANSI strings in unmanaged memory.
        Dim objHint As New XClassHint With {.res_name = Marshal.StringToHGlobalAnsi(strClass.ToLower()), .res_class = Marshal.StringToHGlobalAnsi(strClass)}
        XSetClassHint(mptrDisplay, hwnd, objHint)
        XStoreName(mptrDisplay, hwnd, strTitle)
        ' The window is mapped only after its class and title are set, so it appears with both.
        XMapWindow(mptrDisplay, hwnd)
        ' Xlib buffers requests; XFlush sends them now, so the window shows before the test goes
        ' on.
        XFlush(mptrDisplay)
        ' The value is an X window id carried in an IntPtr.
        Return hwnd
    End Function

    Public Sub CloseAppWindow(ByVal hwnd As IntPtr)
        XDestroyWindow(mptrDisplay, hwnd)
        XFlush(mptrDisplay)
    End Sub

#End Region

#Region "Windows API (the native stand-in)"

    <StructLayout(LayoutKind.Sequential)>
    Public Structure RECTL
        Public Left, Top, Right, Bottom As Integer
    End Structure

    <DllImport("user32", EntryPoint:="FindWindowExA", CharSet:=CharSet.Ansi)>
    Private Function FindWindowEx(ByVal hwndParent As IntPtr, ByVal hwndChildAfter As IntPtr, ByVal lpszClass As String, ByVal lpszWindow As String) As IntPtr
    End Function
    <DllImport("user32")>
    Private Function IsWindowVisible(ByVal hwnd As IntPtr) As Integer
    End Function
    <DllImport("user32")>
    Private Function GetWindowRect(ByVal hwnd As IntPtr, ByRef lpRect As RECTL) As Integer
    End Function
    <DllImport("user32")>
    Private Function SetCursorPos(ByVal x As Integer, ByVal y As Integer) As Integer
    End Function
    <DllImport("user32")>
    Private Sub mouse_event(ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal dwData As Integer, ByVal dwExtraInfo As IntPtr)
    End Sub

    ''' <summary>The visible top-level windows with this title.</summary>
    Public Function VisibleWindows(ByVal strTitle As String) As List(Of IntPtr)
        Dim colFound As New List(Of IntPtr)
        ' A null parent and a null class make FindWindowEx walk the top-level windows whose title
        ' matches exactly; each later call continues after the previous match until it returns
        ' zero.
        Dim hwnd As IntPtr = FindWindowEx(IntPtr.Zero, IntPtr.Zero, Nothing, strTitle)
        Do While hwnd <> IntPtr.Zero
            ' Hidden matches are left out but still move the walk on.
            If IsWindowVisible(hwnd) <> 0 Then colFound.Add(hwnd)
            hwnd = FindWindowEx(IntPtr.Zero, hwnd, Nothing, strTitle)
        Loop
        Return colFound
    End Function

    Public Function WindowExists(ByVal strTitle As String) As Boolean
        ' True for any match, visible or hidden.
        Return FindWindowEx(IntPtr.Zero, IntPtr.Zero, Nothing, strTitle) <> IntPtr.Zero
    End Function

    ''' <summary>A left (or right) click in the middle of the window, as a user's mouse gives it.</summary>
    Public Sub ClickMiddleOf(ByVal hwnd As IntPtr, Optional ByVal blnRight As Boolean = False)
        Dim rc As RECTL
        GetWindowRect(hwnd, rc)
        ' The centre of the window's screen rectangle by integer halves: left 100 and right 500
        ' give x 300.
        SetCursorPos((rc.Left + rc.Right) \ 2, (rc.Top + rc.Bottom) \ 2)
        ' &H2 and &H4 are left down and left up, and &H8 and &H10 are right down and right up;
        ' with no move flag, the click lands where the cursor was just put.
        mouse_event(If(blnRight, &H8, &H2), 0, 0, 0, IntPtr.Zero)
        mouse_event(If(blnRight, &H10, &H4), 0, 0, 0, IntPtr.Zero)
    End Sub

    <DllImport("user32")>
    Private Sub keybd_event(ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As IntPtr)
    End Sub
    Private Delegate Function EnumWindowsProc(ByVal hwnd As IntPtr, ByVal lParam As IntPtr) As Boolean
    <DllImport("user32")>
    Private Function EnumChildWindows(ByVal hwndParent As IntPtr, ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As IntPtr) As Boolean
    End Function
    <DllImport("user32", EntryPoint:="GetWindowTextW", CharSet:=CharSet.Unicode)>
    Private Function GetWindowText(ByVal hwnd As IntPtr, ByVal lpString As Text.StringBuilder, ByVal nMaxCount As Integer) As Integer
    End Function

    ''' <summary>Presses and lets go of the keys (virtual-key codes), as a user's keyboard gives them.</summary>
    Public Sub PressKeys(ParamArray aryKeys() As Byte)
        For Each bytKey As Byte In aryKeys
            ' Flag 0 presses and flag 2 (KEYEVENTF_KEYUP) releases, so each key goes down and up
            ' before the next; keys are never held together as a chord.
            keybd_event(bytKey, 0, 0, IntPtr.Zero)
            keybd_event(bytKey, 0, 2, IntPtr.Zero)
            ' The 300 ms pause between keys gives the receiving window time to act on each key.
            Threading.Thread.Sleep(300)
        Next
    End Sub

    ''' <summary>The first window inside hwndParent whose text fits; IntPtr.Zero when none does.</summary>
    Public Function FindDescendant(ByVal hwndParent As IntPtr, ByVal fnText As Func(Of String, Boolean)) As IntPtr
        Dim hwndFound As IntPtr = IntPtr.Zero
        ' A zero parent returns zero at once, so FindTopWindow finding nothing makes
        ' LicenceRefusalShown False.
        If hwndParent = IntPtr.Zero Then Return hwndFound
        ' EnumChildWindows visits descendants at every depth, not only direct children.
        EnumChildWindows(hwndParent, Function(hwnd, l)
                                         Dim sbText As New Text.StringBuilder(1024)
                                         ' Text beyond 1023 characters is cut off before fnText
                                         ' sees it.
                                         GetWindowText(hwnd, sbText, sbText.Capacity)
                                         If fnText(sbText.ToString()) Then hwndFound = hwnd
                                         ' Returning False once a match is stored stops the
                                         ' enumeration, so the first match in enumeration order
                                         ' wins.
                                         Return hwndFound = IntPtr.Zero
                                     End Function, IntPtr.Zero)
        Return hwndFound
    End Function

    Public Function FindTopWindow(ByVal strTitle As String) As IntPtr
        Return FindWindowEx(IntPtr.Zero, IntPtr.Zero, Nothing, strTitle)
    End Function

    ''' <summary>A Foxtrot started by the Extender shows its licence refusal (its main window is titled FoxtrotX).</summary>
    Public Function LicenceRefusalShown() As Boolean
        Return FindDescendant(FindTopWindow("FoxtrotX"), Function(t) t.Contains("could not verify its licence")) <> IntPtr.Zero
    End Function

    ''' <summary>The command lines of the running processes of strFolder's Foxtrot.exe, by process id.</summary>
    Public Function FoxtrotCommandLines(ByVal strFolder As String) As Dictionary(Of Integer, String)
        Dim dicFound As New Dictionary(Of Integer, String)
        ' Each numeric /proc entry is a process id; TryParse skips the other entries.
        For Each strProc As String In Directory.GetDirectories("/proc")
            Dim intPid As Integer
            If Not Integer.TryParse(Path.GetFileName(strProc), intPid) Then Continue For
            Try
                ' cmdline separates arguments with NUL characters, which become spaces here.
                Dim strCmdLine As String = File.ReadAllText(Path.Combine(strProc, "cmdline")).Replace(ChrW(0), " ")
                ' A substring match on the full path of strFolder's Foxtrot.exe, so a process that
                ' runs it through another program is found too.
                If strCmdLine.Contains(Path.Combine(strFolder, "Foxtrot.exe")) Then dicFound(intPid) = strCmdLine
            Catch ex As IOException
            End Try
        Next
        Return dicFound
    End Function

    Public Sub KillFoxtrots(ByVal strFolder As String)
        For Each intPid As Integer In FoxtrotCommandLines(strFolder).Keys
            Try
                ' GetProcessById throws ArgumentException for a process that has already exited,
                ' and that id is skipped.
                Process.GetProcessById(intPid).Kill()
            Catch ex As ArgumentException
            End Try
        Next
    End Sub

    ''' <summary>Waits (pumping this thread's messages) until the condition holds or the time is up.</summary>
    Public Function WaitFor(ByVal fnCondition As Func(Of Boolean), ByVal intMilliseconds As Integer) As Boolean
        ' The condition is tested before each 50 ms sleep and once more after the deadline, so
        ' even zero milliseconds tests it twice.
        Dim dtEnd As Date = Now.AddMilliseconds(intMilliseconds)
        Do
            If fnCondition() Then Return True
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop While Now < dtEnd
        Return fnCondition()
    End Function

#End Region

#Region "Script project and prefs"

    Public Function NewTempFolder() As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "FoxtrotExtenderTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Return strFolder
    End Function

    ''' <summary>An executable shell script that writes its arguments to strOutFile.</summary>
    Public Function NewRecorderScript(ByVal strPath As String, ByVal strOutFile As String) As String
        ' echo "$@" writes all the arguments on one line, separated by spaces, and replaces the
        ' file on each run.
        File.WriteAllText(strPath, "#!/bin/sh" & vbLf & "echo ""$@"" > '" & strOutFile & "'" & vbLf)
        ' WaitForExit makes sure the script is executable before its path is returned.
        Process.Start("chmod", "+x '" & strPath & "'").WaitForExit()
        Return strPath
    End Function

    Private Sub SetProp(ByVal objProps As CProperties, ByVal strName As String, ByVal venmType As genmPropertyDataType, ByVal objValue As Object)
        ' The property is created as external before its value is set.
        objProps.CreateProperty(strName, venmType, genmPropertyType.genmPropTypeExternal)
        objProps.SetValue(strName, objValue)
    End Sub

    Private Function NewPackageAction(ByVal venmType As genmPackageActionTypes, ByVal intOrder As Integer, ParamArray aryProps() As Object) As CPackage_Action
        Dim objAction As New CPackage_Action With {.PackageActionType = venmType, .Order = intOrder}
        ' aryProps holds name and value pairs, names at even indices; ("URL", x) gives one
        ' property URL with value x. An odd count throws at the last index.
        For intIndex As Integer = 0 To UBound(aryProps) Step 2
            SetProp(objAction.ExtProp, CStr(aryProps(intIndex)), genmPropertyDataType.Str, aryProps(intIndex + 1))
        Next
        Return objAction
    End Function

    ''' <summary>
    ''' Writes a script project with the task "Ring Up" and one hot button for windows of
    ''' strTargetClass shown by this test process: its actions launch strAppPath, launch strUrl and
    ''' run "Ring Up" in Foxtrot.
    ''' </summary>
    Public Sub WriteProject(ByVal strPath As String, ByVal strTargetClass As String, ByVal strAppPath As String, ByVal strUrl As String)
        Dim objProject As New CScriptProject
        With objProject
            ' Every part of the project is set to a new empty object before the task group and
            ' task are added.
            .SessionSettings = New CSessionSettings
            .CurrentUser = New CUser
            .RunSettings = New CRunSettings With {.Core = New CCore}
            .Variables = New CVariables
            .LookupLists = New CLookupLists
            .FileTemplates = New CFileTemplates
        End With
        objProject.AddTaskGroup("General", True, "", False, True)
        objProject.AddTask("Ring Up", genmTaskType.Startup, "", "General", "", False, True)

        'The program of the target windows: this test process
        Dim objProgram As ProcessModule = Process.GetCurrentProcess().MainModule

        Dim objButton As New CPackage_Button
        With objButton
            .ButtonType = genmPackageButtonType.BtnType_HotButton
            .ButtonStyle = genmPackageButtonStyle.BtnStyle_IconAndText
            .ButtonText = "Ring Up"
            .ButtonDescription = "Ring Up button"
            ' The button targets windows of strTargetClass that belong to the program running this
            ' test, which owns the windows OpenAppWindow shows; caption validation is off.
            .TargetAppInfo.ClassName = strTargetClass
            SetProp(.TargetAppInfo.ExtProp, "APPNAME", genmPropertyDataType.Str, objProgram.FileVersionInfo.FileDescription)
            SetProp(.TargetAppInfo.ExtProp, "EXEPATH", genmPropertyDataType.Str, objProgram.FileName)
            SetProp(.TargetAppInfo.ExtProp, "USE_CAPTION_VALIDATION", genmPropertyDataType.Bln, False)
            SetProp(.TargetAppInfo.ExtProp, "CAPTION_VALIDATION", genmPropertyDataType.Lng, genmCaptionValidation.genmCaptionValidationBestMatch)
            .PackageActions.AddPackageAction(NewPackageAction(genmPackageActionTypes.PackageActType_RunApp, 1, "EXEPATH", strAppPath))
            .PackageActions.AddPackageAction(NewPackageAction(genmPackageActionTypes.PackageActType_LaunchURL, 2, "URL", strUrl))
            ' Run Task names the task by the GUID of the task added above, so AddTask must come
            ' before this line.
            .PackageActions.AddPackageAction(NewPackageAction(genmPackageActionTypes.PackageActType_RunTask, 3, "TASKGUID", objProject.Task("Ring Up").TaskGUID, "SAVESCRIPTPROJECT", "0"))
        End With
        objProject.IntegrationPackage.PackageButtons.AddButton(objButton)

        objProject.FullPath = strPath
        ' The test fails unless WriteScriptProject returns True.
        Assert.True(objProject.WriteScriptProject(False))
    End Sub

    ''' <summary>The Extender's prefs file (the Foxtrot Suite data folder).</summary>
    Public Function PrefsFilePath() As String
        ' Backslashes become slashes and the file name is appended directly, so the folder string
        ' has to end in a separator for the result to be a path inside it.
        Return New FTWin32.CWin32Helper().GetFoxtrotProgramDataFolder().Replace("\"c, "/"c) & "FoxtrotExtenderPrefs.txt"
    End Function

    ''' <summary>Keeps the user's prefs file aside while a test writes its own; Dispose puts it back.</summary>
    Public Class SavedPrefs
        Implements IDisposable

        ''' <summary>
        ''' The path is read once, when a SavedPrefs is created.
        ''' </summary>
        Private ReadOnly mstrPath As String = PrefsFilePath()
        Private ReadOnly mstrSaved As String

        Public Sub New(ByVal strPrefs As String)
            Directory.CreateDirectory(Path.GetDirectoryName(mstrPath))
            ' Creates the folder if it is missing, keeps the old text when a file exists, and then
            ' overwrites the file with strPrefs.
            If File.Exists(mstrPath) Then mstrSaved = File.ReadAllText(mstrPath)
            File.WriteAllText(mstrPath, strPrefs)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' mstrSaved is Nothing when no file existed before, so the test's file is deleted;
            ' otherwise the old text is written back.
            If mstrSaved Is Nothing Then File.Delete(mstrPath) Else File.WriteAllText(mstrPath, mstrSaved)
        End Sub
    End Class

#End Region

End Module
