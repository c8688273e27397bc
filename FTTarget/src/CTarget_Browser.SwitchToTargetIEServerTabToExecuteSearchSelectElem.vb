' Brings the browser tab that holds a given HTML element to the front, normalizes element names or
' IDs that carry changing numbers, copies search-candidate collections together with their match
' objects, and selects an option in a SELECT element. SwitchToTargetIEServerTab finds the
' element's host "Internet Explorer_Server" window, maps it to a CBrowser, restores a minimized
' frame, and retries the tab switch, refreshing tab indexes when SwitchIETab reports them out of
' sync. Execute_Search_SelectElem reads its search options from the action's extended properties,
' finds the option index, and then chooses how to select it from the class of the element's host
' window. Each method handles errors with On Error GoTo, traces the error number and text, and
' resumes at the next statement, so a failing step does not end the method.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports System.Drawing.Size
Imports System.Drawing.Point
Imports System.Text.RegularExpressions
Imports FTWin32.CWin32Helper
Imports GalvoTra.genmTraceLineColor
Imports GalvoTra.genmSearchBeginsAt
Imports GalvoTra.genmMultipleIEInstances
Imports FenreBex.genmWindowStandardStyles
Imports FenreBex.genmWindowExtendedStyles
Imports FenreBex.genmShowWindow
Imports FTScriptProject.CProperty
Imports mshtml
Imports SHDocVw
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.MsgBoxResult
Imports Microsoft.VisualBasic.MsgBoxStyle
Imports FTTimer.CStopWatch

