' Deletes one browser from a CBrowsers collection on a background STA thread after an optional
' delay, so the caller does not block while the delay runs. StartRemovalThread copies the removal
' mode, key, window handle and delay into fields and then starts RemoveBrowser on a new thread.
' The worker reads those fields, waits in 10 ms steps while polling mblnStopThread, and then calls
' CBrowsers.RemoveBrowser. StopThread sets that flag from the calling thread, waits up to 300 ms
' for the worker to end, aborts it if it has not, and waits up to 50 ms more. Dispose runs
' StopThread before it drops its references, and every trace call happens only when Diagnostics is
' set and tracing is on.
Imports EvlaRo
Imports FTTimer
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Threading

<ComClass()>
Partial Public Class CBrowserRemovalThread
   Implements IDisposable

   ''' <summary>
   ''' Replaced on each StartRemovalThread call, so only the most recently started worker can be
   ''' stopped through StopThread or Dispose.
   ''' </summary>
   Private mobjThread As Thread                                         'The Thread that wait for a period of time before it removes a Browser
   ''' <summary>
   ''' Read by the worker thread both when it checks for Nothing and when it makes the removal call,
   ''' so it must be assigned before the delay ends.
   ''' </summary>
   Private mobjBrowsers As CBrowsers                                    'Reference to the Browsers Collection
   ''' <summary>
   ''' Written by StopThread on the caller's thread and read by the worker after each 10 ms pause;
   ''' StartRemovalThread clears it again before starting a new worker.
   ''' </summary>
   Private mblnStopThread As Boolean                                    'Flag to Stop the Thread
   ''' <summary>
   ''' This mode, the key and the handle are passed unchanged, as a group, to
   ''' CBrowsers.RemoveBrowser.
   ''' </summary>
   Private mvenmRemoveBrowserBy As GalvoTra.genmRemoveBrowserBy           'Type of Remove we are performing "By Hwnd", "By Key", etc.
   Private mstrBrowserKeyToDelete As String                             'Key of the Browser to Delete
   Private mhwndBrowserToDelete As IntPtr                               'Hwnd of the Browser to Delete
   ''' <summary>
   ''' A value of zero or less skips the wait loop in RemoveBrowser, so the removal call runs as
   ''' soon as the worker starts.
   ''' </summary>
   Private mintDelay As Integer                                         'Delay (millisconds) to wait before Removing a Browser

   ''' <summary>
   ''' Set at the end of the first Dispose run, so later calls skip all cleanup.
   ''' </summary>
   Private mblnDisposedValue As Boolean                              'To detect redundant Calls ("IDisposable")
#Disable Warning IDE1006
   ''' <summary>
   ''' When this is Nothing, no trace output is produced anywhere in the class; Dispose sets it back
   ''' to Nothing.
   ''' </summary>
   Public Property Diagnostics() As CDiag
#Enable Warning IDE1006
      Get
         Diagnostics = mobjDiagnostics
      End Get
      Set(ByVal Value As CDiag)
         mobjDiagnostics = Value
      End Set
   End Property

#Disable Warning IDE1006
   ''' <summary>
   ''' Must be assigned before StartRemovalThread; if it is Nothing when the worker runs, nothing is
   ''' removed and only a trace line is written.
   ''' </summary>
   Public Property Browsers() As CBrowsers
#Enable Warning IDE1006
      Get
         Browsers = mobjBrowsers
      End Get
      Set(ByVal Value As CBrowsers)
         mobjBrowsers = Value
      End Set
   End Property

#Disable Warning IDE1006
   ''' <summary>
   ''' Nothing until StartRemovalThread runs and again after Dispose; callers can check ThreadState
   ''' on it to see whether the delayed removal has finished.
   ''' </summary>
   Public ReadOnly Property Thread_BrowserRemoval() As Thread
#Enable Warning IDE1006
      Get
         Thread_BrowserRemoval = mobjThread

      End Get
   End Property


   ''' <summary>
   ''' No thread is created here; these defaults only hold until StartRemovalThread overwrites every
   ''' one of them.
   ''' </summary>
   Public Sub New()
      Try

         'Set Defaults
         mblnStopThread = False
         mvenmRemoveBrowserBy = GalvoTra.genmRemoveBrowserBy.gdmRemBrByHwnd
         mstrBrowserKeyToDelete = ""
         mhwndBrowserToDelete = IntPtr.Zero
         mintDelay = 0

      Catch ex As Exception

      End Try

   End Sub

   ' IDisposable
   Protected Overridable Overloads Sub Dispose(ByVal blnDisposing As Boolean)
      ' On an error the code jumps to ErrHand, which logs it and uses Resume Next to continue
      ' after the failing statement, so one failing cleanup step does not skip the steps that
      ' follow.
      On Error GoTo ErrHand

      'Check to see if Dispose has already been called.

      'If blnDisposing equals true, dispose all managed and unmanaged resources.
      If Not Me.mblnDisposedValue Then

         If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
               Me.mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod())
               If blnDisposing Then
                  'Called programmatically
                  Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "blnDisposing = True -> Explicitly called programmatically")
               Else
                  'Called by Garbage Collection via Finalize() method
                  Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "blnDisposing = False -> Called by Garbage Collection via Finalize() method")
               End If
            End If
         End If


         ' A worker still inside its delay loop sees the stop flag and exits without removing
         ' anything; a worker already past the delay is not cancelled this way.
         If Me.mobjThread IsNot Nothing Then
            'Stop the execution of the current Thread
            Call Me.StopThread()
         End If

         ' References are dropped only after StopThread has had its chance to end the worker.
         Me.mobjThread = Nothing

         Me.mobjBrowsers = Nothing


         If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod())
         End If

         ' Cleared last, so the exit trace just above can still be written.
         Me.mobjDiagnostics = Nothing
      End If
      ' Set outside the If block, so repeated calls only set it again.
      Me.mblnDisposedValue = True

      ' Exit Sub keeps normal flow from falling into the ErrHand block below; that block is
      ' reached only through On Error GoTo.
      On Error Resume Next
      Exit Sub

ErrHand:
      ' Err is read into locals first because the trace calls that follow could reset it.
      Dim intErrNum As Integer = Err.Number
      Dim strErrDescript As String = Err.Description

      If Me.mobjDiagnostics IsNot Nothing Then
         If Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), intErrNum, strErrDescript)
         End If
      End If

      ' Returns to the statement after the one that raised the error, so Dispose always runs to
      ' the end.
      Resume Next

   End Sub

   '   ' This code added by Visual Basic to correctly implement the disposable pattern.
   Public Overloads Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
      Dispose(True)
      ' Runs after Dispose(True) and tells the garbage collector not to finalize this object,
      ' because cleanup is already done.
      GC.SuppressFinalize(Me)
   End Sub


   ''' <summary>
   ''' RemoveBrowser takes no arguments, so these values are passed to the worker through fields and
   ''' must be stored before the thread starts.
   ''' </summary>
   Public Sub StartRemovalThread(ByVal venmRemoveBrowserBy As GalvoTra.genmRemoveBrowserBy, ByVal strBrowserKeyToDelete As String, ByVal hwndBrowserToDelete As IntPtr, ByVal intDelay As Integer)
      On Error GoTo ErrHand

      If Me.mobjDiagnostics IsNot Nothing Then
         If Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod())
            ' For a numeric key removed by key, the trace shows it in hex: for example, key "255"
            ' passes through CInt to 255 and is logged as FF.
            If venmRemoveBrowserBy = GalvoTra.genmRemoveBrowserBy.gdmRemBrByKey AndAlso IsNumeric(strBrowserKeyToDelete) Then
               Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Incoming: venmRemoveBrowserBy(" & venmRemoveBrowserBy.ToString & ") -> strBrowserKeyToDelete(" & Hex(CInt(strBrowserKeyToDelete)) & ") -> hwndBrowserToDelete(" & Hex(hwndBrowserToDelete.ToInt32) & ") -> intDelay(" & CStr(intDelay) & "ms)")
            Else
               Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Incoming: venmRemoveBrowserBy(" & venmRemoveBrowserBy.ToString & ") -> strBrowserKeyToDelete(" & strBrowserKeyToDelete & ") -> hwndBrowserToDelete(" & Hex(hwndBrowserToDelete.ToInt32) & ") -> intDelay(" & CStr(intDelay) & "ms)")
            End If
         End If
      End If


      'Set the initial values
      Me.mblnStopThread = False                 'Allow the Remove Browser to start
      Me.mvenmRemoveBrowserBy = venmRemoveBrowserBy  'Browser is removing the CH Browser "By Hwnd", "By Key", etc.
      Me.mstrBrowserKeyToDelete = strBrowserKeyToDelete  'Browser's Key to remove
      Me.mhwndBrowserToDelete = hwndBrowserToDelete          'Browsers Hwnd to delete
      Me.mintDelay = intDelay                   'Delay time to wait before removing a Browser

      If Me.mobjDiagnostics IsNot Nothing Then
         If Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Before Calling -> mobjThread = New Thread(AddressOf RemoveBrowser)")
         End If
      End If

      ' The delegate is bound to this instance, so the worker shares every field above with the
      ' caller's thread.
      Me.mobjThread = New Thread(AddressOf Me.RemoveBrowser)

      'Check that the Thread Instanciated OK
      If Not Me.mobjThread Is Nothing Then
         If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
               Me.mobjDiagnostics.AddTraceDivider("*")
               Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "NEW Thread SUCCESSFULLY CREATED")
               Me.mobjDiagnostics.AddTraceDivider("*")
            End If
         End If
      End If

      ' A background thread does not keep the process alive; if the application exits during the
      ' delay, the removal does not happen.
      Me.mobjThread.IsBackground = True            'Run the thread in the Background


      ' The apartment state can only be set before Start, which is why this comes between creating
      ' and starting the thread.
      Me.mobjThread.SetApartmentState(ApartmentState.STA)

      If Me.mobjDiagnostics IsNot Nothing Then
         If Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Bef -> mobjThread.Start()")
         End If
      End If

      ' Start returns at once and the removal happens later on the worker, so this method never
      ' reports whether the browser was removed.
      Me.mobjThread.Start()                        'Start the Thread Executing

      If Me.mobjDiagnostics IsNot Nothing Then
         If Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Aft -> mobjThread.Start()")
         End If
      End If

      If Me.mobjDiagnostics IsNot Nothing Then
         If Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceDivider("<<<<----", 2)
            Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mobjThread.ApartmentState = " & Me.mobjThread.GetApartmentState.ToString)
            Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Leaving Function!")
            Me.mobjDiagnostics.AddTraceDivider("<<<<----", 2)
         End If
      End If


      ' Switches off the error handler and leaves before the ErrHand label, which is reached only
      ' through an error jump.
      On Error Resume Next
      Exit Sub

ErrHand:
      Dim intErrNum As Integer = Err.Number
      Dim strErrDescript As String = Err.Description

      If Me.mobjDiagnostics IsNot Nothing Then
         If Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), intErrNum, strErrDescript)
         End If
      End If

      ' Execution continues after the failing statement, so a failure in one trace call does not
      ' stop the thread from being started.
      Resume Next

   End Sub
#Disable Warning IDE1006
   ''' <summary>
   ''' Returns without a result; callers can only learn the outcome from
   ''' Thread_BrowserRemoval.ThreadState or from the trace.
   ''' </summary>
   Public Sub StopThread()
#Enable Warning IDE1006
      'Assumes that "mblnStopThread" is FALSE -> Otherwise the Thread has already been stopped

      Dim objTimer As CHighPerformanceTimer  'Timer to wait for the Thread to STOP before Forcefully Aborting the execution
      Try
         'If we couldn't get the Thread to start, or it is already "stopped or "aborted", exit the function
#Disable Warning BC42362 ' Due to comparrison istype VB logik
         ' ThreadState is a set of bit flags, so each state is tested with a bitwise And; the
         ' non-short-circuit Or evaluates both sides, hence the repeated IsNot Nothing check. A
         ' running thread has state 0, and 0 And (Unstarted Or Aborted Or Stopped) is 0, so it
         ' goes on to be stopped.
         If Me.mobjThread Is Nothing Or (Me.mobjThread IsNot Nothing AndAlso (Me.mobjThread.ThreadState And (ThreadState.Unstarted Or ThreadState.Aborted Or ThreadState.Stopped)) <> 0) Then
#Enable Warning BC42362
            If Me.mobjDiagnostics IsNot Nothing Then
               If Me.mobjDiagnostics.IsTraceOn Then
                  If Me.mobjThread IsNot Nothing Then
                     Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mobjThread.ThreadState = " & Me.mobjThread.ThreadState.ToString & " -> Thread is ALREADY STOPPED! -> Exit Function")
                  Else
                     Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "NO Thread to STOP! -> mobjThread Is NOTHING -> Exit Function")
                  End If
               End If
            End If
            Exit Sub
         End If


         If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
               Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Bef -> mblnStopThread = True -> To STOP the Thread!")
            End If
         End If

         ' The worker checks this flag after each 10 ms pause, so it normally ends well within the
         ' 300 ms wait below.
         Me.mblnStopThread = True 'Force the RemoveBrowser() Function to drop out

         'Wait on the Worker thread to stop
         If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
               Me.mobjDiagnostics.AddTraceDivider("*")
               Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Start WAITING for mobjThread to STOP!")
               Me.mobjDiagnostics.AddTraceDivider("*")
            End If
         End If

         ' This is the grace period for a cooperative stop before the thread is forcibly aborted.
         Dim intWaitForThreadToStop As Integer = 300   'Wait for the Thread's current status = "stopped", or "Aborted" with this number of Milliseconds
         objTimer = New CHighPerformanceTimer
         objTimer.StartTimer()
         ' The loop ends as soon as the Stopped or Aborted bit is set, or when the timer passes
         ' the 300 ms limit.
         Do Until (Me.mobjThread.ThreadState And (ThreadState.Stopped Or ThreadState.Aborted)) <> 0   'This method has stopped or aborted: Otherwise the Thread is still running
            If objTimer.CalculateElapsedTime(False, "") > intWaitForThreadToStop Then    'Wait for this length of time for the Worker Thread to Stop
               Exit Do
            End If
            ' Pumps window messages on the calling thread while it polls, so a UI thread stays
            ' responsive; other event handlers can also run during this wait.
            System.Windows.Forms.Application.DoEvents()
         Loop


         'Check if the timer expired
         If (Me.mobjThread.ThreadState And (ThreadState.Stopped Or ThreadState.Aborted)) <> 0 Then
            If Me.mobjDiagnostics IsNot Nothing Then
               If Me.mobjDiagnostics.IsTraceOn Then
                  Me.mobjDiagnostics.AddTraceDivider("<>")
                  Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Thread has been SUCCESSFULLY STOPPED!")
                  Me.mobjDiagnostics.AddTraceDivider("<>")
               End If
            End If
            ' This is the normal path: the worker saw the flag and ended on its own.
            Exit Sub
         End If

         If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
               Me.mobjDiagnostics.AddTraceDivider("*")
               Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Timer EXPIRED (after Waiting for " & CStr(intWaitForThreadToStop) & " ms) -> Thread is STILL RUNNING -> FORCE the Thread to STOP -> Call mobjThread.Abort()")
               Me.mobjDiagnostics.AddTraceDivider("*")
            End If
         End If

         'This is BAD, the Thread has not STOPPED, it is STILL RUNNING -> FORCE the Thread to STOP (Quick and Dirty - may result in memory leaks).

         Me.mobjThread.Abort()

         'Wait another 50 ms for the Abort, otherwise don't wait
         intWaitForThreadToStop = 50
         ' The same timer is restarted, so the 50 ms limit is counted from the abort request, not
         ' from the start of the first wait.
         objTimer.StartTimer()
         Do Until (Me.mobjThread.ThreadState And (ThreadState.Stopped Or ThreadState.Aborted)) <> 0   'This method has stopped or aborted: Otherwise the Thread is still running
            If objTimer.CalculateElapsedTime(False, "") > intWaitForThreadToStop Then    'Wait for this length of time for the Worker Thread to Stop
               Exit Do
            End If
            System.Windows.Forms.Application.DoEvents()
         Loop

         'Check if the timer expired
         If (Me.mobjThread.ThreadState And (ThreadState.Stopped Or ThreadState.Aborted)) <> 0 Then
            If Me.mobjDiagnostics IsNot Nothing Then
               If Me.mobjDiagnostics.IsTraceOn Then
                  Me.mobjDiagnostics.AddTraceDivider("*")
                  Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "THREAD STOPPED")
               End If
            End If
         Else
            If Me.mobjDiagnostics IsNot Nothing Then
               If Me.mobjDiagnostics.IsTraceOn Then
                  'BAD: We were unable to stop the Thread prematurely
                  Me.mobjDiagnostics.AddTraceDivider("*")
                  Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "TIMEOUT has been reached (" & CStr(intWaitForThreadToStop) & "ms) but it is EXPECTED to be ABORTED")
               End If
            End If
         End If

      Catch ex As Exception
         ' Any exception here, including one from the abort request, is only traced and never
         ' reaches the caller.
         If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
               Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
            End If
         End If

      Finally
         objTimer = Nothing
      End Try

   End Sub

   ''' <summary>
   ''' Runs on the worker thread. It reads the fields set by StartRemovalThread, waits out the delay
   ''' while watching the stop flag, and then makes a single removal call.
   ''' </summary>
   Private Sub RemoveBrowser()
      Dim objTimer As CHighPerformanceTimer = Nothing       'Timer to create the Delay before Deleting
      Dim objTimer2 As CHighPerformanceTimer = Nothing      'Timer to create the Delay within the WaitTime Function
      Dim blnRet As Boolean = False          'Was the Delete successful
      Dim intWaitCount As Integer = 0        'Counter of the number times that control was relinquished in the Wait Time
      Dim intWaitTime As Integer = 0         'Time to wait


      Try
         If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
               Me.mobjDiagnostics.AddTraceDivider("*", 1)
               If Me.mvenmRemoveBrowserBy = GalvoTra.genmRemoveBrowserBy.gdmRemBrByKey AndAlso IsNumeric(Me.mstrBrowserKeyToDelete) Then
                  Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Enter Thread Worker Function -> mintDelay(" & CStr(Me.mintDelay) & "ms) -> mvenmRemoveBrowserBy(" & Me.mvenmRemoveBrowserBy.ToString & ") -> mstrBrowserKeyToDelete(" & Hex(CInt(Me.mstrBrowserKeyToDelete)) & ") -> mhwndBrowserToDelete(" & Hex(Me.mhwndBrowserToDelete.ToInt32) & ")")
               Else
                  Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Enter Thread Worker Function -> mintDelay(" & CStr(Me.mintDelay) & "ms) -> mvenmRemoveBrowserBy(" & Me.mvenmRemoveBrowserBy.ToString & ") -> mstrBrowserKeyToDelete(" & Me.mstrBrowserKeyToDelete & ") -> mhwndBrowserToDelete(" & Hex(Me.mhwndBrowserToDelete.ToInt32) & ")")
               End If
               Me.mobjDiagnostics.AddTraceDivider("*", 1)
            End If
         End If


         If Not Me.mobjBrowsers Is Nothing Then
            ' With a delay of zero or less, the loop is skipped and the removal call runs at once.
            If Me.mintDelay > 0 Then

               objTimer = New CHighPerformanceTimer()
               objTimer2 = New CHighPerformanceTimer()
               ' Used only to count elapsed time for the progress trace; the actual pause length
               ' is the literal passed to Pause.
               intWaitTime = 10           'Wait in 10 Milliseconds intervals
               intWaitCount = 0           'Reset the Number of times that we Waited
               ' The overall deadline is measured by this timer, so uneven pause lengths do not
               ' change when the loop ends.
               objTimer.StartTimer()

               ' The pause comes before the flag check, so a stop request waits up to one interval
               ' before it is noticed.
               Do

                  'Wait Intervals
                  objTimer2.Pause(10)

                  'Check if the Stop Thread "StopThread()" Function has been called to Stop the Worker Proc
                  If Me.mblnStopThread = True Then 'Stop this Loop

                     If Me.mobjDiagnostics IsNot Nothing Then
                        If Me.mobjDiagnostics.IsTraceOn Then
                           If Me.mvenmRemoveBrowserBy = GalvoTra.genmRemoveBrowserBy.gdmRemBrByKey AndAlso IsNumeric(Me.mstrBrowserKeyToDelete) Then
                              Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Thread has been STOPPED prematurely -> mblnStopThread = True -> mintDelay(" & CStr(Me.mintDelay) & "ms) -> mvenmRemoveBrowserBy(" & Me.mvenmRemoveBrowserBy.ToString & ") -> mstrBrowserKeyToDelete(" & Hex(CInt(Me.mstrBrowserKeyToDelete)) & ") -> mhwndBrowserToDelete(" & Hex(Me.mhwndBrowserToDelete.ToInt32) & ")")
                           Else
                              Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Thread has been STOPPED prematurely -> mblnStopThread = True -> mintDelay(" & CStr(Me.mintDelay) & "ms) -> mvenmRemoveBrowserBy(" & Me.mvenmRemoveBrowserBy.ToString & ") -> mstrBrowserKeyToDelete(" & Me.mstrBrowserKeyToDelete & ") -> mhwndBrowserToDelete(" & Hex(Me.mhwndBrowserToDelete.ToInt32) & ")")
                           End If
                        End If
                     End If

                     ' Exit Sub inside the Try still runs the Finally block, so the exit trace is
                     ' written and Browsers.RemoveBrowser is never called.
                     Exit Sub    'End the Thread - Stopped Prematurely

                  End If

                  'Report that we are waiting
                  intWaitCount += 1
                  ' A progress line is traced on every tenth pass: the counts 10, 20, 30 give 100,
                  ' 200, 300, which are multiples of 100, so there is about one line per 100 ms of
                  ' delay.
                  If (intWaitCount * intWaitTime) Mod 100 = 0 Then
                     If Me.mobjDiagnostics IsNot Nothing Then
                        If Me.mobjDiagnostics.IsTraceOn Then
                           If Me.mvenmRemoveBrowserBy = GalvoTra.genmRemoveBrowserBy.gdmRemBrByKey AndAlso IsNumeric(Me.mstrBrowserKeyToDelete) Then
                              Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "WAITING for DELAY -> mintDelay(" & CStr(Me.mintDelay) & "ms) -> mvenmRemoveBrowserBy(" & Me.mvenmRemoveBrowserBy.ToString & ") -> mstrBrowserKeyToDelete(" & Hex(CInt(Me.mstrBrowserKeyToDelete)) & ") -> mhwndBrowserToDelete(" & Hex(Me.mhwndBrowserToDelete.ToInt32) & ")")
                           Else
                              Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "WAITING for DELAY -> mintDelay(" & CStr(Me.mintDelay) & "ms) -> mvenmRemoveBrowserBy(" & Me.mvenmRemoveBrowserBy.ToString & ") -> mstrBrowserKeyToDelete(" & Me.mstrBrowserKeyToDelete & ") -> mhwndBrowserToDelete(" & Hex(Me.mhwndBrowserToDelete.ToInt32) & ")")
                           End If
                        End If
                     End If
                  End If

               Loop Until objTimer.CalculateElapsedTime(False, "") > Me.mintDelay

            End If


            If Me.mobjDiagnostics IsNot Nothing Then
               If Me.mobjDiagnostics.IsTraceOn Then
                  If Me.mvenmRemoveBrowserBy = GalvoTra.genmRemoveBrowserBy.gdmRemBrByKey AndAlso IsNumeric(Me.mstrBrowserKeyToDelete) Then
                     Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Bef -> mobjBrowsers.RemoveBrowser() -> mintDelay(" & CStr(Me.mintDelay) & "ms) -> mvenmRemoveBrowserBy(" & Me.mvenmRemoveBrowserBy.ToString & ") -> mstrBrowserKeyToDelete(" & Hex(CInt(Me.mstrBrowserKeyToDelete)) & ") -> mhwndBrowserToDelete(" & Hex(Me.mhwndBrowserToDelete.ToInt32) & ")", 1)
                  Else
                     Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Bef -> mobjBrowsers.RemoveBrowser() -> mintDelay(" & CStr(Me.mintDelay) & "ms) -> mvenmRemoveBrowserBy(" & Me.mvenmRemoveBrowserBy.ToString & ") -> mstrBrowserKeyToDelete(" & Me.mstrBrowserKeyToDelete & ") -> mhwndBrowserToDelete(" & Hex(Me.mhwndBrowserToDelete.ToInt32) & ")", 1)
                  End If
               End If
            End If


            'Call the Remove Browser Function
            blnRet = Me.mobjBrowsers.RemoveBrowser(Me.mvenmRemoveBrowserBy, Me.mstrBrowserKeyToDelete, Me.mhwndBrowserToDelete)

            ' blnRet is only written to the trace and is not returned anywhere, so a failed
            ' removal is visible only in the trace.
            If Me.mobjDiagnostics IsNot Nothing Then
               If Me.mobjDiagnostics.IsTraceOn Then
                  If Me.mvenmRemoveBrowserBy = GalvoTra.genmRemoveBrowserBy.gdmRemBrByKey AndAlso IsNumeric(Me.mstrBrowserKeyToDelete) Then
                     Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Aft -> mobjBrowsers.RemoveBrowser() -> mintDelay(" & CStr(Me.mintDelay) & "ms) -> mvenmRemoveBrowserBy(" & Me.mvenmRemoveBrowserBy.ToString & ") -> mstrBrowserKeyToDelete(" & Hex(CInt(Me.mstrBrowserKeyToDelete)) & ") -> mhwndBrowserToDelete(" & Hex(Me.mhwndBrowserToDelete.ToInt32) & ") -> blnRet = " & CStr(blnRet), 1)
                  Else
                     Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Aft -> mobjBrowsers.RemoveBrowser() -> mintDelay(" & CStr(Me.mintDelay) & "ms) -> mvenmRemoveBrowserBy(" & Me.mvenmRemoveBrowserBy.ToString & ") -> mstrBrowserKeyToDelete(" & Me.mstrBrowserKeyToDelete & ") -> mhwndBrowserToDelete(" & Hex(Me.mhwndBrowserToDelete.ToInt32) & ") -> blnRet = " & CStr(blnRet), 1)
                  End If
               End If
            End If

         Else

            ' With no collection to act on, the worker only traces and ends.
            If Me.mobjDiagnostics IsNot Nothing Then
               If Me.mobjDiagnostics.IsTraceOn Then
                  If Me.mvenmRemoveBrowserBy = GalvoTra.genmRemoveBrowserBy.gdmRemBrByKey AndAlso IsNumeric(Me.mstrBrowserKeyToDelete) Then
                     Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mobjBrowsers Is Nothing -> Abort Thread Worker! -> mintDelay(" & CStr(Me.mintDelay) & "ms) -> mvenmRemoveBrowserBy(" & Me.mvenmRemoveBrowserBy.ToString & ") -> mstrBrowserKeyToDelete(" & Hex(CInt(Me.mstrBrowserKeyToDelete)) & ") -> mhwndBrowserToDelete(" & Hex(Me.mhwndBrowserToDelete.ToInt32) & ")", 1)
                  Else
                     Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mobjBrowsers Is Nothing -> Abort Thread Worker! -> mintDelay(" & CStr(Me.mintDelay) & "ms) -> mvenmRemoveBrowserBy(" & Me.mvenmRemoveBrowserBy.ToString & ") -> mstrBrowserKeyToDelete(" & Me.mstrBrowserKeyToDelete & ") -> mhwndBrowserToDelete(" & Hex(Me.mhwndBrowserToDelete.ToInt32) & ")", 1)
                  End If
               End If
            End If

         End If
      Catch ex As Exception
         ' Any exception ends the worker with no retry; the exception text is traced in
         ' 200-character chunks.
         If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
               Dim strErrText As String = ex.ToString
               ' For example, a 450-character text produces three chunks: characters 1-200,
               ' 201-400 and 401-450; above 800 characters, the fifth chunk holds everything that
               ' remains.
               If strErrText.Length > 200 Then
                  Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error = '" & Mid(strErrText, 1, 200) & "'", 1)
                  Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error = '" & Mid(strErrText, 201, 200) & "'", 1)
                  If strErrText.Length > 400 Then
                     Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error = '" & Mid(strErrText, 401, 200) & "'", 1)
                     If strErrText.Length > 600 Then
                        Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error = '" & Mid(strErrText, 601, 200) & "'", 1)
                        If strErrText.Length > 800 Then
                           Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error = '" & Mid(strErrText, 801) & "'", 1)
                        End If
                     End If
                  End If
               Else
                  Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error = '" & strErrText & "'", 1)
               End If
            End If
         End If

      Finally
         ' Runs on every way out of the worker, including an early stop, so the exit trace always
         ' appears when tracing is on.
         objTimer = Nothing
         objTimer2 = Nothing
         If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
               Me.mobjDiagnostics.AddTraceDivider("<>", 1)
               If Me.mvenmRemoveBrowserBy = GalvoTra.genmRemoveBrowserBy.gdmRemBrByKey AndAlso IsNumeric(Me.mstrBrowserKeyToDelete) Then
                  Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Exiting Thread Function and STOPPING the Thread! -> mintDelay(" & CStr(Me.mintDelay) & "ms) -> mvenmRemoveBrowserBy(" & Me.mvenmRemoveBrowserBy.ToString & ") -> mstrBrowserKeyToDelete(" & Hex(CInt(Me.mstrBrowserKeyToDelete)) & ") -> mhwndBrowserToDelete(" & Hex(Me.mhwndBrowserToDelete.ToInt32) & ")", 1)
               Else
                  Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Exiting Thread Function and STOPPING the Thread! -> mintDelay(" & CStr(Me.mintDelay) & "ms) -> mvenmRemoveBrowserBy(" & Me.mvenmRemoveBrowserBy.ToString & ") -> mstrBrowserKeyToDelete(" & Me.mstrBrowserKeyToDelete & ") -> mhwndBrowserToDelete(" & Hex(Me.mhwndBrowserToDelete.ToInt32) & ")", 1)
               End If

               Me.mobjDiagnostics.AddTraceDivider("<>", 1)
            End If
         End If
      End Try
   End Sub

End Class
