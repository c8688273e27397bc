Option Explicit On

' PENDING (issues 12 and 13): these classes are declared with the members the main form calls, so
' that 016 compiles; their behaviour is not written yet (the members do nothing and return Nothing).

Namespace Global.FOXTechSlack

    Public Class CSlackConnections
        Public Function ItemExists(ByVal strKey As String) As Boolean
            Return False
        End Function
        Public ReadOnly Property Count As Integer
    End Class

    Public Class CTarget_Slack
        Public Property SlackConnections As New CSlackConnections
    End Class

End Namespace
