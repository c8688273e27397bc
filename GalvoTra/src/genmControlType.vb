''' <summary>
''' The control type values the parts use. Names that mean the same thing are aliases of one number,
''' so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmControlType
    ExcelCell = 1
    ExcelColumn = 2
    ExcelRange = 3
    ExcelRow = 4
    ExcelRowCol = 5
    ' Other names the parts use for the members above; each reads back as that member.
    gencCtrlExcelCell = ExcelCell
    genmControlType_ExcelTargetCell = ExcelCell
    gencCtrlExcelColumn = ExcelColumn
    genmControlType_ExcelTargetRange = ExcelRange
    gencCtrlExcelRow = ExcelRow
    genmControlType_ExcelTargetRowCol = ExcelRowCol
End Enum
