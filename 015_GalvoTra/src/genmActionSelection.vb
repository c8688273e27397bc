''' <summary>
''' Values of the action selection setting, as the parts name them.
''' </summary>
Public Enum genmActionSelection
    None = 0
    CurrAction = 1
    genmActAddLast = 2
    genmActionSelectionToggle = 3
    genmActSelNext = 4
    gintSELECTION_EXTEND = 5
    gintSELECTION_IGNORE = 6
    SelectInstruction = 7
    ToggleSelection = 8
    UnSelectAction = 9
    ' Other names the parts use for the members above; each reads back as that member.
    genmActNone = None
End Enum
