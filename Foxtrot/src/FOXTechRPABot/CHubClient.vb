Option Explicit On

Namespace Global.FOXTechRPABot

    ''' <summary>FOXTechRPABot.CHubClient: the hub client (FOXHubClient.HubClient) as the main form creates it.</summary>
    Public Class CHubClient
        Inherits FOXHubClient.HubClient

        Public Sub New(ByVal strHubMachineName As String, ByVal objDiag As CDiag)
            MyBase.New(strHubMachineName, objDiag)
        End Sub

    End Class

End Namespace
