''' <summary>
''' The power targeting mode values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmPowerTargetingMode
    Off = 0
    Robust = 1
    Simple = 2
    ' Other names the parts use for the members above; each reads back as that member.
    PTMOff = Off
    PTMRobust = Robust
    PTMSimple = Simple
End Enum
