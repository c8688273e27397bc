''' <summary>
''' Values of the action colors setting, as the parts name them.
''' </summary>
Public Enum genmActionColors
    COLOR_NONE = 1
    constCOLOR_NONE = 2
    genmColorLightBlue = 3
    genmColorLightBrown = 4
    genmColorLightCyan = 5
    genmColorLightGreen = 6
    genmColorLightHotPink = 7
    genmColorLightLime = 8
    genmColorLightOrange = 9
    genmColorLightPeach = 10
    genmColorLightPurple = 11
    genmColorLightRed = 12
    genmColorLightTurquoise = 13
    genmColorLightYellow = 14
    genmColorMildBlue = 15
    genmColorMildBrown = 16
    genmColorMildCyan = 17
    genmColorMildDarkBlue = 18
    genmColorMildGray = 19
    genmColorMildGreen = 20
    genmColorMildHotPink = 21
    genmColorMildLime = 22
    genmColorMildOrange = 23
    genmColorMildPeach = 24
    genmColorMildPurple = 25
    genmColorMildRed = 26
    genmColorMildTan = 27
    genmColorMildTurquoise = 28
    genmColorMildYellow = 29
    gintCOLOR_DEFAULT = 30
    ' Other names the parts use for the members above; each reads back as that member.
    genmColorNone = COLOR_NONE
End Enum
