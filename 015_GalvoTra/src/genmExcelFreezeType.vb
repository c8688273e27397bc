''' <summary>
''' Values of the excel freeze type setting, as the parts name them.
''' </summary>
Public Enum genmExcelFreezeType
    genmExcelFreezeType_FirstColumn = 1
    genmExcelFreezeType_TopRow = 2
End Enum
