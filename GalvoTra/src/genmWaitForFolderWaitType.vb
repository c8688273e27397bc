Public Enum genmWaitForFolderWaitType
    ''' <summary>
    ''' DEFAULT is an alias of WaitToAppear. Both compare equal as 1.
    ''' </summary>
    [DEFAULT] = 1
    WaitToAppear = 1
    WaitToDisappear = 2
    ' Other names the parts use for the members above; each reads back as that member.
    genmWaitForFolder_WAIT_FOR_FOLDER_TO_APPEAR = WaitToAppear
    genmWaitForFolder_WAIT_FOR_FOLDER_TO_DISAPPEAR = WaitToDisappear
End Enum
