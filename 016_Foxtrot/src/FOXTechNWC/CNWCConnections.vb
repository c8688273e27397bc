Option Explicit On

Namespace Global.FOXTechNWC

    ''' <summary>
    ''' The session's workflow (NWC) connections, keyed by the connection's letter (the search
    ''' result's ItemGUID), as the other connection lists of the program are.
    ''' </summary>
    Public Class CNWCConnections
        Inherits FTCollection.CGeneric_Collection
    End Class

End Namespace
