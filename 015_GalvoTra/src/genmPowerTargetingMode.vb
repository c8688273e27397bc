''' <summary>
''' Values of the power targeting mode setting, as the parts name them.
''' </summary>
Public Enum genmPowerTargetingMode
    Off = 1
    Robust = 2
    Simple = 3
    ' Other names the parts use for the members above; each reads back as that member.
    PTMOff = Off
    PTMRobust = Robust
    PTMSimple = Simple
End Enum
