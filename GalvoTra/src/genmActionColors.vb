''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmActionColors
    None = 0
    genmColorLightBlue = 1
    genmColorLightBrown = 2
    genmColorLightCyan = 3
    genmColorLightGreen = 4
    genmColorLightHotPink = 5
    genmColorLightLime = 6
    genmColorLightOrange = 7
    genmColorLightPeach = 8
    genmColorLightPurple = 9
    genmColorLightRed = 10
    genmColorLightTurquoise = 11
    genmColorLightYellow = 12
    genmColorMildBlue = 13
    genmColorMildBrown = 14
    genmColorMildCyan = 15
    genmColorMildDarkBlue = 16
    genmColorMildGray = 17
    genmColorMildGreen = 18
    genmColorMildHotPink = 19
    genmColorMildLime = 20
    genmColorMildOrange = 21
    genmColorMildPeach = 22
    genmColorMildPurple = 23
    genmColorMildRed = 24
    genmColorMildTan = 25
    genmColorMildTurquoise = 26
    genmColorMildYellow = 27
    ' Aliases of the members above.
    COLOR_NONE = None
    constCOLOR_NONE = None
    genmColorNone = None
    gintCOLOR_DEFAULT = None
End Enum
