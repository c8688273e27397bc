''' <summary>
''' Values of the emul coordinates setting, as the parts name them.
''' </summary>
Public Enum genmEmulCoordinates
    genmEmulCoordinates_0_based = 1
    genmEmulCoordinates_1_based = 2
    TopMDI = 3
End Enum
