''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmClickType
    Click = 1
    enmMouseDoubleClick = 2
    enmMouseRightClick = 3
    enmMouseSuperClick = 4
    enmMouseHover = 5
    enmMouseDown = 6
    enmMouseUp = 7
    enmMouseMove = 8
    ' Aliases of the members above.
    enmMouseClick = Click
    SingleClick = Click
End Enum
