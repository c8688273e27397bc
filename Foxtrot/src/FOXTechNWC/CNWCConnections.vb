Option Explicit On

Namespace Global.FOXTechNWC

    ''' <summary>
    ''' The session's workflow (NWC) connections, keyed by the connection's letter (the search
    ''' result's ItemGUID), as the other connection lists of the program are.
    ''' </summary>
    Public Class CNWCConnections
        Inherits FTCollection.CGeneric_Collection
    End Class

    ''' <summary>A workflow (NWC) connection: its letter (the key in the list) and name.</summary>
    Public Class CNWCConnection
        Public Property Letter As String = String.Empty
        Public Property Name As String = String.Empty
    End Class

End Namespace
