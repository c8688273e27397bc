''' <summary>
''' Values of the auth method setting, as the parts name them.
''' </summary>
Public Enum genmAuthMethod
    amWindowsAuth = 1
End Enum
