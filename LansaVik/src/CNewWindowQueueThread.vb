' Queues newly seen window handles and examines them on a background STA worker thread, raising
' AddNewEmulator for each one that matches a configured emulator definition. Callers push handles
' through AddWindowHandle, which wraps each in a CNewWindow keyed by its decimal handle string,
' skips duplicates, and pulses a shared lock object if the worker has flagged itself as waiting.
' The worker loop takes the item at index 1, checks that the window still exists, tests it with
' IsHllapiEmulator against EmulatorDefs, and then removes it. If removal by key fails, it falls
' back to AttemptQueueRecovery. When the queue is empty the worker pauses 100 ms, rechecks, and
' then waits on the lock object until pulsed. The worker starts inside the constructor, so
' Diagnostics and EmulatorDefs should be assigned before handles are queued.
Option Explicit On
Option Strict On
Imports System.Threading
Imports GalvoTra
Imports JalriRel
Imports FTWin32
Imports FTHllapiAPI
Imports EvlaRo
Imports FTTimer

''' <summary>
''' ComClass makes the class, its public members and its AddNewEmulator event visible to COM clients
''' through generated interfaces.
''' </summary>
<ComClass()>
Public Class CNewWindowQueueThread


#Region " Class Level Declarations "
    ''' <summary>
    ''' May be Nothing. Every trace call in this class tests it first, so tracing is optional and
    ''' never required for processing.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag  'Diagnostics logging object

    ''' <summary>
    ''' Created and started by either constructor. The worker runs ProcessNewWindowHandles for the
    ''' life of the process because IsBackground is set.
    ''' </summary>
    Private mobjThread As System.Threading.Thread
    ''' <summary>
    ''' Shared between the caller's thread (AddWindowHandle) and the worker thread. Entries are
    ''' keyed by the handle's Int32 value as a decimal string, so the same handle can be queued at
    ''' most once at a time.
    ''' </summary>
    Private mobjNewWindows As CNewWindows    'Collection used for processing the queue of new window handles
    ''' <summary>
    ''' Used only for the Monitor wait/pulse handshake between AddWindowHandle and the worker. In
    ''' this class, the queue itself is read and written outside this lock.
    ''' </summary>
    Private mobjLockObject As Object
    Private mobjFTWin32 As FTWin32.CWin32Helper
    Private mobjTarget_Helper As FTWin32.CTarget_Helper
    Private mobjEmulatorDefs As CEmulatorDefs

    ''' <summary>
    ''' Set to True by the worker, under the lock, just before it waits, and reset in the Finally
    ''' when it leaves the wait. AddWindowHandle reads it to decide whether a pulse is needed, and
    ''' IsIdle reads it as well.
    ''' </summary>
    Private mblnWorkerEnteredWaitState As Boolean

    ''' <summary>
    ''' With GetWindow, this value asks for the first child window. A zero result means the window
    ''' has no children.
    ''' </summary>
    Private Const GW_CHILD As Integer = 5

    ''' <summary>
    ''' Called directly only for the child-window test in IsHllapiEmulator. Every other window query
    ''' in this class goes through mobjFTWin32.
    ''' </summary>
    Private Declare Ansi Function GetWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal wCmd As Integer) As IntPtr

#End Region

#Region " Public Events "
    ''' <summary>
    ''' Raised synchronously on the worker thread, so handlers run on that STA thread and not on the
    ''' thread that queued the handle. The queue does not advance until the handler returns.
    ''' </summary>
    Public Event AddNewEmulator(ByVal hwndTarget As IntPtr, ByRef objMatchingEmulatorDef As CEmulatorDef, ByVal strMatchingEmulatorExeDirectory As String, ByVal strMatchingEmulatorHllapiDirectory As String)

#End Region

#Region " Public Properties "
    ''' <summary>
    ''' The setter passes the same object to the queue collection and both helpers so that their
    ''' tracing follows this class's settings. It dereferences objects created in the constructor,
    ''' so it relies on construction having succeeded.
    ''' </summary>
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(ByVal objNewVal As EvlaRo.CDiag)
            mobjDiagnostics = objNewVal
            mobjNewWindows.Diagnostics = objNewVal 'Passing the diagnostics object down into the collection object
            mobjFTWin32.Diagnostics = objNewVal
            mobjTarget_Helper.Diagnostics = objNewVal
        End Set
    End Property

    ''' <summary>
    ''' IsHllapiEmulator iterates this collection for every queued window. The parameterless
    ''' constructor leaves it Nothing, so it must be set before handles are added.
    ''' </summary>
    Public Property EmulatorDefs() As CEmulatorDefs
        Get
            Return mobjEmulatorDefs
        End Get
        Set(ByVal objNewVal As CEmulatorDefs)
            mobjEmulatorDefs = objNewVal
        End Set
    End Property

    ''' <summary>
    ''' Replacing this reference does not stop or restart the worker already started in the
    ''' constructor.
    ''' </summary>
    ''' <summary>True once every queued window has been examined and the worker waits for more.</summary>
    Public ReadOnly Property IsIdle() As Boolean
        Get
            ' Both conditions are needed. An empty queue alone is also true between removing the
            ' last item and re-entering the wait, and the flag alone can be true for a moment
            ' after an item is added but before the pulse wakes the worker.
            Return mobjNewWindows.Count = 0 AndAlso mblnWorkerEnteredWaitState
        End Get
    End Property

    ''' <summary>
    ''' Returns the worker thread created in the constructor.
    ''' </summary>
    Public Property ThreadQueue() As System.Threading.Thread
        Get
            Dim objReturnVal As System.Threading.Thread
            objReturnVal = mobjThread
            Return objReturnVal
        End Get
        Set(ByVal objNewValue As System.Threading.Thread)
            mobjThread = objNewValue
        End Set
    End Property

