' Queues window handles and examines them one at a time on a background worker thread. It raises
' DetectedNewWindow when a window matches a button of the loaded script project's integration
' package and the window's executable passes the package's file-name and description check.
' AddWindowHandle is the producer: it stores each handle once, keyed by its decimal value, and
' pulses a shared lock object when the worker has flagged that it is waiting. The worker takes the
' entry at index 1, tries the package buttons in order, then removes the entry by key, falling
' back to AttemptQueueRecovery if that fails. Setting ProcessWindowHandles to False cuts the
' current window short and empties the queue. Only the constructor that takes diagnostics and a
' project creates the lock object and starts the worker.
Imports System.Threading

''' <summary>
''' ComClass exposes the public members and the DetectedNewWindow event to COM clients.
''' </summary>
<ComClass()> _
Public Class CNewWindowQueueThread

    ''' <summary>
    ''' Trace sink shared with the helpers. It may be Nothing, so the trace calls in this class are
    ''' guarded by a check for Nothing and for IsTraceOn.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag
    ''' <summary>
    ''' Worker thread running ProcessNewWindowHandles. It is set by the constructor with parameters
    ''' or through ThreadQueue.
    ''' </summary>
    Private mobjThread As Thread
    ''' <summary>
    ''' Pending windows keyed by the handle's ToInt32 value written as a decimal string. Both
    ''' threads use it: AddWindowHandle adds entries, and the worker reads index 1 as the head,
    ''' removes entries by key and clears the whole collection.
    ''' </summary>
    Private mobjNewWindows As CNewWindows
    ''' <summary>
    ''' Monitor target for the worker's Wait and AddWindowHandle's Pulse. It stays Nothing when the
    ''' parameterless constructor is used.
    ''' </summary>
    Private mobjLockObject As Object
    ''' <summary>
    ''' Project whose IntegrationPackage.PackageButtons the worker walks for each queued window. It
    ''' is read afresh for every window, so a replacement takes effect on the next window processed.
    ''' </summary>
    Private mobjScriptProject As FTScriptProject.CScriptProject

    Private mobjFTWin32 As FTWin32.CWin32Helper
    Private mobjPackageHelper As FTScriptProject.CPackage_Helper

    ''' <summary>
    ''' Halt flag that the worker polls between the steps of a window's processing. While it is
    ''' False, each window the worker picks up ends its button loop at once, and the whole queue is
    ''' cleared.
    ''' </summary>
    Private mblnProcessWindowHandles As Boolean
    ''' <summary>
    ''' True only while the worker is inside its wait section under the lock. AddWindowHandle pulses
    ''' the lock only when it reads True here.
    ''' </summary>
    Private mblnWorkerEnteredWaitState As Boolean

    ''' <summary>
    ''' Raised on the worker thread, so handlers do not run on the caller's thread. It passes the
    ''' queued handle, not the top-level window used for the exe check, together with the first
    ''' button that passed both checks. The button is ByRef, but the worker does not read its
    ''' variable again after raising the event.
    ''' </summary>
    Public Event DetectedNewWindow(ByVal hwndNewAppWindow As IntPtr, ByRef objPkgBtn As FTScriptProject.CPackage_Button)

    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(ByVal value As EvlaRo.CDiag)
            ' The same diagnostics object is handed to the helpers and the queue, so all their
            ' trace output goes to one log. Both constructors create the queue.
            mobjDiagnostics = value
            mobjPackageHelper.Diagnostics = value
            mobjNewWindows.Diagnostics = value
            mobjFTWin32.Diagnostics = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this to False stops the worker's current window and makes it clear the queue. Within
    ''' this class, only the constructors set it to True, so a caller must set it back to resume
    ''' matching.
    ''' </summary>
    Public Property ProcessWindowHandles() As Boolean
        Get
            Return mblnProcessWindowHandles
        End Get
        Set(ByVal value As Boolean)
            mblnProcessWindowHandles = value
        End Set
    End Property

    ''' <summary>
    ''' The worker uses this for each window without a Nothing check. An exception raised there is
    ''' caught by the worker loop, which removes that window and carries on.
    ''' </summary>
    Public Property ScriptProject() As FTScriptProject.CScriptProject
        Get
            Return mobjScriptProject
        End Get
        Set(ByVal value As FTScriptProject.CScriptProject)
            mobjScriptProject = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this only replaces the stored reference; it does not start, stop or join any thread.
    ''' </summary>
    Public Property ThreadQueue() As Thread
        Get
            Return mobjThread
        End Get
        Set(ByVal value As Thread)
            mobjThread = value
        End Set
    End Property

    ''' <summary>
    ''' This constructor sets up only the helpers, the queue and the flags. The lock object and the
    ''' worker thread are created only by the constructor that takes diagnostics and a project.
    ''' </summary>
    Public Sub New()

        ' Any exception while building the helpers is swallowed, leaving the later fields Nothing.
        ' With this constructor no worker runs and mblnWorkerEnteredWaitState stays False, so
        ' AddWindowHandle only accumulates entries and never pulses.
        Try

            mobjFTWin32 = New FTWin32.CWin32Helper
            mobjPackageHelper = New FTScriptProject.CPackage_Helper
            mobjNewWindows = New CNewWindows

            mblnProcessWindowHandles = True
            mblnWorkerEnteredWaitState = False

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Stores the given diagnostics and project, hands the diagnostics to each helper, then starts
    ''' the worker. Exceptions are swallowed, so a failure partway leaves some fields Nothing and
    ''' possibly no running worker.
    ''' </summary>
    Public Sub New(ByRef objDiagnostics As EvlaRo.CDiag, _
                   ByRef objScriptProject As FTScriptProject.CScriptProject)

        Try

            ' The references are stored, not copied. ByRef would let this constructor reassign the
            ' caller's variables, which it does not do.
            mobjDiagnostics = objDiagnostics
            mobjScriptProject = objScriptProject

            mobjFTWin32 = New FTWin32.CWin32Helper
            mobjFTWin32.Diagnostics = objDiagnostics

            mobjPackageHelper = New FTScriptProject.CPackage_Helper
            mobjPackageHelper.Diagnostics = objDiagnostics

            mobjNewWindows = New CNewWindows
            mobjNewWindows.Diagnostics = objDiagnostics

            ' The lock object is created before the thread starts because the worker's first
            ' SyncLock uses it, and SyncLock on Nothing throws.
            mobjLockObject = New Object

            mblnProcessWindowHandles = True

            ' The worker starts at once and, finding the new queue empty, goes straight into its
            ' wait state. As a background thread it does not keep the process alive, and its loop
            ' has no exit condition.
            mobjThread = New Thread(AddressOf ProcessNewWindowHandles)
            mobjThread.IsBackground = True
            mobjThread.Start()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Producer side, callable from any thread. It enqueues a handle unless an entry with the same
    ''' key is already present, then wakes the worker if the worker has flagged that it is waiting.
    ''' Duplicates are only logged, and exceptions are logged and not passed to the caller.
    ''' </summary>
    Public Sub AddWindowHandle(ByVal hwndNewWindow As IntPtr)

        ' Nothing gives the enum's default value, which is passed as the trace color below.
        Dim enumTraceColor As GalvoTra.genmTraceLineColor = Nothing


        Dim objNewWindow As CNewWindow = Nothing

        Try

            'Check whether the window handle is already in the queue
            If mobjNewWindows.ItemExistsByKey(hwndNewWindow.ToInt32.ToString) = False Then

                'Instantiate a New CNewWindow object
                objNewWindow = New CNewWindow(mobjDiagnostics, hwndNewWindow)

                ' The key is the decimal form of the handle. A handle of &H1A2B gets the key
                ' "6699", the same key the worker later uses to remove it, while the traces show
                ' the hexadecimal "1A2B".
                mobjNewWindows.Add(objNewWindow, hwndNewWindow.ToInt32.ToString)

                If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Added NEW Window Handle (" & Hex(hwndNewWindow.ToInt32).ToString & ") to queue -> Queue count = " & mobjNewWindows.Count)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mblnProcessWindowHandles is (" & mblnProcessWindowHandles & ")")
                End If

                'Check to see if the worker thread is in wait state. If so, we need to pulse the lock object to unpause it
                If (mblnWorkerEnteredWaitState = True) Then

                    If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                        mobjDiagnostics.AddTraceDivider(">-", 2, 50)
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mblnWorkerEnteredWaitState = True -> mobjNewWindows.Count = " & mobjNewWindows.Count & " -> PULSE the Lock Object to UNPause it!", 2, , , enumTraceColor)
                        mobjDiagnostics.AddTraceDivider(">-", 2, 50)
                    End If

                    ' Monitor.Pulse has to be called while holding the lock, hence the SyncLock.
                    ' When the flag reads False the pulse is skipped, and the worker relies on its
                    ' own count check, which it repeats under the lock before waiting.
                    Try

                        SyncLock mobjLockObject
                            Monitor.Pulse(mobjLockObject)
                        End SyncLock

                    Catch ex As Exception

                        If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                            mobjDiagnostics.AddTraceDivider(">-", 2, 50, GalvoTra.genmTraceLineColor.Red)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error -> '" & ex.ToString & "' -> After trying to PULSE the Lock Object to UNPause it!", 2, , True, GalvoTra.genmTraceLineColor.Red)
                            mobjDiagnostics.AddTraceDivider(">-", 2, 50, GalvoTra.genmTraceLineColor.Red)
                        End If

                    End Try

                End If

            Else

                'The window is already in the queue

                If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Window Handle (" & Hex(hwndNewWindow.ToInt32).ToString & ") is ALREADY in the queue -> Queue count = " & mobjNewWindows.Count, 2, , , enumTraceColor)
                End If

            End If

        Catch ex As Exception

            If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & ex.ToString & "'")
            End If

        Finally

            ' Only the local reference is dropped; the queue keeps the object that was added.
            objNewWindow = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Empties the whole queue. On an error the handler logs it, and Resume Next continues at the
    ''' On Error Resume Next line, which then exits.
    ''' </summary>
    Private Sub Clear()

        On Error GoTo Catch_Error

        'Clear the queue of objects that were added since the deadlock occurred
        mobjNewWindows.Clear()

        On Error Resume Next
        Exit Sub

