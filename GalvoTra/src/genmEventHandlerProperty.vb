''' <summary>
''' One member at 1; the default value 0 is left without a name.
''' </summary>
Public Enum genmEventHandlerProperty
    genmEventHandlerProperty_enumIgnore = 1
End Enum
