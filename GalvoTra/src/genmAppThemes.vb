''' <summary>
''' The app themes values the parts use. Names that mean the same thing are aliases of one number,
''' so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmAppThemes
    Original = 1
    Light = 2
    Blue = 3
    Dark = 4
    GrayOnGrayMono = 5
    ' Other names the parts use for the members above; each reads back as that member.
    eAT_Blue = Blue
    aptGrayOnGrayMono = GrayOnGrayMono
    eThemeLight_Foxtrot = Light
    eThemeOriginal = Original
End Enum
