' Turns a pause of the mouse cursor into a hover, using a background thread that polls the cursor
' position. Once the cursor has stayed on one screen point long enough, the worker tells a
' countdown object to start, and any later movement sets that object's abort flag. The countdown
' object's three events are raised again to this class's listeners, and the hover action carries
' the last polled position. The worker starts in the constructor. Setting StopThreadWorker to True
' ends its loop, after which the countdown object is stopped and released.
Option Explicit On
Option Strict On

<ComClass()> _
Public Class CRecorder_HoverDetectorThread

#Region "CLASS Variables"

    Private mobjDiagnostics As EvlaRo.CDiag
    Private mobjFTWin32 As FTWin32.CWin32Helper
    Private mobjThread As Threading.Thread
    ''' <summary>
    ''' Declared WithEvents so the three handlers at the end of the class receive its events;
    ''' setting it to Nothing detaches them.
    ''' </summary>
    Private WithEvents mobjHoverCountdownThread As CRecorder_HoverCountdownThread

    Public Event CancelHoverCountDown()
    Public Event CreateHoverMouseAction(ByVal intMouseScreenX As Integer, ByVal intMouseScreenY As Integer)
    Public Event ShowHoverCountDown(ByVal intSecsRemaining As Integer)

    ''' <summary>
    ''' Last cursor position seen by the worker. The value -99999 in both fields means no sample has
    ''' been taken yet. The CreateHoverMouseAction handler reads these fields to give the hover
    ''' point.
    ''' </summary>
    Private mintLastMouseScreenX As Integer
    Private mintLastMouseScreenY As Integer
    ''' <summary>
    ''' Read by the worker at the start and end of each polling pass. No other code in this class
    ''' reads it.
    ''' </summary>
    Private mblnStopThreadWorker As Boolean

#End Region

#Region "Class Properties"

    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Return Me.mobjDiagnostics
        End Get
        Set(ByVal objDiagnostics As EvlaRo.CDiag)
            Me.mobjDiagnostics = objDiagnostics
            ' Also passed on to the Win32 helper so cursor queries are traced. The countdown
            ' object only gets diagnostics through the second constructor.
            Me.mobjFTWin32.Diagnostics = objDiagnostics
        End Set
    End Property

    Public Property StopThreadWorker() As Boolean
        Get
            Return Me.mblnStopThreadWorker
        End Get
        Set(ByVal value As Boolean)
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn = True Then
                    Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Set -> mblnStopThreadWorker = " & value, 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                End If
            End If
            ' Takes effect only when the worker next checks the flag, so the loop exits within
            ' about one polling pass. The countdown object is torn down only after that exit.
            Me.mblnStopThreadWorker = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the worker started by the constructor. Assigning a new value replaces only the
    ''' stored reference; it neither starts nor stops any thread.
    ''' </summary>
    Public Property ThreadQueue() As Threading.Thread
        Get
            Return Me.mobjThread
        End Get
        Set(ByVal value As Threading.Thread)
            Me.mobjThread = value
        End Set
    End Property

#End Region

#Region "Class Functions"

    ''' <summary>
    ''' The countdown object and Win32 helper must exist before Start, because the worker uses both
    ''' on its first pass. No diagnostics are set here, so the worker traces nothing until the
    ''' Diagnostics property is assigned.
    ''' </summary>
    Public Sub New()
        Try

            Me.mobjHoverCountdownThread = New CRecorder_HoverCountdownThread
            Me.mobjFTWin32 = New FTWin32.CWin32Helper
            Me.mblnStopThreadWorker = False

            Me.mobjThread = New Threading.Thread(AddressOf Me.TrackMouseHovers)
            Me.mobjThread.IsBackground = True
            Me.mobjThread.Start()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Diagnostics are stored and handed to both helper objects before the thread starts, so the
    ''' worker's very first pass is already traced.
    ''' </summary>
    Public Sub New(ByRef objDiagnostics As EvlaRo.CDiag)
        Try

            Me.mobjDiagnostics = objDiagnostics
            Me.mblnStopThreadWorker = False

            Me.mobjHoverCountdownThread = New CRecorder_HoverCountdownThread
            Me.mobjHoverCountdownThread.Diagnostics = objDiagnostics
            Me.mobjFTWin32 = New FTWin32.CWin32Helper
            Me.mobjFTWin32.Diagnostics = objDiagnostics

            Me.mobjThread = New Threading.Thread(AddressOf Me.TrackMouseHovers)
            Me.mobjThread.IsBackground = True
            Me.mobjThread.Start()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stops the countdown object's own worker and drops the reference to it. If it is already
    ''' Nothing, the method only traces. Called by TrackMouseHovers as its last cleanup step.
    ''' </summary>
    Private Sub StopAndDeleteHoverCountdownThread()
        On Error GoTo SubError

        Dim objTimer As FTTimer.CHighPerformanceTimer

        If Me.mobjHoverCountdownThread Is Nothing Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn = True Then
                    Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "mobjHoverCountdownThread Is ALREADY NOTHING -> Exit Sub", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                End If
            End If
        Else
            objTimer = New FTTimer.CHighPerformanceTimer
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn = True Then
                    Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Bef -> mobjHoverCountdownThread.StopThreadWorker = True -> mobjHoverCountdownThread = Nothing", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                End If
            End If

            ' The flag is set first and then the method waits Pause(150, 0) so the countdown
            ' worker can see it. Only then is the reference dropped, which also unhooks its event
            ' handlers, so nothing more is relayed after this point.
            Me.mobjHoverCountdownThread.StopThreadWorker = True
            objTimer.Pause(150, 0)
            Me.mobjHoverCountdownThread = Nothing

            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn = True Then
                    Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Aft -> mobjHoverCountdownThread.StopThreadWorker = True -> mobjHoverDetectorThread = Nothing", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                End If
            End If
        End If
        '***********************************************************
