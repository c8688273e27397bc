''' <summary>
''' Values of the err type setting, as the parts name them.
''' </summary>
Public Enum genmErrType
    genmErrTypeError = 1
End Enum
