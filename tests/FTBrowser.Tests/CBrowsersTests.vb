' Drives the browser collection against real browser windows: listing open browsers, dropping
' closed ones, and following the shell's window events. It also covers tracking navigation,
' finding an element's document, listing frames and tables, and forwarding clicks to the recorder.
' Each test opens pages through the shared page helpers and pumps window messages so that browser
' events are delivered. Each test then disposes the collection before quitting the browsers it
' opened.
Option Strict Off
Option Explicit On

Imports FTBrowser
Imports GalvoTra
Imports Xunit

''' <summary>
''' The browser collection as FTTarget's RefreshBrowsers drives it, on windows of the Internet
''' Explorer stand-in.
''' </summary>
Public Class CBrowsersTests

    ''' <summary>
    ''' Sets every settings and helper object the collection uses, so each test starts from the same
    ''' fresh state before any refresh or event hookup.
    ''' </summary>
    Private Shared Function NewBrowsers() As CBrowsers
        Dim objBrowsers As New CBrowsers
        objBrowsers.RunSettings = New JalriRel.CRunSettings
        objBrowsers.SessionSettings = New JalriRel.CSessionSettings
        objBrowsers.TargetHelper = New FTWin32.CTarget_Helper
        objBrowsers.FTWin32Helper = New FTWin32.CWin32Helper
        objBrowsers.TargetBrowserHelper = New CyleNo.CTargetBrowserHelper
        Return objBrowsers
    End Function

    ''' <summary>
    ''' Sorts the titles so the assertions do not depend on the order in which windows are
    ''' enumerated.
    ''' </summary>
    Private Shared Function MainDocTitles(ByVal objBrowsers As CBrowsers) As List(Of String)
        Dim lstTitles As New List(Of String)
        For Each objBrowser As CBrowser In objBrowsers
            lstTitles.Add(objBrowser.HTMLDocs.MainHTMLDoc.title)
        Next
        lstTitles.Sort()
        Return lstTitles
    End Function

    <Fact>
    Public Sub RefreshFindsTwoBrowsersAndDropsTheClosedOne()
        Dim objIE1 As SHDocVw.InternetExplorer = OpenBrowser(WritePage("one.html", "<html><head><title>Page one</title></head><body>1</body></html>"))
        Dim objIE2 As SHDocVw.InternetExplorer = OpenBrowser(WritePage("two.html", "<html><head><title>Page two</title></head><body>2</body></html>"))
        Dim objBrowsers As CBrowsers = NewBrowsers()
        Try
            objBrowsers.RefreshBrowserCollection()

            Assert.Equal(New String() {"Page one", "Page two"}, MainDocTitles(objBrowsers).ToArray())
            For Each objBrowser As CBrowser In objBrowsers
                ' Each browser is kept under its tab window, and knows its page window and IE frame.
                Assert.Equal(CStr(CInt(objBrowser.HwndIEFrameTab)), objBrowser.Key)
                Assert.Equal("Internet Explorer_Server", objBrowsers.FTWin32Helper.GetWndClassName(objBrowser.HwndIEServer))
                Assert.Equal("IEFrame", objBrowsers.FTWin32Helper.GetWndClassName(objBrowser.HwndMainIEFrame))
            Next

            ' A second refresh adds nothing.
            objBrowsers.RefreshBrowserCollection()
            ' Refreshing again finds the same two windows already keyed and adds no duplicates.
            Assert.Equal(2, objBrowsers.Count)

            objIE1.Quit()
            ' The message pump gives the closing window time to go away before stale entries are
            ' checked.
            Pump(300)
            ' Only the closed browser's entry is dropped; "Page two" stays listed.
            objBrowsers.RemoveStaleBrowserObjects()

            Assert.Equal(New String() {"Page two"}, MainDocTitles(objBrowsers).ToArray())
        Finally
            ' The collection is disposed before the remaining browser quits, so its handlers are
            ' released while the window still exists.
            objBrowsers.Dispose()
            objIE2.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub ShellWindowsEventsAddANewBrowserAndRemoveItWhenClosed()
        Dim objBrowsers As CBrowsers = NewBrowsers()
        Dim objIE As SHDocVw.InternetExplorer = Nothing
        Try
            ' No refresh is called in this test. The count changes only through the shell's window
            ' events, which WaitFor lets arrive by pumping messages.
            objBrowsers.InitializeShellWindowsEventHandlers()

            objIE = OpenBrowser(WritePage("shell.html", "<html><head><title>Shell</title></head><body>s</body></html>"))
            Assert.True(WaitFor(Function() objBrowsers.Count = 1, 5000))

            objIE.Quit()
            ' Closing the window raises the event that removes the entry, bringing the count back
            ' to 0.
            Assert.True(WaitFor(Function() objBrowsers.Count = 0, 5000))
        Finally
            objBrowsers.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub BrowserThatNavigatesListsTheNewPage()
        Dim objIE As SHDocVw.InternetExplorer = OpenBrowser(WritePage("before.html", "<html><head><title>Before</title></head><body>b</body></html>"))
        Dim objBrowsers As CBrowsers = NewBrowsers()
        Try
            objBrowsers.RefreshBrowserCollection()
            Assert.Equal(New String() {"Before"}, MainDocTitles(objBrowsers).ToArray())

            ' The browser's own events (through QuataTia's handler) bring the new page in.
            objIE.Navigate2(WritePage("after.html", "<html><head><title>After</title></head><body>a</body></html>"))
            ' The pump lets the navigation events run before the titles are read again.
            Pump(300)

            Assert.Equal(New String() {"After"}, MainDocTitles(objBrowsers).ToArray())
            ' After navigation the browser still holds one document, so the old page is replaced
            ' rather than kept next to the new one.
            Assert.Equal(1, objBrowsers(1).HTMLDocs.Count)
            Assert.Equal(genmBrowserStatus.Ready, objBrowsers.RunSettings.BrowserStatus)
        Finally
            objBrowsers.Dispose()
            objIE.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub ElementOfAPageNavigatedAwayFromHasNoParentDocument()
        Dim objIE As SHDocVw.InternetExplorer = OpenBrowser(WritePage("old.html", "<html><head><title>Old</title></head><body><p id='txtOld'>o</p></body></html>"))
        Dim objBrowsers As CBrowsers = NewBrowsers()
        Try
            objBrowsers.RefreshBrowserCollection()
            ' The element is taken from the old page, before navigation, so it can later be
            ' checked against the documents listed after the page changes.
            Dim objOld As mshtml.IHTMLElement = CType(objIE.Document, Object).getElementById("txtOld")
            Assert.Equal("Old", objBrowsers.FindElementsParentDoc(objOld).HTMLDoc.title)

            objIE.Navigate2(WritePage("new.html", "<html><head><title>New</title></head><body>n</body></html>"))
            Pump(300)

            ' The old page's element belongs to no listed document, not to the new page.
            Assert.Null(objBrowsers.FindElementsParentDoc(objOld))
        Finally
            objBrowsers.Dispose()
            objIE.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub ListsFramesAndTablesAndReadsHeaderCaptions()
        Dim strFrame As String = WritePage("frame.html",
            "<html><head><title>Inner</title></head><body><table id='tblStock'>" &
            "<tr><th>Item</th><th>Stock</th></tr><tr><td>Pen</td><td>12</td></tr></table></body></html>")
        Dim strMain As String = WritePage("main.html",
            "<html><head><title>Outer</title></head><body>" &
            "<table id='tblPeople'><tr><th>Name</th><th>City</th><th>Age</th></tr>" &
            "<tr><td>Ann</td><td>Oslo</td><td>30</td></tr></table>" &
            "<iframe name='fraStock' src='" & New Uri(strFrame).AbsoluteUri & "'></iframe></body></html>")
        Dim objIE As SHDocVw.InternetExplorer = OpenBrowser(strMain)
        Dim objBrowsers As CBrowsers = NewBrowsers()
        Try
            objBrowsers.RefreshBrowserCollection()
            Assert.Equal(1, objBrowsers.Count)

            Dim objDocs As CHTMLDocs = objBrowsers(1).HTMLDocs
            Dim dicHeaders As New Dictionary(Of String, String)
            For Each objDoc As CHTMLDoc In objDocs
                For Each objTable As FTScriptProject.CHTMLTable In objDoc.Tables
                    ' Each entry is keyed as document title, then "/", then the table id, so the
                    ' same table id on two pages would not collide.
                    dicHeaders(objDoc.HTMLDoc.title & "/" & CType(objTable.Table, mshtml.IHTMLElement).id) = objTable.GetColCaptions_IncludeSubTables()
                Next
            Next

            ' The page and its frame are both listed, each with its own table.
            Assert.Equal(2, objDocs.Count)
            Assert.Equal(2, dicHeaders.Count)
            ' Header captions come back in column order, each in brackets and separated by
            ' semicolons.
            Assert.Equal("[Name];[City];[Age]", dicHeaders("Outer/tblPeople"))
            Assert.Equal("[Item];[Stock]", dicHeaders("Inner/tblStock"))
        Finally
            objBrowsers.Dispose()
            objIE.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub ClickOnAnElementIsHandedToTheRecorder()
        Dim objIE As SHDocVw.InternetExplorer = OpenBrowser(WritePage("click.html",
            "<html><head><title>Click</title></head><body><p>Text</p><button id='btnSave'>Save</button></body></html>"))
        Dim objBrowsers As CBrowsers = NewBrowsers()
        Dim objClicked As mshtml.IHTMLElement = Nothing
        Dim objSession As JalriRel.CSessionSettings = objBrowsers.SessionSettings
        Try
            AddHandler objSession.RecordBrowserClickAction,
                Sub(ByRef objElem As mshtml.IHTMLElement, ByRef objRect As FTWin32.CRect)
                    objClicked = objElem
                End Sub
            objSession.MouseSequenceTargeting = True
            ' Click targeting and the onclick event are both enabled before the refresh that lists
            ' the page.
            objBrowsers.HandleHTMLDocEvent(genmHTMLEventType.genmHTMLEventType_OnClick) = True
            objBrowsers.RefreshBrowserCollection()

            Dim objButton As mshtml.IHTMLElement = CType(objIE.Document, Object).getElementById("btnSave")
            objButton.click()

            Assert.True(WaitFor(Function() objClicked IsNot Nothing, 5000))
            ' The recorder receives the very object that was clicked, not a copy found by a later
            ' lookup.
            Assert.Same(objButton, objClicked)
        Finally
            objBrowsers.Dispose()
            objIE.Quit()
        End Try
    End Sub

End Class
