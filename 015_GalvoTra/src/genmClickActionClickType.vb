''' <summary>
''' Values of the click action click type setting, as the parts name them.
''' </summary>
Public Enum genmClickActionClickType
    catSingleClick = 1
    enmClickCheckbox = 2
    enmClickType_ToggleOption = 3
    enmClickUncheckCheckbox = 4
End Enum
