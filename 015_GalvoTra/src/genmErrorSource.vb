''' <summary>
''' Values of the error source setting, as the parts name them.
''' </summary>
Public Enum genmErrorSource
    Script = 1
End Enum
