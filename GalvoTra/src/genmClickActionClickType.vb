''' <summary>
''' The click action click type values the parts use. Names that mean the same thing are aliases of
''' one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmClickActionClickType
    SingleClick = 1
    enmClickType_ToggleOption = 2
    enmClickCheckbox = 3
    enmClickUncheckCheckbox = 4
    ' Other names the parts use for the members above; each reads back as that member.
    catSingleClick = SingleClick
End Enum
