''' <summary>
''' Values of the event handler property setting, as the parts name them.
''' </summary>
Public Enum genmEventHandlerProperty
    genmEventHandlerProperty_enumIgnore = 1
End Enum
