Public Enum genmWaitForCursorWaitType
    ''' <summary>
    ''' DEFAULT and WaitForCursorToArrive are one value. An unset zero matches no member.
    ''' </summary>
    [DEFAULT] = 1
    WaitForCursorToArrive = 1
    WaitForCursorToLeave = 2
    WaitForCursorToChange = 3
    ' Meanings the parts name that the members above did not hold.
    genmWaitForCursor_WAIT_FOR_CURSOR_ARRIVAL = 4
    genmWaitForCursor_WAIT_FOR_CURSOR_LEAVE = 5
    wctUntilNormal = 6
End Enum
