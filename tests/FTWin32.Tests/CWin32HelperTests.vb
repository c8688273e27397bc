' Drives CWin32Helper and CTarget_Helper against live windows and real files, asserting what each
' call returns. Each test instance owns one GUID-named temp folder. NewTempFolder creates that
' folder on demand and Dispose deletes it, so files from one test never reach another. Pump lets
' the message loop run between window calls so that moves, shows and paints take effect before
' they are read back. CSendInputTests borrows Pump for the same reason.
Option Strict Off
Option Explicit On

Imports System.IO
Imports FTWin32
Imports Xunit

''' <summary>
''' Jobs of CWin32Helper and CTarget_Helper as their callers use them, on the X display (Xvfb)
''' through the native Windows API stand-in.
''' </summary>
Public Class CWin32HelperTests
    Implements IDisposable

    ''' <summary>
    ''' The GUID keeps the folder unique per instance. xUnit builds a fresh instance for each test,
    ''' so every test gets its own folder. The folder is not created until NewTempFolder is called.
    ''' </summary>
    Private mstrTempFolder As String = Path.Combine(Path.GetTempPath(), "ftwin32_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Every call returns the same path. CreateDirectory does nothing when the folder already
    ''' exists, so a test may call this more than once.
    ''' </summary>
    Private Function NewTempFolder() As String
        Directory.CreateDirectory(mstrTempFolder)
        Return mstrTempFolder
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Checked first because tests that never call NewTempFolder leave no folder behind. The
        ' delete is recursive, so subfolders such as the zip source and target go too.
        If Directory.Exists(mstrTempFolder) Then Directory.Delete(mstrTempFolder, True)
    End Sub

    ''' <summary>
    ''' Calls DoEvents, then sleeps 20 ms, until the deadline passes. For example, Pump(300) gives
    ''' roughly fifteen passes. The count is only approximate because each pass also costs the time
    ''' DoEvents takes.
    ''' </summary>
    Friend Shared Sub Pump(ByVal intMilliseconds As Integer)
        Dim dtEnd As Date = Now.AddMilliseconds(intMilliseconds)
        Do While Now < dtEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    <Fact>
    Public Sub FindsReadsMovesShowsAndCapturesOwnWindow()
        Dim strTitle As String = "FTWin32 test window " & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim strPng As String = Path.Combine(NewTempFolder(), "shot.png")
        Dim objWin32 As New CWin32Helper
        Dim objTarget As New CTarget_Helper
        Dim aryByTitle() As IntPtr = Nothing
        Dim aryByClass() As IntPtr = Nothing
        Dim rectWindow As modAPI_Windows.RECT

        Using frm As New Form
            frm.Text = strTitle
            frm.StartPosition = FormStartPosition.Manual
            frm.Bounds = New Rectangle(40, 50, 300, 200)
            frm.BackColor = Color.Red
            frm.Show()
            Pump(700)

            ' By title: an empty class name with partial class matching accepts every class.
            objTarget.MyFindWindowEx(IntPtr.Zero, "", strTitle, aryByTitle, True, False, -1)
            ' The result array is read from index 1. An upper bound of 1 means exactly one window
            ' matched, and element 0 is left unused.
            Assert.Equal(1, UBound(aryByTitle))
            Dim hwnd As IntPtr = aryByTitle(1)
            Assert.Equal(strTitle, objWin32.GetWndCaption(hwnd))

            Dim strClass As String = objWin32.GetWndClassName(hwnd)
            Assert.NotEqual("", strClass)
            ' Contains rather than Equal, because other windows may share the form's class name.
            objTarget.FindMatchingWindows_ByClassName(IntPtr.Zero, strClass, False, True, aryByClass)
            Assert.Contains(hwnd, aryByClass)

            Assert.True(objWin32.MoveWindow(hwnd, 120, 140, 320, 240, True))
            Pump(300)
            Assert.True(objWin32.GetWindowScreenRect(hwnd, rectWindow))
            ' RECT holds right and bottom edges, so width and height are derived from them. With
            ' left 120 and width 320, the right edge is 440.
            Assert.Equal(New Integer() {120, 140, 320, 240}, New Integer() {rectWindow.Left, rectWindow.Top, rectWindow.Right - rectWindow.Left, rectWindow.Bottom - rectWindow.Top})

            ' Each visibility change is pumped before it is checked, since it takes effect through
            ' the message loop.
            objWin32.ShowWindow(hwnd, FenreBex.genmShowWindow.HIDE)
            Pump(300)
            Assert.False(objWin32.IsWindowVisible(hwnd))
            objWin32.ShowWindow(hwnd, FenreBex.genmShowWindow.SW_SHOW)
            Pump(500)
            Assert.True(objWin32.IsWindowVisible(hwnd))

            ' The capture covers the moved window, so it is 320 by 240. Point (160,130) lies well
            ' below the top edge, so it falls on the red background rather than the frame.
            Assert.True(objWin32.SaveScreenshot(hwnd, strPng, GalvoTra.genmScreenshotFileFormat.PNG))
            Using bmpShot As New Bitmap(strPng)
                Assert.Equal(New Size(320, 240), bmpShot.Size)
                Dim clrCentre As Color = bmpShot.GetPixel(160, 130)
                Assert.Equal(New Integer() {255, 0, 0}, New Integer() {clrCentre.R, clrCentre.G, clrCentre.B})
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub OnlyAFramedOrCaptionedWindowHasATitleBar()
        Dim objWin32 As New CWin32Helper
        Using frm As New Form
            Dim pnl As New Panel
            pnl.Bounds = New Rectangle(10, 10, 50, 50)
            frm.Controls.Add(pnl)
            frm.Show()
            Pump(500)
            ' The form is a captioned top-level window; the panel is a child with no caption,
            ' border or frame.
            Assert.True(objWin32.IsWindowWithTitleBar(frm.Handle))
            Assert.False(objWin32.IsWindowWithTitleBar(pnl.Handle))
        End Using
    End Sub

    <Fact>
    Public Sub WritesThenReadsIniValue()
        Dim objWin32 As New CWin32Helper
        Dim strIni As String = Path.Combine(NewTempFolder(), "session.ini")

        Assert.True(objWin32.WritePrivateProfileString("SessionMgr", "Server", "127.0.0.1", strIni))
        Assert.True(objWin32.WritePrivateProfileString("PATHS", "UsersPath", "users", strIni))

        ' The third argument is the default. It is returned only when the key is absent, as the
        ' third assertion shows.
        Assert.Equal("127.0.0.1", objWin32.GetPrivateProfileString("SessionMgr", "Server", "NO_SERVER_PATH", strIni))
        Assert.Equal("users", objWin32.GetPrivateProfileString("PATHS", "UsersPath", "", strIni))
        Assert.Equal("NO_SERVER_PATH", objWin32.GetPrivateProfileString("SessionMgr", "Missing", "NO_SERVER_PATH", strIni))
    End Sub

    <Fact>
    Public Sub ZipsThenUnzipsFolder()
        Dim objWin32 As New CWin32Helper
        Dim strRoot As String = NewTempFolder()
        Dim strSource As String = Path.Combine(strRoot, "source")
        Dim strTarget As String = Path.Combine(strRoot, "target")
        Dim strZip As String = Path.Combine(strRoot, "folder.zip")

        Directory.CreateDirectory(Path.Combine(strSource, "sub"))
        File.WriteAllText(Path.Combine(strSource, "a.txt"), "first file")
        File.WriteAllText(Path.Combine(strSource, "sub", "b.txt"), "second file")

        ' A source file that a writer holds open is zipped all the same.
        Using objWriter As New FileStream(Path.Combine(strSource, "a.txt"), FileMode.Append, FileAccess.Write, FileShare.Read)
            ' The source path ends in a separator. The archive still holds the folder itself, and
            ' 0 is the result expected on success.
            Assert.Equal(0, objWin32.ZipDirectory(strZip, strSource & Path.DirectorySeparatorChar))
        End Using
        Assert.True(File.Exists(strZip))

        ' The archive holds the folder itself, so unzipping recreates "source" below the target.
        Assert.Equal(0, objWin32.UnzipAllFiles(strZip, strTarget, GalvoTra.genmZipDuplicatesMode.Replace))
        Assert.Equal("first file", File.ReadAllText(Path.Combine(strTarget, "source", "a.txt")))
        Assert.Equal("second file", File.ReadAllText(Path.Combine(strTarget, "source", "sub", "b.txt")))
    End Sub

    ''' <summary>A path rooted at "/" (either separator after it) is a valid local path here; copy and rename work on it.</summary>
    <Fact>
    Public Sub RootedPathsOfThisMachine_AreValidLocalPaths_CopyAndRenameTakeThem()
        Dim objWin32 As New CWin32Helper
        Dim strRoot As String = NewTempFolder()
        Dim strPathRoot As String = ""
        File.WriteAllText(Path.Combine(strRoot, "a.txt"), "first file")

        ' Mixed separators after the root are accepted. The ByRef argument receives the path's
        ' root, "/" on this machine.
        Assert.True(objWin32.IsValidPath(strRoot & "\sub/a.txt", strPathRoot))
        Assert.Equal("/", strPathRoot)
        ' A doubled separator makes the path invalid.
        Assert.False(objWin32.IsValidPath(strRoot & "//a.txt"))
        Assert.True(objWin32.IsLocalPath(strRoot))
        Assert.True(objWin32.CopyFile(strRoot & "/a.txt", strRoot & "/b.txt"))
        ' The new name is given bare. The file stays in its folder, which is where c.txt is then
        ' read from.
        Assert.True(objWin32.RenameFile(strRoot & "/b.txt", "c.txt"))
        Assert.Equal("first file", File.ReadAllText(Path.Combine(strRoot, "c.txt")))
    End Sub

    <Fact>
    Public Sub MatchesStringsWithWildcards()
        Dim objWin32 As New CWin32Helper

        ' ? one char, # one digit, * any run, {..} a set; the target is trimmed and case ignored.
        Assert.True(objWin32.IsStringMatch("  Invoice 2023.pdf ", "inv?ice ####.pdf", True, True, False, True))
        Assert.True(objWin32.IsStringMatch("Invoice 2023.pdf", "{HI}nvoice*", False, False, False, True))
        Assert.False(objWin32.IsStringMatch("Invoice 2023.pdf", "{!HI}nvoice*", False, False, False, True))
        ' Without wildcards * is a plain character, and a partial match finds text inside.
        Assert.True(objWin32.IsStringMatch("a*b", "a*b", False, False, False, False))
        ' With wildcards off, the * here must match a literal asterisk, so "axxb" fails.
        Assert.False(objWin32.IsStringMatch("axxb", "a*b", False, False, False, False))
        Assert.True(objWin32.IsStringMatch("The Invoice 2023", "invoice", False, True, True, False))
        ' A harmless miss: no error, just False.
        Assert.False(objWin32.IsStringMatch("Invoice 2023.pdf", "Receipt*", False, True, False, True))
    End Sub

    ''' <summary>
    ''' "database" starts with the text "data" but is not below the folder, which is why it is
    ''' expected false. Neither folder is ever created, so the result rests on the path strings
    ''' alone.
    ''' </summary>
    <Theory>
    <InlineData("data", "database", False)>
    <InlineData("data", "data/logs", True)>
    Public Sub IsSubDirectory_TakesOnlyPathsBelowTheRootFolder(ByVal strRoot As String, ByVal strPath As String, ByVal blnExpected As Boolean)
        Dim objWin32 As New CWin32Helper
        Dim strTemp As String = NewTempFolder()

        ' Both paths are joined to the temp folder with "/", as the cases above write them.
        Assert.Equal(blnExpected, objWin32.IsSubDirectory(strTemp & "/" & strRoot, strTemp & "/" & strPath))
    End Sub

End Class
