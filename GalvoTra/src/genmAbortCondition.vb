''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmAbortCondition
    [Error] = 1
    UserPaused = 2
    UsersRequest = 3
    ' Aliases of the members above.
    genmAbortCondition_Error = [Error]
    genmAbortCondition_User_Paused_Execution = UserPaused
    genmAbortCondition_UsersRequest = UsersRequest
End Enum
