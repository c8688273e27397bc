''' <summary>
''' Four fill directions, down, left, right and up, numbered 1 to 4.
''' </summary>
Public Enum genmExcelFillCellsType
    genmExcelFillCellsType_DOWN = 1
    genmExcelFillCellsType_LEFT = 2
    genmExcelFillCellsType_RIGHT = 3
    genmExcelFillCellsType_UP = 4
End Enum
