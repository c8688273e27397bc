''' <summary>
''' LDAP is 1, one above genmAuthMethod.amWindowsAuth, so both share one field.
''' </summary>
Public Enum genmAuthenticationMethods
    LDAP = 1
End Enum
