''' <summary>
''' class coded to just track data but doesn't implement any of the ANSI black box codes...or actual runs
''' </summary>
<ComClass()>
Public Class CRunSettings

    Private mobjDiagnostics As EvlaRo.CDiag


    'declare local objects
    Private mobjCore As JalriRel.CCore

    'browser page ready object
    Private mobjBrowserStatusReadyTimer As FTTimer.CHighPerformanceTimer


    'HTML Doc objects for detecting HTMLDoc mouse down/mouse up events... turned off in non robotic mode
    'event count for HTML Doc clicks that triggers html docOnMouseDoen and OnMouseUp events
    Private mobjDetectHTMLDocClickTimer As FTTimer.CHighPerformanceTimer

    'error state machine and error action settings machine
    Private mobjError_Action As CError_Action

    'browser status
    Private mvenmBrowserStatus As GalvoTra.genmBrowserStatus

    'runtime variables 
    '10 is full speed... 0 no delay before exicuting next line...
    'increments are 1 second
    Private mintRunSpeed As Int32
    'no delays.. no highlights...
    Private mblnFullSpeed As Boolean
    'used to skip setting breakpoints when runingo/stepping code
    Private mblnIgnoreBreakpoints As Boolean

    'set to false to skip data being sent to the browser to display in real time... set to true and each code line has data send back to update the datagrids in the browser or ui once per line of code exicuted
    Private mblnShowData As Boolean

    'runstate enumerated type
    Private mvenmRunState As GalvoTra.genmRunState

    'need to store emergency break button for use with the wait until page complete exit logic
    Private mblnBreakButtonClicked As Boolean

    'flag to turn on or off the detect html doc clicks
    Private mblnDetectHTMLDocClick As Boolean

    'count of HTMLdoc clicks.. if =2 then on mouse Down event and on mouse up event has been detected and both have completed and we now have the javascript stopped in donewithnav waiting for browser document complete
    Private mintHTMLDocOnMouseDownEventCount As Integer
    ''' <summary>
    ''' The mouse down and mouse up counts are zeroed in New and whenever DetectHTMLDocClick is set
    ''' to True. Otherwise they change only through their public setters.
    ''' </summary>
    Private mintHTMLDocOnMouseUpEventCount As Integer


    'DECLAR PUBLIC EVENTS
    Public Delegate Sub WaitUntilBrowserIsReady_Delegate(ByVal blnApplyTimeout As Boolean, ByVal intTimeoutSecs As Integer)

    Public Event AddRunStateToHistoryLog(ByVal venmRunState As GalvoTra.genmRunState)
    Public Event FTNotify(ByVal strMsg As String)
    Public Event FullSpeedLockEvent(ByVal blnFullSpeedLock As Boolean)
    Public Event ReinitializeStackEvent()
    Public Event ResetRunTimeArraysEvent()
    Public Event RunStateChangedEvent(ByVal venmRunState As GalvoTra.genmRunState)
    Public Event SetStackTypeEvent(ByVal venmStackType As GalvoTra.genmStackType, ByVal strTestStackStartingTaskName As String)

    Public Event UpdateExecutionStatusEvent(ByVal strUpdate As String)
    Public Event UpdateRunSpeedEvent()
    ''' <summary>
    ''' Handlers for this event must match WaitUntilBrowserIsReady_Delegate. This class raises it
    ''' only through RaiseEvent_WaitUntilBrowserIsReady.
    ''' </summary>
    Public Event WaitUntilBrowserIsReady As WaitUntilBrowserIsReady_Delegate


    Public Sub New()

        ' Any error while building the defaults is caught and dropped here, so construction never
        ' fails. Fields not reached keep their type defaults, and the run state then starts at the
        ' enum's zero value.
        Try

            mobjError_Action = New CError_Action

            'begin simulation at 0 runstate
            mvenmRunState = GalvoTra.genmRunState.genRunStateCantRunNoCodeLoaded


            'default value
            mintRunSpeed = 5
            mblnIgnoreBreakpoints = False
            mblnShowData = False
            mblnBreakButtonClicked = False

            'start browser status ready timer
            mobjBrowserStatusReadyTimer = New FTTimer.CHighPerformanceTimer
            ' The ready timer is started here so it already has a start point before any Complete
            ' status arrives. The BrowserStatus setter restarts it later.
            mobjBrowserStatusReadyTimer.StartTimer()

            'create a new detect htmldoc click timer
            mobjDetectHTMLDocClickTimer = New FTTimer.CHighPerformanceTimer
            'turn off detect html doc clicking
            mblnDetectHTMLDocClick = False

            mintHTMLDocOnMouseDownEventCount = 0
            mintHTMLDocOnMouseUpEventCount = 0

        Catch ex As Exception

        End Try

    End Sub


#Region "public function for yes/no prompt form"

#End Region

#Region "publicly exposed properties"
    Public Sub RaiseEvent_WaitUntilBrowserIsReady(blnApplyTimeout As Boolean, intTimeoutSecs As Integer)

        On Error GoTo ERROR_HANDLER

        ' If a handler raises an error, it is handled below and Resume Next carries on after this
        ' line. The caller always returns normally and never sees the error.
        RaiseEvent WaitUntilBrowserIsReady(blnApplyTimeout, intTimeoutSecs)

        On Error Resume Next

        Exit Sub
ERROR_HANDLER:
        Dim lngErr As Long
        lngErr = Err.Number
        Dim strErr As String
        strErr = Err.Description
        Resume Next
    End Sub
    Public Function BrowserStatusAsString() As String

        On Error GoTo ERROR_HANDLER
        Dim strStatus As String = ""

        ' If ToString fails, Resume Next goes on to the Return with strStatus still holding an
        ' empty string.
        strStatus = mvenmBrowserStatus.ToString

        On Error Resume Next
        Return strStatus
ERROR_HANDLER:
        Dim lngErr As Long
        lngErr = Err.Number
        Dim strErr As String
        strErr = Err.Description
        Resume Next
    End Function

    Public Function ConvertRunStateToStr(ByVal venmRunState As GalvoTra.genmRunState) As String

        On Error GoTo ERROR_HANDLER
        Dim strResult As String = ""


        ' Only genRunStateRunning maps to "Running". Every other listed state maps to "Not
        ' Running". A state not listed, such as genRunStateCantRunNoCodeLoaded, which New starts
        ' in, returns an empty string.
        Select Case venmRunState
            Case GalvoTra.genmRunState.genRunStateFinished
                strResult = "Not Running"
            Case GalvoTra.genmRunState.genRunStateCantRunTestStackIsbusy
                strResult = "Not Running"
            Case GalvoTra.genmRunState.genRunStateRunning
                strResult = "Running"
            Case GalvoTra.genmRunState.genRunStateHaltedUserAddedBreakpointToRunningCode
                strResult = "Not Running"
            Case GalvoTra.genmRunState.genRunStateHaltedUserClickedBreakButton
                strResult = "Not Running"
            Case GalvoTra.genmRunState.genRunStateHaltedUserClickedSingleStep
                strResult = "Not Running"
            Case GalvoTra.genmRunState.genRunStateReadyToRunNoError
                strResult = "Not Running"
            Case GalvoTra.genmRunState.genRunStateHaltedErrTryingToAddBreakpointNoCodeLoaded
                strResult = "Not Running"
            Case GalvoTra.genmRunState.genRunStateHaltedErrTestStackIsBusyUserClickedRun
                strResult = "Not Running"
            Case Else

        End Select


        Return strResult
ERROR_HANDLER:
        Dim lngErr As Long
        lngErr = Err.Number
        Dim strErr As String
        strErr = Err.Description
        Resume Next
    End Function

    Public Sub ReinitializeStack()

        On Error GoTo ERROR_HANDLER

        RaiseEvent ReinitializeStackEvent()

        On Error Resume Next

        Exit Sub
ERROR_HANDLER:
        Dim lngErr As Long
        lngErr = Err.Number
        Dim strErr As String
        strErr = Err.Description
        Resume Next
    End Sub
    ''' <summary>
    ''' API TO SET STACK TYPE
    ''' </summary>
    ''' <param name="venmStackType"></param>
    ''' <remarks></remarks>
    Public Sub SetStackType(ByVal venmStackType As GalvoTra.genmStackType, Optional ByVal strTestStackStartingTaskName As String = "")

        On Error GoTo ERROR_HANDLER

        ' strTestStackStartingTaskName is an empty string when the caller leaves it out.
        RaiseEvent SetStackTypeEvent(venmStackType, strTestStackStartingTaskName)

        Exit Sub
