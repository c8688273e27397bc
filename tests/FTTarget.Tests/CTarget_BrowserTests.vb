' Runs browser actions through the target's browser part against local HTML pages opened in an
' Internet Explorer window, then checks the page or the project's variables. Open writes a page,
' opens it and refreshes the target's browser list before any action runs. Each action is built by
' RecordedAction, made current by AsCurrentAction and handed to an Execute_ method. Table tests
' also attach the recorded table shape through RecordedTable, and their highlight must be started
' before it is copied, cleared or moved. Dispose releases the target and quits the window opened
' by the last Open call.
Option Strict Off
Option Explicit On

Imports FTScriptProject
Imports GalvoTra
Imports Xunit

''' <summary>
''' Browser actions executed through the session's target, as the run does, on pages of the
''' Internet Explorer stand-in: the recorded element is found in the page and worked on.
''' </summary>
Public Class CTarget_BrowserTests
    Implements IDisposable

    ''' <summary>
    ''' Holds only the window of the most recent Open; Dispose quits it only if a test opened one.
    ''' </summary>
    Private mobjIE As SHDocVw.InternetExplorer
    Private ReadOnly mobjTarget As FTTarget.CTarget = NewTarget()

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjTarget.Dispose()
        If mobjIE IsNot Nothing Then mobjIE.Quit()
    End Sub

    Private Function Open(ByVal strBody As String) As Object
        mobjIE = OpenBrowser(WritePage("page.html", "<html><head><title>Page</title></head><body>" & strBody & "</body></html>"))
        ' Refreshing after the window opens puts that window in the target's browser list, so the
        ' actions below can find the page.
        mobjTarget.Target_Browser.RefreshBrowsers()
        ' Returns the live document, so tests can hook events and read the element state that the
        ' actions change.
        Return mobjIE.Document
    End Function

    <Fact>
    Public Sub RecordedElementIsFoundAndClickedWithTheMouse()
        Dim objDoc As Object = Open("<p>Text</p><input type='button' id='btnSave' name='btnSave' value='Save'>")
        Dim intClicks As Integer = 0
        ' The delegate assigned to onclick counts each click that reaches the button.
        objDoc.getElementById("btnSave").onclick = New Func(Of Boolean)(Function()
                                                                             intClicks += 1
                                                                             Return True
                                                                         End Function)
        Dim objAction As CAction = AsCurrentAction(mobjTarget, RecordedAction(genmAction.enmAction_Click, "INPUT", "btnSave", "Save", "BYPASSMOUSE", False))

        Assert.True(mobjTarget.Target_Browser.Execute_Click(objAction, genmBringTopMostBehavior.enmBringTargetAppTopMostBeforeAction, IntPtr.Zero))
        ' The count is read only after Pump(300) has run, which gives the page time to handle the
        ' click.
        Pump(300)
        Assert.Equal(1, intClicks)
    End Sub

    <Fact>
    Public Sub TextIsTypedIntoAnInputAndCopiedBackIntoAVariable()
        Dim objDoc As Object = Open("<p>Name</p><input type='text' id='txtName' name='txtName' value='old'>")
        ' Besides the data, the send action sets its trim, case, behaviour and keyboard options
        ' explicitly. AddProp stores these as enum properties because they are passed as Integer,
        ' and the recorded caption is the field's old value.
        Dim objSend As CAction = AsCurrentAction(mobjTarget, RecordedAction(genmAction.actSendData, "INPUT", "txtName", "old",
            "DATA", "Ann Smith", "ENCRYPTED", False, "TRIM", CInt(genmTrim.NoChange), "CAPITALIZE", CInt(genmCaseAdjustment.None),
            "BEHAVIOR", CInt(genmSendBehavior.Overwrite), "KEYBOARDOVERRIDE", CInt(genmSendKeyboardOverride.Auto), "KEYBOARD", CInt(genmSendKeyboard.Medium)))

        Assert.True(mobjTarget.Target_Browser.Execute_SendData(objSend))
        ' Reading the value attribute checks the element itself rather than what the action
        ' reports.
        Assert.Equal("Ann Smith", objDoc.getElementById("txtName").getAttribute("value"))

        ' The variable is created empty first, so the destination [%Name] refers to an existing
        ' variable.
        mobjTarget.ScriptProject.Variables.AddVariableByName("Name", genmVariableDataType.Str, "")
        Dim objCopy As CAction = AsCurrentAction(mobjTarget, RecordedAction(genmAction.actCopyData, "INPUT", "txtName", "Ann Smith",
            "ITEMTOCOPY", "VALUE", "DESTINATION", "[%Name]", "TRIM", CInt(genmTrim.NoChange), "CAPITALIZE", CInt(genmCaseAdjustment.None)))

        ' Execute_CopyData returns a number rather than a flag, and 1 is the expected result for
        ' the one value copied.
        Assert.Equal(1, mobjTarget.Target_Browser.Execute_CopyData(objCopy))
        Assert.Equal("Ann Smith", CStr(mobjTarget.ScriptProject.Variables.Variable("Name").Value))
    End Sub

    <Fact>
    Public Sub OptionOfAListIsSelected()
        ' The item is chosen by its text, Rome, with SPECIFICITEMVALUE left empty.
        Dim objDoc As Object = Open("<select id='selCity' name='selCity'><option>Oslo</option><option>Paris</option><option>Rome</option></select>")
        Dim objAction As CAction = AsCurrentAction(mobjTarget, RecordedAction(genmAction.actSelectItem, "SELECT", "selCity", "Oslo",
            "TYPE", CInt(genmSelectItem.SpecificItem), "SPECIFICITEM", "Rome", "SPECIFICITEMVALUE", ""))

        Assert.True(mobjTarget.Target_Browser.Execute_SelectItem(objAction))
        ' selectedIndex counts from 0, so Rome, the third option, is index 2.
        Assert.Equal(2, CType(objDoc.getElementById("selCity"), mshtml.IHTMLSelectElement).selectedIndex)
    End Sub

    <Fact>
    Public Sub HighlightedTableCellIsCopiedIntoAVariable()
        Open("<table id='tblPeople'><tr><th>Name</th><th>City</th></tr><tr><td>Ann</td><td>Oslo</td></tr><tr><td>Bob</td><td>Rome</td></tr></table>")
        ' The page's first table as the target parsed it; the collections are indexed from 1, and
        ' RecordedTable copies the table's shape into each action.
        Dim objTable As CHTMLTable = mobjTarget.Target_Browser.Browsers(1).HTMLDocs(1).Tables(1)
        mobjTarget.ScriptProject.Variables.AddVariableByName("City", genmVariableDataType.Str, "")

        ' ROWPOS 3 and COLPOS 2 point at the third row and the second column. Row 1 is the header
        ' and row 2 is the first person, so the cell is the second person's city, Rome, which the
        ' copy below expects.
        Dim objHighlight As CAction = RecordedTable(mobjTarget, RecordedAction(genmAction.actStartHighlight, "TABLE", "tblPeople", "",
            "ROWPOS", "3", "COLPOS", "2"), objTable)
        ' The copy names no element id; with TreatAsTable set, it is expected to read the
        ' highlighted cell.
        Dim objCopy As CAction = RecordedTable(mobjTarget, RecordedAction(genmAction.actCopyData, "TD", "", "",
            "ITEMTOCOPY", "TEXT", "DESTINATION", "[%City]", "TRIM", CInt(genmTrim.NoChange), "CAPITALIZE", CInt(genmCaseAdjustment.None)), objTable)
        objCopy.TreatAsTable = True

        ' The highlight is executed before the copy, because the copy reads the cell that the
        ' highlight leaves selected.
        Assert.True(mobjTarget.Target_Browser.Execute_StartHighlight(AsCurrentAction(mobjTarget, objHighlight)))
        Assert.Equal(1, mobjTarget.Target_Browser.Execute_CopyData(AsCurrentAction(mobjTarget, objCopy)))
        Assert.Equal("Rome", CStr(mobjTarget.ScriptProject.Variables.Variable("City").Value))
    End Sub

    <Fact>
    Public Sub ElementThatIsNotThereStopsTheRunWithTheTargetNotFoundMessage()
        Open("<input type='button' id='btnSave' name='btnSave' value='Save'>")
        Dim strMessage As String = Nothing
        ' The handler keeps the message raised through FTError, so the assertions can see the text
        ' the run reports.
        AddHandler mobjTarget.FTError, Sub(strMsg As String, strTitle As String, intErr As Integer, intFlags As Integer) strMessage = strMsg
        Dim objAction As CAction = RecordedAction(genmAction.enmAction_Click, "INPUT", "btnGone", "Gone", "BYPASSMOUSE", False)
        ' This overwrites the Continue that RecordedAction set, so the failure must stop the run,
        ' raise the message and set the abort flag.
        objAction.ExtProp.SetValue("ERRORHANDLING", CInt(genmActionErrorHandlingOptions.Stop))

        ' btnGone is not in the page, so the click fails, and the message ends by naming task
        ' Main, where AsCurrentAction placed the action.
        Assert.False(mobjTarget.Target_Browser.Execute_Click(AsCurrentAction(mobjTarget, objAction), genmBringTopMostBehavior.None, IntPtr.Zero))
        Assert.StartsWith("The script has been stopped.  The target was not found.", strMessage)
        Assert.EndsWith("in the task named ""Main"".", strMessage)
        Assert.True(mobjTarget.Abort.Aborted)
    End Sub

    <Fact>
    Public Sub HighlightOfATableIsClearedAndTheClearSucceeds()
        Open("<table id='tblPeople'><tr><th>Name</th><th>City</th></tr><tr><td>Ann</td><td>Oslo</td></tr><tr><td>Bob</td><td>Rome</td></tr></table>")
        Dim objTable As CHTMLTable = mobjTarget.Target_Browser.Browsers(1).HTMLDocs(1).Tables(1)
        Dim objHighlight As CAction = RecordedTable(mobjTarget, RecordedAction(genmAction.actStartHighlight, "TABLE", "tblPeople", "",
            "ROWPOS", "3", "COLPOS", "2"), objTable)
        Dim objClear As CAction = RecordedTable(mobjTarget, RecordedAction(genmAction.actClearHighlight, "TABLE", "tblPeople", ""), objTable)
        Assert.True(mobjTarget.Target_Browser.Execute_StartHighlight(AsCurrentAction(mobjTarget, objHighlight)))

        ' The clear is tried only after a highlight has been made, so there is one for it to
        ' remove.
        Assert.True(mobjTarget.Target_Browser.Execute_ClearHighlight(AsCurrentAction(mobjTarget, objClear)))
    End Sub

    <Fact>
    Public Sub HighlightMoveFailsWhenTheRowMoveFailsThoughTheColumnMoveSucceeds()
        ' The header row is a single cell spanning both columns, so row 1 has fewer cells than the
        ' data rows.
        Open("<table id='tblPeople'><tr><th colspan='2'>People</th></tr><tr><td>Ann</td><td>Oslo</td></tr><tr><td>Bob</td><td>Rome</td></tr></table>")
        Dim objTable As CHTMLTable = mobjTarget.Target_Browser.Browsers(1).HTMLDocs(1).Tables(1)
        Dim objHighlight As CAction = RecordedTable(mobjTarget, RecordedAction(genmAction.actStartHighlight, "TABLE", "tblPeople", "",
            "ROWPOS", "3", "COLPOS", "2"), objTable)
        ' The first row has one cell, so moving the second column's highlight to it fails.
        Dim objMove As CAction = RecordedTable(mobjTarget, RecordedAction(genmAction.actMoveHighlight, "TABLE", "tblPeople", "",
            "ROWTYPE", CInt(genmMoveHighlight.First), "COLTYPE", CInt(genmMoveHighlight.First)), objTable)
        ' The start highlight must succeed first, so the False below comes from the move alone.
        Assert.True(mobjTarget.Target_Browser.Execute_StartHighlight(AsCurrentAction(mobjTarget, objHighlight)))

        ' The column move on its own would succeed, but the failed row move makes the whole move
        ' return False.
        Assert.False(mobjTarget.Target_Browser.Execute_MoveHighlight(AsCurrentAction(mobjTarget, objMove)))
    End Sub

    <Fact>
    Public Sub ScreenshotOfAnElementIsSavedToTheFile()
        Open("<p>Text</p><input type='button' id='btnSave' name='btnSave' value='Save'>")
        ' A unique PNG name in the temp folder; the Finally block deletes it even when an
        ' assertion fails.
        Dim strShot As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "ftA_" & Guid.NewGuid().ToString("N") & ".png")
        Dim objAction As CAction = AsCurrentAction(mobjTarget, RecordedAction(genmAction.actScreenshot, "INPUT", "btnSave", "Save"))

        Try
            Assert.True(mobjTarget.Target_Browser.Execute_Screenshot(objAction, genmScreenshotFileFormat.PNG, strShot, 100, False, "", False, "",
                                                                     genmScreenshotWatermarkFontColor.Black, "Arial", 26, 18, -7, False, 0))
            ' Success is checked both by the returned value and by the file existing afterwards.
            Assert.True(System.IO.File.Exists(strShot))
        Finally
            System.IO.File.Delete(strShot)
        End Try
    End Sub

    <Fact>
    Public Sub PageAtAURLIsOpenedWithoutStoppingTheRun()
        Open("<p>First</p>")
        ' A second page is written, and its path is given as the URL to navigate to.
        Dim strNext As String = WritePage("next.html", "<html><head><title>Next</title></head><body><p>Next</p></body></html>")
        Dim objAction As CAction = NewAction(genmAction.actNavigateWeb, "TYPE", CInt(genmNavigateWebType.SpecificURL), "URL", strNext,
            "ERRORHANDLING", CInt(genmActionErrorHandlingOptions.Stop))

        ' The result is not asserted; instead the test checks that the run was not aborted and
        ' that the window's location now names next.html.
        Call mobjTarget.Target_Browser.Execute_NavigateWeb(AsCurrentAction(mobjTarget, objAction))
        Assert.False(mobjTarget.Abort.Aborted)
        Assert.Contains("next.html", mobjIE.LocationURL)
    End Sub

    <Fact>
    Public Sub RefreshOfThePageSucceeds()
        Open("<p>First</p>")
        ' A refresh needs no URL property.
        Dim objAction As CAction = NewAction(genmAction.actNavigateWeb, "TYPE", CInt(genmNavigateWebType.Refresh),
            "ERRORHANDLING", CInt(genmActionErrorHandlingOptions.Stop))

        Assert.True(mobjTarget.Target_Browser.Execute_NavigateWeb(AsCurrentAction(mobjTarget, objAction)))
    End Sub

    <Theory>
    <InlineData(genmZoomBrowser.ZoomIn)>
    <InlineData(genmZoomBrowser.ZoomOut)>
    Public Sub ZoomInOrOutThatIsNotSupportedStopsTheRunWithAMessage(ByVal venmZoom As genmZoomBrowser)
        Open("<p>Text</p>")
        Dim strMessage As String = Nothing
        AddHandler mobjTarget.FTError, Sub(strMsg As String, strTitle As String, intErr As Integer, intFlags As Integer) strMessage = strMsg
        ' With an empty tag, id and caption, the action names no element in the page, and
        ' ZOOMAMOUNT is left empty.
        Dim objAction As CAction = RecordedAction(genmAction.actZoomBrowser, "", "", "", "ZOOMSELECTION", CInt(venmZoom), "ZOOMAMOUNT", "")
        objAction.ExtProp.SetValue("ERRORHANDLING", CInt(genmActionErrorHandlingOptions.Stop))

        Assert.False(mobjTarget.Target_Browser.Execute_ZoomBrowser(AsCurrentAction(mobjTarget, objAction)))
        ' Only the start of the message is checked, so any detail after it may change.
        Assert.StartsWith("The script has been stopped.  The zoom could not be set", strMessage)
    End Sub

End Class
