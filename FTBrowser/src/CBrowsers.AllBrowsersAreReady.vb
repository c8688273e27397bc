' Decides whether every tracked browser and every non-Explorer shell window has finished loading,
' returning True only when none of them reports Busy. The check runs in three passes: the CBrowser
' items in this collection, then the windows held in mobjShellWindows, then, once the run settings
' report that all browsers were launched, a timed wait on each tracked browser that still has no
' documents, until its LocalBrowserStatus reaches Handled. A busy browser in either of the first
' two passes ends the call with False. The third pass never returns False; it forces a document
' refresh or gives up after a timeout. Each step is traced only when diagnostics and the wait
' trace are switched on.
Imports FTCollection

Partial Public Class CBrowsers
   Inherits FTCollection.CGeneric_Collection

#Region " Private Declarations "

#End Region

#Region " Public Methods "

   ''' <summary>
   ''' Returns False as soon as any tracked or shell browser is busy. Otherwise it may block for up
   ''' to several seconds per document-less browser before returning True. The third pass can call
   ''' RefreshDocuments and change LocalBrowserStatus as a side effect, so callers that poll this in
   ''' a loop also drive those changes.
   ''' </summary>
   Public Function AllBrowsersAreReady() As Boolean

      ' Errors outside the guarded Busy read go to ErrorHandler, which logs them and resumes at
      ' the next statement. An unexpected failure therefore does not abort the function, and the
      ' result depends on which later assignment or GoTo is reached.
      On Error GoTo ErrorHandler

      ' False is the default result. Every GoTo ExitHere leaves it unchanged, and only reaching
      ' the final assignment turns it to True.
      AllBrowsersAreReady = False

      Dim objBrowser As CBrowser
      ' Reused for each shell window in the second pass and released after a window is found not
      ' busy.
      Dim objWebBrowser As SHDocVw.WebBrowser

      ' Holds the Busy value read under Resume Next. It is only tested when that read raised no
      ' error.
      Dim blnBrowserBusy As Boolean
      ' Copies of the error from a failed Busy read, kept for the skip trace. They are separate
      ' from intErrNum and strErrDesc, which belong to ErrorHandler.
      Dim intErrNumber As Integer
      Dim strErrDescription As String

      Dim intErrNum As Integer
      Dim strErrDesc As String

      ' Timers for the third pass. objTimeoutTimer bounds the whole wait for one browser at 10000
      ' ms, objLocalTimer bounds the wait for an Uninitialized status at 1000 ms, and objHPTInner
      ' is only used for its Pause calls.
      Dim objTimeoutTimer As FTTimer.CHighPerformanceTimer
      Dim objLocalTimer As FTTimer.CHighPerformanceTimer
      Dim objHPTInner As FTTimer.CHighPerformanceTimer

      ' First pass: any tracked CBrowser whose WebBrowser reports Busy makes the function return
      ' False at once.
      For Each objBrowser In Me

         ' Resume Next around the Busy read lets a browser whose underlying object has failed be
         ' skipped instead of being sent to ErrorHandler. Executing an On Error statement also
         ' clears Err, so Err.Number below reflects only this read.
         On Error Resume Next

         ' 2016.05.25 - Underlying Browser HWND is getting NULLED. -> Trap it on the next line before the object goes away
         ' This occurs when the Browser object is corrupted or at the end of its life. -> InnerCollection in CBrowsers is screwed UP.
         blnBrowserBusy = objBrowser.WebBrowser.Busy

         ' A nonzero Err.Number means the Busy read failed. The browser is then counted neither as
         ' busy nor as ready; it is just skipped.
         If Err.Number Then
            intErrNumber = Err.Number
            strErrDescription = Err.Description

            ' This trace is written while Resume Next is still in effect. If reading
            ' WebBrowser.HWND for the message also fails, execution carries on rather than
            ' entering ErrorHandler.
            If Not mobjDiagnostics Is Nothing AndAlso
               mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
               ' Numeric keys are shown in hex; for example, a key of "255" is traced as FF. Other
               ' keys are written as they are.
               If IsNumeric(objBrowser.Key) Then
                  mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                 "SKIP Browser -> Failed to obtain BUSY Property for -> objBrowser(" & Hex(CInt(objBrowser.Key)) & ")" &
                                                 " -> objBrowser.WebBrowser.hwnd=" & Hex(objBrowser.WebBrowser.HWND) &
                                                 " -> Error " & intErrNumber & ": '" & strErrDescription & "'")
               Else ' 08/10/2007 - Run process assigned CBrowser a String Key.
                  mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                 "SKIP Browser -> Failed to obtain BUSY Property for -> objBrowser(" & objBrowser.Key & ")" &
                                                 " -> objBrowser.WebBrowser.hwnd=" & Hex(objBrowser.WebBrowser.HWND) &
                                                 " -> Error " & intErrNumber & ": '" & strErrDescription & "'")
               End If
            End If

            ' Restores normal handling before the next browser, so later errors are logged through
            ' ErrorHandler.
            On Error GoTo ErrorHandler

         Else
            ' The read succeeded, so normal error handling is restored before the Busy value is
            ' acted on.
            On Error GoTo ErrorHandler

            ' One busy browser is enough to answer False, and the remaining browsers are not
            ' examined.
            If blnBrowserBusy Then
               If Not mobjDiagnostics Is Nothing AndAlso
                  mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
                  If IsNumeric(objBrowser.Key) Then
                     ' 08/10/2007
                     ' If Run Browser CBrowser Key is a number then convert it to hex otherwise
                     ' don't convert to hex.
                     mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                    "Found BUSY Browser -> objBrowser(" & Hex(CInt(objBrowser.Key)) & ")" &
                                                    " -> objBrowser.WebBrowser.hwnd=" & Hex(objBrowser.WebBrowser.HWND) &
                                                    " -> ReadyState=" & GetReadyStateString(objBrowser.WebBrowser.ReadyState) &
                                                    " -> Return False")
                  Else ' 08/10/2007 - Run process assigned CBrowser a String Key.
                     mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                    "Found BUSY Browser -> objBrowser(" & objBrowser.Key & ")" &
                                                    " -> objBrowser.WebBrowser.hwnd=" & Hex(objBrowser.WebBrowser.HWND) &
                                                    " -> ReadyState=" & GetReadyStateString(objBrowser.WebBrowser.ReadyState) &
                                                    " -> Return False")
                  End If
               End If

               ' Leaves with the default False result, skipping both the shell-window pass and the
               ' document wait.
               GoTo ExitHere
            End If
         End If

      Next objBrowser

      ' Second pass: each window in mobjShellWindows is checked by index from 0 to Count - 1. With
      ' an empty collection the loop body never runs.
      For intCounter As Integer = 0 To mobjShellWindows.Count - 1

         ' An item can come back as Nothing. That case is handled first below and is not treated
         ' as busy.
         objWebBrowser = mobjShellWindows.Item(intCounter)

         If objWebBrowser Is Nothing Then
            If Not mobjDiagnostics Is Nothing AndAlso
               mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
               mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
