''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another. Globals.AuthMethod holds it: amWindowsAuth (0) is the program's own login
''' against the users of the configuration database, the method every install had before directory
''' logins (CCorePrep sets it when it adds the AuthMethod field to an older database);
''' genmAuthenticationMethods.LDAP (1) is the directory login.
''' </summary>
Public Enum genmAuthMethod
    amWindowsAuth = 0
End Enum
