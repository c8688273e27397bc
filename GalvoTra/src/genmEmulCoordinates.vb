''' <summary>
''' Three values numbered 1 to 3; an unset (zero) value matches none of them.
''' </summary>
Public Enum genmEmulCoordinates
    genmEmulCoordinates_0_based = 1
    genmEmulCoordinates_1_based = 2
    TopMDI = 3
End Enum
