''' <summary>
''' Values of the column horizontal alignment setting, as the parts name them.
''' </summary>
Public Enum genmColumnHorizontalAlignment
    genmColumnHorizontalAlignment_Null = 0
    genmColumnHorizontalAlignment_Left = 1
    genmColumnHorizontalAlignment_Middle = 2
End Enum
