''' <summary>
''' Values of the action type setting, as the parts name them.
''' </summary>
Public Enum genmActionType
    atSequence = 1
    genmActionTypeDoMouseSequence = 2
    MouseSequence = 3
    ' Other names the parts use for the members above; each reads back as that member.
    enm_Sequence = atSequence
End Enum
