''' <summary>
''' Page orientation, landscape at 1 or portrait at 2; zero names neither.
''' </summary>
Public Enum genmExcelOrientation
    genmExcelOrientation_Landscape = 1
    genmExcelOrientation_Portrait = 2
End Enum
