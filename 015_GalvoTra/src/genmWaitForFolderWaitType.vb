Public Enum genmWaitForFolderWaitType
    ''' <summary>
    ''' DEFAULT is an alias of WaitToAppear. Both compare equal as 1.
    ''' </summary>
    [DEFAULT] = 1
    WaitToAppear = 1
    WaitToDisappear = 2
    ' Meanings the parts name that the members above did not hold.
    genmWaitForFolder_WAIT_FOR_FOLDER_TO_APPEAR = 3
    genmWaitForFolder_WAIT_FOR_FOLDER_TO_DISAPPEAR = 4
End Enum
