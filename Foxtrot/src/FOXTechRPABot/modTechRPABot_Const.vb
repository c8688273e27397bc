Option Explicit On

Namespace Global.FOXTechRPABot

    ''' <summary>
    ''' The bot's network constants and the plain line protocol that the bot, its manager, the hub
    ''' and the local bot service speak over TCP. One request is one line of tab-separated fields
    ''' (UTF-8, ended by a line feed); its answer is one line: "OK" with the answer's fields, or
    ''' "ERR", an error number and its description. A project travels as its stored file, Base64.
    ''' </summary>
    Public Module modTechRPABot_Const

        ''' <summary>The port the bot listens on for its manager when /PORT gives none.</summary>
        Public Const gintBOT_LISTENER_DEFAULT_PORT As Integer = 12652
        ''' <summary>The port the hub listens on for its bots.</summary>
        Public Const gintHUB_DEFAULT_PORT As Integer = 12650
        ''' <summary>The port the local bot service listens on.</summary>
        Public Const gintBOT_SERVICE_DEFAULT_PORT As Integer = 12651

        ' Settings (environment variables) that point the clients elsewhere, e.g. at a stand-in on
        ' this computer.
        Public Const gstrSETTING_HUB_PORT As String = "FOXTROT_HUB_PORT"
        Public Const gstrSETTING_BOT_SERVICE_HOST As String = "FOXTROT_BOT_SERVICE_HOST"
        Public Const gstrSETTING_BOT_SERVICE_PORT As String = "FOXTROT_BOT_SERVICE_PORT"

        ' Requests a manager or the hub sends to the bot.
        Public Const gstrCMD_STATE As String = "STATE"
        Public Const gstrCMD_PROJECT As String = "PROJECT"
        Public Const gstrCMD_RUN As String = "RUN"
        Public Const gstrCMD_PAUSE As String = "PAUSE"
        Public Const gstrCMD_RESUME As String = "RESUME"

        ' Requests the bot sends to the hub.
        Public Const gstrHUB_PAUSEBOT As String = "PAUSEBOT"
        Public Const gstrHUB_RESUMEBOT As String = "RESUMEBOT"
        Public Const gstrHUB_BOTCLOSING As String = "BOTCLOSING"

        ' Request the bot sends to the local bot service.
        Public Const gstrSVC_EVENT As String = "EVENT"

        Public Const gstrREPLY_OK As String = "OK"
        Public Const gstrREPLY_ERR As String = "ERR"

        ' Error numbers of an ERR answer.
        Public Const gintERR_UNKNOWN_COMMAND As Integer = 400
        Public Const gintERR_BAD_REQUEST As Integer = 401
        Public Const gintERR_NOT_HANDLED As Integer = 501
        Public Const gintERR_FAILED As Integer = 500

        Public Const gchrFIELD_SEPARATOR As Char = ControlChars.Tab

        ''' <summary>The hub's port: the FOXTROT_HUB_PORT setting, else the default.</summary>
        Public Function GetHubPort() As Integer
            Return GetSettingPort(gstrSETTING_HUB_PORT, gintHUB_DEFAULT_PORT)
        End Function

        ''' <summary>The local bot service's host: the FOXTROT_BOT_SERVICE_HOST setting, else this computer.</summary>
        Public Function GetBotServiceHost() As String
            Dim strHost As String = Environment.GetEnvironmentVariable(gstrSETTING_BOT_SERVICE_HOST)
            If String.IsNullOrWhiteSpace(strHost) Then Return "localhost"
            Return strHost.Trim()
        End Function

        ''' <summary>The local bot service's port: the FOXTROT_BOT_SERVICE_PORT setting, else the default.</summary>
        Public Function GetBotServicePort() As Integer
            Return GetSettingPort(gstrSETTING_BOT_SERVICE_PORT, gintBOT_SERVICE_DEFAULT_PORT)
        End Function

        Private Function GetSettingPort(ByVal strSetting As String, ByVal intDefault As Integer) As Integer
            Dim intPort As Integer
            If Integer.TryParse(Environment.GetEnvironmentVariable(strSetting), intPort) AndAlso intPort > 0 AndAlso intPort < 65536 Then Return intPort
            Return intDefault
        End Function

        ''' <summary>Joins fields into one protocol line (tabs and line breaks inside a field become spaces).</summary>
        Public Function JoinFields(ByVal ParamArray astrFields() As String) As String
            Dim astrClean(astrFields.Length - 1) As String
            For intIndex As Integer = 0 To astrFields.Length - 1
                astrClean(intIndex) = If(astrFields(intIndex), String.Empty).Replace(gchrFIELD_SEPARATOR, " "c).Replace(ControlChars.Cr, " "c).Replace(ControlChars.Lf, " "c)
            Next
            Return String.Join(gchrFIELD_SEPARATOR, astrClean)
        End Function

        ''' <summary>The fields of one protocol line.</summary>
        Public Function SplitFields(ByVal strLine As String) As String()
            Return If(strLine, String.Empty).TrimEnd(ControlChars.Cr).Split(gchrFIELD_SEPARATOR)
        End Function

        ''' <summary>
        ''' Sends one request line to host:port and returns the answer line (Nothing when nothing
        ''' answered). Used by the hub and service clients.
        ''' </summary>
        Public Function SendRequest(ByVal strHost As String, ByVal intPort As Integer, ByVal strRequest As String, ByVal intTimeoutMs As Integer) As String
            Using objClient As New System.Net.Sockets.TcpClient()
                Dim objConnect As IAsyncResult = objClient.BeginConnect(strHost, intPort, Nothing, Nothing)
                If Not objConnect.AsyncWaitHandle.WaitOne(intTimeoutMs) Then Throw New TimeoutException("No answer from " & strHost & ":" & intPort & ".")
                objClient.EndConnect(objConnect)
                objClient.ReceiveTimeout = intTimeoutMs
                objClient.SendTimeout = intTimeoutMs
                Dim objStream As System.Net.Sockets.NetworkStream = objClient.GetStream()
                Dim objWriter As New System.IO.StreamWriter(objStream, New System.Text.UTF8Encoding(False)) With {.NewLine = vbLf, .AutoFlush = True}
                Dim objReader As New System.IO.StreamReader(objStream, New System.Text.UTF8Encoding(False))
                objWriter.WriteLine(strRequest)
                Return objReader.ReadLine()
            End Using
        End Function

    End Module

End Namespace
