Option Explicit On

Namespace Global.FOXTechSQL

    ''' <summary>
    ''' The session's SQL connections, keyed by the connection's letter (the search result's
    ''' ItemGUID), as the other connection lists of the program are.
    ''' </summary>
    Public Class CSQLConnections
        Inherits FTCollection.CGeneric_Collection
    End Class

End Namespace
