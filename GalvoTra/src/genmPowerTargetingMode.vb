''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmPowerTargetingMode
    Off = 0
    Robust = 1
    Simple = 2
    ' Aliases of the members above.
    PTMOff = Off
    PTMRobust = Robust
    PTMSimple = Simple
End Enum
