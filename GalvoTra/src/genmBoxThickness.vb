''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmBoxThickness
    BOXTHICKNESS_TINY = 1
    BOXTHICKNESS_SMALL = 2
    BOXTHICKNESS_LARGE = 3
    bthMedium = 4
    ' Aliases of the members above.
    BOXTHICKNESS_MEDIUM = bthMedium
End Enum