ResumeHere:
        On Error Resume Next
        '***********************************************************
        objTimer = Nothing
        Exit Sub
SubError:
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn = True Then
                Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End If
        ' Resume Next continues with the following statement, so an error while stopping still
        ' lets the reference be cleared.
        Resume Next
    End Sub


    ''' <summary>
    ''' Worker loop that polls the cursor and uses two flags. blnFirstLoop means the current
    ''' stationary run has been seen and its timer started. blnMouseHoverComplete means the
    ''' countdown was already started for this run, or the run is the starting position. Together
    ''' they ensure StartCountdown is called at most once per stop of the mouse.
    ''' </summary>
    Private Sub TrackMouseHovers()
        On Error GoTo SubError

        Dim strErr As String = String.Empty

        Dim objLoopTimer As New FTTimer.CHighPerformanceTimer
        Dim objDurationTimer As New FTTimer.CHighPerformanceTimer
        Dim intMouseScreenX As Integer
        Dim intMouseScreenY As Integer
        Dim blnFirstLoop As Boolean
        Dim blnMouseHoverComplete As Boolean

        'Set the intial flag for clearing the mouse alerts.
        mobjHoverCountdownThread.AbortCountdown = False
        ' Sentinel values so the first pass can tell that no position has been recorded yet.
        Me.mintLastMouseScreenX = -99999
        Me.mintLastMouseScreenY = -99999

        'MAIN LOOP to track the mouse position.
        Do
            If Me.mblnStopThreadWorker = True Then
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn = True Then
                        Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "mblnStopThreadWorker = True -> Currently in Do Loop -> Exit Do Loop ", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                    End If
                End If
                Exit Do
            End If
            'Get the current mouse position.
            Me.mobjFTWin32.GetCursorPos(intMouseScreenX, intMouseScreenY)

            ' On the first sample, both flags are set True. This means the starting position never
            ' triggers a countdown: the mouse must move and stop again first.
            If Me.mintLastMouseScreenX = -99999 And Me.mintLastMouseScreenY = -99999 Then
                Me.mintLastMouseScreenX = intMouseScreenX
                Me.mintLastMouseScreenY = intMouseScreenY
                blnFirstLoop = True
                blnMouseHoverComplete = True
            ElseIf intMouseScreenX <> Me.mintLastMouseScreenX Or intMouseScreenY <> Me.mintLastMouseScreenY Then
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn = True Then
                        If blnFirstLoop = True And blnMouseHoverComplete = True Then
                            Me.mobjDiagnostics.AddTraceDivider("*", 0, 100, GalvoTra.genmTraceLineColor.Black)
                            Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Mouse just STARTED MOVING again -> Abort the Last Hover Countdown -> Current Mouse Pos(" & intMouseScreenX & ", " & intMouseScreenY & ") -> Last Mouse Pos(" & Me.mintLastMouseScreenX & ", " & Me.mintLastMouseScreenY & ")", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                            Me.mobjDiagnostics.AddTraceDivider("*", 0, 100, GalvoTra.genmTraceLineColor.Black)
                        End If
                    End If
                End If

                Me.mintLastMouseScreenX = intMouseScreenX
                Me.mintLastMouseScreenY = intMouseScreenY
                mobjHoverCountdownThread.AbortCountdown = True
                blnFirstLoop = False
                blnMouseHoverComplete = False
                objDurationTimer.StopTimer()
            Else
                'If the current mouse positon is the same as the last then
                mobjHoverCountdownThread.AbortCountdown = False
                ' First sample at the same point after a move: the duration timer starts here, not
                ' at the moment the mouse actually stopped.
                If blnFirstLoop = False Then
                    If Me.mobjDiagnostics IsNot Nothing Then
                        If Me.mobjDiagnostics.IsTraceOn = True Then
                            Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Mouse is over the SAME LOCATION -> Current Mouse Pos(" & intMouseScreenX & ", " & intMouseScreenY & ") -> Last Mouse Pos(" & Me.mintLastMouseScreenX & ", " & Me.mintLastMouseScreenY & ")", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                        End If
                    End If
                    blnFirstLoop = True
                    objDurationTimer.StartTimer()
                ElseIf blnMouseHoverComplete = False Then
                    ' Example: the cursor moves to (500, 300) on poll n. Poll n+1 sees the same
                    ' point and starts the timer. About ten 100-pauses later the elapsed value
                    ' reaches 1000, which the trace text calls ms, and StartCountdown is called
                    ' once. Setting the complete flag then blocks any further calls until the
                    ' mouse moves again.
                    If objDurationTimer.CalculateElapsedTime(False, "") >= 1000 Then
                        If Me.mobjDiagnostics IsNot Nothing Then
                            If Me.mobjDiagnostics.IsTraceOn = True Then
                                Me.mobjDiagnostics.AddTraceDivider("-", 0, 100, GalvoTra.genmTraceLineColor.Black)
                                Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Mouse has HOVERED over the SAME LOCATION for More than 1000ms -> Current Mouse Pos(" & intMouseScreenX & ", " & intMouseScreenY & ") -> Call mobjHoverCountdownThread.StartCountdown()", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                Me.mobjDiagnostics.AddTraceDivider("-", 0, 100, GalvoTra.genmTraceLineColor.Black)
                            End If
                        End If
                        blnMouseHoverComplete = True
                        Me.mobjHoverCountdownThread.StartCountdown()
                    End If
                End If
            End If

            ' A second stop check after the work of the pass, so a stop request made during the
            ' pass does not wait through another pause first.
            If Me.mblnStopThreadWorker = True Then
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn = True Then
                        Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "mblnStopThreadWorker = True -> Currently in Do Loop -> Exit Do Loop ", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                    End If
                End If
                Exit Do
            End If
            ' Polling interval. Movement shorter than one interval that returns to the same point
            ' is not seen.
            objLoopTimer.Pause(100, 0)
        Loop
        '***********************************************************
