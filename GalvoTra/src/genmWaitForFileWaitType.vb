''' <summary>
''' [DEFAULT] shares value 1 with WaitToAppear and no member is 0, so an unset variable matches no
''' name.
''' </summary>
Public Enum genmWaitForFileWaitType
    [DEFAULT] = 1
    WaitToAppear = 1
    WaitToDisappear = 2
    ' Aliases of the members above.
    genmWaitForFileWaitType_WAIT_FOR_FILE_TO_APPEAR = WaitToAppear
    genmWaitForFileWaitType_WAIT_FOR_FILE_TO_DISAPPEAR = WaitToDisappear
End Enum
