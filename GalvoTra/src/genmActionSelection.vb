''' <summary>
''' The action selection values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmActionSelection
    None = 0
    SelectInstruction = 1
    UnSelectAction = 2
    ToggleSelection = 3
    AddToSelection = 4
    ' Other names the parts use for the members above; each reads back as that member.
    genmActAddLast = AddToSelection
    gintSELECTION_EXTEND = AddToSelection
    genmActNone = None
    gintSELECTION_IGNORE = None
    CurrAction = SelectInstruction
    genmActSelNext = SelectInstruction
    genmActionSelectionToggle = ToggleSelection
End Enum
