''' <summary>
''' Directory login outcomes: Success is 0, and each failure reason is nonzero.
''' </summary>
Public Enum genmActiveDirectoryAuthenticationResult
    Account_Disabled = 1
    Account_Locked = 2
    Login_Failure = 3
    Password_Expired = 4
    Password_Incorrect = 5
    Success = 0
End Enum
