''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmBoxColor
    BOXCOLOR_BLACK = 1
    bclRed = 2
    BOXCOLOR_AQUA = 3
    BOXCOLOR_BLUE = 4
    BOXCOLOR_GOLD = 5
    BOXCOLOR_GRAY = 6
    BOXCOLOR_GREEN = 7
    BOXCOLOR_LIME = 8
    BOXCOLOR_MAROON = 9
    BOXCOLOR_NAVY = 10
    BOXCOLOR_ORANGE = 11
    BOXCOLOR_PINK = 12
    BOXCOLOR_PURPLE = 13
    BOXCOLOR_SILVER = 14
    BOXCOLOR_VIOLET = 15
    BOXCOLOR_YELLOW = 16
    ' Aliases of the members above.
    BOXCOLOR_RED = bclRed
    genmBoxColor_RED = bclRed
    genmBoxColor_AQUA = BOXCOLOR_AQUA
    genmBoxColor_BLACK = BOXCOLOR_BLACK
    genmBoxColor_BLUE = BOXCOLOR_BLUE
    genmBoxColor_GOLD = BOXCOLOR_GOLD
    genmBoxColor_GRAY = BOXCOLOR_GRAY
    genmBoxColor_GREEN = BOXCOLOR_GREEN
    genmBoxColor_LIME = BOXCOLOR_LIME
    genmBoxColor_MAROON = BOXCOLOR_MAROON
    genmBoxColor_NAVY = BOXCOLOR_NAVY
    genmBoxColor_ORANGE = BOXCOLOR_ORANGE
    genmBoxColor_PINK = BOXCOLOR_PINK
    genmBoxColor_PURPLE = BOXCOLOR_PURPLE
    genmBoxColor_SILVER = BOXCOLOR_SILVER
    genmBoxColor_VIOLET = BOXCOLOR_VIOLET
    genmBoxColor_YELLOW = BOXCOLOR_YELLOW
End Enum
