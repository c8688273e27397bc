' Runs a browser object on its own background STA worker thread and lets the owning thread shut
' that worker down later. CreateTargetBrowserInNewThread sets up a lock object and starts the
' worker, which builds the browser, copies the diagnostics into it and then parks in Monitor.Wait
' on that lock. StopThread sets a stop flag, pulses the lock and polls the thread state, pumping
' Windows Forms messages; if the worker is still alive after a timeout it aborts it. Dispose runs
' StopThread before disposing whatever browser remains. The stop flag, lock object, browser
' reference and diagnostics object are fields read by both threads.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<ComClass()> _
Partial Public Class CThread_TargetBrowser
    Implements IDisposable


#Region " Public Properties "


    ''' <summary>
    ''' Stores the diagnostics object and, if a browser already exists, passes it on at once; a
    ''' browser created later gets it from CreateTargetBrowser, so either order of setting it and
    ''' starting the thread reaches the browser.
    ''' </summary>
    Public Property Diagnostics() As EvlaRo.CDiag
        Set(value As EvlaRo.CDiag)
            mobjDiagnostics = value

            If mobjTargetBrowser IsNot Nothing Then mobjTargetBrowser.Diagnostics = mobjDiagnostics

        End Set
        Get

            Return mobjDiagnostics

        End Get
    End Property
    ''' <summary>
    ''' Nothing until the worker has run its constructor call, and Nothing again after the worker
    ''' disposes it on stop. Start returns without waiting for the worker, so a read straight after
    ''' CreateTargetBrowserInNewThread can still see Nothing.
    ''' </summary>
    Public ReadOnly Property TargetBrowser As FTTarget.CTarget_Browser
        Get

            Return mobjTargetBrowser

        End Get
    End Property
    ''' <summary>
    ''' Returns the current thread reference: Nothing before the first
    ''' CreateTargetBrowserInNewThread call and after Dispose.
    ''' </summary>
    Public ReadOnly Property Thread_TargetBrowser As System.Threading.Thread
        Get
            Dim thd_TargetBrowser As System.Threading.Thread
            thd_TargetBrowser = mobjThread_TargetBrowser
            Return thd_TargetBrowser
        End Get
    End Property


#End Region

#Region " Private Properties "


    Private mobjThread_TargetBrowser As System.Threading.Thread
    'This is the worker thread which calls CreateTargetBrowser
    Private mobjTargetBrowser As FTTarget.CTarget_Browser
    ''' <summary>
    ''' Tracing sink shared with the browser; every trace call checks it for Nothing first, so
    ''' tracing is optional.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag
    ''' <summary>
    ''' Replaced with a new object by every CreateTargetBrowserInNewThread call before the thread
    ''' starts, because the worker's SyncLock would throw on Nothing.
    ''' </summary>
    Private mobjLockObject As Object = Nothing
    'This is object that CreateTargetBrowser locks on to set itself in a  
    'wait or runnable state
    Private mblnStopThread As Boolean
    ''' <summary>
    ''' Set after the first Dispose pass so that later calls skip all cleanup.
    ''' </summary>
    Private mblnDisposedValue As Boolean


#End Region

#Region " Constructors "


    ''' <summary>
    ''' Starts no thread; the stop flag is only cleared here and is cleared again by each
    ''' CreateTargetBrowserInNewThread call.
    ''' </summary>
    Public Sub New()

        Try

            mblnStopThread = False

        Catch ex As Exception

        End Try

    End Sub

    Protected Overridable Sub Dispose(ByVal blnDisposing As Boolean)

        ' Any error is logged by the handler below and Resume Next carries on with the following
        ' statement, so one failing cleanup step does not skip the rest.
        On Error GoTo ErrorHandler

        If Not mblnDisposedValue Then

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then

                    mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 0)

                    If blnDisposing Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "blnDisposing = True -> Explicitly called programmatically")
                    Else
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "blnDisposing = False -> Called by Garbage Collection via Finalize() method")
                    End If

                End If
            End If
            ' StopThread is run first so the worker can dispose the browser on its own thread
            ' before the reference is dropped here.
            If mobjThread_TargetBrowser IsNot Nothing Then
                StopThread()
            End If

            mobjThread_TargetBrowser = Nothing
            ' Non-Nothing here only when the worker did not reach its own Dispose, for example
            ' after an abort; the browser is then disposed on the calling thread instead of the
            ' thread that built it.
            If Not mobjTargetBrowser Is Nothing Then
                mobjTargetBrowser.Dispose()
            End If

            mobjTargetBrowser = Nothing
            mobjLockObject = Nothing

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 0)
            End If
            ' Cleared last so that the trace exit line above can still be written.
            mobjDiagnostics = Nothing
        End If

        ' Set outside the If, so a repeat call, explicit or from finalization, does nothing.
        mblnDisposedValue = True

        On Error Resume Next

        Exit Sub

