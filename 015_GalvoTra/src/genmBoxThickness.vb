''' <summary>
''' Values of the box thickness setting, as the parts name them.
''' </summary>
Public Enum genmBoxThickness
    BOXTHICKNESS_LARGE = 1
    BOXTHICKNESS_MEDIUM = 2
    BOXTHICKNESS_SMALL = 3
    BOXTHICKNESS_TINY = 4
    bthMedium = 5
End Enum