#End Region

#Region " Constructors "
    ''' <summary>
    ''' Creates the collection, helpers and lock object before starting the thread, because the
    ''' worker reads mobjNewWindows and mobjLockObject as soon as it runs. Any exception is
    ''' swallowed, so a failed construction leaves later fields Nothing and no worker running.
    ''' </summary>
    Public Sub New()
        Try
            mobjNewWindows = New CNewWindows
            mobjFTWin32 = New FTWin32.CWin32Helper
            mobjTarget_Helper = New FTWin32.CTarget_Helper
            mobjLockObject = New Object

            mobjThread = New System.Threading.Thread(AddressOf ProcessNewWindowHandles)
            ' A background thread does not keep the process alive. Its endless loop therefore ends
            ' when the process exits.
            mobjThread.IsBackground = True
            ' The apartment state can only be set before Start, so this must stay ahead of the
            ' Start call.
            mobjThread.SetApartmentState(ApartmentState.STA)

            mblnWorkerEnteredWaitState = False
            mobjThread.Start()

        Catch objException As System.Exception

            'Do Not Log the error to the Instance.Error collection because 
            '   (1) The exception variable will losse it's scope and it can't be passed back to the calling proc
            '   (2) The instance object in which this object is running in may not be created yet!

        End Try
    End Sub

    ''' <summary>
    ''' Same setup as the parameterless constructor, except that the emulator definitions are stored
    ''' first. The ByRef parameter is only copied into mobjEmulatorDefs; it is never reassigned.
    ''' </summary>
    Public Sub New(ByRef objEmulatorDefs As CEmulatorDefs)
        Try
            mobjEmulatorDefs = objEmulatorDefs

            mobjNewWindows = New CNewWindows
            mobjFTWin32 = New FTWin32.CWin32Helper
            mobjTarget_Helper = New FTWin32.CTarget_Helper
            mobjLockObject = New Object

            mobjThread = New System.Threading.Thread(AddressOf ProcessNewWindowHandles)
            mobjThread.IsBackground = True
            mobjThread.SetApartmentState(ApartmentState.STA)

            mblnWorkerEnteredWaitState = False
            mobjThread.Start()

        Catch objException As System.Exception

            'Do Not Log the error to the Instance.Error collection because 
            '   (1) The exception variable will losse it's scope and it can't be passed back to the calling proc
            '   (2) The instance object in which this object is running in may not be created yet!

        End Try
    End Sub

#End Region

#Region " Destructors "


#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Runs on the caller's thread. Example: handle &amp;H1A2B has Int32 value 6699, so its key is
    ''' "6699" and the trace shows "1A2B". A second call with the same handle while it is still
    ''' queued or being examined is only traced. A handle outside Int32 range makes ToInt32 throw
    ''' OverflowException, which is caught and traced below without queuing anything.
    ''' </summary>
    Public Sub AddWindowHandle(ByVal hwndNewWindow As System.IntPtr)
        Dim objNewWindow As CNewWindow = Nothing
        Try

            ' The duplicate check and the Add are separate calls on the shared collection. They
            ' follow the collection's own rules for concurrent use.
            If Not mobjNewWindows.ItemExistsByKey(hwndNewWindow.ToInt32.ToString) Then
                'Create a new NewWindow object to clean up the paramters required by all downstream processing methods
                objNewWindow = New CNewWindow(mobjDiagnostics, hwndNewWindow)

                If objNewWindow Is Nothing Then
                    If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objNewWindow is NOTHING! (" & Hex(hwndNewWindow.ToInt32).ToString & ")", 2, 0, True, genmTraceLineColor.ErrorColorDark, True, False)
                    End If
                    Exit Sub
                Else
                    'Add the NewWindow object to the thread-safe mobjNewWindows queue so that it can be processed independently
                    mobjNewWindows.Add(objNewWindow, hwndNewWindow.ToInt32.ToString)
                    If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "NEW Window (" & Hex(hwndNewWindow.ToInt32).ToString & ") -> mobjNewWindows.Count = " & mobjNewWindows.Count, 2, 0, False, genmTraceLineColor.DefaultColor, True, False)
                    End If
                    ' A pulse is sent only while the worker has flagged itself as waiting. Pulsing
                    ' a monitor nobody waits on has no lasting effect, so an unconditional pulse
                    ' would not be remembered either.
                    If mblnWorkerEnteredWaitState Then
                        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                            mobjDiagnostics.AddTraceDivider(">-", 2, 50, genmTraceLineColor.DefaultColor)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mblnWorkerEnteredWaitState = True -> mobjNewWindows.Count = " & mobjNewWindows.Count & " -> PULSE the Lock Object to UNPause it!", 2, 0, False, genmTraceLineColor.DefaultColor, True, False)
                            mobjDiagnostics.AddTraceDivider(">-", 2, 50, genmTraceLineColor.DefaultColor)
                        End If
                        Try
                            ' Monitor.Pulse requires the caller to own the lock; calling it
                            ' without Enter would throw SynchronizationLockException. The inner
                            ' Finally releases the lock even if Pulse fails.
                            Monitor.Enter(mobjLockObject)
                            Try
                                Monitor.Pulse(mobjLockObject)  'This will UNPAUSE the ProcessNewWindowHandles Thread if it is PAUSED due to no data left in the mobjNewWindows collection
                            Finally
                                Monitor.Exit(mobjLockObject)
                            End Try
                        Catch objException As System.Exception
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                                mobjDiagnostics.AddTraceDivider(">-", 2, 50, genmTraceLineColor.ErrorColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error -> '" & objException.ToString & "' -> After trying to PULSE the Lock Object to UNPause it!", 2, 0, True, genmTraceLineColor.ErrorColor, True, False)
                                mobjDiagnostics.AddTraceDivider(">-", 2, 50, genmTraceLineColor.ErrorColor)
                            End If
                        End Try
                    End If

                End If

            Else
                If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Window Handle (" & Hex(hwndNewWindow.ToInt32).ToString & ") is ALREADY in the queue -> Queue count = " & mobjNewWindows.Count, 2, 0, False, genmTraceLineColor.DefaultColor, True, False)
                End If
            End If

        Catch objException As System.Exception
            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & objException.ToString & "'", 2, 0, True, genmTraceLineColor.ErrorColor, True, False)
            End If
        Finally
            objNewWindow = Nothing
        End Try
    End Sub

#End Region

#Region " Private Methods "


    ''' <summary>
    ''' Empties the queue. If Clear raises an error, the handler traces it and Resume Next returns
    ''' to the statement after the failing one, so the sub then exits normally.
    ''' </summary>
    Private Sub Clear()
        On Error GoTo ErrorHandler
        Me.mobjNewWindows.Clear()
        On Error Resume Next
Exit_Sub:
        Exit Sub
ErrorHandler:
        Dim lngErr As Integer
        Dim strErr As String
        lngErr = Err.Number
        strErr = Err.Description
        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strErr, 0, genmTraceLineColor.ErrorColor)
            End If
        End If
        Resume Next
    End Sub


    ''' <summary>
    ''' Each pass either waits for work or examines exactly one queued window and then removes it.
    ''' The outer Do restarts the inner loop with a fresh pause timer after any exception that
    ''' escapes it.
    ''' </summary>
    Private Sub ProcessNewWindowHandles()
        'This is the code that will get executed in the secondary Threath
        Dim objNewWindow As CNewWindow = Nothing
        ' Declared outside the loops so the outer Catch can still see the handle of the window
        ' that was being examined when the exception occurred.
        Dim hwndNewWindow As System.IntPtr = IntPtr.Zero
        ' These three receive the ByRef outputs of IsHllapiEmulator. They are reused from window
        ' to window and are only read after a call that returned True.
        Dim objMatchingEmulatorDef As CEmulatorDef = Nothing
        Dim strMatchingEmulatorExeDirectory As String = String.Empty
        Dim strMatchingEmulatorHllapiDirectory As String = String.Empty
        Dim objPauseTimer As FTTimer.CHighPerformanceTimer = Nothing

        Do

        Try

            objPauseTimer = New FTTimer.CHighPerformanceTimer

            ' This loop has no exit. The worker runs until the process ends; after an exception
            ' reaches the outer Catch, the outer loop starts it again.
            Do While True

                ' The empty-queue branch goes through three stages: a short settle pause, a
                ' recheck, and then a blocking wait on the lock object.
                If mobjNewWindows.Count = 0 Then
                    If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                        mobjDiagnostics.AddTraceDivider("<-", 2, 50, genmTraceLineColor.DefaultColor)
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjNewWindows.Count = 0 -> BEFORE going into WAIT STATE, Wait 100ms to ensure NO New Windows are Added to the Queue", 2, 0, False, genmTraceLineColor.DefaultColor, True, False)
                        mobjDiagnostics.AddTraceDivider("<-", 2, 50, genmTraceLineColor.DefaultColor)
                    End If

                    'Introduce 100 millisecond delay to ensure that no new window objects get queued looking for data that isn't there yet.
                    objPauseTimer.Pause(100, 0)
                    ' Continue Do returns to the top of the inner loop, where the non-empty branch
                    ' then takes the new item instead of waiting.
                    If mobjNewWindows.Count <> 0 Then
                        'Queue has an item suddenly, disregard the Wait State condition and force processing
                        Continue Do
                    End If

                    If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                        mobjDiagnostics.AddTraceDivider("<-", 2, 50, genmTraceLineColor.DefaultColor)
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The Queue is EMPTY -> Enter Wait state", 2, 0, False, genmTraceLineColor.DefaultColor, True, False)
                        mobjDiagnostics.AddTraceDivider("<-", 2, 50, genmTraceLineColor.DefaultColor)
                    End If

                    ' Monitor.Wait can only be called while holding the lock, so the lock is taken
                    ' first and the flag is set inside it.
                    Monitor.Enter(mobjLockObject)
                    Try
                        'Go into WAIT state until new data is added to the queue
                        mblnWorkerEnteredWaitState = True
                        ' Wait has no timeout, so the worker sleeps until AddWindowHandle pulses
                        ' the lock object. When Wait returns, the lock has been reacquired.
                        ' The queue is checked again after the flag is set, so an item added
                        ' before the flag was visible is not left waiting for a pulse.
                        If mobjNewWindows.Count = 0 AndAlso Monitor.Wait(mobjLockObject) Then
                            ' Monitor.Wait without a timeout returns True once it has been pulsed
                            ' and has reacquired the lock, so this block runs after every wake-up.
                            mblnWorkerEnteredWaitState = False
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                                mobjDiagnostics.AddTraceDivider("+>", 2, 50, genmTraceLineColor.DefaultColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjNewWindows.Count = " & mobjNewWindows.Count & " -> WAITING Thread has been PULSED .. continue processing", 2, 0, False, genmTraceLineColor.DefaultColor, True, False)
                                mobjDiagnostics.AddTraceDivider("+>", 2, 50, genmTraceLineColor.DefaultColor)
                            End If
                        End If
                    Finally
                        ' Resetting the flag here guarantees it is False whenever the worker is
                        ' outside the wait. This covers the case where the recheck found an item
                        ' and Wait was never called.
                        mblnWorkerEnteredWaitState = False
                        Monitor.Exit(mobjLockObject)
                    End Try
                Else
                    If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The Queue is NOT empty -> Queue Count=" & mobjNewWindows.Count & " -> Process FIRST Window Handle in the queue.", 2, 0, False, genmTraceLineColor.DefaultColor, True, False)
                    End If
                    ' CNewWindows is indexed from 1 here, and index 1 is the item this pass
                    ' examines. Whatever happens below, this pass ends by removing that item.
                    objNewWindow = mobjNewWindows.Item(1)
                    If Not objNewWindow Is Nothing Then
                        hwndNewWindow = objNewWindow.NewWindowHandle
                        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Trigger processing of Window Handle (" & Hex(hwndNewWindow.ToInt32).ToString & ")", 2, 0, False, genmTraceLineColor.DefaultColor, True, False)
                        End If
                        ' A window destroyed after being queued is not examined. It falls through
                        ' to the removal below, so it does not block the queue.
                        If mobjFTWin32.IsWindow(hwndNewWindow) Then
                            ' This can take up to about five seconds per emulator definition,
                            ' because IsHllapiEmulator polls for the executable information. Other
                            ' queued windows wait during that time.
                            If IsHllapiEmulator(hwndNewWindow, objMatchingEmulatorDef, strMatchingEmulatorExeDirectory, strMatchingEmulatorHllapiDirectory) Then
                                If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                                    mobjDiagnostics.AddTraceDivider("+", 2, 50, genmTraceLineColor.HighlightColor)
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Detected CREATION of a SUPPORTED Emulator -> Add it to the collection of Emulators!", 2, 0, False, genmTraceLineColor.HighlightColor, True, False)
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Window Handle (" & Hex(hwndNewWindow.ToInt32) & "), CEmulatorDef -> EmulatorName='" & objMatchingEmulatorDef.EmulatorName & "' -> objMatchingEmulatorDef.EmulatorType=" & objMatchingEmulatorDef.EmulatorTypeAsString & " -> EmulatorExeDirectory='" & strMatchingEmulatorExeDirectory & "' -> EmulatorHllapiDirectory='" & strMatchingEmulatorHllapiDirectory & "'", 2, 0, False, genmTraceLineColor.HighlightColor, True, False)
                                    mobjDiagnostics.AddTraceDivider("+", 2, 50, genmTraceLineColor.HighlightColor)
                                End If
                                ' The window is still in the queue while handlers run. A handler
                                ' that calls AddWindowHandle with the same handle therefore has
                                ' that call treated as a duplicate.
                                RaiseEvent AddNewEmulator(hwndNewWindow, objMatchingEmulatorDef, strMatchingEmulatorExeDirectory, strMatchingEmulatorHllapiDirectory)
                            End If

                        Else
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Window to be examined (" & Hex(hwndNewWindow.ToInt32).ToString & ") has been DESTROYED -> Skip it and REMOVE it from mobjNewWindows", 2, 0, False, genmTraceLineColor.DefaultColor, True, False)
                            End If
                        End If

                        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "REMOVE Window Handle (" & Hex(hwndNewWindow.ToInt32).ToString & ") from queue", 2, 0, False, genmTraceLineColor.DefaultColor, True, False)
                        End If
                        ' The item is removed by key instead of by index, so the removal targets
                        ' the handle just examined even if the item at index 1 has changed.
                        If Not mobjNewWindows.Remove(hwndNewWindow.ToInt32.ToString) Then
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "FAILED to REMOVE Window Handle (" & Hex(hwndNewWindow.ToInt32).ToString & ") by key.", 2, 0, False, genmTraceLineColor.ErrorColorDark, True, False)
                            End If
                            ' If removal by key fails, the same item would be picked up again on
                            ' the next pass. Recovery removes index 1, or the whole queue if that
                            ' does not clear the item.
                            AttemptQueueRecovery(hwndNewWindow)
                        Else
                            'SUCCESS -> Removed the triggered window from collection by key
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    If mobjDiagnostics.LogEmulatorDetection Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "SUCCESSFULLY removed Window Handle (" & Hex(hwndNewWindow.ToInt32).ToString & ") from queue.", 2, 0, False, genmTraceLineColor.DefaultColor, True, False)
                                    End If
                                End If
                            End If
                        End If
                    Else
                        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objNewWindow = mobjNewWindows.Item(1) -> objNewWindow is NOTHING!", 2, 0, True, genmTraceLineColor.ErrorColorDark, True, False)
                        End If
                        ' A Nothing entry has no handle, so zero is passed. With zero, recovery's
                        ' comparison only matches a later entry whose handle is also zero.
                        hwndNewWindow = IntPtr.Zero
                        AttemptQueueRecovery(hwndNewWindow)
                    End If  'If Not objNewWindow Is Nothing Then
                End If
            Loop
        Catch objException As System.Exception
            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                         "Error = '" & objException.ToString & "'", 2, 0, False, genmTraceLineColor.ErrorColor, True, False)
            End If
            ' The window being handled is taken off the queue, so the worker does not stop on it again.
            mobjNewWindows.Remove(hwndNewWindow.ToInt32.ToString)
        Finally
            objNewWindow = Nothing
            objPauseTimer = Nothing
        End Try

        Loop
    End Sub

    ''' <summary>
    ''' Recovery rules: with no collection or an empty queue, nothing is done. Otherwise the item at
    ''' index 1 is removed. The whole queue is cleared if that removal errors, if the new item at
    ''' index 1 cannot be read or is Nothing, or if it still holds hwndCurrentWindow. Example: queue
    ''' [A, B] after key removal of A failed. RemoveAt(1) leaves [B], B is not A, so B is kept. If
    ''' index 1 still held A, the queue would be cleared.
    ''' </summary>
    Private Sub AttemptQueueRecovery(ByVal hwndCurrentWindow As System.IntPtr)
        Dim objTempWindow As CNewWindow = Nothing
        ' Collects every reason to fall back to a full clear, so that Clear is attempted only
        ' once, at the end.
        Dim blnClearQueue As Boolean = False
        Dim lngErrNumber As Integer
        Dim strErrDescription As String
        On Error GoTo ErrorHandler
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.HighlightColorDark)
            End If
        End If
        If mobjNewWindows Is Nothing Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjNewWindows is Nothing! Abort and do nothing.", 3, 0, False, genmTraceLineColor.HighlightColorDark, True, False)
                End If
            End If
        Else
            If mobjNewWindows.Count = 0 Then
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjNewWindows.Count = 0! Abort and do nothing.", 3, 0, False, genmTraceLineColor.HighlightColorDark, True, False)
                    End If
                End If
            Else
                'REMOVE THE CURRENTLY PROBLEMATIC ITEM FROM THE COLLECTION IF IT IS THERE
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEF -> mobjNewWindows.RemoveAt(1) -> Queue Count=" & mobjNewWindows.Count, 3, 0, False, genmTraceLineColor.HighlightColorDark, True, False)
                    End If
                End If
                ' Switching to Resume Next lets Err.Number be inspected immediately after
                ' RemoveAt, instead of jumping to the general handler.
                On Error Resume Next
                mobjNewWindows.RemoveAt(1)
                If Err.Number > 0 Then
                    lngErrNumber = Err.Number
                    strErrDescription = Err.Description
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFT -> mobjNewWindows.RemoveAt(1) -> Err " & lngErrNumber & ": [" & strErrDescription & "]", 3, 0, True, genmTraceLineColor.ErrorColorDark, True, False)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Set -> blnClearQueue = True", 3, 0, False, genmTraceLineColor.HighlightColorDark, True, False)
                        End If
                    End If
                    blnClearQueue = True
                    ' Err.Clear resets the error before the next check. Otherwise a later
                    ' Err.Number test in this method would still see this error.
                    Err.Clear()
                Else
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFT -> mobjNewWindows.RemoveAt(1) -> Queue Count=" & mobjNewWindows.Count, 3, 0, False, genmTraceLineColor.HighlightColorDark, True, False)
                        End If
                    End If
                    ' An empty queue after the removal means the failing item is gone and nothing
                    ' else needs checking.
                    If mobjNewWindows.Count = 0 Then
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "SUCCESSFULLY removed problematic item from queue -> (mobjNewWindows.Count = 0)", 3, 0, False, genmTraceLineColor.HighlightColorDark, True, False)
                            End If
                        End If
                    Else
                        'OK so if something failed , re-examine the previously problematic item -> If it is still there, then try to just clear the entire queue
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEF -> objTempWindow = mobjNewWindows.Item(1)", 3, 0, False, genmTraceLineColor.HighlightColorDark, True, False)
                            End If
                        End If
                        ' Reading index 1 can fail on the shared collection, so the read is
                        ' guarded the same way as the removal.
                        On Error Resume Next
                        objTempWindow = mobjNewWindows.Item(1)
                        If Err.Number > 0 Then
                            lngErrNumber = Err.Number
                            strErrDescription = Err.Description
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFT -> objTempWindow = mobjNewWindows.Item(1) -> Err " & lngErrNumber & ": [" & strErrDescription & "]", 3, 0, True, genmTraceLineColor.ErrorColorDark, True, False)
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Set -> blnClearQueue = True", 3, 0, False, genmTraceLineColor.HighlightColorDark, True, False)
                                End If
                            End If
                            blnClearQueue = True
                            Err.Clear()
                        Else
                            If objTempWindow Is Nothing Then
                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFT -> objTempWindow = mobjNewWindows.Item(1) -> objTempWindow Is Nothing!", 3, 0, False, genmTraceLineColor.HighlightColorDark, True, False)
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Set -> blnClearQueue = True", 3, 0, False, genmTraceLineColor.HighlightColorDark, True, False)
                                    End If
                                End If
                                blnClearQueue = True
                                ' Err.Clear here only resets state; no error was raised on this
                                ' path.
                                Err.Clear()
                            Else
                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFT -> objTempWindow = mobjNewWindows.Item(1) -> [objTempWindow.NewWindowHandle=" & Hex(CType(objTempWindow.NewWindowHandle, IntPtr).ToInt32).ToString & "]", 3, 0, False, genmTraceLineColor.HighlightColorDark, True, False)
                                    End If
                                End If
                                ' Equal handles mean the removal at index 1 took some other entry
                                ' and the item that failed to leave the queue is still at the
                                ' front. Only clearing everything stops the worker from meeting it
                                ' again.
                                If objTempWindow.NewWindowHandle = hwndCurrentWindow Then
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "FAILED to remove 'stuck item' from queue -> [objTempWindow.NewWindowHandle=" & Hex(CType(objTempWindow.NewWindowHandle, IntPtr).ToInt32).ToString & "][hwndCurrentWindow=" & Hex(hwndCurrentWindow.ToInt32).ToString & "]", 3, 0, False, genmTraceLineColor.HighlightColorDark, True, False)
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "RAISE flag to clear the entire queue -> (blnClearQueue=True)", 3, 0, False, genmTraceLineColor.HighlightColorDark, True, False)
                                        End If
                                    End If
                                    blnClearQueue = True
                                Else
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "SUCCESSFULLY removed problematic item from queue -> [objTempWindow.NewWindowHandle=" & Hex(CType(objTempWindow.NewWindowHandle, IntPtr).ToInt32).ToString & "][hwndCurrentWindow=" & Hex(hwndCurrentWindow.ToInt32).ToString & "]", 3, 0, False, genmTraceLineColor.HighlightColorDark, True, False)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        End If

        ' The final clear and its tracing run under Resume Next, so an error in Clear is skipped
        ' rather than sent to the handler.
        On Error Resume Next
        If blnClearQueue Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.DefaultColor)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEF -> mobjNewWindows.Clear() -> Queue Count=" & mobjNewWindows.Count, 3, 0, False, genmTraceLineColor.HighlightColorDark, True, False)
                End If
            End If
            mobjNewWindows.Clear()
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFT -> mobjNewWindows.Clear() -> Queue Count=" & mobjNewWindows.Count, 3, 0, False, genmTraceLineColor.HighlightColorDark, True, False)
                    mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.DefaultColor)
                End If
            End If
        End If

        objTempWindow = Nothing

' Reached by falling through after the normal path. It writes the exit trace when tracing is on.
Exit_Sub:
        If mobjDiagnostics Is Nothing Then
            Exit Sub
        Else
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.HighlightColorDark)
            End If
            Exit Sub
        End If
' Traces the error number and description, then resumes at the statement after the one that
' failed, so recovery carries on with its remaining steps.
ErrorHandler:
        Dim lngErr As Integer
        Dim strErr As String

        lngErr = Err.Number
        strErr = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strErr, 3, genmTraceLineColor.ErrorColor)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Resolves a definition's relative HLLAPI path against the emulator's executable folder. Each
    ''' leading "*" moves up one parent folder, and each "*" must be followed by "\" for another "*"
    ''' to be recognised. Example: "C:\Prog\Emu\bin" with "*\*\hllapi" becomes "C:\Prog\Emu", then
    ''' "C:\Prog", and finally combines to "C:\Prog\hllapi". With "*hll", the loop moves up once and
    ''' stops at "hll".
    ''' </summary>
    Public Function DetermineHllapiFolder(ByVal strExeDirectory As String, ByVal strRelativeHLLAPIFilePath As String) As String
        Dim strHLLAPIDirectory As String = String.Empty
        On Error GoTo ErrorHandler
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.DefaultColor)
            End If
        End If
        strHLLAPIDirectory = strExeDirectory
        ' The length test guards Substring, so an empty or fully consumed relative path ends the
        ' loop without error.
        Do While strRelativeHLLAPIFilePath.Length > 0 AndAlso strRelativeHLLAPIFilePath.Substring(0, 1) = "*"
            strHLLAPIDirectory = FileIO.FileSystem.GetParentPath(strHLLAPIDirectory)
            strRelativeHLLAPIFilePath = strRelativeHLLAPIFilePath.Remove(0, 1)
            ' Removes the separator after a "*". If none follows, the loop stops, so a later "*"
            ' is kept as part of the path.
            If strRelativeHLLAPIFilePath.Length > 0 AndAlso strRelativeHLLAPIFilePath.Substring(0, 1) = "\" Then
                strRelativeHLLAPIFilePath = strRelativeHLLAPIFilePath.Remove(0, 1)
            Else
                Exit Do
            End If
        Loop
        ' If CombinePath or GetParentPath raises an error, the handler resumes at the next
        ' statement. The function then returns whatever folder had been built so far.
        strHLLAPIDirectory = FileIO.FileSystem.CombinePath(strHLLAPIDirectory, strRelativeHLLAPIFilePath)
        On Error Resume Next
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.DefaultColor)
            End If
        End If
        DetermineHllapiFolder = strHLLAPIDirectory
        Exit Function
