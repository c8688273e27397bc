''' <summary>
''' The account panel menu type values the parts use. Names that mean the same thing are aliases of
''' one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmAccountPanelMenuType
    ExperienceLevel = 1
    Languages = 2
    Theme = 3
    ' Other names the parts use for the members above; each reads back as that member.
    genmAccountPanelMenuTypeExperienceLevel = ExperienceLevel
    genmAccountPanelMenuTypeLanguage = Languages
    genmAccountPanelMenuTypeTheme = Theme
End Enum
