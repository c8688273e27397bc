Public Enum genmWaitForFileWaitType
    ''' <summary>
    ''' DEFAULT is an alias of WaitToAppear. Zero names no wait type.
    ''' </summary>
    [DEFAULT] = 1
    WaitToAppear = 1
    WaitToDisappear = 2
End Enum
