''' <summary>
''' Delay time units; seconds, numbered 1, is the only member here.
''' </summary>
Public Enum genmDelayUnitsOfTime
    dutSeconds = 1
End Enum
