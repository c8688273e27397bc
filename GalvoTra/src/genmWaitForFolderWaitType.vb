''' <summary>
''' [DEFAULT] shares value 1 with WaitToAppear and no member is 0, so an unset variable matches no
''' name.
''' </summary>
Public Enum genmWaitForFolderWaitType
    [DEFAULT] = 1
    WaitToAppear = 1
    WaitToDisappear = 2
    ' Aliases of the members above.
    genmWaitForFolder_WAIT_FOR_FOLDER_TO_APPEAR = WaitToAppear
    genmWaitForFolder_WAIT_FOR_FOLDER_TO_DISAPPEAR = WaitToDisappear
End Enum
