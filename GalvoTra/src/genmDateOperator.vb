''' <summary>
''' Date comparison operators; the only member, in range, is numbered 1.
''' </summary>
Public Enum genmDateOperator
    dopInRange = 1
End Enum