Partial Public Class CTarget_Browser
	Implements IDisposable

    ''' <summary>
    ''' Returns True in three cases: the single-tab flag is set, the target server window is already
    ''' visible, or a SwitchIETab attempt succeeds. Otherwise it returns False. hwndParentIEServer
    ''' and objElemsScreenRect are ByRef outputs filled by GetElemsParentIEServerHandle, so callers
    ''' get the handle even when the result is False. In the single-tab branch the lookup is skipped
    ''' and both outputs keep whatever the caller passed in.
    ''' </summary>
    Public Function SwitchToTargetIEServerTab(ByVal objHTMLElem As mshtml.IHTMLElement, Optional ByVal blnGiveIEWindowInputFocus As Boolean = False, Optional ByRef hwndParentIEServer As IntPtr = Nothing, Optional ByRef objElemsScreenRect As FTWin32.CRect = Nothing) As Boolean

        Const cstrSingleTabSupport_DISABLED As String = "Single IE Tab Support -> Return True!"
        ' Counted from 0 with a "<=" test, so SwitchIETab is tried at most six times (counter
        ' values 0 through 5) before the method gives up and returns False.
        Const cintMaxIETabSwitchRetryCount As Integer = 5
        ' Counted from 1 with a "<=" test, so each failed, out-of-sync switch attempt allows up to
        ' five refresh calls.
        Const cintMaxRefreshBrowserIETabIndexesRetryCount As Integer = 5

        Dim objBrowser As FTBrowser.CBrowser = Nothing

        On Error GoTo UnexpectedErrorHandler

        ' Setting False first means every early Exit Function, and every path that never sets
        ' True, reports failure.
        SwitchToTargetIEServerTab = False

        ' A missing element returns False without writing a trace.
        If (objHTMLElem Is Nothing) Then
            'Just Exit the Subroutine! -> Will fail on Next Action...
            Exit Function
        End If

        'Reinstated the ELSE condition of the IF(If gclsBrowser.IS_BROWSER_SUPPORT_SINGLE_IE_TAB Then) Conditional Statement, which Shuts OFF the Switching to the Proper IE TAB 
        '   when the Browser is configured for NO Browser IE TAB Support, for configured Browsers which support it... -> 09/11/2015

        If (gclsBrowser.IS_BROWSER_SUPPORT_SINGLE_IE_TAB) Then

            ' All tracing here follows one pattern: log only when mobjDiagnostics exists and
            ' IsTraceOn is set, so a missing diagnostics object never causes an error.
            If (Not (mobjDiagnostics Is Nothing)) Then

                If (mobjDiagnostics.IsTraceOn) Then

                    Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, cstrSingleTabSupport_DISABLED)

                End If
            End If

            ' With the single-tab flag set, the method assumes nothing needs switching and reports
            ' success without resolving any window handle.
            SwitchToTargetIEServerTab = True

        Else

            '********************************************************************************************************************************
            'THIS IS A CALL TO THE ONE AND ONLY WAY TO CONFIRMLY ATTEMPT TO RETRIEVE A HANDLE (hwndParentIEServer) for the "Internet Explorer_Server"
            '   CONTROL WINDOW, THAT OWNS THE TARGET TAB CONTROL, TO BE PASSED INTO FUCNTIONS ATTEMPTING TO ACTIVATE MINIMIZED WINDOWS!!!!
            '********************************************************************************************************************************
            hwndParentIEServer = GetElemsParentIEServerHandle(objHTMLElem, objElemsScreenRect)

            If (Not (mobjDiagnostics Is Nothing)) Then

                If (mobjDiagnostics.IsTraceOn) Then

                    Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "GetElemsParentIEServerHandle -> Returned -> hwndParentIEServer = " & Hex$(hwndParentIEServer.ToInt32))

                End If
            End If

            ' For an IntPtr, Nothing is the zero handle, so a failed lookup goes to the Else
            ' branch, which traces and exits with False.
            If (hwndParentIEServer <> Nothing) Then

                ' A nonzero handle can still be stale. IsWindow rejects a handle to a window that
                ' no longer exists, and the method exits with False.
                If (mobjFTWin32.IsWindow(hwndParentIEServer)) Then


                    If (Not (mobjDiagnostics Is Nothing)) Then

                        If (mobjDiagnostics.IsTraceOn) Then

                            Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "mobjFTWin32.IsWindow(hwndParentIEServer=" & Hex$(hwndParentIEServer.ToInt32) & ") = True")

                        End If
                    End If

                    ' Maps the server handle back to the CBrowser that owns it. That object
                    ' supplies the frame handle, the tab index and its own server handle for the
                    ' steps below.
                    objBrowser = GetBrowserByIEServerHandle(hwndParentIEServer)

                    If (Not (objBrowser Is Nothing)) Then

                        If (Not (mobjDiagnostics Is Nothing)) Then

                            If (mobjDiagnostics.IsTraceOn) Then

                                Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "GetBrowserByIEServerHandle(hwndParentIEServer=" & Hex$(hwndParentIEServer.ToInt32) & ") -> Successfully Returned Matching CBrowser object!")

                            End If
                        End If

                        'If the Main Browser Window (IEFrame Window) is Minimized then RESTORE it to visibility...
                        If (mobjFTWin32.IsIconic(objBrowser.HwndMainIEFrame)) Then

                            If (Not (mobjDiagnostics Is Nothing)) Then

                                If (mobjDiagnostics.IsTraceOn) Then

                                    Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "IEFrame Window (" & Hex$(hwndParentIEServer.ToInt32) & ") is MINIMIZED -> Normalize the Window!")

                                End If
                            End If

                            ' The restore targets the top-level frame handle, not the server
                            ' handle. A minimized frame is restored before its server window's
                            ' visibility is checked.
                            Call mobjFTWin32.ShowWindow(objBrowser.HwndMainIEFrame, FenreBex.genmShowWindow.gintSW_RESTORE)
                            'Provide extra time to allow the screen to redraw after UnMinimizing Window and Restoring it to its NON-Minimized Normal visible state
                            Call System.Threading.Thread.Sleep(100)

                        End If

                        ' A visible server window is taken to mean its tab is already showing, so
                        ' the method returns True without switching.
                        If (mobjFTWin32.IsWindowVisible(objBrowser.HwndIEServer)) Then

                            If (Not (mobjDiagnostics Is Nothing)) Then

                                If (mobjDiagnostics.IsTraceOn) Then

                                    Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "mobjFTWin32.IsWindow(hwndParentIEServer=" & Hex$(hwndParentIEServer.ToInt32) & ") = True -> Target 'Internet Explorer_Server' Window is ALREADY VISIBLE -> No need to Switch IE Tabs -> Return True")

                                End If
                            End If

                            SwitchToTargetIEServerTab = True

                        Else
                                'IEServer is in the back drop Tab Group

                                'This code will Attempt up to five times to Launch the Proper IE Tab and to Give the Top Level IEFrame Window Input Focus!
                                'The Logic needs to allow for a Time Out so as to NOT completely HANG the application's Window or fail to change IE Tabs (Useful if the IETabIndex is changing
                                '   in real time without using special Tab Launching buttons...)

                                If (Not (mobjDiagnostics Is Nothing)) Then

                                If (mobjDiagnostics.IsTraceOn) Then

                                    Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "mobjFTWin32.IsWindow(hwndParentIEServer=" & Hex$(hwndParentIEServer.ToInt32) & ") = False -> Target 'Internet Explorer_Server' Window is INVISIBLE -> Switch to the Proper IE Tab!")

                                End If
                            End If

                            Dim intTryCount As Integer = 0
                            ' Declared outside the loop, so its value carries over from one
                            ' attempt to the next unless SwitchIETab writes it again.
                            Dim blnIETabIndexesAreOutOfSynch As Boolean

                            ' objBrowser does not change inside the loop, so only intTryCount
                            ' bounds the loop. Because "And" evaluates both operands, both tests
                            ' run on every pass.
                            While (Not (objBrowser Is Nothing) And (intTryCount <= cintMaxIETabSwitchRetryCount))

                                ' Each attempt uses the frame handle, the stored tab index and the
                                ' server handle from objBrowser. A True result ends the loop at
                                ' once with the method returning True.
                                If (mobjBrowsers.SwitchIETab(objBrowser.HwndMainIEFrame, objBrowser.IETabIndex, objBrowser.HwndIEServer, blnIETabIndexesAreOutOfSynch)) Then

                                    If (Not (mobjDiagnostics Is Nothing)) Then

                                        If (mobjDiagnostics.IsTraceOn) Then

                                            Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "mobjBrowsers.SwitchIETab(objBrowser.HwndMainIEFrame=" & Hex$(objBrowser.HwndMainIEFrame.ToInt32) & ", objBrowser.IETabIndex=" & objBrowser.IETabIndex & ", objBrowser.hwndIEServer=" & Hex$(objBrowser.HwndIEServer.ToInt32) & ", blnIETabIndexesAreOutOfSynch (Returned " & blnIETabIndexesAreOutOfSynch & ")) -> Function returned TRUE -> Switched to IE Tab and made it VISIBLE -> Return TRUE")

                                        End If
                                    End If

                                    SwitchToTargetIEServerTab = True
                                    Exit While

                                Else

                                    If (Not (mobjDiagnostics Is Nothing)) Then

                                        If (mobjDiagnostics.IsTraceOn) Then

                                            Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "mobjBrowsers.SwitchIETab(objBrowser.HwndMainIEFrame=" & Hex$(objBrowser.HwndMainIEFrame.ToInt32) & ", objBrowser.IETabIndex=" & objBrowser.IETabIndex & ", objBrowser.hwndIEServer=" & Hex$(objBrowser.HwndIEServer.ToInt32) & ", blnIETabIndexesAreOutOfSynch (Returned " & blnIETabIndexesAreOutOfSynch & ")) -> Function returned FALSE -> FAILED to Switch to the Proper IE Tab and make it VISIBLE")

                                        End If
                                    End If

                                    ' When SwitchIETab says the stored tab indexes no longer match
                                    ' the frame, the frame's tab indexes are refreshed before the
                                    ' next attempt, so that attempt can use current values.
                                    If (blnIETabIndexesAreOutOfSynch) Then

                                        If (Not (mobjDiagnostics Is Nothing)) Then

                                            If (mobjDiagnostics.IsTraceOn) Then

                                                Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "blnIETabIndexesAreOutOfSynch = True")

                                            End If
                                        End If

                                        Dim blnRefreshSuccessful As Boolean = False
                                        Dim intRefreshTryCount As Integer = 1

                                        ' The refresh loop stops at the first success or after
                                        ' five tries. If all five fail, the outer loop still goes
                                        ' on to its next switch attempt.
                                        While (Not (blnRefreshSuccessful) And (intRefreshTryCount <= cintMaxRefreshBrowserIETabIndexesRetryCount))

                                            If (Not (mobjDiagnostics Is Nothing)) Then

                                                If (mobjDiagnostics.IsTraceOn) Then

                                                    Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Call -> RefreshBrowserIETabIndexValues_ByIEFrame(objBrowser.HwndMainIEFrame=" & Hex$(objBrowser.HwndMainIEFrame.ToInt32) & ") -> intRefreshTryCount = " & intRefreshTryCount)

                                                End If
                                            End If

                                            blnRefreshSuccessful = mobjBrowsers.RefreshBrowserIETabIndexValues_ByIEFrame(objBrowser.HwndMainIEFrame)

                                            If (Not (mobjDiagnostics Is Nothing)) Then

                                                If (mobjDiagnostics.IsTraceOn) Then

                                                    Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Call to -> RefreshBrowserIETabIndexValues_ByIEFrame(objBrowser.HwndMainIEFrame=" & Hex$(objBrowser.HwndMainIEFrame.ToInt32) & ") -> Return => " & blnRefreshSuccessful)

                                                End If
                                            End If

                                            intRefreshTryCount += 1

                                        End While

                                    End If

                                End If

                                    ' This increment sits after the If/Else. A success leaves
                                    ' through Exit While first, so only failed attempts count
                                    ' toward the limit.
                                    intTryCount += 1

                                    If (Not (mobjDiagnostics Is Nothing)) Then

                                        If (mobjDiagnostics.IsTraceOn) Then

                                            Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "RETRY calling SwitchIETab() to Switch IE Tabs to the Target IE Tab -> intTryCount = " & intTryCount)

                                        End If
                                    End If

                            End While

                        End If

                    Else

                        'objBrowser WAS NOTHING!!! -> Leave method and return False

                        If (Not (mobjDiagnostics Is Nothing)) Then

                            If (mobjDiagnostics.IsTraceOn) Then

                                Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "GetBrowserByIEServerHandle(hwndParentIEServer=" & Hex$(hwndParentIEServer.ToInt32) & ") -> Returned NOTHING! -> FAILED to Find Matching CBrowser")

                            End If
                        End If

                    End If

                Else

                    If (Not (mobjDiagnostics Is Nothing)) Then

                        If (mobjDiagnostics.IsTraceOn) Then

                            Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "mobjFTWin32.IsWindow(hwndParentIEServer=" & Hex$(hwndParentIEServer.ToInt32) & ") = False! -> Abort Function and Exit!")

                        End If
                    End If

                    ' Exit Function skips Cleanup, and the result stays False.
                    Exit Function

                End If

            Else

                If (Not (mobjDiagnostics Is Nothing)) Then

                    If (mobjDiagnostics.IsTraceOn) Then

                        Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Failed to retrieve Target Element's Parent IE Window Handle!")

                    End If
                End If

                ' The handle lookup returned zero, so no window or browser can be found and the
                ' method reports False.
                Exit Function

            End If

        End If

' Reached when the main If block finishes, including after the retry loop. It drops the CBrowser
' reference and leaves the result as last assigned.
Cleanup:

        On Error Resume Next

        objBrowser = Nothing

        Exit Function

' Err.Number and Err.Description are copied before any trace call, because another call could
' change the Err object.
UnexpectedErrorHandler:

        Dim lngError As Integer = Err.Number
        Dim strError As String = Err.Description

        If (Not (mobjDiagnostics Is Nothing)) Then

            If (mobjDiagnostics.IsTraceOn) Then

                Call mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngError, strError)

            End If
        End If

        ' Execution goes on at the statement after the one that failed, so the method continues
        ' and returns whatever value was last assigned.
        Resume Next

    End Function

    ''' <summary>
    ''' Raises FTAbortProject first, then FTError with the message, title and box style, so
    ''' listeners get the abort signal before the error details.
    ''' </summary>
    Private Sub AbortProject(ByRef strMsg As String, ByRef strMsgTitle As String, Optional ByVal intMsgBoxStyle As Integer = MsgBoxStyle.Exclamation)

        On Error GoTo UnexpectedErrorHandler

        RaiseEvent FTAbortProject(True, 999)
        RaiseEvent FTError(strMsg, strMsgTitle, 0, intMsgBoxStyle)

        Exit Sub

UnexpectedErrorHandler:

        Dim lngError As Integer = Err.Number
        Dim strError As String = Err.Description

        If (Not (mobjDiagnostics Is Nothing)) Then

            If (mobjDiagnostics.IsTraceOn) Then

                Call mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngError, strError)

            End If
        End If

        ' Errors in the event handlers are traced and then skipped, so both events are still
        ' attempted.
        Resume Next

    End Sub

    Private Function AdjustDynamicNameOrID(ByRef strElemProperty As String) As String
        On Error GoTo UnexpectedErrorHandler

        AdjustDynamicNameOrID = strElemProperty

        If (IsDynamicNameOrID_ITI(strElemProperty)) Then

            AdjustDynamicNameOrID = AdjustDynamicNameOrID_ITI(strElemProperty)

        Else

            AdjustDynamicNameOrID = AdjustDynamicNameOrID_TrailingNumeric(strElemProperty)

        End If

        On Error Resume Next

        Exit Function

UnexpectedErrorHandler:

        Dim lngError As Integer = Err.Number
        Dim strError As String = Err.Description

        If (Not (mobjDiagnostics Is Nothing)) Then

            If (mobjDiagnostics.IsTraceOn) Then

                Call mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngError, strError)

            End If
        End If

        Resume Next

    End Function

    Private Function AdjustDynamicNameOrID_ITI(ByRef strElemProperty As String) As String
        On Error GoTo UnexpectedErrorHandler

        'THIS IS AN AWSOME EXAMPLE OF RECURSION!!!!!!

        Dim strNormProp As String
        Dim intOpnIndex As Integer
        Dim intClsIndex As Integer
        Dim strIndexNumText As String
        Dim strAdjProp As String

        ' If no opener is found, or an opener has no closing "']", the text comes back unchanged.
        ' A remainder after the last match is therefore kept as it is.
        AdjustDynamicNameOrID_ITI = strElemProperty

        strNormProp = strElemProperty
        intOpnIndex = InStr(1, strNormProp, "[@Number='", vbTextCompare)

        If (intOpnIndex > 0) Then

            ' The opener is 10 characters long. Opener position plus 9 is its last character, the
            ' quote, so the search for "']" starts just after it. In the example, opener at 2
            ' gives 11, and "']" is found at 14.
            intClsIndex = (intOpnIndex + (Len("[@Number='") - 1))
            intClsIndex = InStr(intClsIndex + 1, strNormProp, "']", vbTextCompare)

            If (intClsIndex > 0) Then

                ' Joins everything up to and including the opener with the closing "']", which
                ' drops the characters between them. In the example, Left$(s, 11) & "']" gives
                ' "a[@Number='']".
                strIndexNumText = (Left$(strNormProp, (intOpnIndex + (Len("[@Number='") - 1))) & Mid$(strNormProp, intClsIndex, Len("']")))
                ' The text after the closing "']"; in the example, Mid$(s, 16) gives
                ' "b[@Number='7']".
                strAdjProp = Mid$(strNormProp, intClsIndex + Len("']"))

                If (strAdjProp > "") Then

                    ' The recursive call handles the rest of the text first, and its result is
                    ' then appended after the adjusted prefix. Each level deals with exactly one
                    ' "[@Number='...']".
                    AdjustDynamicNameOrID_ITI = AdjustDynamicNameOrID_ITI(strAdjProp)

                    AdjustDynamicNameOrID_ITI = (strIndexNumText & AdjustDynamicNameOrID_ITI)

                Else

                    AdjustDynamicNameOrID_ITI = strIndexNumText

                End If

            End If

        End If

        On Error Resume Next

        Exit Function

UnexpectedErrorHandler:

        Dim lngError As Integer = Err.Number
        Dim strError As String = Err.Description

        If (Not (mobjDiagnostics Is Nothing)) Then

            If (mobjDiagnostics.IsTraceOn) Then

                Call mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngError, strError)

            End If
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Strips trailing digits one at a time. Example: "txtName123" loses "3", "2" and "1" and
    ''' returns "txtName". Text that is all digits shrinks to "", where Right$ returns "" and
    ''' IsNumeric("") is False, so the loop stops with an empty result.
    ''' </summary>
    Private Function AdjustDynamicNameOrID_TrailingNumeric(ByRef strElemProperty As String) As String
        On Error GoTo UnexpectedErrorHandler

        Dim strNormProp As String
        Dim strTstChr As String
        Dim blnEndsWithNumber As Boolean

        AdjustDynamicNameOrID_TrailingNumeric = strElemProperty

        strNormProp = strElemProperty
        blnEndsWithNumber = True

        While (blnEndsWithNumber)

            strTstChr = Right$(strNormProp, 1)

            If (IsNumeric(strTstChr)) Then

                ' Drops the last character only after it tests as numeric, so characters before
                ' the trailing run are never touched.
                strNormProp = Mid$(strNormProp, 1, Len(strNormProp) - 1)

            Else

                blnEndsWithNumber = False
                Exit While

            End If

        End While

        AdjustDynamicNameOrID_TrailingNumeric = strNormProp

        Exit Function

