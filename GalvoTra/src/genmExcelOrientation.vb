''' <summary>
''' The excel orientation values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmExcelOrientation
    genmExcelOrientation_Landscape = 1
    genmExcelOrientation_Portrait = 2
End Enum
