''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmEmulCoordinates
    genmEmulCoordinates_0_based = 1
    genmEmulCoordinates_1_based = 2
    TopMDI = 3
End Enum