ErrorHandler:
        ' Err is copied before the trace calls, which could reset it.
        Dim Errnum As Integer = Err.Number
        Dim ErrDesc As String = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), Errnum, ErrDesc, 0)
        End If

        ' Continues with the statement after the one that failed, so disposal runs to the end.
        Resume Next

    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal blnDisposing as Boolean) above.
        Dispose(True)
        ' Disposal is already done, so the runtime is told not to finalize this instance.
        GC.SuppressFinalize(Me)
    End Sub


#End Region

#Region " Public Methods "


    ''' <summary>
    ''' Call once before StopThread; calling again while a worker waits replaces both the thread
    ''' field and the lock object, and StopThread then acts only on the newest thread.
    ''' </summary>
    Public Sub CreateTargetBrowserInNewThread()
        'PURPOSE:   Create new thread for CreateTargetBrowser(). 
        'PARAMETER: None
        'RETURNS:   None

        'SPECIFIC ERROR HANDLER
        On Error GoTo ErrorHandler

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 0)
        End If

        ' Cleared so a new worker does not see the stop request left by an earlier StopThread.
        mblnStopThread = False

        'SET-UP LOCK OBJECT - Required by Monitor.Wait()
        mobjLockObject = New Object

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Before Calling -> mobjThread_TargetBrowser = New Thread(AddressOf CreateTargetBrowser)")
        End If

        'CREATE A NEW THREAD
        mobjThread_TargetBrowser = New Threading.Thread(AddressOf CreateTargetBrowser)

        If Not mobjThread_TargetBrowser Is Nothing Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("*", , 100)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "NEW Thread SUCCESSFULLY CREATED")
                    mobjDiagnostics.AddTraceDivider("*", , 100)
                End If
            End If
        End If

        'SET THREAD PROPERTIES
        mobjThread_TargetBrowser.IsBackground = True
        ' Apartment state can only be set before Start; the worker, and the browser it builds, run
        ' in a single-threaded apartment.
        mobjThread_TargetBrowser.SetApartmentState(Threading.ApartmentState.STA)

        'START THREAD
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Before Calling -> mobjThread_TargetBrowser = mobjThread_TargetBrowser.Start()")
        End If
        ' Returns as soon as the thread is scheduled; the worker reaches its Wait asynchronously.
        mobjThread_TargetBrowser.Start()
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "After Calling -> mobjThread_TargetBrowser = mobjThread_TargetBrowser.Start()")
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("<<<<----", 2, 100)
                ' Logged after Start to confirm the STA setting took effect.
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "mobjThread_TargetBrowser.ApartmentState = " & mobjThread_TargetBrowser.GetApartmentState.ToString)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Leaving Function!")
                mobjDiagnostics.AddTraceDivider("<<<<----", 2, 100)
            End If
        End If

        On Error Resume Next

        Exit Sub


