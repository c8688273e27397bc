''' <summary>
''' Which sheet is targeted: the active one, one by name, by a name containing text or by number, or
''' the first, previous, next or last, numbered 1 to 8.
''' </summary>
Public Enum genmExcelTargetSheetType
    genmExcelTargetSheetType_ACTIVE_SHEET = 1
    genmExcelTargetSheetType_SHEET_NAME = 2
    genmExcelTargetSheetType_SHEET_NAME_CONTAINING = 3
    genmExcelTargetSheetType_SHEET_NUMBER = 4
    genmExcelTargetSheetType_SHEET_FIRST = 5
    genmExcelTargetSheetType_SHEET_PREVIOUS = 6
    genmExcelTargetSheetType_SHEET_NEXT = 7
    genmExcelTargetSheetType_SHEET_LAST = 8
End Enum
