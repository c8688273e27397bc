''' <summary>
''' Only values 1 and 2 exist, each with a prefixed alias, and there is no [DEFAULT] or 0 member, so
''' an unset variable matches no name.
''' </summary>
Public Enum genmWaitForTextWaitType
    WaitForTextToAppear = 1
    WaitForTextToDisappear = 2
    ' Aliases of the members above.
    genmWaitForTextWaitType_WAIT_FOR_TEXT_TO_APPEAR = WaitForTextToAppear
    genmWaitForTextWaitType_WAIT_FOR_TEXT_TO_DISAPPEAR = WaitForTextToDisappear
End Enum