ErrorHandler:
        Dim Errnum As Integer = Err.Number
        Dim ErrDesc As String = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), Errnum, ErrDesc, 0)
        End If

        ' Logs the error and resumes at the next statement, so a failure midway can leave the
        ' thread created but not started.
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns without acting when there is no thread or it is unstarted or already ended. Dispose
    ''' can therefore call it again after a client has already stopped the thread.
    ''' </summary>
    Public Sub StopThread()
        'PURPOSE:   This function provides a means for the client to Stop the worker thread.
        'PARAMETER: None
        'RETURNS:   None

        Dim objHPT As FTTimer.CHighPerformanceTimer

        Try

            ' The first operand is a plain Or, so both sides are evaluated, and the AndAlso guards
            ' the ThreadState read against Nothing. Example: a worker blocked in Monitor.Wait
            ' reports WaitSleepJoin plus Background, which has none of the three tested bits and
            ' so takes the stop path; after it returns it reports Stopped plus Background and
            ' lands here.
            If mobjThread_TargetBrowser Is Nothing Or _
                (Not mobjThread_TargetBrowser Is Nothing AndAlso ((mobjThread_TargetBrowser.ThreadState And (Threading.ThreadState.Unstarted Or _
                Threading.ThreadState.Aborted Or Threading.ThreadState.Stopped)) <> 0)) Then

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        If Not mobjThread_TargetBrowser Is Nothing Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "mobjThread_TargetBrowser.ThreadState = " & mobjThread_TargetBrowser.ThreadState.ToString & " -> Thread is ALREADY STOPPED! -> Exit Function")
                        Else
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "NO Thread to STOP! -> mobjThread_TargetBrowser Is NOTHING -> Exit Function")
                        End If

                    End If
                End If

            Else

                ' Set before the pulse because the worker disposes the browser only if it sees
                ' this flag after waking.
                mblnStopThread = True

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "PULSE Lock Object and trigger CreateTargetBrowser() to DISPOSE of mobjTargetBrowser and STOP the Thread!")
                End If
                Try

                    ' Monitor.Pulse requires holding the lock, and the worker can only resume
                    ' after this block releases it. A pulse wakes only a thread already inside
                    ' Wait; if none is waiting, nothing is signalled and the timed wait below ends
                    ' in Abort.
                    SyncLock mobjLockObject
                        Threading.Monitor.Pulse(mobjLockObject)
                    End SyncLock

                Catch ex As Exception

                    If Not mobjDiagnostics Is Nothing Then
                        ' An error taking the lock or pulsing is only logged; the wait for the
                        ' thread to stop still follows.
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                    End If

                End Try
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "After Call to -> System.Threading.Monitor.Pulse(mobjLockObject) -> To DISPOSE of mobjTargetBrowser and STOP the Thread")
                End If

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("*", , 100)
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Start WAITING for mobjThread_TargetBrowser to STOP!")
                        mobjDiagnostics.AddTraceDivider("*", , 100)
                    End If
                End If

                ' Polling limit passed to CalculateElapsedTime, which the trace text treats as
                ' milliseconds.
                Dim intTimeOut As Integer = 300
                objHPT = New FTTimer.CHighPerformanceTimer
                objHPT.StartTimer()
                ' Busy-polls until the Stopped or Aborted bit appears. DoEvents keeps the caller's
                ' Windows Forms message queue moving so its UI stays responsive while it waits.
                Do Until (mobjThread_TargetBrowser.ThreadState And (Threading.ThreadState.Stopped Or Threading.ThreadState.Aborted)) <> 0
                    If objHPT.CalculateElapsedTime(False, "") > intTimeOut Then
                        Exit Do
                    Else
                        System.Windows.Forms.Application.DoEvents()
                    End If
                Loop

                ' Still neither Stopped nor Aborted after 300, so the worker did not leave
                ' Monitor.Wait in time, or is still disposing the browser, and is forced to end.
                If (mobjThread_TargetBrowser.ThreadState And (Threading.ThreadState.Stopped Or Threading.ThreadState.Aborted)) = 0 Then

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("*", , 100)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Timer EXPIRED (after Waiting for " & intTimeOut & " ms) -> Thread is STILL RUNNING -> FORCE the Thread to STOP -> Call mobjThread_TargetBrowser.Abort()")
                            mobjDiagnostics.AddTraceDivider("*", , 100)
                        End If
                    End If
                    ' Raises a ThreadAbortException in the worker; its Catch block logs it. The
                    ' browser is not disposed on this path and is left for Dispose or a later
                    ' worker to handle.
                    mobjThread_TargetBrowser.Abort()

                    ' A shorter second window, restarted on the same timer, for the abort to take
                    ' effect.
                    intTimeOut = 50
                    objHPT.StartTimer()
                    'DOES THE TIMER INTERFERES WITH THE PROPER ABORT OF A LOCKED THREAD WHICH HAS BEEN PULSED?
                    Do Until (mobjThread_TargetBrowser.ThreadState And (Threading.ThreadState.Stopped Or Threading.ThreadState.Aborted)) <> 0
                        If objHPT.CalculateElapsedTime(False, "") > intTimeOut Then
                            Exit Do
                        Else
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    Loop
                    ' Both branches only trace; the method returns whether or not the thread has
                    ' ended.
                    If (mobjThread_TargetBrowser.ThreadState And (Threading.ThreadState.Stopped Or Threading.ThreadState.Aborted)) <> 0 Then
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceDivider("*", , 100)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "THREAD STOPPED")
                            End If
                        End If
                    Else
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceDivider("*", , 100)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "TIMEOUT has been reached (" & intTimeOut & "ms) but it is EXPECTED to be ABORTED")
                            End If
                        End If
                    End If

                Else

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("<>", , 100)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Thread has been SUCCESSFULLY STOPPED!")
                            mobjDiagnostics.AddTraceDivider("<>", , 100)
                        End If
                    End If

                End If

            End If

        Catch ex As Exception

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
            End If

        Finally

            ' The timer is created only on the stop path, so on the early-return path this clears
            ' an unset variable.
            objHPT = Nothing

        End Try

    End Sub


