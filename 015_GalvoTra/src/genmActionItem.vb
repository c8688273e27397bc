''' <summary>
''' Values of the action item setting, as the parts name them.
''' </summary>
Public Enum genmActionItem
    actGetText = 1
    actSetText = 2
    actVerify = 3
End Enum
