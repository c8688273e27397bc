' Accepts manager connections on a background thread and serves each connection on a thread of its
' own, reading request lines and writing one answer line for each. HandleRequest splits a line
' with SplitFields and raises the matching event, then turns the handler's ByRef result into an OK
' or ERR line through OkReply or ErrorReply, which both go through JoinFields. The open
' connections are kept in mobjClients, and every thread takes a lock on it before using it.
' Dispose sets mblnDisposed, stops the listener and closes every connection, which makes the
' blocked accept and read calls throw and so ends their threads.
Option Explicit On

Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading

Namespace Global.FOXTechRPABot

    ''' <summary>
    ''' The bot's ear: listens on a TCP port (12652 unless /PORT names another) for its manager or
    ''' the hub, and hands each request on to the main form through an event, raised on the
    ''' connection's own thread (the main form marshals it onto its thread). Each connection may
    ''' send several requests (modTechRPABot_Const has the protocol):
    '''   STATE                          -> OK  BotRunState  BotRunState_Detail  RunState
    '''   PROJECT  id  name  file(Base64)-> OK, or ERR  code  description
    '''   RUN                            -> OK  results of the run (after it ends)
    '''   PAUSE / RESUME                 -> OK  RunState
    ''' An event that no one handles leaves its result empty and the request is answered ERR 501.
    ''' </summary>
    Public Class CBotListener
        Implements IDisposable

#Region "Events"
        ''' <summary>
        ''' A handler reports through the ByRef arguments: blnResult True means success; otherwise
        ''' intErrorCode and strErrorDescription go into the ERR answer, with 500 and a default text
        ''' when they are left at 0 or empty.
        ''' </summary>
        Public Event ReceiveProject(ByRef objRemotableProjectCore As FTScriptProject.CRemotableProjectCore, ByVal strProjectID As String, ByRef intErrorCode As Integer, ByRef strErrorDescription As String, ByVal strProjectName As String, ByRef blnResult As Boolean)
        ''' <summary>
        ''' For these four events, a handler fills objResult, and each item becomes one field of the
        ''' OK answer; if it is left Nothing, the answer is ERR 501. intThreadID is the managed ID
        ''' of the connection's thread.
        ''' </summary>
        Public Event RunSoloJob(ByVal intThreadID As Integer, ByRef objResult As Object())
        Public Event PauseRunningBot(ByVal intThreadID As Integer, ByRef objResult As Object())
        Public Event ResumeRunningBot(ByVal intThreadID As Integer, ByRef objResult As Object())
        Public Event ReportBotRunState(ByVal intThreadID As Integer, ByRef objResult As Object())
#End Region

#Region "Private members"
        Private ReadOnly mobjDiag As CDiag
        Private ReadOnly mintPort As Integer
        Private mobjListener As TcpListener
        Private mobjAcceptThread As Thread
        ''' <summary>
        ''' Shared by the accept thread, each connection thread and Dispose, so every access locks
        ''' the list itself.
        ''' </summary>
        Private ReadOnly mobjClients As New List(Of TcpClient)
        ''' <summary>
        ''' Set only by Dispose; the loops read it to stop, and ServeClient reads it to keep the
        ''' errors of closing out of the trace.
        ''' </summary>
        Private mblnDisposed As Boolean
#End Region

        Public Sub New(ByVal objDiag As CDiag)
            Me.New(gintBOT_LISTENER_DEFAULT_PORT, objDiag)
        End Sub

        ''' <summary>Starts listening on intPort at once.</summary>
        Public Sub New(ByVal intPort As Integer, ByVal objDiag As CDiag)
            mobjDiag = objDiag
            mintPort = intPort
            ' When the port cannot be opened, the object is still built, but mobjListener stays
            ' Nothing, so IsListening is False and no thread runs.
            Try
                mobjListener = New TcpListener(IPAddress.Any, intPort)
                mobjListener.Start()
                mobjAcceptThread = New Thread(AddressOf AcceptLoop) With {.IsBackground = True, .Name = "CBotListener:" & intPort}
                mobjAcceptThread.Start()
                Trace("Listening on port " & intPort)
            Catch ex As Exception
                mobjListener = Nothing
                Trace("Cannot listen on port " & intPort & ": " & ex.Message, True)
                MyPrintErr(MethodBase.GetCurrentMethod(), Err.Number, ex.Message)
            End Try
        End Sub

