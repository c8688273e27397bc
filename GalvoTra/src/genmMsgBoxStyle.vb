''' <summary>
''' Its one member has 64, the value of the information style in MsgBoxStyle.
''' </summary>
Public Enum genmMsgBoxStyle
    vbInformation = 64
End Enum
