''' <summary>
''' The click type values the parts use. Names that mean the same thing are aliases of one number,
''' so a value set under one part's name reads back under another's.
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
    ' Other names the parts use for the members above; each reads back as that member.
    enmMouseClick = Click
    SingleClick = Click
End Enum
