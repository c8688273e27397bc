''' <summary>
''' Values of the authentication methods setting, as the parts name them.
''' </summary>
Public Enum genmAuthenticationMethods
    LDAP = 1
End Enum
