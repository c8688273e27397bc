''' <summary>
''' Values of the msg box style setting, as the parts name them.
''' </summary>
Public Enum genmMsgBoxStyle
    vbInformation = 1
End Enum
