''' <summary>
''' The box thickness values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmBoxThickness
    BOXTHICKNESS_TINY = 1
    BOXTHICKNESS_SMALL = 2
    BOXTHICKNESS_LARGE = 3
    bthMedium = 4
    ' Other names the parts use for the members above; each reads back as that member.
    BOXTHICKNESS_MEDIUM = bthMedium
End Enum
