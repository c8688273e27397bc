Option Strict On
Option Explicit On

Imports System.Threading

''' <summary>
''' STAND-IN for the hub (the machine that starts bots on other computers and steers them; a
''' server that commands other machines is not rebuilt). It listens on this computer for its bots'
''' requests: PAUSEBOT / RESUMEBOT machine version (the bot asks to be paused or resumed: the hub
''' answers OK and then commands that bot's listener, PAUSE / RESUME) and BOTCLOSING machine
''' version (the bot is leaving: forgotten). It can also pause or resume a bot on its own
''' (PauseBot / ResumeBot). The bots it steers are registered with the address their listener is at.
''' </summary>
Public Class CHub
    Inherits CLineServer

    Private ReadOnly mobjBots As New Dictionary(Of String, Tuple(Of String, Integer))(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly mobjBotAnswers As New List(Of String())

    ''' <summary>Listens on intPort (0: any free port; Port tells which).</summary>
    Public Sub New(Optional ByVal intPort As Integer = 0)
        MyBase.New(intPort)
    End Sub

    ''' <summary>Registers the bot of strMachineName, whose listener is at strBotHost:intBotPort.</summary>
    Public Sub RegisterBot(ByVal strMachineName As String, ByVal strBotHost As String, ByVal intBotPort As Integer)
        SyncLock mobjBots
            mobjBots(strMachineName) = Tuple.Create(strBotHost, intBotPort)
        End SyncLock
    End Sub

    ''' <summary>True while the bot of strMachineName is registered (a BOTCLOSING forgets it).</summary>
    Public Function IsBotRegistered(ByVal strMachineName As String) As Boolean
        SyncLock mobjBots
            Return mobjBots.ContainsKey(strMachineName)
        End SyncLock
    End Function

    ''' <summary>The answers the bots gave to the hub's commands, in order.</summary>
    Public ReadOnly Property BotAnswers As List(Of String())
        Get
            SyncLock mobjBotAnswers
                Return New List(Of String())(mobjBotAnswers)
            End SyncLock
        End Get
    End Property

    ''' <summary>Tells the bot of strMachineName to pause its run; returns its answer.</summary>
    Public Function PauseBot(ByVal strMachineName As String) As String()
        Return CommandBot(strMachineName, "PAUSE")
    End Function

    ''' <summary>Tells the bot of strMachineName to resume its run; returns its answer.</summary>
    Public Function ResumeBot(ByVal strMachineName As String) As String()
        Return CommandBot(strMachineName, "RESUME")
    End Function

    Private Function CommandBot(ByVal strMachineName As String, ByVal strCommand As String) As String()
        Dim objBot As Tuple(Of String, Integer) = Nothing
        SyncLock mobjBots
            If Not mobjBots.TryGetValue(strMachineName, objBot) Then Return New String() {"ERR", "404", "No bot is registered for '" & strMachineName & "'."}
        End SyncLock
        Dim astrAnswer As String()
        Using objConnection As New CLineClient(objBot.Item1, objBot.Item2)
            astrAnswer = objConnection.Send(strCommand)
        End Using
        SyncLock mobjBotAnswers
            mobjBotAnswers.Add(astrAnswer)
        End SyncLock
        Return astrAnswer
    End Function

    Protected Overrides Function Answer(ByVal astrFields As String()) As String
        If astrFields.Length < 2 Then Return "ERR" & ControlChars.Tab & "401" & ControlChars.Tab & "The request names no bot."
        Dim strMachineName As String = astrFields(1)
        Select Case astrFields(0).ToUpperInvariant()
            Case "PAUSEBOT", "RESUMEBOT"
                If Not IsBotRegistered(strMachineName) Then Return "ERR" & ControlChars.Tab & "404" & ControlChars.Tab & "No bot is registered for '" & strMachineName & "'."
                ' The bot waits for this answer, so the command goes to it afterwards.
                Dim strCommand As String = If(astrFields(0).ToUpperInvariant() = "PAUSEBOT", "PAUSE", "RESUME")
                Dim objThread As New Thread(Sub()
                                                Try
                                                    CommandBot(strMachineName, strCommand)
                                                Catch ex As Exception
                                                    SyncLock mobjBotAnswers
                                                        mobjBotAnswers.Add(New String() {"ERR", "503", ex.Message})
                                                    End SyncLock
                                                End Try
                                            End Sub) With {.IsBackground = True}
                objThread.Start()
                Return "OK"
            Case "BOTCLOSING"
                SyncLock mobjBots
                    mobjBots.Remove(strMachineName)
                End SyncLock
                Return "OK"
            Case Else
                Return "ERR" & ControlChars.Tab & "400" & ControlChars.Tab & "Unknown request '" & astrFields(0) & "'."
        End Select
    End Function

End Class