UnexpectedErrorHandler:

        Dim lngError As Integer = Err.Number
        Dim strError As String = Err.Description

        If (Not (mobjDiagnostics Is Nothing)) Then

            If (mobjDiagnostics.IsTraceOn) Then

                Call mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngError, strError)

            End If
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Copies each table candidate, rebuilt from its browser, document and table keys, into the
    ''' destination. The source match object at the same 1-based index is inserted at the
    ''' destination's new count, which keeps the two destination collections aligned. Example: a
    ''' destination holding 3 items and a source of 2 gets new entries at positions 4 and 5.
    ''' </summary>
    Private Sub CopyMatchCollection_HTMLTables(ByRef objSourceTables As FTBrowser.CSearchCandidates, ByRef objSource_MatchObjs As JalriRel.CMatchCollection, ByRef objDestinationTables As FTBrowser.CSearchCandidates, ByRef objDestination_MatchObjs As JalriRel.CMatchCollection, ByVal blnClearDestinationBefCopy As Boolean)

        Dim objTableCandidate As FTBrowser.CSearchCandidate = Nothing

        On Error GoTo UnexpectedErrorHandler

        ' If any of the four collections is missing, the method traces at level 2 and copies
        ' nothing.
        If ((objSourceTables Is Nothing) Or (objSource_MatchObjs Is Nothing) Or (objDestinationTables Is Nothing) Or (objDestination_MatchObjs Is Nothing)) Then

            If (Not (mobjDiagnostics Is Nothing)) Then

                If (mobjDiagnostics.IsTraceOn) Then

                    Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Incoming Param Is Nothing! -> ABORT Function", 2)

                End If
            End If

            Exit Sub

        End If

        ' Both destination collections are cleared together so their counts stay paired. Without
        ' clearing, the copies are appended after the existing entries.
        If (blnClearDestinationBefCopy) Then

            Call objDestinationTables.ClearCollection()
            Call objDestination_MatchObjs.ClearCollection(True)

        End If

        For lngLoopCtr As Integer = 1 To objSourceTables.Count

            ' Source candidates and source match objects are both read by the same loop index, so
            ' the code relies on the two source collections being in the same order.
            objTableCandidate = objSourceTables(lngLoopCtr)

            Call objDestinationTables.AddTableCandidate(objTableCandidate.ParentBrowserKey, objTableCandidate.HTMLDocKey, objTableCandidate.HTMLTableKey)
            Call objDestination_MatchObjs.InsertMatchObject(objSource_MatchObjs.ItemByExtCollectionIndex(lngLoopCtr), objDestinationTables.Count)

        Next


        On Error Resume Next

        objTableCandidate = Nothing

        Exit Sub

