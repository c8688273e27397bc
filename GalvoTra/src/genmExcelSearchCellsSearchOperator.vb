''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmExcelSearchCellsSearchOperator
    genmExcelSearchCells_BEGINS_WITH = 1
    genmExcelSearchCells_CONTAINS = 2
    genmExcelSearchCells_DOES_NOT_BEGIN_WITH = 3
    genmExcelSearchCells_DOES_NOT_END_WITH = 4
    genmExcelSearchCells_ENDS_WITH = 5
    genmExcelSearchCells_EQUAL_TO = 6
    genmExcelSearchCells_GREATER_THAN = 7
    genmExcelSearchCells_GREATER_THAN_OR_EQUAL_TO = 8
    genmExcelSearchCells_IS_BLANK = 9
    genmExcelSearchCells_IS_DATE = 10
    genmExcelSearchCells_IS_ERROR = 11
    genmExcelSearchCells_IS_FORMULA = 12
    genmExcelSearchCells_IS_NOT_BLANK = 13
    genmExcelSearchCells_IS_NOT_DATE = 14
    genmExcelSearchCells_IS_NOT_ERROR = 15
    genmExcelSearchCells_IS_NOT_FORMULA = 16
    genmExcelSearchCells_IS_NOT_NUMERIC = 17
    genmExcelSearchCells_IS_NUMERIC = 18
    genmExcelSearchCells_LESS_THAN = 19
    genmExcelSearchCells_LESS_THAN_OR_EQUAL_TO = 20
    genmExcelSearchCells_NOT_CONTAIN = 21
    genmExcelSearchCells_NOT_EQUAL_TO = 22
End Enum
