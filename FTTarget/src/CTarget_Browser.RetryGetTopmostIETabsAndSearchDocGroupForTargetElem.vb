Option Strict Off
Option Explicit On

Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports EvlaRo
Imports FTBrowser
Imports FTEncryption
Imports GalvoTra
Imports FTScriptProject
Imports MeltaRia
Imports FTWin32
Imports JalriRel
Imports FTTimer
Imports CyleNo
Imports mshtml
Imports MiraRex
Imports FTCollection

Imports FenreBex
Imports QuaneRio.CImageRecognition
Imports RECT = FenreBex.Win32.RECT
Partial Public Class CTarget_Browser
    Implements System.IDisposable


    ''' <summary>
    ''' Returns True only when a CBrowser for the topmost IE tab was found. In that case the IE,
    ''' WebBrowser and WebBrowser_V1 outputs come from it; otherwise all four outputs are Nothing.
    ''' The action's TIMING decides how long to retry. A Nothing action returns False at once, but
    ''' the status text and cursor are still reset.
    ''' </summary>
    Private Function RetryGetTopmostIETabsCBrowserObj(ByRef objAction As FTScriptProject.CAction, _
                                                  ByRef objBrowser As FTBrowser.CBrowser, _
                                                  ByRef objIE As SHDocVw.InternetExplorer, _
                                                  ByRef objWebBrowser As SHDocVw.WebBrowser, _
                                                  ByRef objWebBrowserV1 As SHDocVw.WebBrowser_V1, _
                                                  Optional ByVal blnFindMostRecentlyCreatedFrameTab As Boolean = False) As Boolean

        ' Captured before On Error so the exit block can always restore the cursor, even when
        ' objAction is Nothing.
        Dim origCursor As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current

        On Error GoTo RetryGetTopmostIETabsCBrowserObj_Error
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod(), CInt(gConstTraceIndentLevelZero), GalvoTra.genmTraceLineColor.genmTraceLineColorNone)
        End If

        Dim intCounter As Integer
        Dim strMsg As String
        Dim dblTotalTime As Double
        Dim dblTotalTimeRemaining As Double
        Dim objTimer As FTTimer.CHighPerformanceTimer
        Dim objPauseTimer As FTTimer.CHighPerformanceTimer

        ' Default return value.
        RetryGetTopmostIETabsCBrowserObj = False

        ' Nil the objects passed in to ensure further processing only
        objBrowser = Nothing
        ' All outputs are cleared first so that a failed search, an abort or an error never hands
        ' back objects from the caller's previous state.
        objIE = Nothing
        objWebBrowser = Nothing
        objWebBrowserV1 = Nothing


        If objAction Is Nothing Then
        Else
            origCursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            objTimer = New FTTimer.CHighPerformanceTimer
            objPauseTimer = New FTTimer.CHighPerformanceTimer

            intCounter = 1
            objTimer.StartTimer()

            Do
                If (Me.mobjDiagnostics IsNot Nothing) Then
                    If Me.mobjDiagnostics.IsTraceOn Then
                        Me.mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "RETRY LOOP # " & intCounter)
                    End If

                End If
                ' Translate the Target HWND to an CBrowser object to make locating IE, WebBrowser, and 
                ' WebBrowser v1  objects easier.
                objBrowser = mobjBrowsers.GetTopmostIETabsCBrowserObj(System.IntPtr.Zero, blnFindMostRecentlyCreatedFrameTab)

                If objBrowser IsNot Nothing Then
                    If (Me.mobjDiagnostics IsNot Nothing) Then
                        If Me.mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("#")
                            If blnFindMostRecentlyCreatedFrameTab Then
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "FOUND the MOST RECENTLY CREATED 'Frame Tab' (IE Tab) Window -> objBrowser.HwndIEFrameTab=" _
                                                           & Hex(objBrowser.HwndIEFrameTab.ToInt32()) & CStr(IIf(CBool(mobjFTWin32.IsWindowVisible(objBrowser.HwndIEFrameTab)), " (VISIBLE)", " (INvisible)")) _
                                                           & " -> objBrowser.hwndIEServer=" & Hex(objBrowser.HwndIEServer.ToInt32()) _
                                                           & " -> objBrowser.HwndMainIEFrame=" & Hex(objBrowser.HwndMainIEFrame.ToInt32()))
                            Else
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "FOUND the Currently VISIBLE and ACTIVE IE Tab -> objBrowser.HwndIEFrameTab=" _
                                                           & Hex(objBrowser.HwndIEFrameTab.ToInt32()) & " -> objBrowser.hwndIEServer=" & Hex(objBrowser.HwndIEServer.ToInt32()) _
                                                           & " -> objBrowser.HwndMainIEFrame=" & Hex(objBrowser.HwndMainIEFrame.ToInt32()))
                            End If
                            mobjDiagnostics.AddTraceDivider("#")
                        End If
                    End If

                    ' FOUND the IE Server or the FT WB Server! 

                    RetryGetTopmostIETabsCBrowserObj = True

                    objWebBrowser = objBrowser.WebBrowser
                    objWebBrowserV1 = objBrowser.WebBrowserV1
                    objIE = objBrowser.IEControl

                    ' Found Target CBrowser object! Exit the loop!
                    Exit Do

                Else
                    ' Did NOT traslate the Target HWND to an CBrowser object (See note at 
                    ' top of this Sub.)

                    dblTotalTime = objTimer.CalculateElapsedTime()

                    ' A TIMING value that matches none of these cases falls through like the
                    ' indefinite case and keeps retrying until Break or Pause is clicked.
                    Select Case objAction.ExtProp.Value("TIMING")

                        Case genmTiming.genmTimingImmediately
                            ' No retries requested. Exit the loop!
                            Exit Do

                        Case genmTiming.genmTimingDefaultWait
                            ' The default wait is a fixed 3000 ms. The countdown text below
                            ' assumes the same 3 seconds, so change both together.
                            If dblTotalTime < CDbl(3000) Then
                                If Me.mobjDiagnostics IsNot Nothing Then
                                    If Me.mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), _
                                                                     "Target CBrowser Object NOT Found. Default Wait (3 seconds) has NOT expired (" _
                                                                   & CStr(dblTotalTime) & " ms elapsed) - Retry Search.")
                                    End If
                                End If

                            Else
                                ' Default timing has expired! Exit the loop!
                                Exit Do

                            End If

                        Case genmTiming.genmTimingSpecifiedWait
                            ' CUSTOMWAITTIME is in seconds and the timer counts milliseconds. For
                            ' example, a value of 5 allows retries until 5000 ms have elapsed.
                            If dblTotalTime < CDbl(objAction.ExtProp.Value("CUSTOMWAITTIME")) * 1000 Then
                                If Me.mobjDiagnostics IsNot Nothing Then
                                    If Me.mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), _
                                                                     "Target CBrowser Object NOT Found. Custom Wait (" _
                                                                   & CStr(objAction.ExtProp.Value("CUSTOMWAITTIME")) & " seconds) has NOT expired (" _
                                                                   & CStr(dblTotalTime) & " ms elapsed) - Retry Search.")
                                    End If
                                End If

                            Else
                                ' Custom timing has expired! Exit the loop!
                                Exit Do

                            End If

                        ' Only Break or Pause ends this wait.
                        Case genmTiming.genmTimingIndefinitelyDefaultLoop
                            ' Do Nothing - Just drop down to the app.doevents functionality or loop forever.
                            If Me.mobjDiagnostics IsNot Nothing Then
                                If Me.mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Target CBrowser Object NOT Found. Wait Indefinitely (" _
                                                                   & CStr(dblTotalTime) & " ms elapsed) - Retry Search.")
                                End If
                            End If


                    End Select

                    ' Pause (10ms) to prevent freezing
                    objPauseTimer.Pause(10)

                    ' Update the execution status
                    strMsg = "Locating Browser:  "

                    ' Calculate time remaining and add to status message.
                    Select Case objAction.ExtProp.Value("TIMING")
                        Case genmTiming.genmTimingDefaultWait
                            ' Whole seconds rounded by CInt, which rounds half to even. For
                            ' example, 1600 ms elapsed gives 3 - 2 = 1 "second remaining", and
                            ' 2600 ms gives 0. The "s" is added only above 1.
                            dblTotalTimeRemaining = (3 - CInt(dblTotalTime / CDbl(1000)))
                            strMsg = strMsg & dblTotalTimeRemaining & " second" & CStr(IIf(dblTotalTimeRemaining > 1, "s", "")) & " remaining"
                        Case genmTiming.genmTimingSpecifiedWait
                            ' CUSTOMWAITTIME is rounded to whole seconds here. For example, 10
                            ' with 4400 ms elapsed gives 10 - 4 = 6 "seconds remaining".
                            dblTotalTimeRemaining = (CInt(objAction.ExtProp.Value("CUSTOMWAITTIME")) - CInt(dblTotalTime / CDbl(1000)))
                            strMsg = strMsg & dblTotalTimeRemaining & " second" & CStr(IIf(dblTotalTimeRemaining > 1, "s", "")) & " remaining"
                        Case genmTiming.genmTimingIndefinitelyDefaultLoop
                            ' Nothing is appended until the rounded elapsed time reaches 1, which
                            ' happens from about 500 ms. The plural form starts at 2.
                            If CInt(dblTotalTime / CDbl(1000)) >= 1 Then
                                strMsg = strMsg & (CInt(dblTotalTime / CDbl(1000))) & " second" & CStr(IIf(CInt(dblTotalTime / CDbl(1000)) >= 2, "s", "")) & " elapsed"
                            End If
                    End Select
                    mobjRunSettings.UpdateExecutionStatus(strMsg)

                    ' Pumps pending window messages so the status text repaints and a Break or
                    ' Pause click can register during the wait. Without it this loop would not see
                    ' BreakButtonClicked change, and an indefinite wait could never be left.
                    Application.DoEvents()


                    ' A Pause ends the search the same way as Break, and the function returns
                    ' False.
                    If mobjRunSettings.BreakButtonClicked Or mobjRunSettings.RunState = genmRunState.genmRunStatePausing Then

                        If Me.mobjDiagnostics IsNot Nothing Then
                            If Me.mobjDiagnostics.IsTraceOn Then
                                If mobjRunSettings.BreakButtonClicked Then
                                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "User ABORTED the current execution by clicking the BREAK button!")
                                ElseIf mobjRunSettings.RunState = genmRunState.genmRunStatePausing Then
                                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "User ABORTED the current execution by clicking the PAUSE button!")
                                Else
                                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "User ABORTED the current execution!")
                                End If
                            End If
                        End If

                        ' Exit the loop.
                        Exit Do

                    End If

                End If
                ' The counter feeds only the trace output.
                intCounter = intCounter + 1
            Loop

        End If