UnexpectedErrorHandler:

        Dim lngError As Integer = Err.Number
        Dim strError As String = Err.Description

        If (Not (mobjDiagnostics Is Nothing)) Then

            If (mobjDiagnostics.IsTraceOn) Then

                Call mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngError, strError)

            End If
        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Works the same way as the table copy, but rebuilds element candidates from their element
    ''' source index. Clearing the destination is the default here.
    ''' </summary>
    Private Sub CopyMatchCollection_IHTMLElems(ByRef objSourceElems As FTBrowser.CSearchCandidates, ByRef objSource_MatchObjs As JalriRel.CMatchCollection, ByRef objDestinationElems As FTBrowser.CSearchCandidates, ByRef objDestination_MatchObjs As JalriRel.CMatchCollection, Optional ByVal blnClearDestinationBefCopy As Boolean = True)

        Dim objElemCandidate As FTBrowser.CSearchCandidate = Nothing

        On Error GoTo UnexpectedErrorHandler

        If ((objSourceElems Is Nothing) Or (objSource_MatchObjs Is Nothing) Or (objDestinationElems Is Nothing) Or (objDestination_MatchObjs Is Nothing)) Then

            If (Not (mobjDiagnostics Is Nothing)) Then

                If (mobjDiagnostics.IsTraceOn) Then

                    Call mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Incoming Param Is Nothing! -> ABORT Function", 2)

                End If
            End If

            Exit Sub

        End If

        If (blnClearDestinationBefCopy) Then

            Call objDestinationElems.ClearCollection()
            Call objDestination_MatchObjs.ClearCollection(True)

        End If

        For lngLoopCtr As Integer = 1 To objSourceElems.Count

            objElemCandidate = objSourceElems(lngLoopCtr)

            Call objDestinationElems.AddElemCandidate(objElemCandidate.ParentBrowserKey, objElemCandidate.HTMLDocKey, objElemCandidate.ElemSourceIndex)
            ' The match object is inserted at the destination's count just after AddElemCandidate,
            ' so each match object lands at the same index as its candidate.
            Call objDestination_MatchObjs.InsertMatchObject(objSource_MatchObjs.ItemByExtCollectionIndex(lngLoopCtr), objDestinationElems.Count)

        Next

        On Error Resume Next

        objElemCandidate = Nothing

        Exit Sub

