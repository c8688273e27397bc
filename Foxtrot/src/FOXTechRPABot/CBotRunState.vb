Option Explicit On

Namespace Global.FOXTechRPABot

    ''' <summary>FOXTechRPABot.CBotRunState: the bot's run state (FOXConstants.clsBotRunState) as the main form creates it.</summary>
    Public Class CBotRunState
        Inherits FOXConstants.clsBotRunState
    End Class

End Namespace
