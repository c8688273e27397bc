''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmControlType
    ExcelCell = 1
    ExcelColumn = 2
    ExcelRange = 3
    ExcelRow = 4
    ExcelRowCol = 5
    ' Aliases of the members above.
    gencCtrlExcelCell = ExcelCell
    genmControlType_ExcelTargetCell = ExcelCell
    gencCtrlExcelColumn = ExcelColumn
    genmControlType_ExcelTargetRange = ExcelRange
    gencCtrlExcelRow = ExcelRow
    genmControlType_ExcelTargetRowCol = ExcelRowCol
End Enum