UnexpectedErrorHandler:

        Dim lngError As Integer = Err.Number
        Dim strError As String = Err.Description

        If (Not (mobjDiagnostics Is Nothing)) Then

            If (mobjDiagnostics.IsTraceOn) Then

                Call mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngError, strError)

            End If
        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Returns True only when the chosen selection path reports a successful result. A missing
    ''' action or element, a non-SELECT tag, no matching option, or a zero host handle all return
    ''' False.
    ''' </summary>
    Private Function Execute_Search_SelectElem(ByRef objAction As FTScriptProject.CAction, ByVal objSelectElem As mshtml.IHTMLSelectElement, ByRef strSearchString As String) As Boolean

        Dim blnVerifyResults As Boolean

        On Error GoTo UnexpectedErrorHandler

        Execute_Search_SelectElem = False

        If (Not (mobjDiagnostics Is Nothing)) Then

            If (mobjDiagnostics.IsTraceOn) Then

                Call mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod, 3)

            End If
        End If

        'Search relevant CBrowser's document collection for the SelectElem object
        'Verify object
        'Search HTML SelectElem for requested item using (Search String, OptionTextProperty, ByRef blnAllowWildcards)

        Dim objElemAsIHTMLElem As mshtml.IHTMLElement
        Dim blnAllowWildcards As Boolean

        ' -1 means no option was found. Any other value is the index passed on to the selection
        ' step.
        Dim intItemIndexFound As Integer = -1
        Dim lngHWND_WndSelectComboBox As IntPtr
        Dim strWndClassName As String

        If ((objAction Is Nothing) Or (objSelectElem Is Nothing)) Then
            Exit Function
        End If

        objElemAsIHTMLElem = objSelectElem

        If (objElemAsIHTMLElem.tagName <> "SELECT") Then
            GoTo Cleanup
        End If

        With objAction.ExtProp

            ' ALLOWWILDCARDS is optional and defaults to False. BEGINSAT, IGNORECASE, PARTIALMATCH
            ' and IGNOREBEGENDSPACES are read without an existence check.
            If (.PropertyExists("ALLOWWILDCARDS")) Then

                blnAllowWildcards = CBool(.Value("ALLOWWILDCARDS"))

            Else

                blnAllowWildcards = False

            End If

            ' BEGINSAT becomes a Boolean that is True only when it equals genmSearchBeginsAtTop;
            ' any other setting passes False.
            intItemIndexFound = SelectElem_FindItem(objSelectElem, strSearchString, (IIf((CType(.Value("BEGINSAT"), GalvoTra.genmSearchBeginsAt) = GalvoTra.genmSearchBeginsAt.genmSearchBeginsAtTop), True, False)), CBool(.Value("IGNORECASE")), CBool(.Value("PARTIALMATCH")), CBool(.Value("IGNOREBEGENDSPACES")), False, "", blnAllowWildcards)

        End With

        If (intItemIndexFound = -1) Then

            'VERIFICATION_FAILED!! -> Unable to Locate the Option to SELECT with these specifications (intSearchProperty, strSearchString, intOptionProperty, enmSearchBeginsAt, blnIgnoreCase, blnPartialMatch)
            '   This will be Captured by the Controlling Subrountine from the vntReturnValue Argument!
            GoTo Cleanup

        Else

            ' The element is scrolled into view and given focus before its host window is looked
            ' up and the option index is applied.
            Call objElemAsIHTMLElem.scrollIntoView(Type.Missing)
            Call CType(objElemAsIHTMLElem, IHTMLElement2).focus()

            ' Uses the same handle helper as SwitchToTargetIEServerTab. The class name of the
            ' returned window, not the element itself, decides how the selection is made.
            lngHWND_WndSelectComboBox = GetElemsParentIEServerHandle(objElemAsIHTMLElem)

            If (lngHWND_WndSelectComboBox = Nothing) Then
                GoTo Cleanup
            End If

            strWndClassName = mobjFTWin32.GetWndClassName(lngHWND_WndSelectComboBox)

            ' Combobox and listbox classes are passed to event handlers along with the found
            ' index. blnVerifyResults starts as False, so it stays False unless a handler sets it.
            Select Case strWndClassName

                Case "Internet Explorer_TridentCmboBx"

                    'This is a SELECT element which is formatted into a SELECT COMBOBOX!
                    RaiseEvent ExecuteSelectItemCombobox(objAction, lngHWND_WndSelectComboBox, intItemIndexFound, blnVerifyResults)
                    Execute_Search_SelectElem = blnVerifyResults

                Case "Internet Explorer_TridentLstBox"

                    'This is a SELECT element which is formatted into a SELECT LISTBOX!
                    RaiseEvent ExecuteSelectItemListbox(objAction, lngHWND_WndSelectComboBox, intItemIndexFound, blnVerifyResults)
                    Execute_Search_SelectElem = blnVerifyResults

                ' Any other window class selects the option directly by index through
                ' Execute_SelectItem_SelectElem.
                Case Else

                    'This is a SELECT element which is formatted into a SELECT ELEMENT OBJECT INSTANCE!

                    Execute_Search_SelectElem = Execute_SelectItem_SelectElem(objElemAsIHTMLElem, intItemIndexFound, GalvoTra.genmSelectItem.genmSelectItemBy_INDEX, objAction)

            End Select

        End If


' Releases the element reference and writes the exit trace that matches the enter trace, on both
' success and failure paths that reach here.
Cleanup:

        On Error Resume Next

        objElemAsIHTMLElem = Nothing

        If (Not (mobjDiagnostics Is Nothing)) Then

            If (mobjDiagnostics.IsTraceOn) Then

                Call mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod)

            End If
        End If

        Exit Function

UnexpectedErrorHandler:

        Dim lngError As Integer = Err.Number
        Dim strError As String = Err.Description

        If (Not (mobjDiagnostics Is Nothing)) Then

            If (mobjDiagnostics.IsTraceOn) Then

                Call mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngError, strError)

            End If
        End If

        ' After an error, execution continues at the next statement, so the method can still reach
        ' Cleanup and return the last value it assigned.
        Resume Next

    End Function


End Class
