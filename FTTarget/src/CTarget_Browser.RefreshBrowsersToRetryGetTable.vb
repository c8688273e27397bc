Option Strict Off
Option Explicit On

Imports EvlaRo
Imports FTBrowser
Imports GalvoTra
Imports FTSendInput
Imports MeltaRia
Imports CyleNo
Imports JalriRel
Imports FTScriptProject
Imports MiraRex
Imports FTCollection
Imports FTTimer
Imports FTWin32
Imports FenreBex


Partial Public Class CTarget_Browser

#Region " PRIVATE MEMBER VARIABLE DECLARATIONS "
    ' declare a diag variable
    ' create a class private variable to represent the BrowsersObject
#End Region

#Region " OBJECT-TYPED MEMBER VARIABLES  "

    ' class level variable declared that will contain the original element passed in when returning TextObjects

    ' the mobTimer variable will be of the type timer and will be used to
    ' retrieve ticks and measure elapsed time when pausing application


#End Region


    Public Sub RefreshBrowsers()

        On Error GoTo ErrorHandler


        ' Nothing to refresh without a browsers collection.
        If mobjBrowsers Is Nothing Then Exit Sub

        ' Stale browsers and documents are removed before new ones are added. Table collections
        ' are refreshed last, after the document collection has been brought up to date.
        With mobjBrowsers
            ' remove any objects from the browsers collection that are no longer available
            .RemoveStaleBrowserObjects()

            ' remove any document objects from the docs collection that are no longer available
            .RemoveStaleDocuments()

            ' add any new objects to the browsers collection
            .RefreshBrowserCollection()

            ' add any new document objects to the docs collection
            .RefreshDocCollection()

            .RefreshDocTableCollections()
        End With


        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("-", 0, 100, genmTraceLineColor.tlcBlack)
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Call -> GC.Collect")
                mobjDiagnostics.AddTraceDivider("-", 0, 100, genmTraceLineColor.tlcBlack)
            End If
        End If
        ' Collecting and then waiting for pending finalizers makes objects dropped by the stale
        ' removals finish finalizing before this returns. This includes wrappers around COM
        ' objects, which release them on finalization.
        Call GC.Collect()

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Bef Call -> GC.WaitForPendingFinalizers")
        End If
        Call GC.WaitForPendingFinalizers()

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Aft Call -> GC.WaitForPendingFinalizers")
        End If

        On Error Resume Next
        Exit Sub

