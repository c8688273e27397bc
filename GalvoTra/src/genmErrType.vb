''' <summary>
''' Holds a single member at 1; a zero value has no name here.
''' </summary>
Public Enum genmErrType
    genmErrTypeError = 1
End Enum
