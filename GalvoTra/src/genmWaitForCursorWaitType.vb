''' <summary>
''' [DEFAULT] and WaitForCursorToArrive both equal 1, so the default wait is arrival; the prefixed
''' names and wctUntilNormal alias values 1, 2 and 3.
''' </summary>
Public Enum genmWaitForCursorWaitType
    [DEFAULT] = 1
    WaitForCursorToArrive = 1
    WaitForCursorToLeave = 2
    WaitForCursorToChange = 3
    ' Aliases of the members above.
    genmWaitForCursor_WAIT_FOR_CURSOR_ARRIVAL = WaitForCursorToArrive
    wctUntilNormal = WaitForCursorToChange
    genmWaitForCursor_WAIT_FOR_CURSOR_LEAVE = WaitForCursorToLeave
End Enum
