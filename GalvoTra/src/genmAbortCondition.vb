''' <summary>
''' The abort condition values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmAbortCondition
    [Error] = 1
    UserPaused = 2
    UsersRequest = 3
    ' Other names the parts use for the members above; each reads back as that member.
    genmAbortCondition_Error = [Error]
    genmAbortCondition_User_Paused_Execution = UserPaused
    genmAbortCondition_UsersRequest = UsersRequest
End Enum
