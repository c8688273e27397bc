''' <summary>
''' Only one member, Relative, at 1; an unset value of 0 names none.
''' </summary>
Public Enum genmEmulatorAddressType
    Relative = 1
End Enum
