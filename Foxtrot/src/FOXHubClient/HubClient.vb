Option Explicit On

Imports System.Reflection
Imports FOXTechRPABot.modTechRPABot_Const

Namespace Global.FOXHubClient

    ''' <summary>
    ''' The bot's line to the hub machine that started it (/SERVER:hub): asks the hub to pause or
    ''' resume this bot (the hub then commands the bot through its listener) and tells it that the
    ''' bot is closing. Each request is one line to the hub's port (FOXTROT_HUB_PORT, else 12650),
    ''' naming this computer and the bot's version; the hub answers OK or ERR.
    ''' </summary>
    Public Class HubClient
        Implements IDisposable

        Private Const mintTIMEOUT_MS As Integer = 5000

        Private ReadOnly mobjDiag As CDiag
        Private ReadOnly mstrHubMachineName As String
        Private ReadOnly mintHubPort As Integer
        Private mstrLastError As String = String.Empty
        Private mblnDisposed As Boolean

        Public Sub New(ByVal strHubMachineName As String, ByVal objDiag As CDiag)
            mstrHubMachineName = If(strHubMachineName, String.Empty).Trim()
            mobjDiag = objDiag
            mintHubPort = GetHubPort()
        End Sub

        Public ReadOnly Property HubMachineName As String
            Get
                Return mstrHubMachineName
            End Get
        End Property

        ''' <summary>Why the last request failed ("" after one that the hub accepted).</summary>
        Public ReadOnly Property LastError As String
            Get
                Return mstrLastError
            End Get
        End Property

        ''' <summary>Asks the hub to pause this bot. False when the hub refuses or does not answer.</summary>
        Public Function AskHubToPauseBot(ByVal strVersion As String) As Boolean
            Return SendToHub(gstrHUB_PAUSEBOT, strVersion)
        End Function

        ''' <summary>Asks the hub to resume this bot. False when the hub refuses or does not answer.</summary>
        Public Function AskHubToResumeBot(ByVal strVersion As String) As Boolean
            Return SendToHub(gstrHUB_RESUMEBOT, strVersion)
        End Function

        ''' <summary>Tells the hub that this bot is closing.</summary>
        Public Function BotClosing(ByVal strVersion As String) As Boolean
            Return SendToHub(gstrHUB_BOTCLOSING, strVersion)
        End Function

        Private Function SendToHub(ByVal strCommand As String, ByVal strVersion As String) As Boolean
            Dim strReply As String
            If mblnDisposed OrElse mstrHubMachineName.Length = 0 Then
                mstrLastError = "No hub."
                Return False
            End If
            Try
                strReply = SendRequest(mstrHubMachineName, mintHubPort, JoinFields(strCommand, Environment.MachineName, If(strVersion, String.Empty)), mintTIMEOUT_MS)
            Catch ex As Exception
                mstrLastError = ex.Message
                Trace(strCommand & " -> hub " & mstrHubMachineName & ":" & mintHubPort & " unreachable: " & ex.Message, True)
                Return False
            End Try
            Dim astrReply() As String = SplitFields(strReply)
            If astrReply(0) = gstrREPLY_OK Then
                mstrLastError = String.Empty
                Trace(strCommand & " -> hub " & mstrHubMachineName & ": OK")
                Return True
            End If
            mstrLastError = If(astrReply.Length > 2, astrReply(2), If(strReply, "The hub did not answer."))
            Trace(strCommand & " -> hub " & mstrHubMachineName & ": " & mstrLastError, True)
            Return False
        End Function

        Private Sub Trace(ByVal strText As String, Optional ByVal blnError As Boolean = False)
            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod(), strText, 0, 0, blnError)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mblnDisposed = True
        End Sub

    End Class

End Namespace
