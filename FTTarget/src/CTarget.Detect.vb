Option Strict Off
Option Explicit On

Imports FTWin32

''' <summary>
''' The host's part of the PDF and Excel targets: their refresh asks the program to find the open
''' documents, which it does by window, as the viewers show them. A PDF is the page view
''' (AVPageView) of an Acrobat or Reader document window (AcrobatSDIWindow); a workbook is a
''' workbook window (EXCEL7) of a running Excel's main window (XLMAIN). Documents whose windows
''' are gone leave the targets.
''' </summary>
Partial Public Class CTarget

    Private Sub mobjTarget_PDF_RefreshPdfDocsEvent() Handles mobjTarget_PDF.RefreshPdfDocsEvent
        For Each objDoc As ZallaVel.CPdfDoc In mobjTarget_PDF.OfType(Of ZallaVel.CPdfDoc)().ToList()
            If Not mobjFTWin32.IsWindow(objDoc.AVPageViewHwnd) Then mobjTarget_PDF.RemovePdfDocByObject(objDoc.LiveIPDDomDoc)
        Next
        For Each hwndPageView As IntPtr In WindowsOfClass(IntPtr.Zero, "AVPageView")
            If Not mobjTarget_PDF.PdfDocExistsFromHwnd(hwndPageView) Then
                mobjTarget_PDF.AddPdfDocByHwnd(hwndPageView, mobjFTWin32.GetTopParentWindow(hwndPageView), False)
            End If
        Next
    End Sub

    Private Sub mobjTarget_Excel_RefreshExcelAppsAndWorkbooksEvent() Handles mobjTarget_Excel.RefreshExcelAppsAndWorkbooksEvent
        For Each objApp As ZenveRel.CExcelApp In mobjTarget_Excel.OfType(Of ZenveRel.CExcelApp)().ToList()
            For Each objBook As ZenveRel.CExcelWorkbook In objApp.ExcelWorkbooks.OfType(Of ZenveRel.CExcelWorkbook)().ToList()
                If Not mobjFTWin32.IsWindow(New IntPtr(objBook.WorkbookHwnd)) Then objApp.ExcelWorkbooks.RemoveWorkbook_ByHandle(objBook.WorkbookHwnd)
            Next
            mobjTarget_Excel.RemoveStaleExcelApp(objApp)
        Next
        For Each hwndExcel As IntPtr In WindowsOfClass(IntPtr.Zero, "XLMAIN")
            For Each hwndBook As IntPtr In WindowsOfClass(hwndExcel, "EXCEL7")
                mobjTarget_Excel.AddExcelWorkbook(hwndBook.ToInt32(), hwndExcel.ToInt32())
            Next
        Next
    End Sub

    ''' <summary>Excel answers for the workbook it hands out: out of edit mode when it has one.</summary>
    Private Sub mobjTarget_Excel_ForceExcelReadyStateEvent(ByVal objLiveExcelWorkbook As Microsoft.Office.Interop.Excel.Workbook, ByVal hwndExcelWorkbook As Integer, ByRef blnExcelIsReady As Boolean) Handles mobjTarget_Excel.ForceExcelReadyStateEvent
        blnExcelIsReady = objLiveExcelWorkbook IsNot Nothing
    End Sub

    ''' <summary>The windows of a class below a window (the desktop: every window).</summary>
    Private Function WindowsOfClass(ByVal hwndParent As IntPtr, ByVal strClassName As String) As IntPtr()
        Dim aryFound() As IntPtr = Nothing
        mobjTargetHelper.FindMatchingWindows_ByClassName(hwndParent, strClassName, False, False, aryFound)
        If aryFound Is Nothing Then Return New IntPtr() {}
        Return aryFound.Skip(1).ToArray()
    End Function

End Class
