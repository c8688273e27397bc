''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmExcelAddressType
    gencExcelType_Address = 1
    gencExcelType_NamedRange = 2
    gencExcelType_Range = 3
    gencExcelType_Selection = 4
End Enum
