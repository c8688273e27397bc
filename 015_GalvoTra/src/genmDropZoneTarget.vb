''' <summary>
''' Values of the drop zone target setting, as the parts name them.
''' </summary>
Public Enum genmDropZoneTarget
    genmDropZoneTarget_None = 0
    genmDropZoneTarget_BlankSpace = 1
    genmDropZoneTarget_Excel_Cells = 2
    genmDropZoneTarget_Excel_Columns = 3
    genmDropZoneTarget_Excel_Excel = 4
    genmDropZoneTarget_Excel_Rows = 5
    genmDropZoneTarget_Excel_Sheets = 6
    genmDropZoneTarget_Excel_Workbook = 7
    genmDropZoneTarget_Hllapi_CursorPosition = 8
    genmDropZoneTarget_Hllapi_ExactPosition = 9
    genmDropZoneTarget_Hllapi_Screen = 10
    genmDropZoneTarget_PDF_AdobeAcrobat = 11
    genmDropZoneTarget_PDF_AdobeReader = 12
    genmDropZoneTarget_PDF_PDFDocument = 13
End Enum
