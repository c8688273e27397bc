Option Strict On
Option Explicit On

''' <summary>
''' STAND-IN for the bot manager (the program that hands botflows to bots on other machines and
''' starts their runs; a server that commands other machines is not rebuilt). It connects to a
''' bot's listener and sends it the bot protocol's requests: hand over a project (its stored file),
''' run it, pause, resume, and ask for the bot's run state. Each call returns the bot's answer
''' fields: "OK" and the answer, or "ERR", a number and a description.
''' </summary>
Public Class CBotManager
    Implements IDisposable

    Private ReadOnly mobjConnection As CLineClient

    Public Sub New(ByVal strBotHost As String, ByVal intBotPort As Integer, Optional ByVal intTimeoutMs As Integer = 60000)
        mobjConnection = New CLineClient(strBotHost, intBotPort, intTimeoutMs)
    End Sub

    ''' <summary>Sends the project file at strProjectFilePath under its ID and name.</summary>
    Public Function SendProject(ByVal strProjectID As String, ByVal strProjectName As String, ByVal strProjectFilePath As String) As String()
        Return mobjConnection.Send("PROJECT", strProjectID, strProjectName, Convert.ToBase64String(IO.File.ReadAllBytes(strProjectFilePath)))
    End Function

    ''' <summary>Runs the project the bot received; answers when the run has ended.</summary>
    Public Function RunProject() As String()
        Return mobjConnection.Send("RUN")
    End Function

    Public Function Pause() As String()
        Return mobjConnection.Send("PAUSE")
    End Function

    Public Function [Resume]() As String()
        Return mobjConnection.Send("RESUME")
    End Function

    ''' <summary>The bot's run state: OK, bot run state, its detail, the run's state.</summary>
    Public Function GetState() As String()
        Return mobjConnection.Send("STATE")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjConnection.Dispose()
    End Sub

End Class
