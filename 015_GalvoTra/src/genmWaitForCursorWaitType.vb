Public Enum genmWaitForCursorWaitType
    ''' <summary>
    ''' DEFAULT and WaitForCursorToArrive are one value. An unset zero matches no member.
    ''' </summary>
    [DEFAULT] = 1
    WaitForCursorToArrive = 1
    WaitForCursorToLeave = 2
    WaitForCursorToChange = 3
End Enum