exit_RetryGetTopmostIETabsCBrowserObj:

        ' Cleanup must run to the end even if a statement below fails. Otherwise the wait cursor
        ' or the countdown text would be left showing.
        On Error Resume Next

        objTimer = Nothing
        objPauseTimer = Nothing

        ' Remove Countdown Time
        mobjRunSettings.UpdateExecutionStatus("")

        System.Windows.Forms.Cursor.Current = origCursor

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), CInt(gConstTraceIndentLevelZero), GalvoTra.genmTraceLineColor.genmTraceLineColorNone)
            End If
        End If

        ' Keeps the normal path from falling into the error handler.
        Exit Function

RetryGetTopmostIETabsCBrowserObj_Error:

        Dim intErrNumber As Integer
        Dim strErrDescription As String
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, intErrNumber, strErrDescription, CInt(gConstTraceIndentLevelZero), GalvoTra.genmTraceLineColor.genmTraceLineColorError)
            End If
        End If
        ' Execution continues with the statement after the one that failed. An error inside the
        ' loop therefore keeps the loop running, and the return value stays False unless the True
        ' assignment had already run.
        Resume Next
    End Function

    ''' <summary>
    ''' Searches every matched doc for the target element, pools the element matches from all docs,
    ''' and narrows them to one. Returns Nothing when any argument is Nothing, when there are no
    ''' docs, or when no single element can be chosen. On a single match, the match details are
    ''' copied into objTargetElem_MatchObj.
    ''' </summary>
    Private Function SearchDocGroupForTargetElem(ByRef objDocCandidates As FTBrowser.CSearchCandidates, ByRef objDocCandidates_MatchObjs As JalriRel.CMatchCollection, ByRef objAction As FTScriptProject.CAction, ByRef objTargetElem_MatchObj As JalriRel.CMatchObject) As mshtml.IHTMLElement

        On Error GoTo SearchDocGroupForTargetElem_Error

        Dim intCounter As Integer
        Dim intMatchObjCount As Integer
        Dim objHTMLDoc_CandidateDoc As FTBrowser.CHTMLDoc = Nothing
        Dim objElemCandidates As FTBrowser.CSearchCandidates = Nothing
        Dim objMatchElems As JalriRel.CMatchCollection = Nothing
        Dim objSearchCandidate_Elem As mshtml.IHTMLElement = Nothing
        Dim objDocMatchObj As JalriRel.CMatchObject = Nothing


        SearchDocGroupForTargetElem = Nothing
        objSearchCandidate_Elem = Nothing

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod(), CInt(gConstTraceIndentLevelZero), GalvoTra.genmTraceLineColor.genmTraceLineColorNone)
        End If

        If (objAction Is Nothing) Or _
       (objDocCandidates Is Nothing) Or _
       (objDocCandidates_MatchObjs Is Nothing) Or _
       (objTargetElem_MatchObj Is Nothing) _
       Then GoTo SearchDocGroupForTargetElem_Exit

        ' One candidate set and one match collection are shared across every doc, so GetElement's
        ' matches from all docs are compared together below.
        objElemCandidates = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.genmSearchCandidateHTMLElement)

        objMatchElems = New CMatchCollection
        objMatchElems.Diagnostics = Me.mobjDiagnostics


        ' intCounter is the 1 based loop Cntr
        intMatchObjCount = objDocCandidates_MatchObjs.Count
        ' The loop is 1-based. With a count of 0 it is skipped, nothing is found, and Nothing is
        ' returned.
        For intCounter = 1 To intMatchObjCount

            ' Get this matching Doc object and also get the corresponding Candidate Doc.
            objDocMatchObj = objDocCandidates_MatchObjs.Item(intCounter)
            ' ExtCollectionIndex links each doc match object to its entry in objDocCandidates.
            objHTMLDoc_CandidateDoc = GetSearchCandidate_Doc(objDocCandidates(objDocMatchObj.ExtCollectionIndex))

            ' Diagnostics
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Search the following Doc for Candidate Elements:")
                    DiagnosticDump_MatchingHTMLDoc(objDocMatchObj, objHTMLDoc_CandidateDoc, intCounter, MethodInfo.GetCurrentMethod())
                    Me.mobjDiagnostics.AddTraceDivider("-", 1)
                    objHTMLDoc_CandidateDoc.AddHTMLDocTraceItem(MethodInfo.GetCurrentMethod(), "Refresh Tables for Candidate Doc(" & CStr(intCounter) & ")", 1)
                End If
            End If

            ' Refresh ALL Tables within this Doc object
            objHTMLDoc_CandidateDoc.Tables.RefreshTables(objHTMLDoc_CandidateDoc.HTMLDoc)
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceDivider("-", 1)
                    objHTMLDoc_CandidateDoc.AddHTMLDocTraceItem(MethodInfo.GetCurrentMethod(), "Search Candidate Doc(" & CStr(intCounter) & ") for Element", 1)
                End If
            End If

            GetElement(objAction, objHTMLDoc_CandidateDoc, objElemCandidates, objMatchElems)

        Next intCounter

        ' Trimming is needed only when more than one match was pooled. A single match is used as
        ' it stands.
        If objMatchElems.Count > 1 Then

            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    DiagnosticDump_MatchingElems(objElemCandidates, objMatchElems, MethodInfo.GetCurrentMethod(), _
                        "Best Candidate Elems -> Collected from All Candidate Docs -> Using GetElement)", 1)
                End If
            End If

            ' We need to Trim the Match Collection.  MORE than one match for the same Target Element could have been
            ' found in this average pass. ie. Instances of a Target Elem in multiple Frames nested within a host
            ' Doc. ie. You run the same script a second time and the code encounters two elements where there
            ' was only one before between executions.  We should use the element in the most recently visited frame to
            ' maintain integrity to the original script.
            objMatchElems.TrimToFirstMatchGroup()
            ' Must follow TrimToFirstMatchGroup so both collections hold the same survivors. The
            ' branches below read item 1 of each and pair them by ExtCollectionIndex.
            objElemCandidates.SyncCollectionWithMatchCollection(objMatchElems)

            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    DiagnosticDump_MatchingElems(objElemCandidates, objMatchElems, MethodInfo.GetCurrentMethod(), _
                         "Aft TrimToFirstMatchGroup -> Best Candidate Elems", 1)
                End If
            End If

        End If

        If objElemCandidates.Count = 0 Then
            ' NO Match Found!
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Found NO Candidate Elems that match the Target Elem!")
            End If

        ElseIf objElemCandidates.Count = 1 Then

            ' EXACTLY ONE match found! 

            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "FOUND ONE HTML Element Candidate!")
            End If

            ' Get this elem from the search candidates object.
            objSearchCandidate_Elem = GetSearchCandidate_Elem(objElemCandidates(1))
            ' Copy the Match info associated with the Element Search Candidates. Note that this Match Info 
            ' indicates detailed info on how the Target Elem was found to match within the host Doc. We have to 
            ' get the Elem Match Info out of the elem match object collection.
            objTargetElem_MatchObj.Copy(objMatchElems.ItemByExtCollectionIndex(1))


        ElseIf objElemCandidates.Count > 1 Then

            ' Several matches found!
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Found " & objElemCandidates.Count & " HTML Elem Candidates -> Trim to ONE Element via RefineElemSearch_ITI_Elems().")
            End If

            ' This may shrink objElemCandidates, so the count is tested again. If no candidates
            ' are left, neither branch below runs and Nothing is returned.
            RefineElemSearch_ITI_Elems(objElemCandidates, objMatchElems, objAction)

            If objElemCandidates.Count = 1 Then

                ' The narrowing search process has narrowed the candidate list down to exactly one element. 
                ' We're done with this pass!

                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "FOUND ONE HTML Element Candidate!")
                End If

                ' Get this elem from the search candidates object.
                objSearchCandidate_Elem = GetSearchCandidate_Elem(objElemCandidates(1))
                ' Copy the Match info associated with the Element Search Candidates. Note that this Match Info 
                ' indicates detailed info on how the Target Elem was found to match within the host Doc. We have to 
                ' get the Elem Match Info out of the elem match object collection.
                objTargetElem_MatchObj.Copy(objMatchElems.ItemByExtCollectionIndex(1))


            ElseIf objElemCandidates.Count > 1 Then

                ' The current set of candidates, although matches, are ambiguous without additional elements 
                ' on the page being searched (Target Related Elements). If additional elements are found on 
                ' the page that also meet the same match criteria as the Target Elements, we'll have to figure 
                ' out which is best of the elements that meet the same matching criteria.  
                ' Note that RefineElemSearch() requires Target Related Elements as input arguments. 

                ' Diagnostics
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then
                        DiagnosticDump_MatchingElems(objElemCandidates, objMatchElems, MethodInfo.GetCurrentMethod(), "Found " & objElemCandidates.Count & _
                           " HTML Elem Candidates. Before Trimming candidate list to ONE Element via RefineElemSearch().", 0)
                    End If
                End If

                ' objTargetElem_MatchObj is passed to RefineElemSearch here rather than copied as
                ' in the branches above.
                objSearchCandidate_Elem = RefineElemSearch(objElemCandidates, objMatchElems, objAction, objTargetElem_MatchObj)

            End If

        End If

