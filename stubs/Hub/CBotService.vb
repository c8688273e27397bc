Option Strict On
Option Explicit On

''' <summary>
''' STAND-IN for the local bot service (the service on a bot's computer that starts the bot for
''' the hub and follows its transactions; not rebuilt). It listens on this computer for the bot's
''' EVENT machine event-type run-state lines, keeps them (Requests) and answers OK with the number
''' of events it has received from that machine.
''' </summary>
Public Class CBotService
    Inherits CLineServer

    ''' <summary>Listens on intPort (0: any free port; Port tells which).</summary>
    Public Sub New(Optional ByVal intPort As Integer = 0)
        MyBase.New(intPort)
    End Sub

    Protected Overrides Function Answer(ByVal astrFields As String()) As String
        If Not String.Equals(astrFields(0), "EVENT", StringComparison.OrdinalIgnoreCase) Then Return "ERR" & ControlChars.Tab & "400" & ControlChars.Tab & "Unknown request '" & astrFields(0) & "'."
        If astrFields.Length < 4 Then Return "ERR" & ControlChars.Tab & "401" & ControlChars.Tab & "EVENT needs a machine, an event type and a run state."
        Dim intCount As Integer = Requests.FindAll(Function(astrRequest) astrRequest.Length > 1 AndAlso String.Equals(astrRequest(1), astrFields(1), StringComparison.OrdinalIgnoreCase)).Count
        Return "OK" & ControlChars.Tab & intCount.ToString()
    End Function

End Class
