''' <summary>
''' Four ways to address cells, numbered 1 to 4; zero names none.
''' </summary>
Public Enum genmExcelAddressType
    gencExcelType_Address = 1
    gencExcelType_NamedRange = 2
    gencExcelType_Range = 3
    gencExcelType_Selection = 4
End Enum
