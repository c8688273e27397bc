''' <summary>
''' Step kinds that callers compare with CAction.ActionType; each member therefore carries the
''' number of the matching genmAction member.
''' </summary>
Public Enum genmActionType
    atSequence = genmAction.actSequence
    MouseSequence = genmAction.actMouseSequence
    ' Aliases of the members above.
    enm_Sequence = atSequence
    genmActionTypeDoMouseSequence = MouseSequence
End Enum
