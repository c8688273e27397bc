''' <summary>
''' Values of the excel orientation setting, as the parts name them.
''' </summary>
Public Enum genmExcelOrientation
    genmExcelOrientation_Landscape = 1
    genmExcelOrientation_Portrait = 2
End Enum
