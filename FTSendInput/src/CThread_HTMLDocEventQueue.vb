' Checks, on a dedicated background thread, the key-down and key-up events reported by an HTML
' document against the keyboard input sequence held by a shared CSendInput object. Callers call
' StartMonitoring first, which creates the queue, the lock object and the worker thread. They then
' feed events through either AddHTMLDocEvent overload. The worker, ProcessHTMLDocEvents, takes the
' head of the queue and compares its direction with the expected input event at
' CurKeyboardInputEventIndex. It then updates the shared status and index and removes the event.
' StopThread and the worker share one stop flag and one monitor object, which carry both the "new
' event" and the "stop" signals.
Imports FTSendInput.CHTMLDocEvents
Imports EvlaRo

''' <summary>
''' This class monitors keyboard events that was processes by the Internet Explorer HostKey window.
''' </summary>
<ComClass()> _
Public Class CThread_HTMLDocEventQueue

#Region " CLASS VARIABLES "

  ''' <summary>
  ''' Worker thread created by StartMonitoring; StopThread reads its ThreadState to decide whether
  ''' anything needs stopping and whether the stop took effect.
  ''' </summary>
  Private mobjThread_HTMLDocEventQueue As System.Threading.Thread
  ''' <summary>
  ''' Stays Nothing until StartMonitoring runs, so AddHTMLDocEvent or Clear called before that raise
  ''' an exception that is only traced. Producers append to it; the worker reads index 1 as the head
  ''' and removes it after handling.
  ''' </summary>
  Private mobjHTMLDocEvents As CHTMLDocEvents = Nothing ' This object holds the list of CHTMLDocEvent objects
  ''' <summary>
  ''' Shared with every queued CHTMLDocEvent and used by the worker for the expected keyboard
  ''' events, the current index, the status and the detection flags. It must be set before events
  ''' are queued or processed.
  ''' </summary>
  Private mobjSendInput As CSendInput
  Private mobjDiagnostics As EvlaRo.CDiag = Nothing
  ''' <summary>
  ''' Single monitor used both to wake the worker for new events and to wake it for a stop request.
  ''' StartMonitoring replaces it on each call.
  ''' </summary>
  Private mobjLockObject As Object = Nothing

  ''' <summary>
  ''' Written by StopThread and read by the worker at the top of each pass and after each wake-up.
  ''' </summary>
  Private mblnStopThread As Boolean
  ''' <summary>
  ''' Raised when StartMonitoring creates a thread. Lowered by the worker when its loop ends
  ''' normally, or by StopThread after an Abort, which skips the worker's own decrement.
  ''' </summary>
  Private mintTotalThreadCount As Integer
