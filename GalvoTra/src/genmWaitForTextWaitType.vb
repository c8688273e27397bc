''' <summary>
''' No member is zero, so an unset value matches neither wait type.
''' </summary>
Public Enum genmWaitForTextWaitType
    WaitForTextToAppear = 1
    WaitForTextToDisappear = 2
    ' Other names the parts use for the members above; each reads back as that member.
    genmWaitForTextWaitType_WAIT_FOR_TEXT_TO_APPEAR = WaitForTextToAppear
    genmWaitForTextWaitType_WAIT_FOR_TEXT_TO_DISAPPEAR = WaitForTextToDisappear
End Enum
