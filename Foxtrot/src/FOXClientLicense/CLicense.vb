Option Explicit On

Namespace Global.FOXClientLicense

    ''' <summary>
    ''' The licence activation server as the program reaches it: its address and the requests the
    ''' program makes (register a published botflow). The server is the host of the licence and is
    ''' outside the program: requests go to the stand-in in stubs/Licensing, which refuses them. The
    ''' address comes from the session control file ([License] Server/Secure/Path); with none set it
    ''' is this computer (127.0.0.1).
    ''' </summary>
    Partial Public Class CLicense

        Private mobjDiag As CDiag
        Private mstrServer As String = "127.0.0.1"
        Private mstrAspPath As String = "/activation/"
        Private mblnSecure As Boolean = False
        Private mblnOutsideEnablesoftNetwork As Boolean = True
        Private mblnServerDiagnosticTraceIsOn As Boolean = False

        Public Sub New(ByVal objDiag As CDiag)
            mobjDiag = objDiag
        End Sub

        ''' <summary>Reads the server settings from the session control file, if it names any.</summary>
        Public Sub ReadSettings(ByVal objWin32Helper As FTWin32.CWin32Helper, ByVal strSessionControlPath As String)
            If objWin32Helper Is Nothing OrElse String.IsNullOrEmpty(strSessionControlPath) Then Exit Sub
            mstrServer = objWin32Helper.GetPrivateProfileString("License", "Server", mstrServer, strSessionControlPath)
            mstrAspPath = objWin32Helper.GetPrivateProfileString("License", "Path", mstrAspPath, strSessionControlPath)
            mblnSecure = (objWin32Helper.GetPrivateProfileString("License", "Secure", "0", strSessionControlPath).Trim() = "1")
        End Sub

        Public Property ServerDiagnosticTraceIsOn As Boolean
            Get
                Return mblnServerDiagnosticTraceIsOn
            End Get
            Set(value As Boolean)
                mblnServerDiagnosticTraceIsOn = value
            End Set
        End Property

        ''' <summary>True when the server is reached over https.</summary>
        Public ReadOnly Property Secure As Boolean
            Get
                Return mblnSecure
            End Get
        End Property

        ''' <summary>True when the server is outside the local network (not on this computer).</summary>
        Public ReadOnly Property OutsideEnablesoftNetwork As Boolean
            Get
                Return Not (mstrServer = "127.0.0.1" OrElse String.Equals(mstrServer, "localhost", StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        ''' <summary>The DNS domain of this computer ("" when it belongs to none).</summary>
        Public ReadOnly Property LocalDomainName As String
            Get
                Try
                    Return System.Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().DomainName
                Catch ex As Exception
                    Return String.Empty
                End Try
            End Get
        End Property

        ''' <summary>The full address of the server's request page.</summary>
        Public Function GetFullAspUrl() As String
            Return If(mblnSecure, "https://", "http://") & mstrServer & mstrAspPath
        End Function

        ''' <summary>
        ''' Registers a botflow's publish state with the server. Returns False with the server's
        ''' error when it refuses.
        ''' </summary>
        Public Function UpdateBotflow(ByVal intBotflowID As Integer, ByVal strProjectFullPath As String, ByVal strDateLastChanged As String,
                                      ByVal strNewSignature As String, ByVal strMachineName As String, ByVal strDomainName As String,
                                      ByVal blnPublished As Boolean, ByRef intErrNo As Integer, ByRef strErrDesc As String) As Boolean
            Dim objArgs As New Dictionary(Of String, String) From {
                {"BotflowID", intBotflowID.ToString()}, {"Path", strProjectFullPath}, {"LastChanged", strDateLastChanged},
                {"Signature", strNewSignature}, {"Machine", strMachineName}, {"Domain", strDomainName}, {"Published", blnPublished.ToString()}}
            Return Send("UpdateBotflow", objArgs, intErrNo, strErrDesc)
        End Function

        ''' <summary>Sends one request to the server (the stand-in) and traces the answer.</summary>
        Friend Function Send(ByVal strCommand As String, ByVal objArgs As IDictionary(Of String, String), ByRef intErrNo As Integer, ByRef strErrDesc As String) As Boolean
            Dim objServer As New Global.Licensing.CLicenseServer(GetFullAspUrl())
            Dim blnResult As Boolean = objServer.Request(strCommand, objArgs, intErrNo, strErrDesc)
            If mblnServerDiagnosticTraceIsOn AndAlso mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), strCommand & " -> " & GetFullAspUrl() & " -> " & If(blnResult, "OK", "(" & intErrNo & ") " & strErrDesc))
            End If
            Return blnResult
        End Function

    End Class

End Namespace
