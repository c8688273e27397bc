' Drives the builder's selector and Record Mouse against real windows of other programs, then
' replays the resulting task and checks what those programs received. Helper programs are started
' through StartProgram, which records each process so EndPrograms can end them in every test's
' Finally block. Window positions come from xdotool, and pointer and key events are sent with it,
' while WaitUntil keeps the message loop pumping so the Foxtrot forms can react. Target and Pick
' must run in that order: Target leaves the kinds menu open, and Pick clicks one of its items.
Option Explicit On
Option Strict Off

Imports System.IO
Imports System.Windows.Forms
Imports FTScriptProject
Imports GalvoTra
Imports Xunit

''' <summary>
''' Actions made on other programs' windows with the builder bar's selector and Tools > Record
''' Mouse, with real pointer and key events (xdotool, Debian's package) on those programs (xterm,
''' xclock), then run through the run bar's Play.
''' </summary>
Public Class TargetingTests

    ''' <summary>
    ''' Processes started by StartProgram in the current test, killed and cleared by EndPrograms.
    ''' </summary>
    Private ReadOnly mlstStarted As New List(Of Process)

#Region "Other programs and the pointer"
    ''' <summary>Runs xdotool with the arguments given; its output.</summary>
    Private Shared Function Xdo(ByVal ParamArray aryArgs() As String) As String
        ' Any argument containing a space is wrapped in double quotes so xdotool receives it as
        ' one argument, for example a window title such as "Typing 1a2b3c4d".
        Dim objStart As New ProcessStartInfo("xdotool", String.Join(" ", aryArgs.Select(Function(a) If(a.Contains(" "), """" & a & """", a)))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Using objXdo As Process = Process.Start(objStart)
            ' A 30-second limit stops a search that never matches from hanging the test; the
            ' process is killed before the TimeoutException is raised.
            If Not objXdo.WaitForExit(30000) Then
                objXdo.Kill()
                Throw New TimeoutException("xdotool " & objStart.Arguments)
            End If
            Return objXdo.StandardOutput.ReadToEnd().Trim()
        End Using
    End Function

    ''' <summary>Starts a program (ended when the test ends) and waits for its window of that name; the window's screen rectangle.</summary>
    Private Function StartProgram(ByVal strWindowName As String, ByVal strFile As String, ByVal ParamArray aryArgs() As String) As Rectangle
        ' The process is recorded before waiting for its window, so EndPrograms still ends it if
        ' the window never appears and WindowRect throws.
        mlstStarted.Add(Process.Start(New ProcessStartInfo(strFile, String.Join(" ", aryArgs)) With {.UseShellExecute = False, .RedirectStandardInput = True}))
        Return WindowRect(strWindowName)
    End Function

    ''' <summary>The screen rectangle of the visible window of that name, once it is there.</summary>
    Private Shared Function WindowRect(ByVal strWindowName As String) As Rectangle
        ' The ^ and $ anchors make the name an exact match, and --sync makes xdotool wait until
        ' such a window exists; only the first matching id is used.
        Dim strId As String = Xdo("search", "--sync", "--onlyvisible", "--name", "^" & strWindowName & "$").Split(ControlChars.Lf)(0)
        ' The --shell output is a set of KEY=VALUE lines (X, Y, WIDTH, HEIGHT and others), and
        ' each is turned into a dictionary entry with an integer value.
        Dim dicGeometry As Dictionary(Of String, Integer) = Xdo("getwindowgeometry", "--shell", strId).Split(ControlChars.Lf).
            Select(Function(l) l.Split("="c)).ToDictionary(Function(a) a(0), Function(a) CInt(a(1)))
        Return New Rectangle(dicGeometry("X"), dicGeometry("Y"), dicGeometry("WIDTH"), dicGeometry("HEIGHT"))
    End Function

    ''' <summary>Waits (the message loop running) until the condition holds.</summary>
    Private Shared Sub WaitUntil(ByVal objCondition As Func(Of Boolean), ByVal strWhat As String, Optional ByVal intSeconds As Integer = 20)
        Dim datEnd As Date = Now.AddSeconds(intSeconds)
        ' The condition is checked before each pump, so a condition that already holds returns
        ' without waiting.
        Do Until objCondition()
            If Now > datEnd Then Throw New TimeoutException(strWhat)
            ' The message loop is pumped instead of sleeping, so Foxtrot's forms and menus can
            ' process the events the condition depends on.
            FoxtrotHarness.Pump(50)
        Loop
    End Sub

    ''' <summary>A click of the pointer's left button at a point of the screen.</summary>
    Private Shared Sub ClickAt(ByVal pntScreen As Point)
        Xdo("mousemove", CStr(pntScreen.X), CStr(pntScreen.Y))
        ' The short pump between moving and clicking lets the move register first, so the click
        ' lands at the new position.
        FoxtrotHarness.Pump(150)
        Xdo("click", "1")
    End Sub
#End Region

#Region "The selector"
    Private Shared Function BuilderBar(ByVal objFixture As BuilderFixture) As FOXControls.ucBuilderBar
        Return objFixture.Member(Of FOXControls.ucBuilderBar)("ucBuilderBar1")
    End Function

    ''' <summary>The builder bar's selector, then a click on the screen: the kinds the bar offers for the target.</summary>
    Private Shared Function Target(ByVal objFixture As BuilderFixture, ByVal pntScreen As Point) As String()
        ' The menu is fetched before the selector is clicked, so the same menu object can be
        ' watched for becoming visible.
        Dim mnuKinds As ContextMenuStrip = BuilderBar(objFixture).TargetKindsMenu
        FoxtrotHarness.ClickButton(BuilderBar(objFixture), "btnSelector")
        FoxtrotHarness.Pump(300)
        ' While targeting, the main window must be entirely off the primary screen so it cannot
        ' cover the click's target.
        Assert.False(OnScreen(objFixture), "The main window steps aside while targeting.")
        ClickAt(pntScreen)
        WaitUntil(Function() mnuKinds.Visible, "the kinds offered for the target")
        ' The result is the menu items' texts in menu order, which the tests compare as exact
        ' arrays.
        Return mnuKinds.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text).ToArray()
    End Function

    ''' <summary>
    ''' True while any part of the main window overlaps the primary screen's bounds.
    ''' </summary>
    Private Shared Function OnScreen(ByVal objFixture As BuilderFixture) As Boolean
        Return Screen.PrimaryScreen.Bounds.IntersectsWith(objFixture.Harness.Form.Bounds)
    End Function

    ''' <summary>Picks a kind the bar offers; its action editor opens, where the properties given are filled in and OK pressed.</summary>
    Private Shared Sub Pick(ByVal objFixture As BuilderFixture, ByVal strKind As String, ByVal ParamArray aryProperties() As String)
        ' The dialog driver is set up before the menu item is clicked, because the click is what
        ' opens the action editor.
        Using objDriver As New DialogDriver(Of FOXControls.frmActionProperties)(
                Sub(f)
                    Dim grdProperties As DataGridView = DirectCast(f.Controls.Find("grdProperties", True)(0), DataGridView)
                    ' Properties are given as name and value pairs, so the loop steps by 2; the
                    ' pair ("DATA", "typed by Foxtrot") sets the grid row named DATA to that text.
                    For intIndex As Integer = 0 To aryProperties.Length - 2 Step 2
                        Dim strName As String = aryProperties(intIndex)
                        ' Single throws if no grid row has that name, or if more than one does.
                        grdProperties.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = strName).Cells(1).Value = aryProperties(intIndex + 1)
                    Next
                    DialogDriver(Of FOXControls.frmActionProperties).Click(f, "btnOK")
                End Sub)
            ' The count is taken before the click so the check below can prove that exactly one
            ' action was added.
            Dim intCount As Integer = objFixture.MainTask.ActionCount
            BuilderBar(objFixture).TargetKindsMenu.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = strKind).PerformClick()
            Assert.Equal(intCount + 1, objFixture.MainTask.ActionCount)
        End Using
    End Sub

    Private Shared Sub Play(ByVal objFixture As BuilderFixture)
        objFixture.Play()
        ' A run counts as passing only if it recorded no error and its state is finished.
        Assert.Equal("", objFixture.Session.Run.LastError)
        Assert.Equal(genmRunState.genRunStateFinished, objFixture.Session.Run.RunState)
    End Sub
