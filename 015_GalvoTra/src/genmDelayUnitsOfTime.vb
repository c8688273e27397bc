''' <summary>
''' Values of the delay units of time setting, as the parts name them.
''' </summary>
Public Enum genmDelayUnitsOfTime
    dutSeconds = 1
End Enum
