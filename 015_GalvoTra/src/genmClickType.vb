''' <summary>
''' Values of the click type setting, as the parts name them.
''' </summary>
Public Enum genmClickType
    enmMouseClick = 1
    enmMouseDoubleClick = 2
    enmMouseDown = 3
    enmMouseHover = 4
    enmMouseMove = 5
    enmMouseRightClick = 6
    enmMouseSuperClick = 7
    enmMouseUp = 8
    SingleClick = 9
End Enum
