''' <summary>
''' A single display time unit, seconds, numbered 1; 0 names no unit.
''' </summary>
Public Enum genmBoxDisplayTimeUnit
    genmBoxDisplayTimeUnit_SECONDS = 1
End Enum
