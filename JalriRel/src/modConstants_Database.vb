''' <summary>
''' The one password of the core databases (configuration, globals and user database). Every
''' open and every creation of these files passes this value, so a file protected by one reads
''' through all the others.
''' </summary>
Public Module modConstants_Database

    Public Const gstrCORE_DB_PASSWORD As String = "DB_PASSWORD_PLACEHOLDER"

End Module
