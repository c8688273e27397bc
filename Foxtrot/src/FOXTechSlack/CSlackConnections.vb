Option Explicit On

Namespace Global.FOXTechSlack

    ''' <summary>
    ''' The Slack connections, keyed by the connection's letter (the search result's ItemGUID), as
    ''' the other connection lists of the program are.
    ''' </summary>
    Public Class CSlackConnections
        Inherits FTCollection.CGeneric_Collection
    End Class

    ''' <summary>A Slack connection: its letter (the key in the list) and name.</summary>
    Public Class CSlackConnection
        Public Property Letter As String = String.Empty
        Public Property Name As String = String.Empty
    End Class

    ''' <summary>
    ''' The Slack technology of the session's target (FTTarget.CTarget.Target_Slack): it holds the
    ''' Slack connections, which the session also offers as Session.SlackConnections.
    ''' </summary>
    Public Class CTarget_Slack
        Private ReadOnly mobjSlackConnections As New CSlackConnections

        Public ReadOnly Property SlackConnections As CSlackConnections
            Get
                Return mobjSlackConnections
            End Get
        End Property
    End Class

End Namespace
