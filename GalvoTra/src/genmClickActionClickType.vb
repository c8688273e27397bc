''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmClickActionClickType
    SingleClick = 1
    enmClickType_ToggleOption = 2
    enmClickCheckbox = 3
    enmClickUncheckCheckbox = 4
    ' Aliases of the members above.
    catSingleClick = SingleClick
End Enum