ErrorHandler:
        Dim lngErr As Integer
        Dim strErr As String

        lngErr = Err.Number
        strErr = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strErr, 0, genmTraceLineColor.ErrorColor)
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Tests each definition in EmulatorDefs in turn, and the first definition that passes every
    ''' enabled check wins. The checks run in this order: window class name (after normalisation),
    ''' no child windows, the immediate parent's class name, and the executable of the top-level
    ''' ancestor, which is polled for up to five seconds. The outputs are set only on a match, so
    ''' callers must read them only when True is returned.
    ''' </summary>
    Public Function IsHllapiEmulator(ByVal hwndTarget As System.IntPtr, Optional ByRef objMatchingEmulatorDef As CEmulatorDef = Nothing, Optional ByRef strMatchingEmulatorExeDirectory As String = "", Optional ByRef strMatchingEmulatorHllapiDirectory As String = "") As Boolean
        Dim strEmulatorExeFileName As String = String.Empty
        Dim strEmulatorExeFileDirectory As String = String.Empty
        Dim strWndClassName As String = String.Empty
        Dim hwndWndClassContainer As System.IntPtr = IntPtr.Zero
        Dim strContainerClassName As String = String.Empty
        Dim blnSuccess As Boolean = False
        Dim blnMatchRequired As Boolean = False
        Dim blnContainerClassNameMatchRequired As Boolean = False
        Dim hwndNextChildSibling As IntPtr = IntPtr.Zero
        Dim hwndTopParent As IntPtr = IntPtr.Zero
        Dim hwndTargetParent As System.IntPtr = IntPtr.Zero
        Dim objElapsedTimer As FTTimer.CHighPerformanceTimer = Nothing
        Dim objPauseTimer As FTTimer.CHighPerformanceTimer = Nothing
        ' A Static local is kept per instance across calls. It marks that a check is in progress,
        ' so a call made while another is running returns False without examining anything.
        Static blnEnteredAlready As Boolean
        Dim blnExeInfoFound As Boolean = False

        On Error GoTo ErrorHandler
        ' Set before any check so that every early exit, error path or unmatched loop returns
        ' False.
        IsHllapiEmulator = False

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> hwndTarget=" & Hex(hwndTarget.ToInt32), 3, 0, False, genmTraceLineColor.DefaultColor, True, False)
        End If

        ' Jumping to Exit_Function also runs its cleanup, including resetting the in-progress
        ' flag.
        If blnEnteredAlready = True Then GoTo Exit_Function
        blnEnteredAlready = True
        strWndClassName = mobjFTWin32.GetWndClassName(hwndTarget)

        Dim strDesiredWndClassName As String = ""
        ' When the helper reports a normalised form of the class name, that form is what the
        ' definitions are compared against.
        If mobjTarget_Helper.NormalizeClassName(strWndClassName, strDesiredWndClassName, False) Then
            strWndClassName = strDesiredWndClassName
        End If
        For Each objEmulatorDef As CEmulatorDef In mobjEmulatorDefs
            'Check to ensure that the window handle is still valid
            If Not mobjFTWin32.IsWindow(hwndTarget) Then GoTo Exit_Function

            ' Reset per definition so that a match from a previous definition cannot carry over
            ' into this one.
            blnMatchRequired = False

            If objEmulatorDef.VerifyDisplayClassName Then
                Select Case objEmulatorDef.DisplayClassNameMatchType
                    Case genmClassNameMatchType.StartsWith
                        ' Both sides are trimmed and upper-cased, so the comparison ignores case
                        ' and surrounding spaces. Example: class "ABC123" matches a StartsWith
                        ' definition of " abc".
                        If strWndClassName.Trim.ToUpper.StartsWith(objEmulatorDef.DisplayClassName.Trim.ToUpper) Then blnMatchRequired = True
                    ' Any match type other than StartsWith is treated as an exact comparison.
                    Case Else
                        If strWndClassName.Trim.ToUpper = objEmulatorDef.DisplayClassName.Trim.ToUpper Then blnMatchRequired = True
                End Select
                If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                    If blnMatchRequired Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Target class name ('" & strWndClassName & "') MATCHES -> objEmulatorDef.DisplayClassName='" & objEmulatorDef.DisplayClassName & "'", 4, 0, False, genmTraceLineColor.DefaultColor, True, False)
                    End If
                End If

            Else
                'Skip the Display Class Name verification
                blnMatchRequired = True
            End If

            If blnMatchRequired Then
                'Check to see whether or not the target window has any child windows 
                hwndNextChildSibling = GetWindow(hwndTarget, GW_CHILD)

                If hwndNextChildSibling = IntPtr.Zero Then
                    blnContainerClassNameMatchRequired = False

                    ' The container is the window's immediate parent. Its class name is compared
                    ' against the definition's container class.
                    hwndWndClassContainer = mobjFTWin32.MyGetParent(hwndTarget)
                    strContainerClassName = mobjFTWin32.GetWndClassName(hwndWndClassContainer).Trim

                    If objEmulatorDef.VerifyContainerClassName Then
                        'Verify the Container Class Name
                        Select Case objEmulatorDef.ContainerClassNameMatchType
                            Case genmClassNameMatchType.StartsWith
                                If strContainerClassName.Trim.ToUpper.StartsWith(objEmulatorDef.ContainerClassName.Trim.ToUpper) Then blnContainerClassNameMatchRequired = True
                            Case Else
                                If strContainerClassName.Trim.ToUpper = objEmulatorDef.ContainerClassName.Trim.ToUpper Then blnContainerClassNameMatchRequired = True
                        End Select
                        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                            If blnContainerClassNameMatchRequired Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Container class name ('" & strContainerClassName & "') MATCHES -> objEmulatorDef.ContainerClassName='" & objEmulatorDef.ContainerClassName & "'", 4, 0, False, genmTraceLineColor.DefaultColor, True, False)
                            End If
                        End If
                    Else
                        'Skip the Container Class Name verification
                        blnContainerClassNameMatchRequired = True
                    End If

                    If blnContainerClassNameMatchRequired Then
                        hwndTargetParent = hwndTarget
                        ' Walks up the parent chain until a parent lookup returns zero.
                        ' hwndTopParent then holds the last non-zero window, which is the
                        ' top-level ancestor used for the executable lookup.
                        Do While hwndTargetParent <> IntPtr.Zero
                            hwndTopParent = hwndTargetParent
                            hwndTargetParent = mobjFTWin32.MyGetParent(hwndTopParent)
                        Loop
                        blnSuccess = False
                        ' Both timers are created per definition that reaches this point, and are
                        ' released at Exit_Function.
                        objElapsedTimer = New FTTimer.CHighPerformanceTimer
                        objPauseTimer = New FTTimer.CHighPerformanceTimer
                        objElapsedTimer.StartTimer()

                        'While we're looking for the Exe, check to be sure the window hasn't been Destroyed
                        '   -> If so, then skip it because we don't care about it anymore
                        Do While objElapsedTimer.CalculateElapsedTime(False, "") < 5000
                            ' The executable information is looked up from the top-level ancestor,
                            ' not from the target window itself.
                            blnExeInfoFound = mobjFTWin32.GetExeInfoFromHwnd(hwndTopParent, strEmulatorExeFileDirectory, strEmulatorExeFileName, "", "", "", False)
                            If Not blnExeInfoFound Then
                                If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjWin32Helper.GetExeInfoFromHwnd(hwndTopParent=" & Hex(hwndTopParent.ToInt32) & ", strExeFileName='" & strEmulatorExeFileName & "', strExeDirectory='" & strEmulatorExeFileDirectory & "') -> Returned FALSE", 4, 0, False, genmTraceLineColor.DefaultApplicationColor, True, False)
                                End If
                                objPauseTimer.Pause(10, 0)
                            Else
                                If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjWin32Helper.GetExeInfoFromHwnd(hwndTopParent=" & Hex(hwndTopParent.ToInt32) & ", strExeFileName='" & strEmulatorExeFileName & "', strExeDirectory='" & strEmulatorExeFileDirectory & "') -> Returned TRUE", 4, 0, False, genmTraceLineColor.InformationColor, True, False)
                                End If
                                Exit Do
                            End If
                        Loop

                        If objEmulatorDef.VerifyExeFileName Then
                            ' Trimmed and case-insensitive, like the class-name checks. A match on
                            ' either ExeFileName or a non-empty AlternateExeFileName sets success.
                            If strEmulatorExeFileName.Trim.ToUpper = objEmulatorDef.ExeFileName.Trim.ToUpper Then blnSuccess = True

                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                                If blnSuccess Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Exe file name ('" & strEmulatorExeFileName & "') MATCHES -> objEmulatorDef.ExeFileName='" & objEmulatorDef.ExeFileName & "'", 4, 0, False, genmTraceLineColor.DefaultColor, True, False)
                                End If
                            End If
                            ' An empty AlternateExeFileName is skipped, so it cannot match an
                            ' empty executable name.
                            If objEmulatorDef.AlternateExeFileName <> "" Then
                                If strEmulatorExeFileName.Trim.ToUpper = objEmulatorDef.AlternateExeFileName.Trim.ToUpper Then blnSuccess = True

                                If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                                    If blnSuccess Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Exe file name ('" & strEmulatorExeFileName & "') MATCHES -> objEmulatorDef.AlternateExeFileName='" & objEmulatorDef.AlternateExeFileName & "'", 4, 0, False, genmTraceLineColor.DefaultColor, True, False)
                                    End If
                                End If
                            End If
                        Else
                            'Skip the exe validation
                            blnSuccess = True
                        End If

                        If blnSuccess Then
                            ' At this point all three checks for this definition have passed:
                            ' display class, container class and executable.
                            If blnSuccess And blnMatchRequired And blnContainerClassNameMatchRequired Then
                                objMatchingEmulatorDef = objEmulatorDef
                                strMatchingEmulatorExeDirectory = strEmulatorExeFileDirectory
                                ' The HLLAPI folder comes from the executable folder found above
                                ' combined with this definition's relative path, using
                                ' DetermineHllapiFolder's "*" rule.
                                strMatchingEmulatorHllapiDirectory = DetermineHllapiFolder(strEmulatorExeFileDirectory, objMatchingEmulatorDef.RelativeHLLAPIFilePath)
                                If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Window Handle (" & Hex(hwndTarget.ToInt32) & ") MATCHES a Supported Emulator! -> Return TRUE", 4, 0, False, genmTraceLineColor.DefaultApplicationColorDark, True, False)
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Return MATCHING CEmulatorDef -> EmulatorName='" & objEmulatorDef.EmulatorName & "' -> objEmulatorDef.EmulatorType=" & objEmulatorDef.EmulatorType.ToString, 4, 0, False, genmTraceLineColor.DefaultApplicationColorDark, True, False)
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Return -> strMatchingEmulatorExeDirectory = '" & strMatchingEmulatorExeDirectory & "'", 4, 0, False, genmTraceLineColor.DefaultApplicationColorDark, True, False)
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Return -> strMatchingEmulatorHllapiDirectory = '" & strMatchingEmulatorHllapiDirectory & "'", 4, 0, False, genmTraceLineColor.DefaultApplicationColorDark, True, False)
                                End If
                                IsHllapiEmulator = True
                                ' Stops at the first matching definition, so the order of
                                ' definitions in EmulatorDefs decides which one wins.
                                Exit For
                            End If
                        Else
                            'Just Skip
                        End If
                    Else
                        'Just Skip
                    End If
                Else
                    'Just Skip
                End If
            Else
                'Just Skip
            End If
        Next
        On Error Resume Next

' Reached by the early GoTo jumps and after the loop. It releases the timers, writes the exit
' trace, and clears the in-progress flag.
Exit_Function:
        On Error Resume Next
        objElapsedTimer = Nothing
        objPauseTimer = Nothing
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogEmulatorDetection Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Exiting Function -> Return = " & IsHllapiEmulator, 3, 0, False, genmTraceLineColor.DefaultColor, True, False)
        End If
        ' Clearing the flag here lets the next call run its checks.
        blnEnteredAlready = False
        Exit Function
' Traces the error and resumes at the next statement, so a failing check for one definition
' continues through the method instead of leaving it.
ErrorHandler:
        Dim lngErr As Integer
        Dim strErr As String

        lngErr = Err.Number
        strErr = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErr, strErr, 3, genmTraceLineColor.ErrorColor)
        End If
        Resume Next
    End Function


#End Region

End Class
