''' <summary>
''' Values of the excel search cells search item setting, as the parts name them.
''' </summary>
Public Enum genmExcelSearchCellsSearchItem
    genmExcelSearchCells_TEXT = 1
    genmExcelSearchCells_VALUE = 2
End Enum
