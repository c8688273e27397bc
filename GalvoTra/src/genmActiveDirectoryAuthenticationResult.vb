''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmActiveDirectoryAuthenticationResult
    Account_Disabled = 1
    Account_Locked = 2
    Login_Failure = 3
    Password_Expired = 4
    Password_Incorrect = 5
    Success = 0
End Enum
