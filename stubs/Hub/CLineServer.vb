Option Strict On
Option Explicit On

Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Part of the STAND-INS for the bot's hub and local bot service: a small TCP server on this
''' computer (127.0.0.1) that answers one line per request line (the bot's plain protocol: fields
''' separated by tabs, answers "OK ..." or "ERR code description"). Port 0 takes any free port.
''' </summary>
Public MustInherit Class CLineServer
    Implements IDisposable

    Private ReadOnly mobjListener As TcpListener
    Private ReadOnly mobjRequests As New List(Of String())
    Private mblnDisposed As Boolean

    Protected Sub New(ByVal intPort As Integer)
        mobjListener = New TcpListener(IPAddress.Loopback, intPort)
        mobjListener.Start()
        Dim objThread As New Thread(AddressOf AcceptLoop) With {.IsBackground = True, .Name = Me.GetType().Name}
        objThread.Start()
    End Sub

    ''' <summary>The port the server listens on.</summary>
    Public ReadOnly Property Port As Integer
        Get
            Return CType(mobjListener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    ''' <summary>Every request received so far, as its fields.</summary>
    Public ReadOnly Property Requests As List(Of String())
        Get
            SyncLock mobjRequests
                Return New List(Of String())(mobjRequests)
            End SyncLock
        End Get
    End Property

    ''' <summary>Waits until a request whose first field is strCommand has come (True), or the time is up.</summary>
    Public Function WaitForRequest(ByVal strCommand As String, ByVal intTimeoutMs As Integer) As Boolean
        Dim datEnd As Date = Now.AddMilliseconds(intTimeoutMs)
        Do
            If Requests.Exists(Function(astrFields) String.Equals(astrFields(0), strCommand, StringComparison.OrdinalIgnoreCase)) Then Return True
            Thread.Sleep(50)
        Loop While Now < datEnd
        Return False
    End Function

    ''' <summary>The answer line to one request.</summary>
    Protected MustOverride Function Answer(ByVal astrFields As String()) As String

    Private Sub AcceptLoop()
        Do While Not mblnDisposed
            Dim objClient As TcpClient
            Try
                objClient = mobjListener.AcceptTcpClient()
            Catch ex As Exception
                Exit Do
            End Try
            Dim objThread As New Thread(AddressOf Serve) With {.IsBackground = True}
            objThread.Start(objClient)
        Loop
    End Sub

    Private Sub Serve(ByVal objState As Object)
        Using objClient As TcpClient = CType(objState, TcpClient)
            Try
                Dim objStream As NetworkStream = objClient.GetStream()
                Dim objReader As New IO.StreamReader(objStream, New Text.UTF8Encoding(False))
                Dim objWriter As New IO.StreamWriter(objStream, New Text.UTF8Encoding(False)) With {.NewLine = vbLf, .AutoFlush = True}
                Do
                    Dim strLine As String = objReader.ReadLine()
                    If strLine Is Nothing Then Exit Do
                    Dim astrFields As String() = strLine.TrimEnd(ControlChars.Cr).Split(ControlChars.Tab)
                    SyncLock mobjRequests
                        mobjRequests.Add(astrFields)
                    End SyncLock
                    objWriter.WriteLine(Answer(astrFields))
                Loop
            Catch ex As Exception
            End Try
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mblnDisposed = True
        mobjListener.Stop()
    End Sub

End Class

''' <summary>Sends request lines to a server and reads the answer lines (the manager's and the hub's side).</summary>
Public Class CLineClient
    Implements IDisposable

    Private ReadOnly mobjClient As TcpClient
    Private ReadOnly mobjReader As IO.StreamReader
    Private ReadOnly mobjWriter As IO.StreamWriter

    Public Sub New(ByVal strHost As String, ByVal intPort As Integer, Optional ByVal intTimeoutMs As Integer = 30000)
        mobjClient = New TcpClient()
        mobjClient.Connect(strHost, intPort)
        mobjClient.ReceiveTimeout = intTimeoutMs
        mobjReader = New IO.StreamReader(mobjClient.GetStream(), New Text.UTF8Encoding(False))
        mobjWriter = New IO.StreamWriter(mobjClient.GetStream(), New Text.UTF8Encoding(False)) With {.NewLine = vbLf, .AutoFlush = True}
    End Sub

    ''' <summary>Sends one request of these fields; returns the answer's fields (the first is OK or ERR).</summary>
    Public Function Send(ByVal ParamArray astrFields As String()) As String()
        mobjWriter.WriteLine(String.Join(ControlChars.Tab, astrFields))
        Dim strAnswer As String = mobjReader.ReadLine()
        If strAnswer Is Nothing Then Throw New IO.EndOfStreamException("The connection was closed without an answer.")
        Return strAnswer.Split(ControlChars.Tab)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjClient.Close()
    End Sub

End Class