Catch_Error:

        Dim lngErrNo As Integer
        Dim strErrDesc As String

        lngErrNo = Err.Number
        strErrDesc = Err.Description
        ' Add the error to the trace log

        If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc, , GalvoTra.genmTraceLineColor.Red)
        End If

        ' Resumes at the statement after the failed Clear, which is the On Error Resume Next and
        ' Exit Sub, so an error here ends the method quietly after logging.
        Resume Next

    End Sub

    ''' <summary>
    ''' Called by the worker when removing the processed entry by key fails, or when the head entry
    ''' is Nothing. It removes index 1 by position, then inspects the new head. If the removal or
    ''' the read fails, if the new head is Nothing, or if the head still carries hwndCurrentWindow,
    ''' the whole queue is cleared so the worker cannot spin on the same entry. For a Nothing head
    ''' it is called with IntPtr.Zero.
    ''' </summary>
    Private Sub AttemptQueueRecovery(ByVal hwndCurrentWindow As IntPtr)

        Dim objTempWindow As CNewWindow = Nothing
        Dim blnClearQueue As Boolean = False

        On Error GoTo Catch_Error

        If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 3, GalvoTra.genmTraceLineColor.Blue)
        End If

        ' An absent or empty queue leaves nothing to recover, so blnClearQueue stays False and the
        ' method only traces its exit.
        If mobjNewWindows Is Nothing Then

            If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjNewWindows is Nothing! Abort and do nothing.", 3, , , GalvoTra.genmTraceLineColor.Blue)
            End If

        ElseIf mobjNewWindows.Count = 0 Then

            If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjNewWindows.Count = 0! Abort and do nothing.", 3, , , GalvoTra.genmTraceLineColor.Blue)
            End If

        Else
            'Try again to remove the problematic record, and if that fails then
            'set a flag to clear the entire queue '

            If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEF -> mobjNewWindows.RemoveAt(1) -> Queue Count=" & mobjNewWindows.Count, 3, , , GalvoTra.genmTraceLineColor.Blue)
            End If

            'Attempt to remove the item
            On Error Resume Next

            ' From here on, errors no longer jump to Catch_Error. Each risky call is followed by a
            ' check of Err.Number, and any failure turns into a full clear.
            mobjNewWindows.RemoveAt(1)

            If Err.Number > 0 Then

                Dim strErr As Integer = Err.Number
                Dim strDesc As String = Err.Description

                If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFT -> mobjNewWindows.RemoveAt(1) -> Err " & strErr & ": [" & strDesc & "]", 3, , True, GalvoTra.genmTraceLineColor.Yellow)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Set -> blnClearQueue = True", 3, , , GalvoTra.genmTraceLineColor.Blue)
                End If

                blnClearQueue = True
                Err.Clear()

            Else

                If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFT -> mobjNewWindows.RemoveAt(1) -> Queue Count=" & mobjNewWindows.Count, 3, , , GalvoTra.genmTraceLineColor.Blue)
                End If

                ' A count of 0 after the removal means the stuck head was the only entry, so there
                ' is nothing further to check.
                If mobjNewWindows.Count = 0 Then

                    If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SUCCESSFULLY removed problematic item from queue -> (mobjNewWindows.Count = 0)", 3, , , GalvoTra.genmTraceLineColor.Blue)
                    End If

                Else
                    'Attempt to get another item from the queue, and use it to get another window handle to try to remove

                    If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEF -> objTempWindow = mobjNewWindows.Item(1)", 3, , , GalvoTra.genmTraceLineColor.Blue)
                    End If

                    'Attempt to get the item
                    On Error Resume Next
                    ' Reading the new head shows whether the removal took the stuck entry off. For
                    ' a queue holding A (current) then B, a successful removal leaves B at index
                    ' 1, which differs from A, so B is kept. If A is still at index 1, the queue
                    ' is cleared.
                    objTempWindow = mobjNewWindows.Item(1)

                    If Err.Number > 0 Then

                        Dim strErr As Integer = Err.Number
                        Dim strDesc As String = Err.Description

                        If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFT -> objTempWindow = mobjNewWindows.Item(1) -> Err " & strErr & ": [" & strDesc & "]", 3, , True, GalvoTra.genmTraceLineColor.Yellow)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Set -> blnClearQueue = True", 3, , , GalvoTra.genmTraceLineColor.Blue)
                        End If

                        blnClearQueue = True
                        Err.Clear()

                    ElseIf objTempWindow Is Nothing Then

                        If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFT -> objTempWindow = mobjNewWindows.Item(1) -> objTempWindow Is Nothing!", 3, , , GalvoTra.genmTraceLineColor.Blue)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Set -> blnClearQueue = True", 3, , , GalvoTra.genmTraceLineColor.Blue)
                        End If

                        blnClearQueue = True
                        Err.Clear()

                    Else

                        If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFT -> objTempWindow = mobjNewWindows.Item(1) -> [objTempWindow.NewWindowHandle=" & Hex(objTempWindow.NewWindowHandle.ToInt32).ToString & "]", 3, , , GalvoTra.genmTraceLineColor.Blue)
                        End If

                        ' When hwndCurrentWindow is IntPtr.Zero, this is True only if the new head
                        ' itself holds a zero handle.
                        If objTempWindow.NewWindowHandle = hwndCurrentWindow Then

                            If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to remove 'stuck item' from queue -> [objTempWindow.NewWindowHandle=" & Hex(objTempWindow.NewWindowHandle.ToInt32).ToString & "][hwndCurrentWindow=" & Hex(hwndCurrentWindow.ToInt32).ToString & "]", 3, , , GalvoTra.genmTraceLineColor.Blue)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "RAISE flag to clear the entire queue -> (blnClearQueue=True)", 3, , , GalvoTra.genmTraceLineColor.Blue)
                            End If

                            blnClearQueue = True
                        Else

                            If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SUCCESSFULLY removed problematic item from queue -> [objTempWindow.NewWindowHandle=" & Hex(objTempWindow.NewWindowHandle.ToInt32).ToString & "][hwndCurrentWindow=" & Hex(hwndCurrentWindow.ToInt32).ToString & "]", 3, , , GalvoTra.genmTraceLineColor.Blue)
                            End If

                        End If

                    End If

                End If

            End If

        End If

        ' Keeps errors from the clear or its traces from jumping back to Catch_Error, so the
        ' method runs through to its exit trace.
        On Error Resume Next

        'Clear the queue, since we're unable to recover
        If blnClearQueue = True Then

            If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                mobjDiagnostics.AddTraceDivider("*")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEF -> mobjNewWindows.Clear() -> Queue Count=" & mobjNewWindows.Count, 3, , , GalvoTra.genmTraceLineColor.Blue)
            End If

            ' Drops every pending window, including windows queued after the stuck entry; those
            ' windows are not examined.
            mobjNewWindows.Clear()

            If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFT -> mobjNewWindows.Clear() -> Queue Count=" & mobjNewWindows.Count, 3, , , GalvoTra.genmTraceLineColor.Blue)
                mobjDiagnostics.AddTraceDivider("*")
            End If

        End If

        objTempWindow = Nothing

        If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 3, GalvoTra.genmTraceLineColor.Blue)
        End If

        Exit Sub

Catch_Error:

        Dim lngErrNo As Integer
        Dim strErrDesc As String

        lngErrNo = Err.Number
        strErrDesc = Err.Description
        ' Add the error to the trace log

        If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc, 3, GalvoTra.genmTraceLineColor.Red)
        End If

        ' Resumes at the statement after the one that failed, so an error before the inner On
        ' Error Resume Next still lets the method run on to the clear check and the exit.
        Resume Next

    End Sub


    ''' <summary>
    ''' Worker body, run on mobjThread. Each pass waits on the lock while the queue is empty;
    ''' otherwise it takes the entry at index 1 and tries the package buttons in order. The first
    ''' button that matches the window and passes the executable check gets DetectedNewWindow raised
    ''' for it. The entry is then removed, or the queue is cleared when halted. Entries are handled
    ''' one at a time in queue order, and a handle that matches no button is simply removed.
    ''' </summary>
    Private Sub ProcessNewWindowHandles()

        Dim objNewAppWindow As CNewWindow = Nothing
        Dim objPkgBtn As FTScriptProject.CPackage_Button = Nothing
        Dim hwndCurrentWindow As IntPtr = Nothing
        Dim hwndCandidateAppWindow As IntPtr = Nothing
        Dim strCandidateExeDirectory As String = String.Empty
        Dim strCandidateExeFileName As String = String.Empty
        Dim strCandidateExeFileDescription As String = String.Empty
        Dim strCandidateExeFileVersion As String = String.Empty
        Dim strExceptionError As String = String.Empty
        Dim blnIsMatch As Boolean = False

        ' This outer loop restarts the While after any exception caught below, so a failure on one
        ' window does not end the thread.
        Do

        Try

            'Infinite worker thread loop
            While True

                'Use monitor to put the thread into wait state
                If mobjNewWindows.Count = 0 Then

                    If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                        mobjDiagnostics.AddTraceItem(Nothing, "<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-", 1)
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Queue is EMPTY -> Enter Wait state", 1)
                        mobjDiagnostics.AddTraceItem(Nothing, "<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-<-", 1)
                    End If

                    ' The flag, the count re-check and Wait all happen under this lock, and
                    ' AddWindowHandle needs the same lock to pulse. So a pulse cannot land between
                    ' the re-check and the start of the wait.
                    SyncLock mobjLockObject

                        Try

                            'Set blnWorkerEnteredWaitState to true which will signal the
                            ' AddWindowHandle() method to resume this thread
                            mblnWorkerEnteredWaitState = True

                            ' Monitor.Wait releases the lock while it sleeps, which is what lets
                            ' AddWindowHandle enter its SyncLock and pulse. With no timeout it
                            ' returns only after a pulse, once the lock is taken back, so in
                            ' practice it returns True. The queue is checked again after the flag
                            ' is set, so a window added before that is not left waiting.
                            If mobjNewWindows.Count = 0 AndAlso Monitor.Wait(mobjLockObject) Then

                                mblnWorkerEnteredWaitState = False

                                If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                    mobjDiagnostics.AddTraceDivider("+>", 2, 50)
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjNewWindows.Count = " & mobjNewWindows.Count & " -> WAITING Thread has been PULSED .. continue processing", 2)
                                    mobjDiagnostics.AddTraceDivider("+>", 2, 50)
                                End If

                            End If

                            ' Whether or not Wait ran, control returns to the top of the loop to
                            ' read the count again. On the way out, the Finally resets the flag
                            ' and the lock is released.
                            Continue While

                        Finally

                            mblnWorkerEnteredWaitState = False

                        End Try

                    End SyncLock

                End If

                If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Queue is NOT empty -> Queue Count=" & mobjNewWindows.Count & " -> Process FIRST Window Handle in the queue", 1)
                End If

                ' Index 1 is the oldest entry still queued. It stays in the queue during
                ' processing, so AddWindowHandle rejects the same handle as a duplicate until the
                ' entry is removed.
                objNewAppWindow = mobjNewWindows.Item(1)

                If Not objNewAppWindow Is Nothing Then

                    ' The handle is kept here because the removal after the loop and the exception
                    ' handler both rebuild the entry's key from it.
                    hwndCurrentWindow = objNewAppWindow.NewWindowHandle

                    If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Trigger processing of Window Handle (" & Hex(hwndCurrentWindow.ToInt32).ToString & ")", 1)
                    End If

                    'Loop thru buttons in the ProjectPackage for the currently loaded client integration solution
                    For Each objPkgBtn In mobjScriptProject.IntegrationPackage.PackageButtons

                        ' The halt flag is polled before each costly step, so setting
                        ' ProcessWindowHandles to False cuts the current window short. Each such
                        ' Exit For leads to the check after the loop, which clears the queue while
                        ' the flag is still False.
                        If mblnProcessWindowHandles = False Then
                            If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mblnProcessWindowHandles = False -> Thread Worker has been HALTED -> Stop processing Window Handle (" & Hex(hwndCurrentWindow.ToInt32).ToString & ")", 1)
                            End If
                            Exit For
                        End If

                        'Validate if the first "AppInfo" object for this button is a match to the new app window
                        blnIsMatch = mobjPackageHelper.IsTargetWindow_PackageBtn(hwndCurrentWindow, objPkgBtn.TargetAppInfo)

                        ' A failed strict match is retried only for buttons whose target info
                        ' contains an Afx class name. For any other button, blnIsMatch stays False
                        ' and the loop moves on to the next button.
                        If blnIsMatch = False Then

                            If mblnProcessWindowHandles = False Then
                                If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mblnProcessWindowHandles = False -> Thread Worker has been HALTED -> Stop processing Window Handle (" & Hex(hwndCurrentWindow.ToInt32).ToString & ")", 1)
                                End If
                                Exit For
                            End If

                            ' The retry uses the same helper with a looser class-name comparison;
                            ' it is reached only after the strict call above returned False.
                            If objPkgBtn.TargetAppInfo.ContainsAfxClassName = True Then

                                If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "ContainsAfxClassName() = True -> Call IsTargetWindow_PackageBtn() and loosen requirement for Afx ClassName match", 1)
                                End If

                                'Call the same function, and compare the hwndCurrentAppWindow, but this time 
                                ' allow a partial match on the Class Name for the Afx class names
                                If mblnProcessWindowHandles = False Then
                                    If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mblnProcessWindowHandles = False -> Thread Worker has been HALTED -> Stop processing Window Handle (" & Hex(hwndCurrentWindow.ToInt32).ToString & ")", 1)
                                    End If
                                    Exit For
                                End If

                                ' The fourth argument True relaxes the class-name comparison; the
                                ' second optional argument is left at its default.
                                blnIsMatch = mobjPackageHelper.IsTargetWindow_PackageBtn(hwndCurrentWindow, objPkgBtn.TargetAppInfo, , True)

                            End If

                        End If

                        If mblnProcessWindowHandles = False Then
                            If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mblnProcessWindowHandles = False -> Thread Worker has been HALTED -> Stop processing Window Handle (" & Hex(hwndCurrentWindow.ToInt32).ToString & ")", 1)
                            End If
                            Exit For
                        End If

                        ' A window match alone does not raise the event. The executable behind the
                        ' window must also pass WindowMatchesTargetExe.
                        If blnIsMatch = True Then

                            If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Found Candidate Window (" & Hex(hwndCurrentWindow.ToInt32) & ") that MATCHES a FoxtrotX Button -> Verify that the App Exe has the SAME FileName and FileDescription", 1)
                            End If

                            'Get the Top app window, in case we were handed a child window in this procedure
                            hwndCandidateAppWindow = mobjFTWin32.GetTopAppWindow(hwndCurrentWindow)

                            If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Call to mobjFTWin32.GetTopAppWindow(" & Hex(hwndCurrentWindow.ToInt32) & ") Returned -> " & Hex(hwndCandidateAppWindow.ToInt32), 1)
                            End If

                            ' New timers are created for each matched button. objHPT2 measures the
                            ' total time spent retrying, and objHPT supplies the pause between
                            ' tries.
                            Dim objHPT As New FTTimer.CHighPerformanceTimer
                            Dim objHPT2 As New FTTimer.CHighPerformanceTimer
                            Dim blnProcessIdOK As Boolean = False

                            objHPT2.StartTimer()

                            ' Retries GetExeInfoFromHwnd until it succeeds or the elapsed time
                            ' passes 10000, pausing 15 between tries. A timeout leaves
                            ' blnProcessIdOK False, and the For Each carries on with the next
                            ' button.
                            Do

                                If mblnProcessWindowHandles = False Then
                                    If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mblnProcessWindowHandles = False -> Thread Worker has been HALTED -> Stop processing Window Handle (" & Hex(hwndCurrentWindow.ToInt32).ToString & ")", 1)
                                    End If
                                    ' Exit For leaves both this Do loop and the enclosing For
                                    ' Each.
                                    Exit For
                                End If

                                ' The exe directory, file name, description, version and error
                                ' text come back through ByRef arguments. Only the file name and
                                ' the description are used for matching.
                                blnProcessIdOK = mobjFTWin32.GetExeInfoFromHwnd(hwndCandidateAppWindow, strCandidateExeDirectory, _
                                                                                strCandidateExeFileName, strCandidateExeFileDescription, _
                                                                                strCandidateExeFileVersion, strExceptionError)

                                If (blnProcessIdOK = False) Then

                                    If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Call to mobjFTWin32.GetExeInfoFromHwnd(" & Hex(hwndCandidateAppWindow.ToInt32) & ") Returned False -> Try Again", 1)
                                    End If


                                    ' The limit is measured from the start of this button's
                                    ' retries, not from the start of the window's processing.
                                    If (objHPT2.CalculateElapsedTime > 10000) Then

                                        If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Reached FULL TIMEOUT -> STOP Trying to get Process Exe Info for Window (" & Hex(hwndCandidateAppWindow.ToInt32) & ")", 1)
                                        End If

                                        Exit Do

                                    End If

                                    'Wait before trying again
                                    objHPT.Pause(15)

                                Else

                                    If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Call to mobjFTWin32.GetExeInfoFromHwnd(" & Hex(hwndCandidateAppWindow.ToInt32) & ") Returned True -> Success!", 1)
                                    End If

                                End If

                            Loop Until blnProcessIdOK = True

                            If blnProcessIdOK = True Then

                                If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Call to mobjFTWin32.GetExeInfoFromHwnd(" & Hex(hwndCandidateAppWindow.ToInt32) & ") RETURNED -> True" & _
                                                            " -> strCandidateExeDirectory='" & strCandidateExeDirectory & "'" & _
                                                            " -> strCandidateExeFileNameExt='" & strCandidateExeFileName & "'" & _
                                                            " -> strCandidateExeFileDescription='" & strCandidateExeFileDescription & "'" & _
                                                            " -> strCandidateExeFileVersion='" & strCandidateExeFileVersion & "'" & _
                                                            " -> strExceptionError='" & strExceptionError & "'", 1)
                                End If

                                If mblnProcessWindowHandles = False Then
                                    If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mblnProcessWindowHandles = False -> Thread Worker has been HALTED -> Stop processing Window Handle (" & Hex(hwndCurrentWindow.ToInt32).ToString & ")", 1)
                                    End If
                                    Exit For
                                End If

                                'Validate the ExeFileName for the TargetPackageButton.AppInfo object
                                If (mobjPackageHelper.WindowMatchesTargetExe(strCandidateExeFileName, strCandidateExeFileDescription, objPkgBtn.TargetAppInfo) = True) Then

                                    If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Window (" & Hex(hwndCurrentWindow.ToInt32).ToString & ") MATCHES FoxtrotX Button -> Button Desc='" & objPkgBtn.ButtonDescription & "' -> CREATE NEW FoxtrotX Button for the Window!", 1)
                                    End If

                                    If mblnProcessWindowHandles = False Then
                                        If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mblnProcessWindowHandles = False -> Thread Worker has been HALTED -> Stop processing Window Handle (" & Hex(hwndCurrentWindow.ToInt32).ToString & ")", 1)
                                        End If
                                        Exit For
                                    End If

                                    'Raise event for the newly detected window
                                    RaiseEvent DetectedNewWindow(hwndCurrentWindow, objPkgBtn)

                                    ' The first button that passes both checks wins, and later
                                    ' buttons are not tried for this window.
                                    Exit For

                                End If

                            Else

                                If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjFTWin32.GetExeInfoFromHwnd(" & Hex(hwndCandidateAppWindow.ToInt32) & " -> Did NOT find the Process OR Failed to retrieve the Candidate Window's Exe Info", 1)
                                End If

                            End If

                        End If

                    Next

                    ' When halted, the whole queue is emptied rather than just this entry, so
                    ' windows queued in the meantime are discarded too.
                    If mblnProcessWindowHandles = False Then

                        If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                            mobjDiagnostics.AddTraceDivider("*")
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mblnProcessWindowHandles = False -> Thread Worker has been HALTED -> Stop processing Window Handle (" & Hex(hwndCurrentWindow.ToInt32).ToString & ") -> BEF -> mobjNewWindows.Clear() -> Queue Count=" & mobjNewWindows.Count, 1)
                        End If

                        mobjNewWindows.Clear()

                        If ((mobjDiagnostics IsNot Nothing)) Then
                            If (mobjDiagnostics.IsTraceOn) Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mblnProcessWindowHandles = False -> Thread Worker has been HALTED -> Stop processing Window Handle (" & Hex(hwndCurrentWindow.ToInt32).ToString & ") -> AFT -> mobjNewWindows.Clear() -> Queue Count=" & mobjNewWindows.Count, 1)
                                mobjDiagnostics.AddTraceDivider("*")
                            End If
                        End If

                    Else

                        If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "REMOVE Window Handle (" & Hex(hwndCurrentWindow.ToInt32).ToString & ") from queue")
                        End If

                        'Remove the processed window from the queue
                        If mobjNewWindows.Remove(hwndCurrentWindow.ToInt32.ToString) = False Then

                            ' A failed remove by key means the entry at index 1 was not taken off.
                            ' Without recovery, the worker would pick up the same entry again on
                            ' its next pass.
                            If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) AndAlso (mobjDiagnostics.LogHookedMsgs = True)) Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to REMOVE Window Handle (" & Hex(hwndCurrentWindow.ToInt32).ToString & ") by key.", 1, , False, GalvoTra.genmTraceLineColor.Yellow)
                            End If

                            'If we do not successfully remove the item from the queue, then we need to
                            ' try to recover the queue so we can continue processing hook msgs
                            AttemptQueueRecovery(hwndCurrentWindow)

                        Else

                            If ((mobjDiagnostics IsNot Nothing)) Then
                                If (mobjDiagnostics.IsTraceOn) Then
                                    If (mobjDiagnostics.LogHookedMsgs = True) Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SUCCESSFULLY removed Window Handle (" & Hex(hwndCurrentWindow.ToInt32).ToString & ") from queue.", 1)
                                    End If
                                End If
                            End If

                        End If

                    End If

                Else
                    'Log the error
                    If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) AndAlso (mobjDiagnostics.LogHookedMsgs = True)) Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objNewWindow = mobjNewWindows.Item(1) -> objNewWindow is NOTHING!", 1, , True, GalvoTra.genmTraceLineColor.Yellow)
                    End If

                    'Calling this function which will attempt to remove objects by index
                    ' If it cannot remove the currently processed item, then it will
                    ' clear the queue to allow us to recover
                    hwndCurrentWindow = IntPtr.Zero
                    ' A Nothing head has no handle to build a key from, so recovery removes it by
                    ' position instead.
                    AttemptQueueRecovery(hwndCurrentWindow)

                End If

            End While

        Catch ex As Exception

            ' An exception anywhere in the loop lands here, including a Nothing ScriptProject or
            ' an exception thrown by a DetectedNewWindow handler. The Finally then drops the
            ' locals, and the outer Do restarts the While.
            If ((mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn)) Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & ex.ToString & "'")
            End If

            ' The window being handled is taken off the queue, so the worker does not stop on it again.
            mobjNewWindows.Remove(hwndCurrentWindow.ToInt32.ToString)

        Finally

            ' Clears the locals before the next pass; the entry objects stay in the queue until
            ' they are removed.
            objNewAppWindow = Nothing
            objPkgBtn = Nothing

        End Try

        Loop

    End Sub

End Class
