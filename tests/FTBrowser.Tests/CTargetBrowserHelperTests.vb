' Exercises the helper's walks over a page's DOM: captions, siblings by tag, the enclosing cell
' and table, table size, text box detection, and how the helper treats elements of a page the
' browser has left. Each test opens its own window on the shared page and quits it when done.
Option Strict Off
Option Explicit On

Imports CyleNo
Imports Xunit

''' <summary>
''' CTargetBrowserHelper's DOM walks on a page of the Internet Explorer stand-in.
''' </summary>
Public Class CTargetBrowserHelperTests

    ''' <summary>
    ''' One page serves every test: a labelled text box and a select in a form, a two-row table
    ''' whose data cell holds a span, and a link.
    ''' </summary>
    Private Const mstrPAGE As String =
        "<html><head><title>Helper</title></head><body>" &
        "<form><label id='lblName'>Customer name</label><input id='txtName' type='text' value='Ann'>" &
        "<select id='selCity'><option>Oslo</option><option selected>Rome</option></select></form>" &
        "<table id='tblOrders'><tr><th>Order</th><th>Amount</th></tr>" &
        "<tr><td><span id='spnAmount'>42</span></td><td>7</td></tr></table>" &
        "<a id='lnkNext' href='next.html'>Next</a></body></html>"

    <Fact>
    Public Sub ReadsCaptionsSiblingsAndParentTable()
        Dim objIE As SHDocVw.InternetExplorer = OpenBrowser(WritePage("helper.html", mstrPAGE))
        Try
            Dim objDoc As Object = objIE.Document
            Dim objHelper As New CTargetBrowserHelper
            Dim objLabel As mshtml.IHTMLElement = objDoc.getElementById("lblName")
            Dim objInput As mshtml.IHTMLElement = objDoc.getElementById("txtName")
            Dim objSpan As mshtml.IHTMLElement = objDoc.getElementById("spnAmount")

            ' Captions: a label's text, a text box's value, a select's chosen option.
            Assert.Equal("Customer name", objHelper.GetElemCaption(objLabel))
            Assert.Equal("Ann", objHelper.GetElemCaption(objInput))
            Assert.Equal("Rome", objHelper.GetElemCaption(objDoc.getElementById("selCity")))

            ' Siblings by tag name, both ways; none of another tag.
            Assert.Same(objLabel, objHelper.FindPrevSiblingElemByTagName(objInput, "LABEL"))
            Assert.Same(objInput, objHelper.FindNextSiblingElemByTagName(objLabel, "INPUT"))
            ' The only element before the input in the form is the label, so a search for an
            ' earlier TABLE sibling finds none and returns Nothing.
            Assert.Null(objHelper.FindPrevSiblingElemByTagName(objInput, "TABLE"))

            ' The element's cell and table, and the table's size.
            Dim objCell As mshtml.IHTMLElement = objHelper.FindParentTableCellElem(objSpan)
            Assert.Equal("TD", objCell.tagName)
            Dim objTable As mshtml.IHTMLElement = objHelper.FindParentElemByTagName(objSpan, "TABLE")
            Assert.Equal("tblOrders", objTable.id)
            Assert.True(objHelper.IsInTableCell(objSpan))
            Assert.False(objHelper.IsInTableCell(objInput))
            ' The header row is counted, so the table with one header row and one data row reports
            ' 2 rows.
            Assert.Equal(2, objHelper.GetTotalTableRows(objTable))
            Assert.Equal(2, objHelper.GetTotalTableColumns(objTable))
        Finally
            objIE.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub ElementOfAPageNavigatedAwayNoLongerExists()
        Dim objIE As SHDocVw.InternetExplorer = OpenBrowser(WritePage("first.html", mstrPAGE))
        Try
            Dim objHelper As New CTargetBrowserHelper
            Dim objDoc As Object = objIE.Document
            Dim objSpan As mshtml.IHTMLElement = objDoc.getElementById("spnAmount")
            ' The span exists while its page is loaded, which makes the later False the result of
            ' navigation alone.
            Assert.True(objHelper.ElemExists(objSpan))

            ' Moving to a blank page discards the old document that the held element belonged to.
            objIE.Navigate2("about:blank")
            Pump(200)

            Assert.False(objHelper.ElemExists(objSpan))
            ' The parent walk from an element of a discarded page returns Nothing instead of
            ' raising.
            Assert.Null(objHelper.FindParentElemByTagName(objSpan, "TABLE"))
        Finally
            objIE.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub PlainTextInputIsATextbox()
        Dim objIE As SHDocVw.InternetExplorer = OpenBrowser(WritePage("helper.html", mstrPAGE))
        Try
            Dim objDoc As Object = objIE.Document
            ' A plain input of type text counts as a text box.
            Assert.True(New CTargetBrowserHelper().IsElemTextbox(objDoc.getElementById("txtName")))
        Finally
            objIE.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub TableAndCellOfAPageNavigatedAwayAreNoLongerATableAndCell()
        Dim objIE As SHDocVw.InternetExplorer = OpenBrowser(WritePage("first.html", mstrPAGE))
        Try
            Dim objHelper As New CTargetBrowserHelper
            Dim objDoc As Object = objIE.Document
            Dim objTable As mshtml.IHTMLElement = objDoc.getElementById("tblOrders")
            Dim objCell As mshtml.IHTMLElement = objHelper.FindParentTableCellElem(objDoc.getElementById("spnAmount"))
            Assert.True(objHelper.IsTableElem(objTable))
            Assert.True(objHelper.IsTableCell(objCell))

            objIE.Navigate2("about:blank")
            Pump(200)

            ' Once the page is gone, neither the held table nor the held cell is treated as a
            ' table element.
            Assert.False(objHelper.IsTableElem(objTable))
            Assert.False(objHelper.IsTableCell(objCell))
        Finally
            objIE.Quit()
        End Try
    End Sub

End Class
