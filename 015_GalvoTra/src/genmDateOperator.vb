''' <summary>
''' Values of the date operator setting, as the parts name them.
''' </summary>
Public Enum genmDateOperator
    dopInRange = 1
End Enum
