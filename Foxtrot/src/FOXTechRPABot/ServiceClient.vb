Option Explicit On

Imports System.Reflection

Namespace Global.FOXTechRPABot

    ''' <summary>
    ''' The bot's line to the local bot service (the service that starts bots for the hub on this
    ''' computer): tells it of the bot's transactions (started, ...) with the bot's run state. Each
    ''' message is one line to the service (FOXTROT_BOT_SERVICE_HOST/PORT, else this computer,
    ''' port 12651): EVENT machine event-type run-state; the service answers OK (with what it
    ''' returns) or ERR.
    ''' </summary>
    Public Class ServiceClient
        Implements IDisposable

        Private Const mintTIMEOUT_MS As Integer = 5000

        Private mobjDiag As CDiag
        Private ReadOnly mstrHost As String
        Private ReadOnly mintPort As Integer
        Private mstrLastError As String = String.Empty
        Private mblnDisposed As Boolean

        Public Sub New()
            mstrHost = GetBotServiceHost()
            mintPort = GetBotServicePort()
        End Sub

        Public Property Diag As CDiag
            Get
                Return mobjDiag
            End Get
            Set(value As CDiag)
                mobjDiag = value
            End Set
        End Property

        ''' <summary>Why the last message failed ("" after one that the service accepted).</summary>
        Public ReadOnly Property LastError As String
            Get
                Return mstrLastError
            End Get
        End Property

        ''' <summary>
        ''' Sends one transaction event of this bot to the service. objData returns what the
        ''' service answered (its fields after OK, tab-separated). False when the service refuses
        ''' or cannot be reached.
        ''' </summary>
        Public Function SendMsgToSvc(ByVal strMachineName As String, ByVal venmEventType As genmServiceTransactionEventType, ByRef objData As Object, ByVal venmBotRunState As genmBotRunState) As Boolean
            Dim strReply As String
            If mblnDisposed Then Return False
            Try
                strReply = SendRequest(mstrHost, mintPort, JoinFields(gstrSVC_EVENT, strMachineName, venmEventType.ToString(), venmBotRunState.ToString()), mintTIMEOUT_MS)
            Catch ex As Exception
                mstrLastError = ex.Message
                Trace(venmEventType.ToString() & " -> service " & mstrHost & ":" & mintPort & " unreachable: " & ex.Message, True)
                Return False
            End Try
            Dim astrReply() As String = SplitFields(strReply)
            If astrReply(0) = gstrREPLY_OK Then
                mstrLastError = String.Empty
                objData = String.Join(gchrFIELD_SEPARATOR, astrReply, 1, astrReply.Length - 1)
                Trace(venmEventType.ToString() & " (" & venmBotRunState.ToString() & ") -> service: OK")
                Return True
            End If
            mstrLastError = If(astrReply.Length > 2, astrReply(2), If(strReply, "The service did not answer."))
            Trace(venmEventType.ToString() & " -> service: " & mstrLastError, True)
            Return False
        End Function

        Private Sub Trace(ByVal strText As String, Optional ByVal blnError As Boolean = False)
            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod(), strText, 0, 0, blnError)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mblnDisposed = True
        End Sub

    End Class

    ''' <summary>FOXTechRPABot.CServiceClient: the service client (ServiceClient) as the main form creates it.</summary>
    Public Class CServiceClient
        Inherits ServiceClient
    End Class

End Namespace