#End Region 'CLASS VARIABLES

  ''' <summary>
  ''' Only clears the stop flag; the queue and lock object stay Nothing until StartMonitoring.
  ''' </summary>
  Public Sub New()
    Try
      Me.mblnStopThread = False

    Catch ex As Exception

    End Try
  End Sub

#Region " PROPERTIES "

  Public Property Diagnostics() As EvlaRo.CDiag
    Get
      Return Me.mobjDiagnostics
    End Get
    Set(ByVal value As EvlaRo.CDiag)
      Me.mobjDiagnostics = value
    End Set
  End Property

  Public Property SendInputObj() As CSendInput
    Get
      Return Me.mobjSendInput
    End Get
    Set(ByVal value As CSendInput)
      Me.mobjSendInput = value
    End Set
  End Property

  Public Property Thread_HTMLDocEventQueue() As Threading.Thread
    Get
      Return Me.mobjThread_HTMLDocEventQueue
    End Get
    Set(ByVal value As Threading.Thread)
      Me.mobjThread_HTMLDocEventQueue = value
    End Set
  End Property

  Public Property TotalThreadCount() As Integer
    Get
      Return Me.mintTotalThreadCount
    End Get
    Set(ByVal value As Integer)
      Me.mintTotalThreadCount = value
    End Set
  End Property

#End Region 'PROPERTIES

#Region " PUBLIC METHODS "

  ''' <summary>
  ''' Wraps the event kind, together with the shared diagnostics and CSendInput objects, in a
  ''' CHTMLDocEvent and appends it. It wakes the worker if the queue has just gone from empty to one
  ''' item. Any error is traced and swallowed, so the caller gets no sign of failure.
  ''' </summary>
  Public Sub AddHTMLDocEvent(ByVal venmHTMLDocEvent As GalvoTra.genmHTMLDocEvent)
    Dim objHTMLDocEvent As CHTMLDocEvent = Nothing

    Try
      If Me.mobjDiagnostics IsNot Nothing Then
        If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, System.Enum.GetName(GetType(GalvoTra.genmHTMLDocEvent), venmHTMLDocEvent))
      End If


      objHTMLDocEvent = New CHTMLDocEvent(Me.mobjDiagnostics, Me.mobjSendInput, venmHTMLDocEvent)
      Me.mobjHTMLDocEvents.Add(objHTMLDocEvent)
      If Me.mobjDiagnostics IsNot Nothing Then
        If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Added NEW CHTMLDocEvent (" & objHTMLDocEvent.Debug_HTMLDocEventDetails & ") to queue -> Queue count = " & Me.mobjHTMLDocEvents.Count)
      End If

      ' Only the empty-to-one transition pulses, because the worker enters Wait only when it finds
      ' Count = 0. For example, adding three events quickly gives counts 1, 2 and 3, and only the
      ' first pulses; the worker then drains the other two without waiting.
      If Me.mobjHTMLDocEvents.Count = 1 Then
        If Me.mobjDiagnostics IsNot Nothing Then
          If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "PULSE Lock Object and trigger -> ProcessHTMLDocEvents()")
        End If

        Try
          ' Monitor.Pulse requires owning the lock, hence the Enter/Exit pair. A pulse sent while
          ' no thread is waiting is not remembered.
          Threading.Monitor.Enter(Me.mobjLockObject)
          Try
            Threading.Monitor.Pulse(Me.mobjLockObject)
          Finally
            Threading.Monitor.Exit(Me.mobjLockObject)
          End Try
        Catch ex As Exception
          If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & ex.ToString & "'")
          End If
        End Try
      End If

    Catch ex As Exception
      If Me.mobjDiagnostics IsNot Nothing Then
        If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & ex.ToString & "'")
      End If

    Finally
      objHTMLDocEvent = Nothing

    End Try
  End Sub

  ''' <summary>
  ''' Same flow as the other overload, but the key code and the ALT, CTRL and SHIFT states are
  ''' stored in the CHTMLDocEvent. The key code is also rendered with Chr for the trace text only.
  ''' </summary>
  Public Sub AddHTMLDocEvent(ByVal venmHTMLDocEvent As GalvoTra.genmHTMLDocEvent, ByVal intKeyCode As Integer, ByVal blnAltKey As Boolean, ByVal blnCtrlKey As Boolean, ByVal blnShiftKey As Boolean)
    Dim objHTMLDocEvent As CHTMLDocEvent = Nothing

    Try
      If Me.mobjDiagnostics IsNot Nothing Then
        If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, System.Enum.GetName(GetType(GalvoTra.genmHTMLDocEvent), venmHTMLDocEvent) & " -> Chr(" & intKeyCode & ") = '" & Chr(intKeyCode) & "'; ALT Key = " & blnAltKey & "'; CTL Key = " & blnCtrlKey & "; SHIFT Key = " & blnShiftKey)
      End If

      objHTMLDocEvent = New CHTMLDocEvent(Me.mobjDiagnostics, Me.mobjSendInput, venmHTMLDocEvent, intKeyCode, blnAltKey, blnCtrlKey, blnShiftKey)
      Me.mobjHTMLDocEvents.Add(objHTMLDocEvent)
      If Me.mobjDiagnostics IsNot Nothing Then
        If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Added NEW CHTMLDocEvent (" & objHTMLDocEvent.Debug_HTMLDocEventDetails & ") to queue -> Queue count = " & Me.mobjHTMLDocEvents.Count)
      End If

      ' Same wake-up rule as the other overload: pulse only when this add made the queue
      ' non-empty.
      If Me.mobjHTMLDocEvents.Count = 1 Then
        If Me.mobjDiagnostics IsNot Nothing Then
          If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "PULSE Lock Object and trigger -> ProcessHTMLDocEvents()")
        End If

        Try
          Threading.Monitor.Enter(Me.mobjLockObject)
          Try
            Threading.Monitor.Pulse(Me.mobjLockObject)
          Finally
            Threading.Monitor.Exit(Me.mobjLockObject)
          End Try
        Catch ex As Exception
          If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & ex.ToString & "'")
          End If
        End Try
      End If

    Catch ex As Exception
      If Me.mobjDiagnostics IsNot Nothing Then
        If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & ex.ToString & "'")
      End If

    Finally
      objHTMLDocEvent = Nothing

    End Try
  End Sub

  ''' <summary>
  ''' Drops pending events without signalling the worker. The worker simply finds the queue empty on
  ''' its next pass and waits.
  ''' </summary>
  Public Sub Clear()
    Try
      Me.mobjHTMLDocEvents.Clear()

    Catch ex As Exception
      If Me.mobjDiagnostics IsNot Nothing Then
        If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & ex.ToString & "'")
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Each call builds a new queue and lock object, resets the stop flag and starts a new worker. It
  ''' also replaces the stored thread reference, so a later StopThread acts only on the newest
  ''' thread.
  ''' </summary>
  Public Sub StartMonitoring()
    Try
      If Me.mobjDiagnostics IsNot Nothing Then
        If Me.mobjDiagnostics.IsTraceOn Then
          Me.mobjDiagnostics.AddTraceDivider("====>>>>")
          Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Start Thread for LISTENING for HTMLDocument Events (KeyDown/KeyUp)")
          Me.mobjDiagnostics.AddTraceDivider("====>>>>")
        End If
      End If

      Me.mobjHTMLDocEvents = New CHTMLDocEvents
      Me.mobjLockObject = New Object
      Me.mblnStopThread = False

      ' Create new thread
      Me.mobjThread_HTMLDocEventQueue = New Threading.Thread(AddressOf Me.ProcessHTMLDocEvents)

      ' A New expression either returns an instance or throws, so once execution gets here the
      ' count is always incremented.
      If Me.mobjThread_HTMLDocEventQueue IsNot Nothing Then
        Me.mintTotalThreadCount += 1
        If Me.mobjDiagnostics IsNot Nothing Then
          If Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceDivider("*")
            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "NEW Thread SUCCESSFULLY CREATED -> mintTotalThreadCount = " & Me.mintTotalThreadCount)
            Me.mobjDiagnostics.AddTraceDivider("*")
          End If
        End If
      End If

      ' As a background thread, the worker does not keep the process alive. The apartment state
      ' must be set before Start, otherwise .NET throws.
      Me.mobjThread_HTMLDocEventQueue.IsBackground = True
      Me.mobjThread_HTMLDocEventQueue.SetApartmentState(Threading.ApartmentState.STA)
      Me.mobjThread_HTMLDocEventQueue.Start()

      If Me.mobjDiagnostics IsNot Nothing Then
        If Me.mobjDiagnostics.IsTraceOn Then
          Me.mobjDiagnostics.AddTraceDivider("<<<<====")
          Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjThread_HTMLDocEventQueue.ApartmentState = " & Me.mobjThread_HTMLDocEventQueue.GetApartmentState.ToString)
          Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Leaving Function!")
          Me.mobjDiagnostics.AddTraceDivider("<<<<====")
        End If

      End If

    Catch ex As Exception

      If Me.mobjDiagnostics IsNot Nothing Then
        If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & ex.ToString & "'")
      End If

    End Try
  End Sub

  ''' <summary>
  ''' Asks the worker to stop cooperatively by setting the flag and pulsing, then polls for up to 50
  ''' ms. If the worker is still alive, it calls Abort and polls for up to another 50 ms.
  ''' </summary>
  Public Sub StopThread()
    Dim objTimer As FTTimer.CHighPerformanceTimer

    Try
      ' The state is tested as a bit mask. For example, a waiting background worker has Background
      ' (4) plus WaitSleepJoin (32) = 36. Then 36 And (Unstarted 8 Or Stopped 16 Or Aborted 256) =
      ' 0, so that thread counts as running and must be signalled.
      If Me.mobjThread_HTMLDocEventQueue Is Nothing Or (Me.mobjThread_HTMLDocEventQueue IsNot Nothing AndAlso (Me.mobjThread_HTMLDocEventQueue.ThreadState And (System.Threading.ThreadState.Unstarted Or System.Threading.ThreadState.Aborted Or System.Threading.ThreadState.Stopped)) <> 0) Then
        If Me.mobjDiagnostics IsNot Nothing Then
          If Me.mobjDiagnostics.IsTraceOn Then
            If Me.mobjThread_HTMLDocEventQueue IsNot Nothing Then
              Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjThread_HTMLDocEventQueue.ThreadState = " & System.Enum.GetName(GetType(System.Threading.ThreadState), Me.mobjThread_HTMLDocEventQueue.ThreadState) & " -> Thread is ALREADY STOPPED! -> Exit Function")
            Else
              Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "NO Thread to STOP! -> mobjThread_HTMLDocEventQueue Is NOTHING -> Exit Function")
            End If
          End If
        End If
        Exit Sub
      Else
        ' The flag is set before the pulse so the woken worker sees it. If the worker is busy with
        ' an event instead of waiting, the pulse is lost, but it still sees the flag at the top of
        ' its next pass.
        Me.mblnStopThread = True
        If Me.mobjDiagnostics IsNot Nothing Then
          If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "PULSE Lock Object and trigger ProcessHTMLDocEvents() to STOP the Thread!")
        End If
        Try
          Threading.Monitor.Enter(Me.mobjLockObject)
          Try
            Threading.Monitor.Pulse(Me.mobjLockObject)
          Finally
            Threading.Monitor.Exit(Me.mobjLockObject)
          End Try
        Catch ex As Exception
          If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & ex.ToString & "'")
          End If
        End Try
        If Me.mobjDiagnostics IsNot Nothing Then
          If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "After Call to -> System.Threading.Monitor.Pulse(mobjLockObject) -> To STOP the Thread")
        End If

        If Me.mobjDiagnostics IsNot Nothing Then
          If Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceDivider("*")
            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Start WAITING for mobjThread_HTMLDocEventQueue to STOP!")
            Me.mobjDiagnostics.AddTraceDivider("*")
          End If
        End If

        ' Wait for the Thread to stop here ...

        Dim msAllotedTime As Integer = 50 '50 ms
        ' Polls until the Stopped or Aborted bit appears or the elapsed value passes 50; the
        ' comparison treats that value as milliseconds. DoEvents keeps the caller's message loop
        ' running while it polls.
        objTimer = New FTTimer.CHighPerformanceTimer
        objTimer.StartTimer()
        Do While (Me.mobjThread_HTMLDocEventQueue.ThreadState And (System.Threading.ThreadState.Stopped Or System.Threading.ThreadState.Aborted)) = 0
          If objTimer.CalculateElapsedTime(False, "") > msAllotedTime Then
            Exit Do
          Else
            System.Windows.Forms.Application.DoEvents()
          End If
        Loop
        ' If neither bit is set once the grace period ends, the worker is still running and gets
        ' aborted.
        If (Me.mobjThread_HTMLDocEventQueue.ThreadState And (System.Threading.ThreadState.Stopped Or System.Threading.ThreadState.Aborted)) = 0 Then
          ' OK .. at this point .. if .. after the allotted ms the Thread did not stop .. then we need to force it to stop
          ' This is BAD .. but the only way to stop the Thread if there is a breakpoint in a function in the Thread
          If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
              Me.mobjDiagnostics.AddTraceDivider("*")
              Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Timer EXPIRED (after Waiting for " & msAllotedTime & " ms) -> Thread is STILL RUNNING -> FORCE the Thread to STOP -> Call mobjThread_HTMLDocEventQueue.Abort()")
              Me.mobjDiagnostics.AddTraceDivider("*")
            End If
          End If
          ' Force the thread to Abort here
          Me.mobjThread_HTMLDocEventQueue.Abort()
          ' Wait for the thread to Abort for the next X ms
          msAllotedTime = 50 '50 ms
          ' The same timer is restarted so the second 50 ms window is measured from the Abort
          ' call.
          objTimer.StartTimer()
          Do While (Me.mobjThread_HTMLDocEventQueue.ThreadState And (System.Threading.ThreadState.Stopped Or System.Threading.ThreadState.Aborted)) = 0
            If objTimer.CalculateElapsedTime(False, "") > msAllotedTime Then
              Exit Do
            Else
              System.Windows.Forms.Application.DoEvents()
            End If
          Loop

          ' Either outcome is only traced; the method continues the same way.
          If (Me.mobjThread_HTMLDocEventQueue.ThreadState And (System.Threading.ThreadState.Stopped Or System.Threading.ThreadState.Aborted)) <> 0 Then
            If Me.mobjDiagnostics IsNot Nothing Then
              If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceDivider("*")
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "THREAD STOPPED")
              End If
            End If
          Else
            ' Timeout after 'msAllotedTime' (i.e. 50ms)
            If Me.mobjDiagnostics IsNot Nothing Then
              If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceDivider("*")
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "TIMEOUT has been reached (" & msAllotedTime & "ms) but it is EXPECTED to be ABORTED")
              End If
            End If
          End If
          ' Decremented here because Abort raises ThreadAbortException in the worker. That jumps
          ' to the worker's Catch and skips the decrement after its loop.
          Me.mintTotalThreadCount -= 1
          If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
              Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "DECREMENT Thread Count -> NEW Value of mintTotalThreadCount = " & Me.mintTotalThreadCount)
              Me.mobjDiagnostics.AddTraceDivider("*")
            End If
          End If

        Else
          ' OK .. quickly .. the thread has ALREADY STOPPED .. exit
          If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
              Me.mobjDiagnostics.AddTraceDivider("<>")
              Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Thread has been SUCCESSFULLY STOPPED!")
              Me.mobjDiagnostics.AddTraceDivider("<>")
            End If
          End If
        End If
      End If

    Catch ex As Exception

      If Me.mobjDiagnostics IsNot Nothing Then
        If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & ex.ToString & "'")
      End If

    Finally
      objTimer = Nothing

    End Try
  End Sub

#End Region 'PUBLIC METHODS

  ''' <summary>
  ''' Worker loop. Each pass stops if asked, waits if the queue is empty, or otherwise handles the
  ''' head event. For the head event it reads the expected keyboard event at
  ''' CurKeyboardInputEventIndex, compares directions, updates the shared status and index, and
  ''' removes the event. The loop ends on a stop request or when the expected sequence is judged
  ''' complete.
  ''' </summary>
  Private Sub ProcessHTMLDocEvents()
    Dim blnStatus As Boolean
    Dim blnCurEventSubType As Boolean
    Dim intCurVk As Integer
    Dim intCurSc As Integer
    Dim blnCurInputEvent_KeyDown As Boolean
    Dim blnCurInputEvent_Last As Boolean
    Dim blnMatch As Boolean
    Dim objHTMLDocEvent As CHTMLDocEvent = Nothing
    Dim objCurrentKeyboardInputEvent As CKeyboardInputEvent
    Dim objNextExpectedKeyboardInputEvent As CKeyboardInputEvent

    Try
      ' Note: as soon as the method finishes (when it reaches the end of the procedure),
      'the thread is finished and will no longer be available
      Do
        ' Checked at the top of every pass, so a stop request takes effect once the current event
        ' is done, even if more events are queued.
        If Me.mblnStopThread Then
          If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
              Me.mobjDiagnostics.AddTraceItem(Nothing, "[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]", 3)
              Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mblnStopThread = True -> STOP the Thread and Exit Gracefully!", 3)
              Me.mobjDiagnostics.AddTraceItem(Nothing, "[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]", 3)
            End If
          End If
          ' Exit Thread
          Exit Do
        Else
          ' With nothing queued, the thread blocks on the shared monitor until AddHTMLDocEvent or
          ' StopThread pulses it.
          If Me.mobjHTMLDocEvents.Count = 0 Then

            If Me.mobjDiagnostics IsNot Nothing Then
              If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem(Nothing, "<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-", 1)
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The CHTMLDocEvents Queue is EMPTY -> Enter Wait state", 1)
                Me.mobjDiagnostics.AddTraceItem(Nothing, "<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-", 1)
              End If
            End If

            ' ok .. if there are no more events in the CHTMLDocEvents Queue -> then simply wait for the next one
            Threading.Monitor.Enter(Me.mobjLockObject)
            ' Monitor.Wait releases the lock while blocked and reacquires it before returning.
            ' Without a timeout it returns True, so this branch runs on every wake-up.
            Try
              If Threading.Monitor.Wait(Me.mobjLockObject) Then
                ' New-event and stop signals use the same pulse, so only the flag tells them
                ' apart.
                If Me.mblnStopThread Then
                  If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then
                      Me.mobjDiagnostics.AddTraceItem(Nothing, "[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]", 3)
                      Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "WAITING Thread has been PULSED .. STOP the Thread and Exit Gracefully!", 3)
                      Me.mobjDiagnostics.AddTraceItem(Nothing, "[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]--[]", 3)
                    End If
                  End If
                  ' Exit Thread
                  Exit Do
                Else
                  If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then
                      Me.mobjDiagnostics.AddTraceItem(Nothing, "+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>", 3)
                      Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "WAITING Thread has been PULSED .. continue processing", 3)
                      Me.mobjDiagnostics.AddTraceItem(Nothing, "+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>+>", 3)
                    End If
                  End If
                End If
              End If
            Finally
              Threading.Monitor.Exit(Me.mobjLockObject)
            End Try
          Else
            If Me.mobjDiagnostics IsNot Nothing Then
              If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "CHTMLDocEvents Queue is NOT empty -> Queue Count=" & Me.mobjHTMLDocEvents.Count & " -> Process FIRST CHTMLDocEvent object in the queue")
            End If
            ' The head of the queue is read at index 1. It is removed at the bottom of the pass
            ' unless the sequence completes first.
            objHTMLDocEvent = Me.mobjHTMLDocEvents(1)
            If objHTMLDocEvent IsNot Nothing Then
              If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Analyze Current CHTMLDocEvent object -> " & objHTMLDocEvent.Debug_HTMLDocEventDetails)
              End If
              ' Inside this With block, dotted members refer to the CSendInput object's keyboard
              ' input events. GetCurrentInputEvent fills the local variables with the sub-type,
              ' virtual key, scan code, direction and last-event flag of the event at the current
              ' index.
              With Me.mobjSendInput.KeyboardInputEvents
                objCurrentKeyboardInputEvent = New CKeyboardInputEvent
                blnStatus = .GetCurrentInputEvent(blnCurEventSubType, intCurVk, intCurSc, blnCurInputEvent_KeyDown, blnCurInputEvent_Last, objCurrentKeyboardInputEvent)
                ' When the read fails, no status or index changes, but the HTML event is still
                ' removed below.
                If blnStatus Then
                  ' Event kinds other than OnKeyDown and OnKeyUp match neither case and are just
                  ' removed.
                  Select Case objHTMLDocEvent.HTMLDocEvent
                    Case GalvoTra.genmHTMLDocEvent.OnKeyDown
                      blnMatch = False
                      ' Only the direction is compared; the key code and modifier keys are not
                      ' checked against the expected event.
                      If blnCurInputEvent_KeyDown Then
                        If Me.mobjDiagnostics IsNot Nothing Then
                          If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "blnCurInputEvent_KeyDown = True (KEYDOWN) -> MATCHES the one sent by Foxtrot", 1)
                        End If
                        blnMatch = True
                      End If
                      ' On a mismatch the index is not advanced, so the next queued HTML event is
                      ' compared against the same expected event.
                      If blnMatch = False Then
                        ' ERROR: The current HTMLDocEvent KeyDown EVENT (or its mirror KeyboardInputEvent object) DID NOT MATCH A KEYBOARD MAKE/DOWN BREAKCODE
                        Me.mobjSendInput.KeyboardInputEventStatus = GalvoTra.genmKeyboardInputEventStatus.InputEventDidNotMatch
                        If Me.mobjDiagnostics IsNot Nothing Then
                          If Me.mobjDiagnostics.IsTraceOn Then
                            Me.mobjDiagnostics.AddTraceDivider("*", 1)
                            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Update Status => genmKeyboardInputEventStatus.InputEventDidNotMatch", 1)
                            Me.mobjDiagnostics.AddTraceDivider("*", 1)
                          End If

                        End If
                        Exit Select
                      Else
                        ' Status = Got KeyDown Waiting for KeyUp
                        Me.mobjSendInput.KeyboardInputEventStatus = GalvoTra.genmKeyboardInputEventStatus.GotKeyDownWaitForNextEvent
                        If Me.mobjDiagnostics IsNot Nothing Then
                          If Me.mobjDiagnostics.IsTraceOn Then
                            Me.mobjDiagnostics.AddTraceDivider("*", 1)
                            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Update Status to => genmKeyboardInputEventStatus.GotKeyDownWaitForNextEvent", 1)
                            Me.mobjDiagnostics.AddTraceDivider("*", 1)
                          End If
                        End If
                        ' Advance current input event point by 1
                        .CurKeyboardInputEventIndex += 1
                        If Me.mobjDiagnostics IsNot Nothing Then
                          If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Advance Input Event ptr by 1 (to point to the NEXT Input Event) to => " & .CurKeyboardInputEventIndex, 1)
                        End If

                      End If ' If (blnCurInputEvent_KeyDown = True) Then

                    ' A key-up matches when the expected event is not a key-down. On a match the
                    ' index moves forward, and the code checks whether the sequence has ended.
                    Case GalvoTra.genmHTMLDocEvent.OnKeyUp

                      blnMatch = False
                      If blnCurInputEvent_KeyDown = False Then
                        If Me.mobjDiagnostics IsNot Nothing Then
                          If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "blnCurInputEvent_KeyDown = False (KEYUP) -> MATCHES the one sent by Foxtrot", 1)
                        End If
                        blnMatch = True
                      End If

                      If blnMatch = False Then
                        ' ERROR: The current HTMLDocEvent KeyUp EVENT (or its mirror KeyboardInputEvent object) DID NOT MATCH A KEYBOARD BREAK/UP BREAKCODE
                        Me.mobjSendInput.KeyboardInputEventStatus = GalvoTra.genmKeyboardInputEventStatus.InputEventDidNotMatch
                        If Me.mobjDiagnostics IsNot Nothing Then
                          If Me.mobjDiagnostics.IsTraceOn Then
                            Me.mobjDiagnostics.AddTraceDivider("*", 1)
                            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Update Status => genmKeyboardInputEventStatus.InputEventDidNotMatch", 1)
                            Me.mobjDiagnostics.AddTraceDivider("*", 1)
                          End If

                        End If


                      Else
                        ' The GotKeyPressWaitForNextEvent status means the index was already
                        ' advanced, as the trace text states. Advancing again would skip an
                        ' expected event.
                        If Me.mobjSendInput.KeyboardInputEventStatus = GalvoTra.genmKeyboardInputEventStatus.GotKeyPressWaitForNextEvent Then
                          If Me.mobjDiagnostics IsNot Nothing Then
                            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Input Event ptr was ALREADY incremented by 1 by onkeypress -> Current Event Pointer=" & .CurKeyboardInputEventIndex, 1)
                          End If
                        Else
                          ' Advance ptr to next current input event
                          .CurKeyboardInputEventIndex += 1
                          ' OK .. test if there are more input events
                          If Me.mobjDiagnostics IsNot Nothing Then
                            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Advance Input Event ptr by 1 (to point to the NEXT Input Event) to => " & .CurKeyboardInputEventIndex, 1)
                          End If
                        End If

                        ' The index is treated as running from 1 to Count. For example, with Count
                        ' = 4 and index 4 being the final key-up, the advance makes the index 5.
                        ' Since 5 > 4, the sequence is complete.
                        If .CurKeyboardInputEventIndex > .Count Then
                          ' We are at the end of the array -> This indicates COMPLETION of the virtual key sequence
                          If Me.mobjDiagnostics IsNot Nothing Then
                            If Me.mobjDiagnostics.IsTraceOn Then
                              Me.mobjDiagnostics.AddTraceDivider("#", 1)
                              Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Received LAST Keyboard Input Event -> Update Status to => genmKeyboardInputEventStatus.ReceivedLastInputEvent", 1)
                              Me.mobjDiagnostics.AddTraceDivider("#", 1)
                            End If
                          End If
                          ' Completion marks the status, turns off both detection flags and stops
                          ' the keyboard input queue's thread before leaving the loop. Because
                          ' Exit Do jumps past RemoveAt, this last HTML event stays in the queue.
                          Me.mobjSendInput.KeyboardInputEventStatus = GalvoTra.genmKeyboardInputEventStatus.ReceivedLastInputEvent

                          Me.mobjSendInput.DetectNonVirtualKeys = False
                          Me.mobjSendInput.DetectVirtualKeys = False

                          If Me.mobjDiagnostics IsNot Nothing Then
                            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef Call to -> mobjSendInput.Thread_KeyboardInputEventQueue.StopThread()", 1)
                          End If
                          Me.mobjSendInput.Thread_KeyboardInputEventQueue.StopThread() ' We are done processing .. Stop the Thread

                          If Me.mobjDiagnostics IsNot Nothing Then
                            If Me.mobjDiagnostics.IsTraceOn Then
                              Me.mobjDiagnostics.AddTraceDivider("*")
                              Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "EXIT DO LOOP and STOP THIS HTMLDocEvent Thread!")
                              Me.mobjDiagnostics.AddTraceDivider("*")
                            End If
                          End If

                          Exit Do

                        Else
                          ' NOTE: this is a very important step ... the last keydown event will never fire in IE.
                          'So we are going to simply check if the next expected input event is the last event in the array .. AND it is an ALT KeyUp.
                          'If the next expected keyboard input event is the LAST KEYBOARD INPUT EVENT ‘.. then this is the end of the sequence -> tell SendInput to stop -> set status to 'Received Last Input Event
                          objNextExpectedKeyboardInputEvent = New CKeyboardInputEvent

                          ' Reads the event now at the advanced index into a fresh object. This
                          ' reuses the same output variables and overwrites the values read for
                          ' the matched event.
                          blnStatus = .GetCurrentInputEvent(blnCurEventSubType, intCurVk, intCurSc, blnCurInputEvent_KeyDown, blnCurInputEvent_Last, objNextExpectedKeyboardInputEvent)
                          If blnStatus Then
                            ' For example, with Count = 4, an index of 4 after the advance means
                            ' only the final expected event remains. If that event is an ALT
                            ' key-up with the sub-type flag set, the sequence is treated as
                            ' complete now.
                            If .CurKeyboardInputEventIndex = .Count Then
                              ' Keys.Menu is the ALT virtual key. VB's And evaluates all three
                              ' operands here rather than short-circuiting.
                              If blnCurEventSubType = True And objNextExpectedKeyboardInputEvent.wVk = Keys.Menu And blnCurInputEvent_KeyDown = False Then

                                If Me.mobjDiagnostics IsNot Nothing Then
                                  If Me.mobjDiagnostics.IsTraceOn Then
                                    Me.mobjDiagnostics.AddTraceDivider("#", 1)
                                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "NEXT EXPECTED Keyboard Input Event is LAST Event and is an ALT KeyUp -> This will NEVER FIRE in Internet Explorer! -> Consider it a COMPLETED VIRTUAL Key String -> Update Status to => genmKeyboardInputEventStatus.ReceivedLastInputEvent", 1)
                                    Me.mobjDiagnostics.AddTraceDivider("#", 1)
                                  End If
                                End If

                                Me.mobjSendInput.KeyboardInputEventStatus = GalvoTra.genmKeyboardInputEventStatus.ReceivedLastInputEvent

                                Me.mobjSendInput.DetectNonVirtualKeys = False
                                Me.mobjSendInput.DetectVirtualKeys = False

                                If Me.mobjDiagnostics IsNot Nothing Then
                                  If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef Call to -> mobjSendInput.Thread_KeyboardInputEventQueue.StopThread()", 1)
                                End If
                                ' Same completion steps as the end-of-array branch: status,
                                ' detection flags, stopping the keyboard queue thread, then Exit
                                ' Do.
                                Me.mobjSendInput.Thread_KeyboardInputEventQueue.StopThread() ' We expect a physical key through another thread. This key will be the LAST input event

                                If Me.mobjDiagnostics IsNot Nothing Then
                                  If Me.mobjDiagnostics.IsTraceOn Then
                                    Me.mobjDiagnostics.AddTraceDivider("*")
                                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "EXIT DO LOOP and STOP THIS KeyboardInputEvent Thread!")
                                    Me.mobjDiagnostics.AddTraceDivider("*")
                                  End If
                                End If

                                Exit Do

                              End If    'If blnCurEventSubType = True And ... wVk = Keys.Menu And blnCurInputEvent_KeyDown = False Then
                            End If      'If .CurKeyboardInputEventIndex = .Count Then
                          End If      'If blnStatus Then

                          ' The status is left alone if it already reports the last event.
                          ' Otherwise the worker waits for the next HTML event.
                          If Not Me.mobjSendInput.KeyboardInputEventStatus = GalvoTra.genmKeyboardInputEventStatus.ReceivedLastInputEvent Then

                            Me.mobjSendInput.KeyboardInputEventStatus = GalvoTra.genmKeyboardInputEventStatus.GotKeyUpWaitForNextEvent
                            If Me.mobjDiagnostics IsNot Nothing Then
                              If Me.mobjDiagnostics.IsTraceOn Then
                                Me.mobjDiagnostics.AddTraceDivider("*", 1)
                                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "More Input Events in Array -> Wait for NEXT Input Event -> Update Status to => genmKeyboardInputEventStatus.GotKeyUpWaitForNextEvent", 1)
                                Me.mobjDiagnostics.AddTraceDivider("*", 1)
                              End If
                            End If

                          End If ' If Me.mobjSendInput.KeyboardInputEventStatus <> genmKeyboardInputEventStatus.ReceivedLastInputEvent Then
                        End If ' If (.CurKeyboardInputEventIndex > .Count) Then
                      End If
                  End Select

                End If
              End With

              ' Since the mirrored KeyboardInputEvent object(s) completes processing of this CHTMLDocEvent object .. delete it from Queue
              If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "REMOVE CHTMLDocEvent from queue")
              End If
              ' Removal happens for matches, mismatches, failed reads and unhandled kinds alike;
              ' only the completion paths skip it.
              Me.mobjHTMLDocEvents.RemoveAt(1)
            Else
              If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to CHTMLDocEvent from Queue")
              End If
            End If
          End If
        End If
      Loop

      ' Reached only when the loop ends through Exit Do, not after an Abort.
      Me.mintTotalThreadCount -= 1
      If Me.mobjDiagnostics IsNot Nothing Then
        If Me.mobjDiagnostics.IsTraceOn Then
          Me.mobjDiagnostics.AddTraceDivider("<>")
          Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Exiting Thread Function and STOPPING the Thread -> DECREMENT Thread Count -> NEW Value of mintTotalThreadCount = " & Me.mintTotalThreadCount)
          Me.mobjDiagnostics.AddTraceDivider("<>")
        End If
      End If

    Catch ex As Exception

      ' This also receives the ThreadAbortException raised by StopThread's Abort. The runtime
      ' re-raises that exception after the Catch, and the thread ends either way.
      If Me.mobjDiagnostics IsNot Nothing Then
        If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & ex.ToString & "'")
      End If

    Finally
      objHTMLDocEvent = Nothing
      objCurrentKeyboardInputEvent = Nothing
      objNextExpectedKeyboardInputEvent = Nothing

    End Try
  End Sub

End Class
