''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmAppThemes
    Original = 1
    Light = 2
    Blue = 3
    Dark = 4
    GrayOnGrayMono = 5
    ' Aliases of the members above.
    eAT_Blue = Blue
    aptGrayOnGrayMono = GrayOnGrayMono
    eThemeLight_Foxtrot = Light
    eThemeOriginal = Original
End Enum