"mobjShellWindows.Item(" & intCounter & ")" &
" -> objWebBrowser Is Nothing -> Skip", 0)
            End If
         ElseIf (objWebBrowser IsNot Nothing) AndAlso
            (mobjFTWin32.GetWndClassName(New IntPtr(objWebBrowser.HWND)) = "CabinetWClass") Then
            ' In this branch the window class is CabinetWClass. The window is only traced and
            ' takes no part in the readiness test.
            If Not mobjDiagnostics Is Nothing AndAlso
               mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
               mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
"mobjShellWindows.Item(" & intCounter & ")" &
" -> objWebBrowser.HWND(" & Hex(objWebBrowser.HWND) & ")" &
" -> Detected a 'Windows Explorer' Window (ClassName = 'CabinetWClass') -> Skip", 0)
            End If
         Else
            ' Any non-Nothing window with another class name is treated as a browser window and
            ' tested for Busy.
            If Not mobjDiagnostics Is Nothing AndAlso
               mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
               mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
"mobjShellWindows.Item(" & intCounter & ")" &
" -> ClassName(objWebBrowser.HWND(" & Hex(objWebBrowser.HWND) & ")) = '" & mobjFTWin32.GetWndClassName(New IntPtr(objWebBrowser.HWND)) & "'" &
" -> Detected 'Internet Explorer' Window", 0)
            End If

            ' A busy shell window ends the check with False, just like a busy tracked browser in
            ' the first pass.
            If objWebBrowser.Busy Then
               If Not mobjDiagnostics Is Nothing AndAlso
                  mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
                  mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
