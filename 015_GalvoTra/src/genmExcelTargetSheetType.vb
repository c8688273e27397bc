''' <summary>
''' Values of the excel target sheet type setting, as the parts name them.
''' </summary>
Public Enum genmExcelTargetSheetType
    genmExcelTargetSheetType_ACTIVE_SHEET = 1
    genmExcelTargetSheetType_SHEET_FIRST = 2
    genmExcelTargetSheetType_SHEET_LAST = 3
    genmExcelTargetSheetType_SHEET_NAME = 4
    genmExcelTargetSheetType_SHEET_NAME_CONTAINING = 5
    genmExcelTargetSheetType_SHEET_NEXT = 6
    genmExcelTargetSheetType_SHEET_NUMBER = 7
    genmExcelTargetSheetType_SHEET_PREVIOUS = 8
End Enum
