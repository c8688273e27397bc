''' <summary>
''' Values of the account panel menu type setting, as the parts name them.
''' </summary>
Public Enum genmAccountPanelMenuType
    ExperienceLevel = 1
    genmAccountPanelMenuTypeLanguage = 2
    Languages = 3
    Theme = 4
    ' Other names the parts use for the members above; each reads back as that member.
    genmAccountPanelMenuTypeExperienceLevel = ExperienceLevel
    genmAccountPanelMenuTypeTheme = Theme
End Enum
