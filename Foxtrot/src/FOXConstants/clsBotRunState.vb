Option Explicit On

Namespace Global.FOXConstants

    ''' <summary>
    ''' The run state of the program as a bot reports it (started, idle, stopped...) with the
    ''' detail of why. The main form sets it at each start step; a change is traced.
    ''' </summary>
    Public Class clsBotRunState

        Private mobjDiag As CDiag
        Private mvenmBotRunState As genmBotRunState = genmBotRunState.eBRS_Unknown
        Private mvenmBotRunState_Detail As genmBotRunState_Detail = genmBotRunState_Detail.ebrsd_Unknown

        Public Property Diag As CDiag
            Get
                Return mobjDiag
            End Get
            Set(value As CDiag)
                mobjDiag = value
            End Set
        End Property

        Public Property BotRunState As genmBotRunState
            Get
                Return mvenmBotRunState
            End Get
            Set(value As genmBotRunState)
                mvenmBotRunState = value
                Trace("BotRunState = " & value.ToString())
            End Set
        End Property

        Public Property BotRunState_Detail As genmBotRunState_Detail
            Get
                Return mvenmBotRunState_Detail
            End Get
            Set(value As genmBotRunState_Detail)
                mvenmBotRunState_Detail = value
                Trace("BotRunState_Detail = " & value.ToString())
            End Set
        End Property

        Private Sub Trace(ByVal strText As String)
            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), strText)
        End Sub

    End Class

End Namespace