ResumeHere:
        ' Reached both on a normal exit and, through Resume ResumeHere, after any runtime error in
        ' the loop. Either way tracking ends for good and the countdown object is released.
        On Error Resume Next
        '***********************************************************
        'Delete the click count down object.
        Me.StopAndDeleteHoverCountdownThread()

        objLoopTimer = Nothing
        objDurationTimer = Nothing

        ' Without diagnostics there is nothing left to trace, so the method returns here.
        If Me.mobjDiagnostics Is Nothing Then Exit Sub

        If Me.mobjDiagnostics.IsTraceOn = True Then
            Me.mobjDiagnostics.AddTraceDivider(">", 0, 100, GalvoTra.genmTraceLineColor.Black)
            Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "EXITING Thread Worker (TrackMouseHovers)", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
            Me.mobjDiagnostics.AddTraceDivider(">", 0, 100, GalvoTra.genmTraceLineColor.Black)
        End If
        Exit Sub
SubError:
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn = True Then
                Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End If
        Resume ResumeHere
    End Sub

#End Region

#Region "Hover Count down object events"

    ''' <summary>
    ''' Raises the countdown object's cancel event again, unchanged, to listeners of this class.
    ''' </summary>
    Private Sub mobjHoverCountdownThread_CancelHoverCountDown() Handles mobjHoverCountdownThread.CancelHoverCountDown
        On Error GoTo SubError
        RaiseEvent CancelHoverCountDown()
        '***********************************************************
ResumeHere:
        On Error Resume Next
        '***********************************************************
        Exit Sub
SubError:
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn = True Then
                Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End If
        Resume Next
    End Sub

    Private Sub mobjHoverCountdownThread_CreateHoverMouseAction() Handles mobjHoverCountdownThread.CreateHoverMouseAction
        On Error GoTo SubError
        ' Adds the last polled position to the event. Movement aborts the countdown, so this is
        ' normally the point the cursor hovered over.
        RaiseEvent CreateHoverMouseAction(Me.mintLastMouseScreenX, Me.mintLastMouseScreenY)
        '***********************************************************
ResumeHere:
        On Error Resume Next
        '***********************************************************
        Exit Sub
SubError:
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn = True Then
                Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End If
        Resume Next
    End Sub

    Private Sub mobjHoverCountdownThread_ShowHoverCountDown(ByVal intSecsRemaining As Integer) Handles mobjHoverCountdownThread.ShowHoverCountDown
        On Error GoTo SubError
        ' Passes the remaining seconds from the countdown object straight through to listeners.
        RaiseEvent ShowHoverCountDown(intSecsRemaining)
        '***********************************************************
ResumeHere:
        On Error Resume Next
        '***********************************************************
        Exit Sub
SubError:
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn = True Then
                Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End If
        Resume Next
    End Sub

#End Region

End Class
