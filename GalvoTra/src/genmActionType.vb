''' <summary>
''' Step kinds that callers compare with CAction.ActionType; each member therefore carries the
''' number of the matching genmAction member.
''' </summary>
Public Enum genmActionType
    atSequence = genmAction.actSequence
    MouseSequence = genmAction.actMouseSequence
    ' Other names the parts use for the members above; each reads back as that member.
    enm_Sequence = atSequence
    genmActionTypeDoMouseSequence = MouseSequence
End Enum