ERROR_HANDLER:
        Dim lngErr As Long
        lngErr = Err.Number
        Dim strErr As String
        strErr = Err.Description
        Resume Next
    End Sub

    Public Sub UpdateExecutionStatus(ByVal strUpdate As String)

        On Error GoTo ERROR_HANDLER

        RaiseEvent UpdateExecutionStatusEvent(strUpdate)

        Exit Sub
ERROR_HANDLER:
        Dim lngErr As Long
        lngErr = Err.Number
        Dim strErr As String
        strErr = Err.Description
        Resume Next
    End Sub

    Public Sub UpdateRunSpeed()

        On Error GoTo ERROR_HANDLER

        RaiseEvent UpdateRunSpeedEvent()

        Exit Sub
ERROR_HANDLER:
        Dim lngErr As Long
        lngErr = Err.Number
        Dim strErr As String
        strErr = Err.Description
        Resume Next
    End Sub

    Public Property BrowserStatus() As GalvoTra.genmBrowserStatus
        '
        Get
            BrowserStatus = mvenmBrowserStatus
        End Get
        '
        Set(Value As GalvoTra.genmBrowserStatus)
            ' The timer restarts each time Complete is assigned, even if the status was already
            ' Complete. It measures time since the last Complete, not since the first.
            If Value = GalvoTra.genmBrowserStatus.genBrowserReadyStateComplete Then
                mobjBrowserStatusReadyTimer.StartTimer()
            End If
            mvenmBrowserStatus = Value
        End Set
        '
    End Property
    Public Property RunState() As GalvoTra.genmRunState
        '
        Get
            RunState = mvenmRunState
        End Get
        '
        Set(Value As GalvoTra.genmRunState)
            ' Assigning the current state again raises no events. The field is stored before
            ' raising, so handlers that read RunState see the new value.
            If Value <> mvenmRunState Then
                mvenmRunState = Value
                RaiseEvent RunStateChangedEvent(Value)
                'write to system chip data feedback once per lcoked process step
                RaiseEvent FTNotify("Run State Changed: " & ConvertRunStateToStr(Value))

                ' Events always go in this order: RunStateChangedEvent, then FTNotify, then
                ' AddRunStateToHistoryLog.
                RaiseEvent AddRunStateToHistoryLog(Value)
            End If

        End Set
        '
    End Property

    Public Property IgnoreBreakpoints() As Boolean
        '
        Get
            IgnoreBreakpoints = mblnIgnoreBreakpoints
        End Get
        '
        Set(Value As Boolean)
            mblnIgnoreBreakpoints = Value
        End Set
        '
    End Property
    Public Property FullSpeed() As Boolean
        '
        Get
            FullSpeed = mblnFullSpeed
        End Get
        '
        Set(Value As Boolean)

            If mblnFullSpeed <> Value Then
                mblnFullSpeed = Value

                'set FullSpeed Flag
                If Value And (mvenmRunState = GalvoTra.genmRunState.genRunStateRunning Or mvenmRunState = GalvoTra.genmRunState.genRunStateHaltedUserAddedBreakpointToRunningCode Or mvenmRunState = GalvoTra.genmRunState.genRunStateHaltedUserClickedBreakButton) Then
                    ' mobjDiagnostics stays Nothing until the Diagnostics property is set, so
                    ' every trace call checks it first.
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "blnFullSpeed = True -> RaiseEvent FullSpeedLock(True) -> LOCK UI", 0, 0, False, GalvoTra.genmTraceLineColor.genTraceLineColorBlack, True, False)
                    End If

                    ' The lock is raised only when full speed is switched on while running, halted
                    ' at a user breakpoint or halted by the break button.
                    RaiseEvent FullSpeedLockEvent(True)
                Else
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "blnFullSpeed = False -> RaiseEvent FullSpeedLock(False) -> UNlock UI", 0, 0, False, GalvoTra.genmTraceLineColor.genTraceLineColorBlack, True, False)
                    End If


                    ' This branch covers switching full speed off and also switching it on in any
                    ' other run state. In both cases the unlock event is raised.
                    RaiseEvent FullSpeedLockEvent(False)
                End If


                ' This is raised on every actual change of FullSpeed, on or off, after the lock or
                ' unlock event.
                RaiseEvent ResetRunTimeArraysEvent()
            End If

        End Set
        '
    End Property


    Public Property RunSpeed() As Integer
        '
        Get
            RunSpeed = mintRunSpeed
        End Get
        '
        Set(Value As Integer)
            'drop below 0 check
            If Value <> mintRunSpeed Then

                ' Do 0 to 10 range check
                mintRunSpeed = System.Math.Min(System.Math.Max(Value, 0), 10)

                ' The value is clamped to the range 0 to 10, so 15 stores 10 and -3 stores 0. The
                ' change test uses the raw value, so setting 15 when already at 10 stores 10 again
                ' and still raises this event.
                RaiseEvent ResetRunTimeArraysEvent()
            End If

        End Set
        '
    End Property


    Public Property ShowData() As Boolean
        '
        Get
            ShowData = mblnShowData
        End Get
        '
        Set(Value As Boolean)
            mblnShowData = Value
        End Set
        '
    End Property

    Public Property Core() As JalriRel.CCore
        '
        Get
            Core = mobjCore
        End Get
        '
        Set(Value As JalriRel.CCore)
            mobjCore = Value
        End Set
        '
    End Property


