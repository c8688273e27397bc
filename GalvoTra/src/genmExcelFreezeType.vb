''' <summary>
''' The excel freeze type values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmExcelFreezeType
    genmExcelFreezeType_FirstColumn = 1
    genmExcelFreezeType_TopRow = 2
End Enum
