''' <summary>
''' Values of the control type setting, as the parts name them.
''' </summary>
Public Enum genmControlType
    gencCtrlExcelCell = 1
    gencCtrlExcelColumn = 2
    gencCtrlExcelRow = 3
    genmControlType_ExcelTargetCell = 4
    genmControlType_ExcelTargetRange = 5
    genmControlType_ExcelTargetRowCol = 6
End Enum
