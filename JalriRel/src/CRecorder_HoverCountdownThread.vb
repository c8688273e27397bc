' Runs a five-step hover countdown on a background thread and reports the outcome through events.
' StartCountdown starts a new worker running DoHoverCountDown, which raises ShowHoverCountDown
' with 5, 4, 3, 2 and 1, busy-waiting until the high-performance timer reports 750 between steps.
' Other threads cancel a run through AbortCountdown or StopThreadWorker, which the worker polls
' while it waits. A cancelled run ends with CancelHoverCountDown and a finished run with
' CreateHoverMouseAction; all three events are raised on the worker thread, not the caller's.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.Reflection

Imports EvlaRo
Imports System.Windows.Forms
Imports System.Runtime.CompilerServices
Imports System.ComponentModel
Imports System.Drawing
Imports System.Math
Imports System
Imports System.DirectoryServices
Imports System.Security
Imports System.Security.Cryptography
Imports System.Threading.Thread
Imports System.Timers
Imports FTTimer
Imports FenreBex.NativeConstants
Imports GalvoTra
Imports MiraRex


''' <summary>
''' ComClass exposes the public members and events to COM clients.
''' </summary>
<ComClass()>
Public Class CRecorder_HoverCountdownThread

#Region "Class Members, Constants, Variables, Structures, Enumerations, etc.)"

#Region "Class-Level Declarations"

    ''' <summary>
    ''' May stay Nothing, so every trace call checks it first.
    ''' </summary>
    Private mobjDiagnostics As CDiag
    ''' <summary>
    ''' Replaced on each StartCountdown and exposed through ThreadQueue.
    ''' </summary>
    Private mobjThread As Thread

    ''' <summary>
    ''' Written both by callers through AbortCountdown and by the worker itself when it sees a stop
    ''' request, so it reads True after any cancelled run.
    ''' </summary>
    Private mblnAbortCountdown As Boolean
    ''' <summary>
    ''' Checked at the start of each step and again on every pass of the wait loop.
    ''' </summary>
    Private mblnStopThreadWorker As Boolean

#End Region

#End Region

#Region "Class Module Procedure Area (Includes: Subs, Functions, Properties, etc...)"