"Found BUSY Shell Window -> mobjShellWindows.Item(" & intCounter & ")" &
" -> objWebBrowser.HWND(" & Hex(objWebBrowser.HWND) & ")" &
" -> Busy=" & objWebBrowser.Busy & " -> ReadyState=" & GetReadyStateString(objWebBrowser.ReadyState))
               End If

               ' Returns the default False without reaching the third pass. The reference to this
               ' window is released at ExitHere.
               GoTo ExitHere
            End If

            ' Releases the reference before the next index, once the window is known not to be
            ' busy.
            objWebBrowser = Nothing
         End If

      Next intCounter

      ' Reaching this point means neither pass found a busy browser.
      If Not mobjDiagnostics Is Nothing AndAlso
         mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
         mobjDiagnostics.AddTraceDivider("+")

         mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
            "No Browsers are Busy -> Return True")

         mobjDiagnostics.AddTraceDivider("+")
      End If

      If Not mobjDiagnostics Is Nothing AndAlso
         mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
         ' The run status is traced just before it decides whether the third pass runs.
         mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
            "mobjRunSettings.BrowserStatus = " & mobjRunSettings.BrowserStatus.ToString())
      End If

      ' The third pass runs only when the run settings report that all browsers were launched. For
      ' any other status the function goes straight to True.
      If mobjRunSettings.BrowserStatus = GalvoTra.genmBrowserStatus.AllBrowsersLaunched Then

         For Each objBrowser In Me

            With objBrowser

               ' A browser needs the wait only when it lacks a main document or its document list
               ' is empty, and it is not already marked Handled. Browsers that have documents, or
               ' are Handled, are passed over.
               If (.MainHTMLDoc Is Nothing Or
                  .HTMLDocs.Count = 0) AndAlso
                  .LocalBrowserStatus <> GalvoTra.genmLocalBrowserStatus.Handled Then

                  ' 2019.03.19
                  If Not mobjDiagnostics Is Nothing AndAlso
                  mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
                     mobjDiagnostics.AddTraceDivider("#**")
                     Dim strDocNothingInd As String

                     If .MainHTMLDoc Is Nothing Then
                        strDocNothingInd = "MainHTMLDoc Is Nothing"
                     Else
                        strDocNothingInd = "MainHTMLDoc is NOT Nothing"
                     End If

                     If IsNumeric(objBrowser.Key) Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                   "Found Browser(" & Hex(CInt(.Key)) & ") with NO Docs -> " & strDocNothingInd &
                                                   " -> HTMLDocs.Count=" & .HTMLDocs.Count &
                                                   " -> LocalBrowserStatus=" & .LocalBrowserStatus.ToString() &
                                                   ") -> IEServer(" & Hex(.HwndIEServer.ToInt32()) &
                                                   ") -> IEFrameTab(" & Hex(.HwndIEFrameTab.ToInt32()) &
                                                   ") -> MainIEFrame(" & Hex(.HwndMainIEFrame.ToInt32()) &
                                                   ") -> TopParentWindow(" & Hex(.HwndTopParentWindow.ToInt32()) &
                                                   ")")
                     Else ' 08/10/2007 - Run process assigned CBrowser a String Key.
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                   "Found Browser(" & .Key & ") with NO Docs -> " & strDocNothingInd &
                                                   " -> HTMLDocs.Count=" & .HTMLDocs.Count &
                                                   " -> LocalBrowserStatus=" & .LocalBrowserStatus.ToString() &
                                                   ") -> IEServer(" & Hex(.HwndIEServer.ToInt32()) &
                                                   ") -> IEFrameTab(" & Hex(.HwndIEFrameTab.ToInt32()) &
                                                   ") -> MainIEFrame(" & Hex(.HwndMainIEFrame.ToInt32()) &
                                                   ") -> TopParentWindow(" & Hex(.HwndTopParentWindow.ToInt32()) &
                                                   ")")
                     End If

                     mobjDiagnostics.AddTraceDivider("#**")
                  End If


                  ' Fresh timers are created for each browser that needs the wait, so the 10000 ms
                  ' limit applies to each browser and not to the whole pass.
                  objTimeoutTimer = New FTTimer.CHighPerformanceTimer()
                  objHPTInner = New FTTimer.CHighPerformanceTimer()

                  ' Timing starts before the first pause, so the 10 ms pauses and the inner waits
                  ' all count against the limit.
                  objTimeoutTimer.StartTimer()

                  ' Each iteration re-reads LocalBrowserStatus, which is expected to change while
                  ' this method pauses, and acts on it. Continue For below leaves both this Do
                  ' loop and the With block and moves on to the next CBrowser.
                  Do
                     ' Wait some amount of time for the Browser to finish processing.
                     objHPTInner.Pause(10)

                     ' Uninitialized: the code waits up to about one second for any other status
                     ' before concluding that the completion event was missed.
                     If .LocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Uninitialized Then
                        ' Don't know the status of the Browser.

                        ' 2019.03.19
                        If Not mobjDiagnostics Is Nothing AndAlso
                           mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
                           If IsNumeric(objBrowser.Key) Then
                              mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                         "Browser(" & Hex(CInt(.Key)) & ")" &
                                                         " -> LocalBrowserStatus=" & .LocalBrowserStatus.ToString() &
                                                         " -> Wait for Status to Change")
                           Else ' 08/10/2007 - Run process assigned CBrowser a String Key.
                              mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                         "Browser(" & .Key & ")" &
                                                         " -> LocalBrowserStatus=" & .LocalBrowserStatus.ToString() &
                                                         " -> Wait for Status to Change")
                           End If
                        End If

                        ' Wait for the Browser to Handle its Events.
                        ' Or the DocumentComplete Event will fail to Fire!
                        ' This is the main Reason for this Code!!

                        objLocalTimer = New FTTimer.CHighPerformanceTimer()

                        ' The local timer is restarted each time this branch is entered, so each
                        ' entry gets its own one-second allowance inside the overall 10000 ms
                        ' limit.
                        objLocalTimer.StartTimer()

                        ' Loop until the Browser assumes a recognizable Document or SubDocumented Detected State.
                        ' This indicates that the Browser has Finished processing its DocumentComplete Event
                        ' (The Browser must be about to exit its DocumentComplete Event handler!?!)


                        ' Externally BASED Loop (Evaluate the timeout first)

                        ' 2019.03.19 - Performance Mod - Changed to Timeout after 1 second
                        While objLocalTimer.CalculateElapsedTime < 1000
                           ' The status is polled every 10 ms. The wait ends within about 10 ms of
                           ' a change, or after about 100 polls if the status never changes.
                           objHPTInner.Pause(10)

                           If .LocalBrowserStatus <> GalvoTra.genmLocalBrowserStatus.Uninitialized Then
                              Exit While
                           End If
                        End While

                        ' Still Uninitialized after the inner wait: the documents are rebuilt and
                        ' the browser is marked Handled. A later call then skips it at the
                        ' document check unless its status changes again.
                        If .LocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Uninitialized Then
                           ' Browser didn't return a known status in a reasonable amount of time.
                           ' Assume Foxtrot MISSED the DocumentComplete Event, so, refresh what Foxtrot THOUGHT the Browser knew about, and examine the next Browser.

                           If Not mobjDiagnostics Is Nothing AndAlso
                              mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
                              mobjDiagnostics.AddTraceDivider("*")

                              If IsNumeric(objBrowser.Key) Then
                                 mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                       "Browser(" & Hex(CInt(.Key)) & ")" &
                                                       " -> LocalBrowserStatus REMAINED Uninitialized -> " &
                                                       "Assume Foxtrot MISSED the DocumentComplete Event -> " &
                                                       "Bef -> Call RefreshDocuments")
                              Else ' 08/10/2007 - Run process assigned CBrowser a String Key.
                                 mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                            "Browser(" & .Key & ")" &
                                                            " -> LocalBrowserStatus REMAINED Uninitialized -> " &
                                                            "Assume Foxtrot MISSED the DocumentComplete Event -> " &
                                                            "Bef -> Call RefreshDocuments")
                              End If

                              mobjDiagnostics.AddTraceDivider("*")
                           End If

                           ' RefreshDocuments runs before the status is set, so the browser is
                           ' marked Handled only after its document list has been refreshed.
                           .RefreshDocuments()

                           .LocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Handled

                           ' Checked CBrowser (although Uninitialized) -> RefreshDocuments and now it is Handled. Examine next Browser.

                           If Not mobjDiagnostics Is Nothing AndAlso
                              mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
                              mobjDiagnostics.AddTraceDivider("*")

                              If IsNumeric(objBrowser.Key) Then
                                 mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                       "Browser(" & Hex(CInt(.Key)) & ")" &
                                                       " -> Aft -> RefreshDocuments -> Update LocalBrowserStatus = genmLocalBrowserStatus.Handled -> " &
                                                       "Examine next CBrowser")
                              Else ' 08/10/2007 - Run process assigned CBrowser a String Key.
                                 mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                            "Browser(" & .Key & ")" &
                                                            " -> Aft -> RefreshDocuments -> Update LocalBrowserStatus = genmLocalBrowserStatus.Handled -> " &
                                                            "Examine next CBrowser")
                              End If

                              mobjDiagnostics.AddTraceDivider("*")
                           End If

                           ' Examine the next Browser.
                           Continue For

                        Else
                           ' Browser has stopped Processing Events.
                           ' From all evidence
                           ' the Final DocumentComplete Event was FIRING for
                           ' a "Google Chrome" blank web page (but not when the
                           ' web page had actual content.
                           ' This is documvented in the WaitUntilBrowserIsReady()
                           ' of class FTWindows.CHTMLWindow.

                           If Not mobjDiagnostics Is Nothing AndAlso
                              mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
                              ' The status changed during the inner wait, so no refresh is done
                              ' here. The new value falls through to the FinalProgressChange,
                              ' DetectedOtherEvent and Handled checks in this same iteration.
                              If IsNumeric(objBrowser.Key) Then
                                 mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                       "Browser(" & Hex(CInt(.Key)) & ")" &
                                                       " -> LocalBrowserStatus Changed from Uninitialized -> To -> " & .LocalBrowserStatus.ToString())
                              Else ' 08/10/2007 - Run process assigned CBrowser a String Key.
                                 mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                            "Browser(" & .Key & ")" &
                                                            " -> LocalBrowserStatus Changed from Uninitialized -> To -> " & .LocalBrowserStatus.ToString())
                              End If
                           End If
                        End If
                     End If

                     ' FinalProgressChange gets one fixed 300 ms grace period per iteration rather
                     ' than a polling loop.
                     If .LocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.FinalProgressChange Then
                        ' The Browser may have processed its DocumentComplete Event, or,
                        ' The Browser may be processing events right now. The status
                        ' must change in 300ms to indicate that the Browser actually
                        ' Processed its DocumentComplete Event. If the pending Status
                        ' is unknown after 300ms, then refresh the Browser
                        ' documents and examine the next Browser.

                        ' 2019.03.19
                        If Not mobjDiagnostics Is Nothing AndAlso
                           mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
                           If IsNumeric(objBrowser.Key) Then
                              mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                    "Browser(" & Hex(CInt(.Key)) & ")" &
                                                    " -> LocalBrowserStatus = FinalProgressChange" &
                                                    " -> Wait 300ms and see if DocumentComplete Event fires (for BLANK webpage only)")
                           Else ' 08/10/2007 - Run process assigned CBrowser a String Key.
                              mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                         "Browser(" & .Key & ")" &
                                                         " -> LocalBrowserStatus = FinalProgressChange" &
                                                         " -> Wait 300ms and see if DocumentComplete Event fires (for BLANK webpage only)")
                           End If
                        End If

                        ' This is a single blocking pause, so a status change during it is only
                        ' seen after the full 300 ms.
                        objHPTInner.Pause(300)

                        ' If the status is unchanged after the pause, it is treated like the
                        ' Uninitialized timeout: refresh, mark Handled, then move to the next
                        ' browser.
                        If .LocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.FinalProgressChange Then
                           ' The Browser is not processing any sort of page.

                           If Not mobjDiagnostics Is Nothing AndAlso
                              mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
                              mobjDiagnostics.AddTraceDivider("*")

                              If IsNumeric(objBrowser.Key) Then
                                 mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                       "Browser(" & Hex(CInt(.Key)) & ")" &
                                                       " -> LocalBrowserStatus REMAINED FinalProgressChange -> " &
                                                       "Assume Foxtrot MISSED the DocumentComplete Event -> " &
                                                       "Call RefreshDocuments")
                              Else ' 08/10/2007 - Run process assigned CBrowser a String Key.
                                 mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                          "Browser(" & .Key & ")" &
                                                          " -> LocalBrowserStatus REMAINED FinalProgressChange -> " &
                                                          "Assume Foxtrot MISSED the DocumentComplete Event -> " &
                                                          "Call RefreshDocuments")
                              End If

                              mobjDiagnostics.AddTraceDivider("*")
                           End If

                           ' Same refresh-then-mark order as in the Uninitialized case.
                           .RefreshDocuments()

                           .LocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Handled

                           ' Checked CBrowser -> RefreshDocuments and now it is Handled. Examine next Browser.

                           If Not mobjDiagnostics Is Nothing AndAlso
                              mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
                              mobjDiagnostics.AddTraceDivider("*")

                              If IsNumeric(objBrowser.Key) Then
                                 mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                       "Browser(" & Hex(CInt(.Key)) & ")" &
                                                       " -> Aft -> RefreshDocuments -> Update LocalBrowserStatus = genmLocalBrowserStatus.Handled -> " &
                                                       "Examine next CBrowser")
                              Else ' 08/10/2007 - Run process assigned CBrowser a String Key.
                                 mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                          "Browser(" & .Key & ")" &
                                                          " -> Aft -> RefreshDocuments -> Update LocalBrowserStatus = genmLocalBrowserStatus.Handled -> " &
                                                          "Examine next CBrowser")
                              End If

                              mobjDiagnostics.AddTraceDivider("*")
                           End If

                           ' Examine the next Browser.
                           Continue For
                        End If

                     ' This test is an ElseIf of the FinalProgressChange test. A status that moved
                     ' from FinalProgressChange to DetectedOtherEvent during the 300 ms pause is
                     ' not paused for here; it is picked up on the next iteration.
                     ElseIf .LocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.DetectedOtherEvent Then
                        ' Allow time for the Browser to process OTHER events.

                        ' 2019.03.19
                        If Not mobjDiagnostics Is Nothing AndAlso
                           mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
                           If IsNumeric(objBrowser.Key) Then
                              mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                         "Browser(" & Hex(CInt(.Key)) & ")" &
                                                         " -> LocalBrowserStatus = DetectedOtherEvent -> " &
                                                         "Pause 50ms and let Browser continue processing its Events")
                           Else ' 08/10/2007 - Run process assigned CBrowser a String Key.
                              mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                         "Browser(" & .Key & ")" &
                                                         " -> LocalBrowserStatus = DetectedOtherEvent -> " &
                                                         "Pause 50ms and let Browser continue processing its Events")
                           End If
                        End If

                        ' With the 10 ms pause at the top of the loop, a browser that stays in
                        ' DetectedOtherEvent costs about 60 ms per iteration. Roughly 167
                        ' iterations fit before the 10000 ms limit.
                        objHPTInner.Pause(50)
                     End If

                     ' Handled here means the status reached Handled while waiting. The browser is
                     ' left as it is, without RefreshDocuments, and the next one is examined.
                     If .LocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Handled Then
                        ' Finished handling DocumentLoadComplete Event.

                        If Not mobjDiagnostics Is Nothing AndAlso
                           mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
                           mobjDiagnostics.AddTraceDivider("*")

                           If IsNumeric(objBrowser.Key) Then
                              mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                        "Browser(" & Hex(CInt(.Key)) & ")" &
                                                        " -> Browser FINISHED processing Events -> LocalBrowserStatus changed to -> " & .LocalBrowserStatus.ToString() & " -> " &
                                                        "Examine next CBrowser")
                           Else ' 08/10/2007 - Run process assigned CBrowser a String Key.
                              mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                        "Browser(" & .Key & ")" &
                                                        " -> Browser FINISHED processing Events -> LocalBrowserStatus changed to -> " & .LocalBrowserStatus.ToString() & " -> " &
                                                        "Examine next CBrowser")
                           End If

                           mobjDiagnostics.AddTraceDivider("*")
                        End If

                        ' Examine the next Browser.
                        Continue For
                     End If

                     ' Avoid waiting forever.
                  Loop Until objTimeoutTimer.CalculateElapsedTime > 10000

                  ' The limit is checked only at the end of an iteration, so one iteration can run
                  ' past it. For example, an iteration starting at 9990 ms that includes the 1000
                  ' ms inner wait and the 300 ms pause ends near 11300 ms. On timeout the browser
                  ' keeps its status, no refresh is made, and the pass moves on, so the function
                  ' still returns True.
                  If Not mobjDiagnostics Is Nothing AndAlso
                     mobjDiagnostics.IsTraceOn And mobjDiagnostics.IncludeWaitUntilBrowserIsReadyTrace Then
                     mobjDiagnostics.AddTraceDivider("*")
                     If IsNumeric(objBrowser.Key) Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                              "Browser(" & Hex(CInt(.Key)) & ")" &
                                              " -> Reached TIMEOUT (10000ms) -> Examine next CBrowser")
                     Else ' 08/10/2007 - Run process assigned CBrowser a String Key.
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                              "Browser(" & .Key & ")" &
                                              " -> Reached TIMEOUT (10000ms) -> Examine next CBrowser")
                     End If
                     mobjDiagnostics.AddTraceDivider("*")
                  End If
               End If
            End With

         Next objBrowser
      End If

      ' Reached only when neither of the first two passes found a busy browser. The waits of the
      ' third pass never change this outcome.
      AllBrowsersAreReady = True

ExitHere:
      ' Cleanup runs under Resume Next, so releasing references cannot jump into ErrorHandler.
      On Error Resume Next

      ' The early False exits and the normal end all pass through here, so the local browser and
      ' timer references are dropped in one place.
      objWebBrowser = Nothing
      objTimeoutTimer = Nothing
      objLocalTimer = Nothing
      objHPTInner = Nothing

      ' Keeps normal flow from falling into ErrorHandler below.
      Exit Function

ErrorHandler:
      ' The error details are captured first, so the values logged are those of the failing
      ' statement.
      intErrNum = Err.Number
      strErrDesc = Err.Description

      ' This is logged whenever tracing is on, without the wait-trace flag that the other messages
      ' require.
      If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
         mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.Red)
      End If

      ' Execution continues at the statement after the one that failed, so a failure in a trace or
      ' status read does not by itself end the function.
      Resume Next

   End Function

#End Region

End Class
