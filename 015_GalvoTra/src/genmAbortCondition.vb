''' <summary>
''' Values of the abort condition setting, as the parts name them.
''' </summary>
Public Enum genmAbortCondition
    genmAbortCondition_Error = 1
    genmAbortCondition_User_Paused_Execution = 2
    genmAbortCondition_UsersRequest = 3
End Enum
