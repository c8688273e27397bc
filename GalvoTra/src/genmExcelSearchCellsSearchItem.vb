''' <summary>
''' Whether a cell search looks at text (1) or value (2).
''' </summary>
Public Enum genmExcelSearchCellsSearchItem
    genmExcelSearchCells_TEXT = 1
    genmExcelSearchCells_VALUE = 2
End Enum
