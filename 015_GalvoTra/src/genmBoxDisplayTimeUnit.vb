''' <summary>
''' Values of the box display time unit setting, as the parts name them.
''' </summary>
Public Enum genmBoxDisplayTimeUnit
    genmBoxDisplayTimeUnit_SECONDS = 1
End Enum
