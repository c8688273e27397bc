''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmExcelFreezeType
    genmExcelFreezeType_FirstColumn = 1
    genmExcelFreezeType_TopRow = 2
End Enum