#Region " R E G I O N   Class Instantiation & Termination "


    ''' <summary>
    ''' Leaves diagnostics Nothing, so nothing is traced until Diagnostics is set.
    ''' </summary>
    Public Sub New()
        Try
            mblnStopThreadWorker = False

        Catch ex As Exception

        End Try

    End Sub

    Public Sub New(ByRef objDiagnostics As CDiag)
        Try
            mobjDiagnostics = objDiagnostics
            mblnStopThreadWorker = False

        Catch ex As Exception

        End Try

    End Sub


#End Region

#Region " R E G I O N   Public Class Actions/Behaviours "

    Public Sub StartCountdown()

        ' Errors jump to PROC_ERR, which logs them and resumes at the following statement, so a
        ' failing line is skipped rather than ending the call.
        On Error GoTo PROC_ERR

        mobjThread = Nothing
        mobjThread = New System.Threading.Thread(AddressOf Me.DoHoverCountDown)
        ' A background thread does not keep the process alive when the application exits.
        mobjThread.IsBackground = True
        ' Cleared before the worker starts, so an abort requested right after this call is kept.
        mblnAbortCountdown = False
        mobjThread.Start()

PROC_EXIT:
        On Error Resume Next
        Exit Sub

PROC_ERR:
        Dim intErrNum As Integer
        Dim strErrDescription As String

        intErrNum = Err.Number
        strErrDescription = Err.Description
        If (mobjDiagnostics IsNot Nothing) Then If (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, intErrNum, strErrDescription, 0, genmTraceLineColor.Red)
        Resume Next

    End Sub

    Private Sub DoHoverCountDown()

        Dim stpHoverCountdown As New CHighPerformanceTimer

        Dim intErrNum As Integer
        Dim strErrDescription As String

        On Error GoTo PROC_ERR

        stpHoverCountdown = New CHighPerformanceTimer

        ' StopThreadWorker is never reset here and a leftover True cancels
        ' the next run at its first step.

        Dim intNumLoops As Integer = 5

        ' Counts down from 5, so a full run raises ShowHoverCountDown(5) through
        ' ShowHoverCountDown(1) and then CreateHoverMouseAction.
        For i = intNumLoops To 1 Step -1

            ' Setting the abort flag here makes the closing branch raise CancelHoverCountDown
            ' rather than CreateHoverMouseAction.
            If (mblnStopThreadWorker = True) Then
                If (mobjDiagnostics IsNot Nothing) Then If (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "mblnStopThreadWorker = True -> Currently in For Loop -> Exit For Loop ", 0, 0, False, genmTraceLineColor.Default, True, False)
                mblnAbortCountdown = True
                Exit For
            End If

            ' Restarting the timer each step measures 750 per step, not cumulatively; a full run
            ' waits about 3750 in the timer's units.
            stpHoverCountdown.StartTimer()


            If (mobjDiagnostics IsNot Nothing) Then If (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "RaiseEvent ShowHoverCountDown(" & i & ")", 0, 0, False, genmTraceLineColor.Default, True, False)
            RaiseEvent ShowHoverCountDown(i)

            ' Polls both flags continuously without sleeping, so a cancel is seen almost at once
            ' while the thread keeps a core busy.
            Do Until stpHoverCountdown.CalculateElapsedTime(False, "") >= 750
                If (mblnAbortCountdown = True) Then
                    If (mobjDiagnostics IsNot Nothing) Then If (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "mblnAbortCountdown = True -> Hover Countdown was ABORTED!", 0, 0, False, genmTraceLineColor.Default, True, False)

                    ' Exit For leaves both loops and skips the StopTimer call inside the For body.
                    Exit For
                End If

                If (mblnStopThreadWorker = True) Then
                    If (mobjDiagnostics IsNot Nothing) Then If (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "mblnStopThreadWorker = True -> Currently in Do Loop -> Exit Parent For Loop ", 0, 0, False, genmTraceLineColor.Default, True, False)
                    mblnAbortCountdown = True
                    Exit For
                End If

            Loop

            ' Catches an abort set after the final poll of the wait loop.
            If (mblnAbortCountdown = True) Then
                If (mobjDiagnostics IsNot Nothing) Then If (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "mblnAbortCountdown = True -> Hover Countdown was ABORTED!", 0, 0, False, genmTraceLineColor.Default, True, False)
                Exit For
            End If

            stpHoverCountdown.StopTimer()

        Next

        ' Stops the timer for the paths that left the loop early; after a full run it repeats the
        ' last step's StopTimer.
        stpHoverCountdown.StopTimer()

        ' Only the abort flag picks the outcome, so a normal run raises exactly one of the two
        ' closing events.
        If (mblnAbortCountdown = True) Then
            If (mobjDiagnostics IsNot Nothing) Then If (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "mblnAbortCountdown = True -> RaiseEvent CancelHoverCountDown", 0, 0, False, genmTraceLineColor.Default, True, False)
            RaiseEvent CancelHoverCountDown()

        Else
            If (mobjDiagnostics IsNot Nothing) Then If (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.Default)
            If (mobjDiagnostics IsNot Nothing) Then If (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Hover Countdown EXPIRED -> mblnAbortCountdown = False -> RaiseEvent CreateHoverMouseAction", 0, 0, False, genmTraceLineColor.Default, True, False)
            If (mobjDiagnostics IsNot Nothing) Then If (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.Default)

            RaiseEvent CreateHoverMouseAction()
        End If

' Both outcomes fall through to here; Resume Next keeps a failing trace call from re-entering
' PROC_ERR.
PROC_EXIT:
        On Error Resume Next

        stpHoverCountdown = Nothing

        If (mobjDiagnostics IsNot Nothing) Then If (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceDivider("<", 0, 100, genmTraceLineColor.Default)
        If (mobjDiagnostics IsNot Nothing) Then If (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "EXITING Thread Worker (DoHoverCountDown)", 0, 0, False, genmTraceLineColor.Default, True, False)
        If (mobjDiagnostics IsNot Nothing) Then If (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceDivider("<", 0, 100, genmTraceLineColor.Default)
        Exit Sub

PROC_ERR:
        intErrNum = Err.Number
        strErrDescription = Err.Description
        If (mobjDiagnostics IsNot Nothing) Then If (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, intErrNum, strErrDescription, 0, genmTraceLineColor.Red)
        ' Execution continues after the failed statement, so an error inside the loop does not end
        ' the countdown.
        Resume Next

    End Sub


#End Region

#Region " R E G I O N   Public Class Properties "

    ''' <summary>
    ''' Setting True during a run cancels it at the next poll; StartCountdown sets it back to False.
    ''' </summary>
    Public Property AbortCountdown As Boolean
        Get
            Return mblnAbortCountdown
        End Get
        Set(ByVal blnAbortCountdown As Boolean)
            mblnAbortCountdown = blnAbortCountdown
        End Set
    End Property

    Public Property Diagnostics As CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(ByVal objDiagnostics As CDiag)
            mobjDiagnostics = objDiagnostics
        End Set
    End Property

    ''' <summary>
    ''' Setting True cancels the current run and also forces AbortCountdown to True.
    ''' </summary>
    Public Property StopThreadWorker As Boolean
        Get
            Return mblnStopThreadWorker
        End Get
        Set(ByVal blnStopThreadWorker As Boolean)
            mblnStopThreadWorker = blnStopThreadWorker
        End Set
    End Property

    ''' <summary>
    ''' Setting it only swaps the stored reference; no thread is started, stopped or joined.
    ''' </summary>
    Public Property ThreadQueue() As Thread
        Get
            Return mobjThread
        End Get
        Set(ByVal objThread As Thread)
            mobjThread = objThread
        End Set
    End Property


#End Region

#Region " R E G I O N   Public Class Events "

    Public Event CancelHoverCountDown()

    Public Event CreateHoverMouseAction()

    ''' <summary>
    ''' Receives the step number from 5 down to 1, not a measured time.
    ''' </summary>
    Public Event ShowHoverCountDown(ByVal intSecsRemaining As Integer)


#End Region


#End Region

End Class
