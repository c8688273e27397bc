''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmExcelSearchCellsSearchDirection
    genmExcelSearchCellsSearchDirection_REVERSE = 1
End Enum
