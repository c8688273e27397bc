''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmExcelSearchCellsSearchItem
    genmExcelSearchCells_TEXT = 1
    genmExcelSearchCells_VALUE = 2
End Enum