#End Region

#Region " Private Methods "


    ''' <summary>
    ''' Runs entirely on the worker thread. Returning from this method ends the thread, and that is
    ''' the Stopped state StopThread polls for.
    ''' </summary>
    Private Sub CreateTargetBrowser()
        'PURPOSE:   Thread worker function - Create the target browser, then wait until the lock object is pulsed
        '           to dispose of the target browser and exit the function, which stops the thread.
        'PARAMETER: None
        'RETURNS:   None

        Try

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("*", 1, 100)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Enter Thread Worker Function -> Bef -> New FTTarget.CTarget_Browser", 1)
                    mobjDiagnostics.AddTraceDivider("*", 1, 100)
                End If
            End If

            ' A browser left by an earlier worker that was aborted before disposing it is reused
            ' rather than replaced.
            If mobjTargetBrowser Is Nothing Then
                mobjTargetBrowser = New FTTarget.CTarget_Browser
                ' Copied at creation so tracing reaches a browser built after the Diagnostics
                ' property was set.
                mobjTargetBrowser.Diagnostics = mobjDiagnostics
            End If

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("*", 1, 100)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Aft -> New FTTarget.CTarget_Browser", 1)
                    mobjDiagnostics.AddTraceDivider("*", 1, 100)
                End If
            End If

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(Nothing, "<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-", 2)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Enter WAIT state", 2)
                    mobjDiagnostics.AddTraceItem(Nothing, "<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-", 2)
                End If
            End If

            ' Monitor.Wait must be called while holding the lock. Wait releases the lock while
            ' blocked and takes it back before returning, which lets StopThread enter its own
            ' SyncLock to pulse.
            SyncLock mobjLockObject

                ' With no timeout, Wait returns only after a pulse and always returns True, so
                ' this branch runs on every wake.
                If Threading.Monitor.Wait(mobjLockObject) Then

                    ' The browser is disposed only when StopThread has set the flag; otherwise the
                    ' method falls through and the thread still exits.
                    If mblnStopThread = True Then

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(Nothing, "[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]", 3)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "WAITING Thread has been PULSED .. DISPOSE of mobjTargetBrowser, STOP the Thread and Exit Gracefully!", 3)
                                mobjDiagnostics.AddTraceItem(Nothing, "[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]", 3)
                            End If
                        End If

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceDivider("+", 1, 100)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Bef -> Call mobjTargetBrowser.Dispose", 1)
                                mobjDiagnostics.AddTraceDivider("+", 1, 100)
                            End If
                        End If
                        ' Disposed on the same thread that created it, and the field is cleared so
                        ' Dispose does not dispose it a second time.
                        If Not mobjTargetBrowser Is Nothing Then
                            mobjTargetBrowser.Dispose()
                            mobjTargetBrowser = Nothing
                        End If

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceDivider("+", 1, 100)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Aft -> Call mobjTargetBrowser.Dispose", 1)
                                mobjDiagnostics.AddTraceDivider("+", 1, 100)
                            End If
                        End If

                    End If

                End If

            End SyncLock

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("<>", , 100)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Exiting Thread Function and STOPPING the Thread!")
                    mobjDiagnostics.AddTraceDivider("<>", , 100)
                End If
            End If

            ' Skips the Catch block on a normal exit.
            Exit Sub


        Catch ex As Exception

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    Dim strError As String = ex.ToString
                    ' Long exception texts are logged in 200-character pieces via Mid, which is
                    ' 1-based and clamps at the end of the string. Example: length 650 gives
                    ' pieces 1–200, 201–400, 401–600 and 601–650. Text beyond 800 goes into one
                    ' last piece of any length.
                    If strError.Length > 200 Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & Mid(strError, 1, 200) & "'", 1)
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & Mid(strError, 201, 200) & "'", 1)
                        If strError.Length > 400 Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & Mid(strError, 401, 200) & "'", 1)
                            If strError.Length > 600 Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & Mid(strError, 601, 200) & "'", 1)
                                If strError.Length > 800 Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & Mid(strError, 801) & "'", 1)
                                End If
                            End If
                        End If
                    Else
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & strError & "'", 1)
                    End If
                End If
            End If

        End Try

    End Sub


#End Region

  
End Class
