Public Enum genmWaitForFolderWaitType
    ''' <summary>
    ''' DEFAULT is an alias of WaitToAppear. Both compare equal as 1.
    ''' </summary>
    [DEFAULT] = 1
    WaitToAppear = 1
    WaitToDisappear = 2
End Enum