#End Region

    <Fact>
    Public Sub WindowOfAnotherProgram_GivesAScreenshotAndASendDataThatTypesIntoIt_EscapeAddsNothing()
        Dim strFolder As String = BuilderFixture.TempFolder()
        Dim strTyped As String = Path.Combine(strFolder, "typed.txt")
        Dim strShot As String = Path.Combine(strFolder, "xterm.png")
        ' An eight-character piece of a new GUID makes the title unique, so the exact-name search
        ' finds only this test's xterm.
        Dim strTitle As String = "Typing " & Guid.NewGuid().ToString("N").Substring(0, 8)
        Try
            ' A border width of 0 makes the window's rectangle match the size the screenshot is
            ' expected to have, and with raw mode and no echo, cat writes every key the xterm
            ' receives to the file.
            Dim rectXterm As Rectangle = StartProgram(strTitle, "xterm", "-T", """" & strTitle & """", "-bw", "0", "-geometry", "60x10+100+120",
                                                      "-e", "sh", "-c", """stty raw -echo; cat > '" & strTyped & "'""")
            Using objFixture As New BuilderFixture
                Dim intLeft As Integer = objFixture.Harness.Form.Left
                ' The point lies 40 and 30 pixels inside the window, and the Send Data action
                ' later stores those offsets as MouseX and MouseY.
                Dim pntInside As New Point(rectXterm.X + 40, rectXterm.Y + 30)
                Assert.Equal({"Click", "Double-Click", "Right-Click", "Super Click", "Hover Mouse", "Send Data", "Screenshot"}, Target(objFixture, pntInside))
                ' The main window must return to the left position it had before targeting.
                Assert.Equal(intLeft, objFixture.Harness.Form.Left)
                Pick(objFixture, "Screenshot", "DESTINATIONFILE", strShot)
                Target(objFixture, pntInside)
                Pick(objFixture, "Send Data", "DATA", "typed by Foxtrot")
                ' Action(2) is the Send Data action, because the Screenshot picked first is action
                ' 1.
                Dim objSend As CAction = objFixture.MainTask.Action(2)
                Assert.Equal({strTitle, "XTerm", "40", "30"}, {objSend.RootCaption, objSend.RootClassName, CStr(objSend.MouseX), CStr(objSend.MouseY)})

                ' Escape during targeting: nothing is offered or added, and the window comes back.
                FoxtrotHarness.ClickButton(BuilderBar(objFixture), "btnSelector")
                FoxtrotHarness.Pump(300)
                Xdo("key", "Escape")
                ' Escape should close targeting with no menu, and the main window's return to its
                ' original left position shows that it is over.
                WaitUntil(Function() objFixture.Harness.Form.Left = intLeft, "the main window back after Escape")
                FoxtrotHarness.Pump(300)
                Assert.False(BuilderBar(objFixture).TargetKindsMenu.Visible)
                ' Only the two picked actions come before the closing End Task, so the cancelled
                ' targeting added no action.
                Assert.Equal({genmAction.actScreenshot, genmAction.actSendData, genmAction.actEndTask}, objFixture.Types())

                Play(objFixture)
                ' (The Escape pressed while targeting went to the xterm too.)
                WaitUntil(Function() File.Exists(strTyped) AndAlso File.ReadAllText(strTyped).EndsWith("typed by Foxtrot"), "the text typed into the xterm")
                Using bmpShot As New Bitmap(strShot)
                    ' The screenshot must have exactly the window's width and height.
                    Assert.Equal(rectXterm.Size, bmpShot.Size)
                End Using
            End Using
        Finally
            EndPrograms()
        End Try
    End Sub

    ''' <summary>The middle of a page element on the screen.</summary>
    Private Shared Function ElementPoint(ByVal objElem As mshtml.IHTMLElement) As Point
        ' The starting point is half the element's width and height, so the offsets added below
        ' move it to the element's middle.
        Dim pntScreen As New Point(objElem.offsetWidth \ 2, objElem.offsetHeight \ 2)
        ' The window is taken before the loop, because the loop walks objElem up to Nothing.
        Dim objWindow As mshtml.IHTMLWindow3 = CType(objElem.document, mshtml.IHTMLDocument2).parentWindow
        Do While objElem IsNot Nothing
            ' Each offsetParent's left and top offsets are added, giving the element's position
            ' inside the page.
            pntScreen.Offset(objElem.offsetLeft, objElem.offsetTop)
            objElem = objElem.offsetParent
        Loop
        ' The browser window's screen position turns the page position into a screen point.
        pntScreen.Offset(objWindow.screenLeft, objWindow.screenTop)
        Return pntScreen
    End Function

    <Fact>
    Public Sub PageOfABrowser_TextFieldGivesASendDataThatTypesIntoIt_TableCellACopyData_LinkAClickToTheNextPage()
        Dim strFolder As String = BuilderFixture.TempFolder()
        Dim strPage As String = Path.Combine(strFolder, "order.html")
        File.WriteAllText(strPage, "<html><head><title>Order</title></head><body><p><a id='lnkNext' href='next.html'>Next page</a></p>" &
            "<form id='frmOrder'><input type='text' id='txtName' name='txtName' value=''></form>" &
            "<table><tr><th>Name</th><th>City</th></tr><tr><td>Ann</td><td>Oslo</td></tr></table></body></html>")
        File.WriteAllText(Path.Combine(strFolder, "next.html"), "<html><head><title>Next</title></head><body><p>Arrived</p></body></html>")
        Using objFixture As New BuilderFixture
            Dim objIE As New SHDocVw.InternetExplorer With {.Visible = True}
            Try
                objIE.Navigate2(strPage)
                Dim objTitle As Func(Of String) = Function() CType(objIE.Document, mshtml.IHTMLDocument2).title
                ' The title is read repeatedly until it is "Order", so targeting starts only after
                ' the page has loaded.
                WaitUntil(Function() objTitle() = "Order", "the page")
                Dim objDoc As Object = objIE.Document
                objFixture.AddVariable("City")

                Assert.Contains("Send Data", Target(objFixture, ElementPoint(objDoc.getElementById("txtName"))))
                Pick(objFixture, "Send Data", "DATA", "Ann Smith")
                ' item(1) is the second td of the table, the cell holding Oslo.
                Target(objFixture, ElementPoint(objDoc.getElementsByTagName("td").item(1)))
                Pick(objFixture, "Copy Data", "DESTINATION", "[%City]")
                Play(objFixture)
                ' The typed text must be in the field's value attribute after the run.
                Assert.Equal("Ann Smith", objDoc.getElementById("txtName").getAttribute("value"))
                Assert.Equal("Oslo", objFixture.VariableValue("City"))

                ' The selector's click on the link is the selector's: the page stays. The Click goes in last.
                objFixture.TaskEditor.ActiveAction = 2
                Target(objFixture, ElementPoint(objDoc.getElementById("lnkNext")))
                ' The page title is still "Order", so the selector's click on the link did not
                ' navigate.
                Assert.Equal("Order", objTitle())
                Pick(objFixture, "Click")
                ' This second run also repeats the Send Data and Copy Data actions before the
                ' Click follows the link.
                Play(objFixture)
                WaitUntil(Function() objTitle() = "Next", "the next page")
            Finally
                ' Quit runs in Finally so the browser closes even when an assertion fails.
                objIE.Quit()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub PositionOnAnEmulatorSession_GivesACopyDataThatReadsThatScreensTextBack()
        Dim strScreens As String = BuilderFixture.TempFolder()
        File.WriteAllLines(Path.Combine(strScreens, "A.txt"), {"SIGN ON                                   SYSTEM  FOX1", "", " User  . . . . . .", " Password  . . . ."})
        ' The variable names the folder that holds the screen texts; session A's first line, "SIGN
        ' ON", is the text the Copy Data action reads back.
        Environment.SetEnvironmentVariable("HLLAPI_SCREENS", strScreens)
        Try
            ' The emulator a user has running: the stand-in shows session A, a grid of 24 rows of 80 columns.
            Dim rectSession As Rectangle = StartProgram("Session A", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "emulator", "WDDspPag.Bin"))
            ' For row r and column c on a 24 by 80 grid, the point is the middle of the cell: for
            ' c = 1 the X offset is Width/160, half of one column's width of Width/80, and for r =
            ' 1 the Y offset is Height/48, half a row.
            Dim objCell As Func(Of Integer, Integer, Point) = Function(r, c) New Point(rectSession.X + (2 * c - 1) * rectSession.Width \ 160, rectSession.Y + (2 * r - 1) * rectSession.Height \ 48)
            Using objFixture As New BuilderFixture
                objFixture.AddVariable("Title")
                Assert.Equal({"Connect", "Disconnect", "Search Screen", "Send Data", "Copy Data", "Move Cursor", "Emulator Keys"}, Target(objFixture, objCell(1, 1)))
                Pick(objFixture, "Connect")
                Target(objFixture, objCell(1, 1))
                ' From row 1, column 1, a length of 7 covers exactly "SIGN ON".
                Pick(objFixture, "Copy Data", "LENGTH", "7", "DESTINATION", "[%Title]")
                Dim objCopy As CAction = objFixture.MainTask.Action(2)
                ' The position clicked is stored as the session letter A, row 1 and column 1.
                Assert.Equal({"A", "1", "1"}, {"HLLAPI_LETTER", "HLLAPI_ROW", "HLLAPI_COL"}.Select(Function(s) CStr(objCopy.ExtProp.Value(s))).ToArray())

                Play(objFixture)
                Assert.Equal("SIGN ON", objFixture.VariableValue("Title"))
            End Using
        Finally
            EndPrograms()
            ' The variable is cleared after the test so it does not affect later tests in the same
            ' process.
            Environment.SetEnvironmentVariable("HLLAPI_SCREENS", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub WordOfAPdfOpenInAcrobat_GivesACopyDataThatReadsIt()
        Dim strPdf As String = Path.Combine(BuilderFixture.TempFolder(), "invoice.pdf")
        Dim objBuilder As New UglyToad.PdfPig.Writer.PdfDocumentBuilder
        ' The page holds the two words "Invoice summary" in 18-point Helvetica at (72, 720).
        objBuilder.AddPage(UglyToad.PdfPig.Content.PageSize.A4).AddText("Invoice summary", 18, New UglyToad.PdfPig.Core.PdfPoint(72, 720),
                                                                         objBuilder.AddStandard14Font(UglyToad.PdfPig.Fonts.Standard14Fonts.Standard14Font.Helvetica))
        File.WriteAllBytes(strPdf, objBuilder.Build())
        Try
            StartProgram("invoice.pdf - Adobe Acrobat", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "acrobat"), strPdf)
            Using objFixture As New BuilderFixture
                objFixture.AddVariable("Word")
                ' Where Acrobat shows the second word of the page (the stand-in keeps the words' places; it draws no text).
                Dim intLeft, intTop, intWidth, intHeight As Integer
                ' The window id that xdotool returns is used as the handle for the accessibility
                ' tree, and the third GetChild(1) picks the second word, giving its screen
                ' rectangle.
                AcrobatAccessLib.NativeOM.FromHwnd(New IntPtr(CInt(Xdo("search", "--sync", "--class", "^AVPageView$")))).GetChild(0).GetChild(0).GetChild(1).
                    GetLocation(intLeft, intTop, intWidth, intHeight)
                ' The target point is the middle of that word's rectangle.
                Assert.Equal({"Open PDF", "Copy Data", "Save PDF", "Print PDF", "Close PDF"}, Target(objFixture, New Point(intLeft + intWidth \ 2, intTop + intHeight \ 2)))
                Pick(objFixture, "Copy Data", "DESTINATION", "[%Word]")

                Play(objFixture)
                ' The Copy Data action must read back the word that was targeted, "summary".
                Assert.Equal("summary", objFixture.VariableValue("Word"))
            End Using
        Finally
            EndPrograms()
        End Try
    End Sub

    <Fact>
    Public Sub RecordMouse_TurnsClicksOnAnXtermAndAnXclockIntoClicksThatReplay()
        Dim strReports As String = Path.Combine(BuilderFixture.TempFolder(), "reports.txt")
        Dim strTitle As String = "Clicks " & Guid.NewGuid().ToString("N").Substring(0, 8)
        Try
            ' The xterm's program asks it for its mouse reports (ESC [ M for each press and release) and keeps them.
            Dim rectXterm As Rectangle = StartProgram(strTitle, "xterm", "-T", """" & strTitle & """", "-bw", "0", "-geometry", "60x10+100+120",
                                                      "-e", "sh", "-c", """stty raw -echo; printf '\033[?1000h'; cat > '" & strReports & "'""")
            Dim rectClock As Rectangle = StartProgram("xclock", "xclock", "-geometry", "120x120+700+500")
            ' Each mouse report begins with the three characters ESC [ M, so removing them
            ' shortens the text by 3 per report, and dividing by 3 gives the count.
            Dim objReports As Func(Of Integer) = Function() If(File.Exists(strReports), (File.ReadAllText(strReports).Length - File.ReadAllText(strReports).Replace(ChrW(27) & "[M", "").Length) \ 3, 0)
            Using objFixture As New BuilderFixture
                ' Choosing Tools > Record Mouse is expected to return an empty result.
                Assert.Empty(objFixture.Harness.Click("mnuToolsRecordMouse"))
                Dim frmRecorder As FOXControls.frmMouseRecorder = Application.OpenForms.OfType(Of FOXControls.frmMouseRecorder)().Single()
                FoxtrotHarness.Pump(300)
                Assert.False(OnScreen(objFixture), "The main window steps aside while recording.")
                ' Two of the points are in the xterm and one is in the xclock, and their offsets
                ' inside each window are checked below as MouseX.
                For Each pntClick As Point In {New Point(rectXterm.X + 30, rectXterm.Y + 20), New Point(rectXterm.X + 200, rectXterm.Y + 60), New Point(rectClock.X + 60, rectClock.Y + 60)}
                    Dim intRecorded As Integer = frmRecorder.RecordedCount
                    ClickAt(pntClick)
                    ' Each click must be recorded before the next one is sent, so every click
                    ' becomes exactly one action.
                    WaitUntil(Function() frmRecorder.RecordedCount = intRecorded + 1, "the click recorded")
                Next
                BuilderFixture.ClickButton(frmRecorder, "btnStop")
                FoxtrotHarness.Pump(300)
                Assert.True(OnScreen(objFixture), "The main window comes back.")
                ' Actions 1 to 3 are the three recorded clicks, in the order they were clicked.
                Dim aryClicks() As CAction = Enumerable.Range(1, 3).Select(Function(i) objFixture.MainTask.Action(i)).ToArray()
                Assert.Equal({"XTerm", "XTerm", "XClock"}, aryClicks.Select(Function(a) a.RootClassName).ToArray())
                Assert.Equal({30, 200, 60}, aryClicks.Select(Function(a) CInt(a.MouseX)).ToArray())
                ' The two xterm clicks give 4 reports, a press and a release for each; the click
                ' on the xclock adds none.
                WaitUntil(Function() objReports() = 4, "the xterm's reports of the two recorded clicks")

                Play(objFixture)
                ' Replaying adds the same 4 reports again, for 8 in all.
                WaitUntil(Function() objReports() = 8, "the xterm's reports of the two replayed clicks")
            End Using
        Finally
            EndPrograms()
        End Try
    End Sub

    ''' <summary>Ends the programs the test started.</summary>
    Private Sub EndPrograms()
        ' Errors are ignored for each process, so one process that fails to end does not stop the
        ' others from being ended.
        For Each objProcess As Process In mlstStarted
            Try
                If Not objProcess.HasExited Then objProcess.Kill()
                objProcess.WaitForExit(5000)
            Catch
            End Try
        Next
        ' The list is cleared so the same processes are not ended twice.
        mlstStarted.Clear()
    End Sub

End Class
