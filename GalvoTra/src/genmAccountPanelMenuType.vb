''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmAccountPanelMenuType
    ExperienceLevel = 1
    Languages = 2
    Theme = 3
    ' Aliases of the members above.
    genmAccountPanelMenuTypeExperienceLevel = ExperienceLevel
    genmAccountPanelMenuTypeLanguage = Languages
    genmAccountPanelMenuTypeTheme = Theme
End Enum
