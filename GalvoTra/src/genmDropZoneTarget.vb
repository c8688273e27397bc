''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmDropZoneTarget
    None = 0
    DZ_EXCEL_CELLS_CELLRANGE = 1
    DZ_EXCEL_CELLS_CURRENTCELL = 2
    DZ_EXCEL_CELLS_EXACTCELL = 3
    DZ_EXCEL_CELLS_NAMEDRANGE = 4
    DZ_EXCEL_COLUMNS_COLUMNRANGE = 5
    DZ_EXCEL_COLUMNS_CURRENTCOLUMN = 6
    DZ_EXCEL_COLUMNS_EXACTCOLUMN = 7
    DZ_EXCEL_ROWS_CURRENTROW = 8
    DZ_EXCEL_ROWS_EXACTROW = 9
    DZ_EXCEL_ROWS_ROWRANGE = 10
    DZ_IMAGES_IMAGEFILE = 11
    DZ_IMAGES_OPENIMAGE = 12
    DZ_WEBTABLE_ALLROWSINTABLE = 13
    DZ_WEBTABLE_EXACTTARGET = 14
    DZ_WEBTABLE_HIGHLIGHTEDTARGET = 15
    genmDropZoneTarget_BlankSpace = 16
    genmDropZoneTarget_Excel_Cells = 17
    genmDropZoneTarget_Excel_Columns = 18
    genmDropZoneTarget_Excel_Excel = 19
    genmDropZoneTarget_Excel_Rows = 20
    genmDropZoneTarget_Excel_Sheets = 21
    genmDropZoneTarget_Excel_Workbook = 22
    genmDropZoneTarget_Hllapi_Screen = 23
    genmDropZoneTarget_PDF_AdobeAcrobat = 24
    genmDropZoneTarget_PDF_AdobeReader = 25
    genmDropZoneTarget_PDF_PDFDocument = 26
    Hllapi_CursorPosition = 27
    Hllapi_ExactPosition = 28
    ' Aliases of the members above.
    DZ_HLLAPI_CURSORPOSITION = Hllapi_CursorPosition
    genmDropZoneTarget_Hllapi_CursorPosition = Hllapi_CursorPosition
    DZ_HLLAPI_EXACTPOSITION = Hllapi_ExactPosition
    genmDropZoneTarget_Hllapi_ExactPosition = Hllapi_ExactPosition
    DZ_ANY = None
    genmDropZoneTarget_None = None
End Enum
