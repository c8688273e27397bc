''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmActionSelection
    None = 0
    SelectInstruction = 1
    UnSelectAction = 2
    ToggleSelection = 3
    AddToSelection = 4
    ' Aliases of the members above.
    genmActAddLast = AddToSelection
    gintSELECTION_EXTEND = AddToSelection
    genmActNone = None
    gintSELECTION_IGNORE = None
    CurrAction = SelectInstruction
    genmActSelNext = SelectInstruction
    genmActionSelectionToggle = ToggleSelection
End Enum
