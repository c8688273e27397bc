''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmDropZoneSubMenuMode
    Cells = 1
    Columns = 2
    Hllapi = 3
    Images = 4
    Rows = 5
    Uninitialized = 0
    WebTable = 6
    ' Aliases of the members above.
    DZ_EXCEL_CELLS = Cells
    genmDropZoneSubMenuMode_Cells = Cells
    DZ_EXCEL_COLUMNS = Columns
    genmDropZoneSubMenuMode_Columns = Columns
    DZ_HLLAPI = Hllapi
    DZ_IMAGES = Images
    DZ_EXCEL_ROWS = Rows
    genmDropZoneSubMenuMode_Rows = Rows
    DZ_UNINITIALIZED = Uninitialized
    DZ_WEBTABLE = WebTable
End Enum
