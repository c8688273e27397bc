''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmExcelSheetPosition
    genmExcelSheetPosition_AFTER_ACTIVE_SHEET = 1
    genmExcelSheetPosition_AT_CHOOSEN_SHEET = 2
    genmExcelSheetPosition_BEFORE_ACTIVE_SHEET = 3
    genmExcelSheetPosition_BEGINNING_OF_WORKBOOK = 4
    genmExcelSheetPosition_END_OF_WORKBOOK = 5
End Enum
