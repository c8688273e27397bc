' Tests CExcelApps and CExcelConnections wired to each other against a live Excel instance. A
' workbook is added by its window handle and its instance's handle. It is looked up again by that
' window, linked by name to a connection through SynchExcelReferences, and kept linked when the
' connection's letter changes. A taken letter leaves the connection as it was. Removing the app by
' its handle drops its key.
Imports Xunit
Imports ZenveRel

''' <summary>
''' An open workbook is tracked by its window under its Excel instance, linked by name to the Excel
''' connection that names it, and keeps that connection when the connection's letter changes.
''' </summary>
Public Class CExcelAppsTests

    ''' <summary>
    ''' Set by the handler, so the test can tell that AddExcelWorkbook asked the host.
    ''' </summary>
    Private mblnReadyAsked As Boolean

    ''' <summary>The host's answer to "is Excel out of edit mode?".</summary>
    Private Sub ForceExcelReady(objLiveExcelWorkbook As Excel.Workbook, hwndExcelWorkbook As Integer, ByRef blnExcelIsReady As Boolean)
        ' Records that the event was raised, then answers True so the add can go on.
        mblnReadyAsked = True
        blnExcelIsReady = True
    End Sub

    <Fact>
    Public Sub WorkbookIsTrackedByWindowLinkedByNameAndKeepsItsConnection()
        Dim objExcel As New Excel.Application
        objExcel.Workbooks.Add()
        Dim objBook As Excel.Workbook = objExcel.Workbooks.Add()
        ' The window of the second workbook is tracked, so the first workbook must not be the one
        ' matched.
        Dim hwndBook As Integer = objBook.Windows(1).Hwnd

        Dim objApps As New CExcelApps With {.Diagnostics = New EvlaRo.CDiag}
        Dim objConnections As New CExcelConnections With {.Core = New JalriRel.CCore, .Dirty = New JalriRel.CDirty, .ExcelApps = objApps}
        ' The two objects refer to each other, so both links are set before any call.
        objApps.ExcelConnections = objConnections
        ' Attached before AddExcelWorkbook, because the check after the add expects the event
        ' raised during it.
        AddHandler objApps.ForceExcelReadyStateEvent, AddressOf ForceExcelReady

        Assert.True(objApps.AddExcelWorkbook(hwndBook, objExcel.Hwnd))
        Assert.True(mblnReadyAsked)
        Assert.True(objApps.WorkbookExistsFromHwnd(hwndBook))

        Dim objTracked As CExcelWorkbook = Nothing
        Dim objLiveBook As Excel.Workbook = Nothing
        Dim objApp As CExcelApp = Nothing
        Dim objLiveExcel As Excel.Application = Nothing
        Assert.True(objApps.GetExcelWorkbook_ByHwnd(hwndBook, objTracked, objLiveBook, objApp, objLiveExcel))
        ' The second workbook added to a new Excel instance is named Book2.
        Assert.Equal("Book2", objTracked.WorkbookName)
        Assert.Same(objBook, objLiveBook)
        Assert.Same(objExcel, objLiveExcel)
        Assert.Equal(objExcel.Hwnd, objApp.Hwnd)

        ' Connection W names "Book2": the tracked workbook is linked to it.
        Assert.True(objConnections.AddExcelConnection("w", "Book2", ""))
        ' The connection is added after the workbook is tracked, so the synch is what links the
        ' two.
        objConnections.SynchExcelReferences()
        Dim strLetter As String = ""
        Assert.True(objConnections.ConnectionExists(objTracked, strLetter))
        Assert.Equal("W", strLetter)
        Assert.Same(objBook, objConnections.GetConnectionFromLetter("W").LiveExcelWorkbook)

        ' A new letter keeps the workbook's link and is the connection's key from then on.
        objConnections.UpdateExcelConnection("W", "k", "Book2", "")
        ' After the rename, the old letter no longer finds the connection.
        Assert.Null(objConnections.ExcelConnection("W"))
        Assert.Same(objBook, objConnections.ExcelConnection("K").LiveExcelWorkbook)
        Assert.Equal("K", objConnections.GetConnectionFromLiveExcelWorkbook(objBook).Letter)
    End Sub

    <Fact>
    Public Sub ClosedExcelIsRemovedWithoutDiagnostics()
        Dim objExcel As New Excel.Application
        Dim objBook As Excel.Workbook = objExcel.Workbooks.Add()
        ' No Diagnostics is set on this CExcelApps, so the removal must succeed without it.
        Dim objApps As New CExcelApps
        AddHandler objApps.ForceExcelReadyStateEvent, AddressOf ForceExcelReady
        Assert.True(objApps.AddExcelWorkbook(objBook.Windows(1).Hwnd, objExcel.Hwnd))

        Assert.True(objApps.RemoveExcelApp(objExcel.Hwnd))
        ' The app's key is its Excel window handle as a string.
        Assert.False(objApps.ItemExistsByKey(CStr(objExcel.Hwnd)))
    End Sub

    <Fact>
    Public Sub ConnectionKeepsItsLetterWhenTheNewLetterIsTaken()
        Dim objConnections As New CExcelConnections With {.Core = New JalriRel.CCore, .Dirty = New JalriRel.CDirty, .ExcelApps = New CExcelApps}
        Assert.True(objConnections.AddExcelConnection("w", "Book1", ""))
        Assert.True(objConnections.AddExcelConnection("k", "Book2", ""))

        ' K is held by Book2, so the rename is refused and both connections stay as they were.
        objConnections.UpdateExcelConnection("W", "k", "Book1", "")
        Assert.Equal("Book1", objConnections.ExcelConnection("W").WorkbookName)
        Assert.Equal("W", objConnections.ExcelConnection("W").Letter)
        Assert.Equal("Book2", objConnections.ExcelConnection("K").WorkbookName)
    End Sub

End Class
