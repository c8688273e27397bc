''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmExcelOrientation
    genmExcelOrientation_Landscape = 1
    genmExcelOrientation_Portrait = 2
End Enum
