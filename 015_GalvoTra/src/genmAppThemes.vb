''' <summary>
''' Values of the app themes setting, as the parts name them.
''' </summary>
Public Enum genmAppThemes
    aptGrayOnGrayMono = 1
    Dark = 2
    eAT_Blue = 3
    eThemeLight_Foxtrot = 4
    eThemeOriginal = 5
End Enum