SearchDocGroupForTargetElem_Exit:

        On Error Resume Next

        ' The result is taken before the locals are cleared below. Setting the local to Nothing
        ' afterwards does not change the returned reference.
        SearchDocGroupForTargetElem = objSearchCandidate_Elem

        ' Diagnostics
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                If objSearchCandidate_Elem Is Nothing Then
                    Me.mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Target HTML Element NOT Found")
                Else
                    Me.mobjDiagnostics.AddTraceDivider("*")
                    AddElemTraceItem(MethodInfo.GetCurrentMethod, "Target HTML Element FOUND:", objSearchCandidate_Elem, 1)
                    Me.mobjDiagnostics.AddTraceDivider("*")
                End If
            End If
        End If

        objSearchCandidate_Elem = Nothing
        objHTMLDoc_CandidateDoc = Nothing
        objDocMatchObj = Nothing
        ' The collections are disposed on every path, including the early GoTo when an argument is
        ' Nothing. They start as Nothing, so an early exit skips this.
        If Not objElemCandidates Is Nothing Then
            objElemCandidates.Dispose()
            objElemCandidates = Nothing
        End If
        If Not objMatchElems Is Nothing Then
            objMatchElems.Dispose()
            objMatchElems = Nothing
        End If

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), CInt(gConstTraceIndentLevelZero), GalvoTra.genmTraceLineColor.genmTraceLineColorNone)
        End If
        ' Keeps the normal path from falling into the error handler.
        Exit Function


SearchDocGroupForTargetElem_Error:

        Dim intErrNumber As Integer
        Dim strErrDescription As String
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, intErrNumber, strErrDescription, CInt(gConstTraceIndentLevelZero), GalvoTra.genmTraceLineColor.genmTraceLineColorError)
            End If
        End If
        ' Continues with the statement after the failing one. An error during one doc's search
        ' moves on to the next doc, and the exit block still returns whatever element was set and
        ' disposes the collections.
        Resume Next

    End Function


End Class