#Region "inits for mboxes"

#End Region

#Region "Process chagnelogs"

    Public Property Diagnostics() As EvlaRo.CDiag
        '
        Get
            '
            Diagnostics = mobjDiagnostics
            '
        End Get
        '
        Set(Value As EvlaRo.CDiag)
            '
            mobjDiagnostics = Value

            ' This passes the same diagnostics object on to the error action object created in
            ' New, so it must be set after construction.
            mobjError_Action.Diagnostics = Value


            '
        End Set
        '
    End Property

#End Region

#Region "Break button clicked property"
    Public Property BreakButtonClicked() As Boolean
        '
        Get
            BreakButtonClicked = mblnBreakButtonClicked
        End Get
        '
        Set(Value As Boolean)
            mblnBreakButtonClicked = Value
        End Set
        '
    End Property

    'exposing all the classes
    Public ReadOnly Property BrowserStatusReadyTimer() As FTTimer.CHighPerformanceTimer
        Get
            BrowserStatusReadyTimer = mobjBrowserStatusReadyTimer
        End Get
    End Property

    'exposing the error state machine provider
    Public ReadOnly Property Error_Action() As CError_Action
        Get
            Error_Action = mobjError_Action
        End Get
    End Property

#End Region

#Region "public properties for handling clicks of the HTMLDoc with browser"
    Public Property DetectHTMLDocClick() As Boolean
        '
        Get
            DetectHTMLDocClick = mblnDetectHTMLDocClick
        End Get
        '
        Set(Value As Boolean)
            mblnDetectHTMLDocClick = Value
            ' Only switching on restarts the timer and zeroes both counts. Switching off leaves
            ' the counts and the timer as they were.
            If mblnDetectHTMLDocClick = True Then
                'start a timer so we backoff in the event of errors or no clicks for too long
                'resets and requires user to click default content area again
                mobjDetectHTMLDocClickTimer.StartTimer()
                'reset the number of html doc clicks back to 0

                mintHTMLDocOnMouseDownEventCount = 0
                mintHTMLDocOnMouseUpEventCount = 0

            End If
        End Set
        '
    End Property

    Public Property HTMLDocOnMouseDownEventCount() As Integer
        '
        Get
            HTMLDocOnMouseDownEventCount = mintHTMLDocOnMouseDownEventCount
        End Get
        '
        Set(Value As Integer)
            mintHTMLDocOnMouseDownEventCount = Value
        End Set
    End Property
    Public Property HTMLDocOnMouseUpEventCount() As Integer
        '
        Get
            HTMLDocOnMouseUpEventCount = mintHTMLDocOnMouseUpEventCount
        End Get
        '
        Set(Value As Integer)
            mintHTMLDocOnMouseUpEventCount = Value
        End Set
    End Property

    'exposing the clicking timer 
    Public ReadOnly Property DetectHTMLDocClickTimer() As FTTimer.CHighPerformanceTimer
        Get
            DetectHTMLDocClickTimer = mobjDetectHTMLDocClickTimer
        End Get
    End Property
#End Region

#End Region


End Class 'end class cRunsettings
