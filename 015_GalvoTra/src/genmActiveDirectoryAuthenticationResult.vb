''' <summary>
''' Values of the active directory authentication result setting, as the parts name them.
''' </summary>
Public Enum genmActiveDirectoryAuthenticationResult
    Account_Disabled = 1
    Account_Locked = 2
    Login_Failure = 3
    Password_Expired = 4
    Password_Incorrect = 5
    Success = 6
End Enum