#Region "Properties"
        Public ReadOnly Property Port As Integer
            Get
                Return mintPort
            End Get
        End Property

        ''' <summary>True while the port is open.</summary>
        Public ReadOnly Property IsListening As Boolean
            Get
                Return mobjListener IsNot Nothing AndAlso Not mblnDisposed
            End Get
        End Property
#End Region

#Region "Connections"
        Private Sub AcceptLoop()
            Do While Not mblnDisposed
                Dim objClient As TcpClient
                Try
                    ' Blocks until a client connects; after Dispose stops the listener this
                    ' throws, which ends the loop.
                    objClient = mobjListener.AcceptTcpClient()
                Catch ex As Exception
                    Exit Do
                End Try
                SyncLock mobjClients
                    ' The client is recorded before its thread starts, so Dispose can close it
                    ' even in the middle of a request.
                    mobjClients.Add(objClient)
                End SyncLock
                ' One thread per connection, so a RUN, which is answered only when the run ends,
                ' does not hold up requests on other connections.
                Dim objThread As New Thread(AddressOf ServeClient) With {.IsBackground = True, .Name = "CBotListener client"}
                objThread.Start(objClient)
            Loop
        End Sub

        Private Sub ServeClient(ByVal objState As Object)
            Dim objClient As TcpClient = CType(objState, TcpClient)
            Try
                Trace("Manager connected from " & objClient.Client.RemoteEndPoint.ToString())
                Dim objStream As NetworkStream = objClient.GetStream()
                ' UTF8Encoding(False) writes no byte-order mark, so the first answer line begins
                ' with its first field.
                Dim objReader As New System.IO.StreamReader(objStream, New System.Text.UTF8Encoding(False))
                ' vbLf is the protocol's line end; AutoFlush sends each answer as soon as it is
                ' written.
                Dim objWriter As New System.IO.StreamWriter(objStream, New System.Text.UTF8Encoding(False)) With {.NewLine = vbLf, .AutoFlush = True}
                Do
                    Dim strLine As String = objReader.ReadLine()
                    ' Nothing means the other side closed the connection.
                    If strLine Is Nothing Then Exit Do
                    If strLine.Trim().Length = 0 Then Continue Do
                    objWriter.WriteLine(HandleRequest(strLine))
                Loop
            Catch ex As Exception
                If Not mblnDisposed Then Trace("Connection ended: " & ex.Message, True)
            Finally
                SyncLock mobjClients
                    mobjClients.Remove(objClient)
                End SyncLock
                objClient.Close()
            End Try
        End Sub

        ''' <summary>Carries out one request line and returns its answer line.</summary>
        Private Function HandleRequest(ByVal strLine As String) As String
            Dim astrFields() As String = SplitFields(strLine)
            ' Split always returns at least one element, so index 0 exists; for example
            ' "state<TAB>x" gives "STATE".
            Dim strCommand As String = astrFields(0).Trim().ToUpperInvariant()
            Dim intThreadID As Integer = Thread.CurrentThread.ManagedThreadId
            Dim objResult As Object() = Nothing

            Trace("Request " & strCommand)
            Try
                Select Case strCommand
                    Case gstrCMD_PROJECT
                        ' PROJECT builds its own answer because its handler reports through its
                        ' own ByRef arguments, not through objResult.
                        Return HandleProject(astrFields)
                    Case gstrCMD_STATE
                        ' RaiseEvent runs the handlers on this thread before it returns; with no
                        ' handler it does nothing, and objResult stays Nothing.
                        RaiseEvent ReportBotRunState(intThreadID, objResult)
                    Case gstrCMD_RUN
                        RaiseEvent RunSoloJob(intThreadID, objResult)
                    Case gstrCMD_PAUSE
                        RaiseEvent PauseRunningBot(intThreadID, objResult)
                    Case gstrCMD_RESUME
                        RaiseEvent ResumeRunningBot(intThreadID, objResult)
                    Case Else
                        Return ErrorReply(gintERR_UNKNOWN_COMMAND, "Unknown request '" & strCommand & "'.")
                End Select
            Catch ex As Exception
                Trace(strCommand & " failed: " & ex.Message, True)
                Return ErrorReply(gintERR_FAILED, ex.Message)
            End Try

            ' Covers both cases: no handler at all, and a handler that left the result unset.
            If objResult Is Nothing Then Return ErrorReply(gintERR_NOT_HANDLED, "The bot cannot carry out '" & strCommand & "' now.")
            Return OkReply(objResult)
        End Function

        ''' <summary>PROJECT id name file: the project travels as its stored file.</summary>
        Private Function HandleProject(ByVal astrFields() As String) As String
            Dim objCore As FTScriptProject.CRemotableProjectCore
            Dim intErrorCode As Integer = 0
            Dim strErrorDescription As String = String.Empty
            Dim blnResult As Boolean = False
            Dim blnHandled As Boolean

            ' Fields are 0 the command, 1 the ID, 2 the name and 3 the file; any further fields
            ' are ignored.
            If astrFields.Length < 4 Then Return ErrorReply(gintERR_BAD_REQUEST, "PROJECT needs an ID, a name and the project file.")
            Try
                objCore = New FTScriptProject.CRemotableProjectCore(astrFields(2), Convert.FromBase64String(astrFields(3).Trim()))
            Catch ex As FormatException
                Return ErrorReply(gintERR_BAD_REQUEST, "The project file is not Base64: " & ex.Message)
            End Try

            ' ReceiveProjectEvent is the delegate that VB keeps for the event and is Nothing with
            ' no handler; without this check, blnResult would stay False and the answer would read
            ' as a load failure.
            blnHandled = (ReceiveProjectEvent IsNot Nothing)
            If Not blnHandled Then Return ErrorReply(gintERR_NOT_HANDLED, "The bot cannot receive a project now.")
            RaiseEvent ReceiveProject(objCore, astrFields(1), intErrorCode, strErrorDescription, astrFields(2), blnResult)
            Trace("Project '" & astrFields(2) & "' (" & astrFields(1) & ") received -> " & blnResult)
            If blnResult Then Return OkReply(New Object() {astrFields(1)})
            ' For example, a handler that leaves the code at 0 and the description empty gives
            ' "ERR<TAB>500<TAB>The project could not be loaded.".
            Return ErrorReply(If(intErrorCode = 0, gintERR_FAILED, intErrorCode), If(String.IsNullOrEmpty(strErrorDescription), "The project could not be loaded.", strErrorDescription))
        End Function

        Private Shared Function OkReply(ByVal objResult As Object()) As String
            ' The bound n gives n+1 elements: index 0 holds OK and 1..n hold the results, so {a,
            ' b} gives "OK<TAB>a<TAB>b".
            Dim astrFields(objResult.Length) As String
            astrFields(0) = gstrREPLY_OK
            For intIndex As Integer = 0 To objResult.Length - 1
                ' Nothing becomes an empty field, so the field positions still line up for the
                ' reader.
                astrFields(intIndex + 1) = If(objResult(intIndex) Is Nothing, String.Empty, objResult(intIndex).ToString())
            Next
            Return JoinFields(astrFields)
        End Function

        Private Shared Function ErrorReply(ByVal intCode As Integer, ByVal strDescription As String) As String
            Return JoinFields(gstrREPLY_ERR, intCode.ToString(), strDescription)
        End Function
#End Region

        Private Sub Trace(ByVal strText As String, Optional ByVal blnError As Boolean = False)
            ' Traces only when a diagnostics object is given and its tracing is on; the port in
            ' the text tells listeners apart.
            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod(), "CBotListener(" & mintPort & "): " & strText, 0, 0, blnError)
        End Sub

        ''' <summary>Closes the port and every open connection.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Makes a second call do nothing.
            If mblnDisposed Then Return
            mblnDisposed = True
            Try
                ' Stop frees the port and wakes AcceptTcpClient; an error here is ignored so that
                ' the connections still get closed.
                If mobjListener IsNot Nothing Then mobjListener.Stop()
            Catch ex As Exception
            End Try
            SyncLock mobjClients
                ' Loops over a copy; each closed client's thread then fails its read and removes
                ' itself in its Finally, and List.Remove of a missing item just returns False.
                For Each objClient As TcpClient In mobjClients.ToArray()
                    objClient.Close()
                Next
                mobjClients.Clear()
            End SyncLock
            mobjListener = Nothing
            Trace("Closed")
        End Sub

    End Class

End Namespace
