''' <summary>
''' The excel search cells search item values the parts use. Names that mean the same thing are
''' aliases of one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmExcelSearchCellsSearchItem
    genmExcelSearchCells_TEXT = 1
    genmExcelSearchCells_VALUE = 2
End Enum