ErrorHandler:
        Dim errNum As Integer = Err.Number
        Dim errDesc As String = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), errNum, errDesc)
        End If

        ' Resume Next lets a failing refresh step be traced while the remaining steps and the
        ' garbage collection still run.
        Resume Next

    End Sub

    ''' <summary>
    ''' When no element is passed, searches from mobjOrigIHTMLElem and, on a find, replaces
    ''' mobjIHTMLElem. When an element is passed, only the result is returned and member state is
    ''' unchanged. Returns Nothing when no parent anchor is found or the lookup fails.
    ''' </summary>
    Public Function ResolveParentElement(Optional ByVal objHTMLElem As mshtml.IHTMLElement = Nothing, Optional ByVal blnLogElemDetails As Boolean = True) As mshtml.IHTMLElement

        On Error GoTo ErrorHandler

        Dim objRtnElem As mshtml.IHTMLElement = Nothing
        Dim blnParentElemPassedIn As Boolean
        Dim objElemToFindParentElementFor As mshtml.IHTMLElement

        ' determine if an element was passed in
        If Not objHTMLElem Is Nothing Then
            blnParentElemPassedIn = True
            objElemToFindParentElementFor = objHTMLElem
        Else
            blnParentElemPassedIn = False
            objElemToFindParentElementFor = mobjOrigIHTMLElem
        End If

        objRtnElem = mobjTargetBrowserHelper.FindParentAnchorElem(objElemToFindParentElementFor, blnLogElemDetails)

        ' check to see if a new ielement was found
        If Not objRtnElem Is Nothing Then
            ' parent ielment not passed in so update the object variable
            If Not blnParentElemPassedIn Then
                mobjIHTMLElem = objRtnElem

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "FOUND Parent Anchor Element -> as mobjIHTMLElem")
                End If
            End If
        End If

        ' The result is assigned before the local is cleared below, so clearing objRtnElem does
        ' not affect what the caller gets.
        ResolveParentElement = objRtnElem

TidyUpAndExit:
        On Error Resume Next
        ' dereference the object variables
        objRtnElem = Nothing
        objElemToFindParentElementFor = Nothing
        Exit Function

ErrorHandler:
        Dim errNum As Integer = Err.Number
        Dim errDesc As String = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), errNum, errDesc)
        End If

        ' On error the function goes on to the next statement. If the lookup itself failed,
        ' objRtnElem is still Nothing and Nothing is returned.
        Resume Next

    End Function


#Region "RetryGetElement Function"


    ' 04/13/2022	(BR id=2394)	Modify Target Browser code to support Browser Timing Timeout "Retry Search"
    Public Function RetryGetElement(ByRef objAction As FTScriptProject.CAction, Optional ByVal blnWaitForTargetToAppear As Boolean = True) As mshtml.IHTMLElement

        On Error GoTo ErrorHandler

        Dim objRtnElem As mshtml.IHTMLElement = Nothing
        ' Captured at declaration so that an early jump to TidyUpAndExit restores the current
        ' cursor rather than leaving it unset.
        Dim objCursor As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
        Dim objHighPerformanceTimer As FTTimer.CHighPerformanceTimer = Nothing
        Dim dblStartSeconds As Double
        Dim dblElapsedMilliseconds As Double
        Dim intAttempt As Integer
        Dim strStatus As String
        Dim objMatchObject As JalriRel.CMatchObject = Nothing

        ' 04/13/2022	(BR id=2394)	Modify Target Browser code to support Browser Timing Timeout "Retry Search"
        Dim blnApplyBrowserTimingTimeout As Boolean
        Dim intTimeoutSecs As Integer

        RetryGetElement = Nothing


        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod())
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "IE Ver = " & mobjSessionSettings.IEVersion.ToString)
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "blnWaitForTargetToAppear = " & IIf(blnWaitForTargetToAppear, "True", "False"))
            End If
        End If

        ' Without an action there is nothing to search. The function returns Nothing after the
        ' usual cleanup.
        If objAction Is Nothing Then GoTo TidyUpAndExit

        ' 04/13/2022	(BR id=2394)	Modify Target Browser code to support Browser Timing Timeout "Retry Search"
        blnApplyBrowserTimingTimeout = False
        If objAction.ExtProp.PropertyExists("BROWSER_TIMING_TIMEOUT") Then
            If CBool(objAction.ExtProp.Value("BROWSER_TIMING_TIMEOUT")) Then
                blnApplyBrowserTimingTimeout = True
                If objAction.ExtProp.PropertyExists("BROWSER_TIMING_TIMEOUT_SECS") Then
                    ' intTimeoutSecs stays 0 when BROWSER_TIMING_TIMEOUT is missing or false. In
                    ' that case it is passed together with a False flag.
                    intTimeoutSecs = objAction.ExtProp.Value("BROWSER_TIMING_TIMEOUT_SECS")
                Else
                    ' default to 5 seconds
                    intTimeoutSecs = 5
                End If
            End If
        End If

        ' 04/13/2022	(BR id=2394)	Modify Target Browser code to support Browser Timing Timeout "Retry Search"
        objMatchObject = New JalriRel.CMatchObject
        ' One match object serves every attempt. Initialize is called before each search so state
        ' from the previous attempt does not carry over, and the object is disposed in cleanup.
        objMatchObject.Diagnostics = mobjDiagnostics

        ' set the cursor to an hour glass during processing
        objCursor = System.Windows.Forms.Cursor.Current
        ' The previous cursor is restored in TidyUpAndExit on every path, including early exit and
        ' errors.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' instantiate a high performance timer
        objHighPerformanceTimer = New FTTimer.CHighPerformanceTimer
        objHighPerformanceTimer.StartTimer()

        dblStartSeconds = 0
        dblElapsedMilliseconds = 0

        ' fire an event to wait until the browser returns busy = false before continuing
        For intAttempt = 1 To Integer.MaxValue

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "RETRY LOOP # " & intAttempt)
            End If

            ' 04/13/2022	(BR id=2394)	Modify Target Browser code to support Browser Timing Timeout "Retry Search"
            mobjRunSettings.RaiseEvent_WaitUntilBrowserIsReady(blnApplyBrowserTimingTimeout, intTimeoutSecs)

            ' 01/31/2020	(v10 SP1)	Update target code in steps to call FindTargetElement instead of GetFirstMatch to use the CTarget.FindTargetElement method when available

            ' 09/15/2020	(v10.4)	FIX: An error is thrown when action targets "Lotus Notes 2002" browser
            objMatchObject.Initialize()
            objRtnElem = FindTargetElement(objAction, objMatchObject)
            If Not objRtnElem Is Nothing Then
                RetryGetElement = objRtnElem
                ' 02/18/2022	(BR id=2372)	Target Logon Edit boxes are not found when bad URL is entered and encrypted logon is enabled
            ElseIf (objAction.CompareVersion(genmActionVersion.MajorVer, 11, 0, 0) And objAction.CompareVersion(genmActionVersion.MinorVer, 11, 0, 10)) Then
                If (objAction.ActionType = genmActionItem.actGetText AndAlso CBool(objAction.ExtProp.Value("ENCRYPTED"))) Or _
                    objAction.ActionType = genmActionItem.actSetText Or _
                    objAction.ActionType = genmActionItem.actVerify Then

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Action Version = " & objAction.Version & "." & objAction.VersionMinor & "." & objAction.VersionRevision & " -> Modified Version = " & objAction.ModifiedVersion() & "." & objAction.ModifiedVersionMinor() & "." & objAction.ModifiedVersionRevision() & " -> Retry FindTargetElement with -> genmFrameNameMethod.DocsOwnerFrameName")
                    End If

                    objMatchObject.Initialize()
                    objRtnElem = FindTargetElement(objAction, objMatchObject, genmFrameNameMethod.DocsOwnerFrameName)

                    ' The second search's result replaces the return value, including when it is
                    ' Nothing.
                    RetryGetElement = objRtnElem

                End If
            End If

            ' leave this early exec code here while we have timing code marked out in the gettextbox proc
            ' if this code is removed, the gettextbox procedures will not be marked out
            ' if user wants to wait until the target APPEARS (all actions with the except for the verify wait for disappear and versions prior to 11 with verify wait for disappear)
            If blnWaitForTargetToAppear And Not RetryGetElement Is Nothing Then
                ' 02/25/2022	(BR id=2380)	New tags support match object properties as pass-by-reference object variable
                ' ensure the browsers name is present on the element pointers collection of the passed in action
                UpdateActionWithElemsBrowserType(objAction, objRtnElem, objMatchObject)


                ' release the reference so that the html is released from memory)
                ' UPDATE:   do not set the referecnce to nothing here - causes the script to run intermittently 
                ' Found that without the exit for loop following, the script continues processing before the 
                ' document is completely loaded - causes the GetAttribute for style apperance to retrun (empty)
                ' which was true at the time of calling, BUT changes within milliseconds - putting the exit for loop
                ' back and removing the script object reference to nothing has cured the script's proper run.
                objRtnElem = Nothing

                ' exit the function as trget has been found
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Target Element FOUND (while waiting for it to be FOUND) -> STOP Search.")
                End If
                ' The return value is already set. Only the local reference is cleared before
                ' leaving the loop.
                Exit For

            ElseIf Not blnWaitForTargetToAppear And RetryGetElement Is Nothing Then
                ' if user wants to wait until the target DISAPPEARS (verify wait for disappear and versions prior to 11 with verify wait for disappear)
                ' and method does not find the target, false, store false in the method reference and exit

                ' exit the function as trget has disappeared
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Target Element NOT found (while waiting for it to DISAPPEAR) -> STOP Search.")
                End If
                ' In disappear mode a search that finds nothing ends the wait, and the function
                ' returns Nothing to mean the target is gone.
                Exit For

            Else
                ' target not found
                dblElapsedMilliseconds = objHighPerformanceTimer.CalculateElapsedTime(False)

                ' TIMING is read again on every attempt. With tmgIndefinite no case exits, so only
                ' a break or abort ends the loop.
                Select Case CType(objAction.ExtProp.Value("TIMING"), genmTiming)
                    Case genmTiming.tmgNoWait
                        ' exit the function as trget has not been found and no wait was requested
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                If blnWaitForTargetToAppear Then
                                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Target Element NOT Found (while waiting for it to be FOUND) -> No Wait (" & dblElapsedMilliseconds & " ms elapsed) -> STOP Search.")
                                Else
                                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Target Element FOUND (while waiting for it to DISAPPEAR) -> No Wait (" & dblElapsedMilliseconds & " ms elapsed) -> STOP Search.")
                                End If
                            End If
                        End If
                        ' leave the procedure
                        Exit For

                    Case genmTiming.tmgDefaultWait
                        ' Default wait is a fixed 3000 ms measured from the timer start, not from
                        ' the last attempt.
                        If dblElapsedMilliseconds >= 3000 Then
                            ' exit the function as trget has not been found and default wait was requested
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    If blnWaitForTargetToAppear Then
                                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Target Element NOT Found (while waiting for it to be FOUND) -> Default Wait (3 seconds) has EXPIRED (" & dblElapsedMilliseconds & " ms elapsed) -> STOP Search.")
                                    Else
                                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Target Element FOUND (while waiting for it to DISAPPEAR) -> Default Wait (3 seconds) has EXPIRED (" & dblElapsedMilliseconds & " ms elapsed) -> STOP Search.")
                                    End If
                                End If
                            End If
                            ' leave the procedure
                            Exit For
                        Else
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    If blnWaitForTargetToAppear Then
                                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Target Element NOT Found (while waiting for it to be FOUND) -> Default Wait (3 seconds) has NOT expired (" & dblElapsedMilliseconds & " ms elapsed) -> Retry Search.")
                                    Else
                                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Target Element FOUND (while waiting for it to DISAPPEAR) -> Default Wait (3 seconds) has NOT expired (" & dblElapsedMilliseconds & " ms elapsed) -> Retry Search.")
                                    End If
                                End If
                            End If
                        End If

                    Case genmTiming.tmgCustomWait
                        ' CUSTOMWAITTIME is in seconds and is scaled to milliseconds here, e.g.
                        ' 2.5 gives 2500 ms. This expiry exits without a trace line.
                        If dblElapsedMilliseconds >= (CType(objAction.ExtProp.Value("CUSTOMWAITTIME"), Double) * 1000) Then
                            ' exit the function as trget has not been found and custom wait time has been exceeded
                            ' leave the procedure
                            Exit For
                        Else
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    If blnWaitForTargetToAppear Then
                                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Target Element NOT Found (while waiting for it to be FOUND) -> Custom Wait (" & CStr(objAction.ExtProp.Value("CUSTOMWAITTIME")) & " seconds) has NOT expired (" & dblElapsedMilliseconds & " ms elapsed) -> Retry Search.")
                                    Else
                                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Target Element FOUND (while waiting for it to DISAPPEAR) -> Custom Wait (" & CStr(objAction.ExtProp.Value("CUSTOMWAITTIME")) & " seconds) has NOT expired (" & dblElapsedMilliseconds & " ms elapsed) -> Retry Search.")
                                    End If
                                End If
                            End If
                        End If

                    Case genmTiming.tmgIndefinite
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                If blnWaitForTargetToAppear Then
                                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Target Element NOT Found (while waiting for it to be FOUND) -> Wait Indefinitely (" & dblElapsedMilliseconds & " ms elapsed) -> Retry Search.")
                                Else
                                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Target Element FOUND (while waiting for it to DISAPPEAR) -> Wait Indefinitely (" & dblElapsedMilliseconds & " ms elapsed) -> Retry Search.")
                                End If
                            End If
                        End If
                End Select

                ' pause one tenth second
                mobjTimer.Pause(10, 0)

                ' The status prefix follows the search mode. The seconds text for the active
                ' timing rule is appended below.
                If blnWaitForTargetToAppear Then
                    strStatus = "Locating target:  "
                Else
                    strStatus = "Waiting for target to disappear:  "
                End If

                Select Case CType(objAction.ExtProp.Value("TIMING"), genmTiming)
                    Case genmTiming.tmgDefaultWait
                        ' DEFAULT WAIT (3 seconds)
                        ' update the status bar
                        Dim dblSecondsRemaining As Double = System.Math.Ceiling((3000 - dblElapsedMilliseconds) / 1000)
                        ' Ceiling keeps the count from showing 0 while time is left. Elapsed 1200
                        ' ms gives (3000 - 1200) / 1000 = 1.8, shown as "2 seconds". Elapsed 2001
                        ' ms gives 0.999, shown as "1 second".
                        strStatus = strStatus & dblSecondsRemaining & " second" & IIf(dblSecondsRemaining <> 1, "s", "") & " remaining"

                    Case genmTiming.tmgCustomWait
                        ' Same rounding as the default wait. A custom wait of 10 seconds with 4300
                        ' ms elapsed gives 5.7, shown as "6 seconds".
                        Dim dblSecondsRemaining As Double = System.Math.Ceiling(((CType(objAction.ExtProp.Value("CUSTOMWAITTIME"), Double) * 1000) - dblElapsedMilliseconds) / 1000)
                        strStatus = strStatus & dblSecondsRemaining & " second" & IIf(dblSecondsRemaining <> 1, "s", "") & " remaining"

                    Case genmTiming.tmgIndefinite
                        ' INDEFINITEE WAIT
                        dblStartSeconds = System.Math.Floor(dblElapsedMilliseconds / 1000)
                        If dblStartSeconds >= 1 Then
                            strStatus = strStatus & dblStartSeconds & " second" & IIf(dblStartSeconds <> 1, "s", "") & " elapsed"
                        Else
                            ' less than one second - dont display a "0"
                            strStatus = ""
                        End If
                End Select

                ' update the statusbar
                ' always call the update execution status custom event so that the host implementation 'log waitin g for target" message
                ' (e.g. FTRun waits for target at tmgCustomWait and logs the timing)
                mobjRunSettings.UpdateExecutionStatus(strStatus)

                ' 03/02/2019	(v9.2 Task 274)	Ensure FT checks for a user click of the break button from the timing action while it is executing - particularly with retry functionality
                System.Windows.Forms.Application.DoEvents()

                ' 06/15/2015	(v8 Stabilization - native chrome)	Modify all target browser code to check runstate for STOP/Abort flag
                If mobjRunSettings.BreakButtonClicked Or mobjRunSettings.RunState = genmRunState.rsAborted Then
                    ' 03/02/2019	(v9.2 Task 274)	Ensure FT checks for a user click of the break button from the timing action while it is executing - particularly with retry functionality
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            If mobjRunSettings.BreakButtonClicked Then
                                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "User ABORTED the current execution by clicking the BREAK button!")
                            ElseIf mobjRunSettings.RunState = genmRunState.rsAborted Then
                                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "User ABORTED the current execution by clicking the PAUSE button!")
                            Else
                                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "User ABORTED the current execution!")
                            End If
                        End If
                    End If
                    ' On break or abort the function returns whatever the last search set. That is
                    ' Nothing in appear mode, and the still-present element in disappear mode.
                    Exit For
                End If

            End If

        Next intAttempt


TidyUpAndExit:
        ' Reached on normal exit and after an early jump. It clears the status text, restores the
        ' cursor and disposes the match object, while the returned element is kept.
        On Error Resume Next
        ' reset the status to an invisible space
        mobjRunSettings.UpdateExecutionStatus("")
        ' reset the cursor back to its original value
        System.Windows.Forms.Cursor.Current = objCursor

        ' dereference the object variables
        objHighPerformanceTimer = Nothing
        objRtnElem = Nothing
        If Not objMatchObject Is Nothing Then
            objMatchObject.Dispose()
            objMatchObject = Nothing
        End If

        If mobjDiagnostics Is Nothing Then Exit Function
        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod())
        Exit Function

ErrorHandler:
        Dim errNum As Integer = Err.Number
        Dim errDesc As String = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), errNum, errDesc)
        End If

        ' Resume Next means an error does not end the search. It is traced, and execution carries
        ' on with the statement after the one that failed.
        Resume Next

    End Function

#End Region

#Region "RetryGetTable Function"


    ' 04/13/2022	(BR id=2394)	Modify Target Browser code to support Browser Timing Timeout "Retry Search"
    Public Function RetryGetTable(ByRef objAction As FTScriptProject.CAction, ByVal blnApplyRetryAttempts As Boolean, ByRef objTargetTable_MatchObj As JalriRel.CMatchObject) As FTScriptProject.CHTMLTable

        ' Searches for the target table with the same timing rules as RetryGetElement, but only
        ' waits when blnApplyRetryAttempts is True. Returns the table found, or Nothing when none
        ' is found in time, on break or abort, or when an argument is missing.
        On Error GoTo ErrorHandler

        Dim objCursor As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
        Dim objHighPerformanceTimer As FTTimer.CHighPerformanceTimer = Nothing
        Dim dblStartSeconds As Double
        Dim intAttempt As Integer
        Dim dblSecondsRemaining As Double = 0
        Dim dblTimeoutSecs As Double = 0
        Dim enmTiming As genmTiming

        ' 04/13/2022	(BR id=2394)	Modify Target Browser code to support Browser Timing Timeout "Retry Search"
        Dim blnApplyBrowserTimingTimeout As Boolean
        Dim intTimeoutSecs As Integer


        RetryGetTable = Nothing

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod())
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "IE Ver = " & mobjSessionSettings.IEVersion.ToString)
            End If
        End If

        If objAction Is Nothing Or objTargetTable_MatchObj Is Nothing Then GoTo TidyUpAndExit

        ' TIMING is read once here for the status bar text, while the loop reads it again on every
        ' attempt. dblTimeoutSecs stays 0 for no wait and indefinite wait.
        enmTiming = CType(objAction.ExtProp.Value("TIMING"), genmTiming)
        Select Case enmTiming
            Case genmTiming.tmgDefaultWait
                dblTimeoutSecs = 3
            Case genmTiming.tmgCustomWait
                dblTimeoutSecs = objAction.ExtProp.Value("CUSTOMWAITTIME")
        End Select

        ' 04/13/2022	(BR id=2394)	Modify Target Browser code to support Browser Timing Timeout "Retry Search"
        blnApplyBrowserTimingTimeout = False
        If objAction.ExtProp.PropertyExists("BROWSER_TIMING_TIMEOUT") Then
            If CBool(objAction.ExtProp.Value("BROWSER_TIMING_TIMEOUT")) Then
                blnApplyBrowserTimingTimeout = True
                If objAction.ExtProp.PropertyExists("BROWSER_TIMING_TIMEOUT_SECS") Then
                    intTimeoutSecs = objAction.ExtProp.Value("BROWSER_TIMING_TIMEOUT_SECS")
                Else
                    ' default to 5 seconds
                    intTimeoutSecs = 5
                End If
            End If
        End If

        ' set the cursor to an hour glass during processing
        objCursor = System.Windows.Forms.Cursor.Current
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' instantiate a high performance timer
        objHighPerformanceTimer = New FTTimer.CHighPerformanceTimer
        objHighPerformanceTimer.StartTimer()
        dblStartSeconds = 0

        For intAttempt = 1 To Integer.MaxValue

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "RETRY LOOP # " & intAttempt)
            End If

            ' 04/13/2022	(BR id=2394)	Modify Target Browser code to support Browser Timing Timeout "Retry Search"
            mobjRunSettings.RaiseEvent_WaitUntilBrowserIsReady(blnApplyBrowserTimingTimeout, intTimeoutSecs)

            ' The caller owns this match object. It is reset before each search, and after return
            ' it holds the state of the last search.
            objTargetTable_MatchObj.Initialize()

            RetryGetTable = FindTargetTable(objAction, objTargetTable_MatchObj)
            If Not RetryGetTable Is Nothing Then
                Exit For
                ' 02/18/2022	(BR id=2372)	Target Logon Edit boxes are not found when bad URL is entered and encrypted logon is enabled
            ElseIf (objAction.CompareVersion(genmActionVersion.MajorVer, 11, 0, 0) And objAction.CompareVersion(genmActionVersion.MinorVer, 11, 0, 10)) Then
                If (objAction.ActionType = genmActionItem.actGetText AndAlso CBool(objAction.ExtProp.Value("ENCRYPTED"))) Or _
                    objAction.ActionType = genmActionItem.actSetText Or _
                    objAction.ActionType = genmActionItem.actVerify Then

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Action Version = " & objAction.Version & "." & objAction.VersionMinor & "." & objAction.VersionRevision & " -> Modified Version = " & objAction.ModifiedVersion() & "." & objAction.ModifiedVersionMinor() & "." & objAction.ModifiedVersionRevision() & " -> Retry FindTargetTable with -> genmFrameNameMethod.DocsOwnerFrameName")
                    End If

                    objTargetTable_MatchObj.Initialize()
                    ' The second search's result replaces the return value. The loop exits only if
                    ' it found a table.
                    RetryGetTable = FindTargetTable(objAction, objTargetTable_MatchObj, genmFrameNameMethod.DocsOwnerFrameName)

                    If Not RetryGetTable Is Nothing Then Exit For

                End If
            End If

            ' Without retry attempts there is a single pass, plus the possible second search, with
            ' no wait and no status update.
            If Not blnApplyRetryAttempts Then
                Exit For
            Else
                ' target not found

                dblStartSeconds = objHighPerformanceTimer.CalculateElapsedTime(False) / 1000

                Select Case CType(objAction.ExtProp.Value("TIMING"), genmTiming)
                    Case genmTiming.tmgNoWait
                        Exit For
                    Case genmTiming.tmgDefaultWait
                        If dblStartSeconds >= 3 Then
                            Exit For ' Return RetryGetTable
                        Else
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Target Table NOT Found. Default Wait (3 seconds) has NOT expired (" & dblStartSeconds & " seconds elapsed) - Retry Search.")
                            End If
                        End If
                    Case genmTiming.tmgCustomWait
                        If dblStartSeconds >= CType(objAction.ExtProp.Value("CUSTOMWAITTIME"), Double) Then
                            Exit For ' Return RetryGetTable
                        Else
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Target Table NOT Found. Custom Wait (" & CStr(objAction.ExtProp.Value("CUSTOMWAITTIME")) & " seconds) has NOT expired (" & dblStartSeconds & " seconds elapsed) - Retry Search.")
                            End If
                        End If
                    Case genmTiming.tmgIndefinite
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Target Table NOT Found. Wait Indefinitely (" & dblStartSeconds & " seconds elapsed) - Retry Search.")
                        End If
                End Select
            End If

            mobjTimer.Pause(10, 0)

            ' Not rounded, e.g. 3 - 1.234 shows "1.766 seconds remaining". The singular form
            ' appears only for exactly 1.
            dblSecondsRemaining = dblTimeoutSecs - dblStartSeconds
            ' update the statusbar
            If enmTiming = genmTiming.tmgIndefinite Then
                mobjRunSettings.UpdateExecutionStatus("Locating Target:  " & dblStartSeconds & IIf(dblStartSeconds = 1, " second", " seconds") & " elapsed")
            Else
                mobjRunSettings.UpdateExecutionStatus("Locating Target:  " & dblSecondsRemaining & IIf(dblSecondsRemaining = 1, " second", " seconds") & " remaining")
            End If

            System.Windows.Forms.Application.DoEvents()

            ' 06/15/2015	(v8 Stabilization - native chrome)	Modify all target browser code to check runstate for STOP/Abort flag
            If mobjRunSettings.BreakButtonClicked Or mobjRunSettings.RunState = genmRunState.rsAborted Then
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        If mobjRunSettings.BreakButtonClicked Then
                            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "User ABORTED the current execution by clicking the BREAK button!")
                        ElseIf mobjRunSettings.RunState = genmRunState.rsAborted Then
                            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "User ABORTED the current execution by clicking the PAUSE button!")
                        Else
                            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "User ABORTED the current execution!")
                        End If
                    End If
                End If
                ' A table found earlier has already left the loop, so here the result is always
                ' Nothing.
                Exit For ' Return RetryGetTable
            End If
        Next intAttempt

        ' reset the status to an invisible space
        mobjRunSettings.UpdateExecutionStatus("")

' Restores the cursor and writes the exit trace on every path. Errors also continue here through
' Resume Next.
TidyUpAndExit:
        On Error Resume Next
        ' dereference the object variables
        objHighPerformanceTimer = Nothing

        ' reset the cursor back to its original value
        System.Windows.Forms.Cursor.Current = objCursor

        If mobjDiagnostics Is Nothing Then Exit Function
        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod())

        Exit Function

ErrorHandler:
        Dim errNum As Integer = Err.Number
        Dim errDesc As String = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), errNum, errDesc)
        End If

        Resume Next

    End Function
#End Region

End Class
