''' <summary>
''' Text actions that callers compare with CAction.ActionType; each member therefore carries the
''' number of the matching genmAction member.
''' </summary>
Public Enum genmActionItem
    actGetText = genmAction.GENM_ACTION_GET_TEXT_V14_2
    actSetText = genmAction.GENM_ACTION_SET_TEXT_V14_2
    actVerify = genmAction.GENM_ACTION_CHECK_TEXT_EXISTS
End Enum
