''' <summary>
''' Two freeze choices, first column or top row; zero is unnamed.
''' </summary>
Public Enum genmExcelFreezeType
    genmExcelFreezeType_FirstColumn = 1
    genmExcelFreezeType_TopRow = 2
End Enum
