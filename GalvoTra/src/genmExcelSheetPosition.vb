''' <summary>
''' Where a sheet is placed: around the active sheet, at a chosen sheet, or at either workbook end,
''' 1 to 5.
''' </summary>
Public Enum genmExcelSheetPosition
    genmExcelSheetPosition_AFTER_ACTIVE_SHEET = 1
    genmExcelSheetPosition_AT_CHOOSEN_SHEET = 2
    genmExcelSheetPosition_BEFORE_ACTIVE_SHEET = 3
    genmExcelSheetPosition_BEGINNING_OF_WORKBOOK = 4
    genmExcelSheetPosition_END_OF_WORKBOOK = 5
End Enum
