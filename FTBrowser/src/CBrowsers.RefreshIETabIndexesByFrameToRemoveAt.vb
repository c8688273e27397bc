' Partial CBrowsers adds IE-frame tab indexing, document and table refresh passes, and removal
' overrides to the Browser collection, all iterating its own items with For Each.
' RefreshBrowserIETabIndexValues_ByIEFrame restores and raises the frame window, saves the mouse
' cursor, and sends one tab-switch keystroke per Browser. After each switch it stamps the visible
' Browser with its tab number, then restores window order and cursor in a cleanup block. The
' refresh subs pass work down to each CBrowser or each CHTMLDoc's Tables. Remove detaches event
' handlers, disposes the Browser, removes its key and then releases its Shell Windows cookie.
' Every method traces errors through mobjDiagnostics rather than raising them.
Imports System.Reflection
Imports FTBrowser.CBrowsers
Imports EvlaRo.modHTMLDiagnostics
Imports FenreBex.modAPI_Windows

Imports mshtml.HTMLDocumentClass

Partial Public Class CBrowsers
    Inherits FTCollection.CGeneric_Collection
    Implements IDisposable

    ''' <summary>
    ''' Numbering is positional: the loop sends a keystroke for tab N, waits, and asks
    ''' GetCurrentlyVisibleBrowser which Browser is now showing, then gives that Browser index N.
    ''' The result depends on the switch having actually taken effect before the visible Browser is
    ''' read.
    ''' </summary>
    Public Function RefreshBrowserIETabIndexValues_ByIEFrame(ByVal hwndIEFrame As IntPtr) As Boolean
        '*******************************************************************
        'Purpose: Switches through every IE Tab of the IE Frame window and stores each visible
        '         Browser's IE Tab Index.
        'Returns: TRUE if every Browser of the IE Frame window received an IE Tab Index.
        '*******************************************************************
        Dim blnIEFrameIsTopMost As Boolean
        Dim rectIEFrame As FTWin32.modAPI_Windows.RECT
        Dim blnCursorPosSaved As Boolean
        Dim intBrowserCount As Integer
        Dim objCursorPos As FTWin32.CPointApi = Nothing
        Dim intIETabIndex As Integer
        Dim strKeystrokes As String
        Dim objTimer As FTTimer.CHighPerformanceTimer
        Dim objVisibleBrowser As CBrowser
        Dim intCenterX As Integer
        Dim intTopY As Integer
        Dim hwndIEServer As IntPtr
        Dim intErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo ErrorHandler

        ' The result stays False unless the verification loop finds no Browser of this frame with
        ' an index of 0, so any early jump to CleanUp reports failure.
        RefreshBrowserIETabIndexValues_ByIEFrame = False

        ' A zero handle skips straight to cleanup; both restore flags are still False there, so
        ' window order and cursor are left untouched.
        If hwndIEFrame = IntPtr.Zero Then GoTo CleanUp

        blnIEFrameIsTopMost = False
        blnCursorPosSaved = False
        objTimer = New FTTimer.CHighPerformanceTimer()

        ' A minimized frame is restored first and given 100 ms to redraw, since a keystroke sent
        ' to an iconic window would not switch visible tabs.
        If mobjFTWin32.IsIconic(hwndIEFrame) Then
            mobjFTWin32.ShowWindow(hwndIEFrame, FenreBex.genmShowWindow.SW_RESTORE)
            objTimer.Pause(100, 0)
        End If

        ' The flag is set only after the call returns, so cleanup undoes the topmost state only
        ' when this step was reached.
        mobjFTWin32.BringWindowTopMost(hwndIEFrame, IntPtr.Zero, True, 50, GalvoTra.genmOpMode.None, True, 200)
        blnIEFrameIsTopMost = True

        mobjFTWin32.GetWindowScreenRect(hwndIEFrame, rectIEFrame)
        ' Example: Left 100 and Right 901 give 1001 / 2 = 500.5, which CInt rounds to even, giving
        ' 500; intTopY sits 15 pixels below the frame's top edge.
        intCenterX = CInt((rectIEFrame.Left + rectIEFrame.Right) / 2)
        intTopY = rectIEFrame.Top + 15

        'Save the current Mouse Cursor position so that it can be restored afterwards
        objCursorPos = New FTWin32.CPointApi()
        ' The cursor position is captured before any keystrokes, and blnCursorPosSaved lets
        ' cleanup put it back only when this capture happened.
        mobjFTWin32.GetCursorPos(objCursorPos.X, objCursorPos.Y)
        blnCursorPosSaved = True

        ' Clearing runs before the count and the switching, because the final check treats an
        ' index of 0 as not assigned and would otherwise accept values left from an earlier pass.
        ClearBrowserIETabIndexesForIEFrameWindow(hwndIEFrame)
        intBrowserCount = GetTotalBrowserCountInIEFrameWindow(hwndIEFrame)

        ' The loop runs once per Browser counted for this frame, so a count of 0 skips the loop
        ' and the final check decides the result alone.
        For intIETabIndex = 1 To intBrowserCount
            ' Select Case takes the first matching branch, so Case intBrowserCount is reached only
            ' when the count is 9 or more. Example with 11 Browsers: tabs 1 to 8 use Ctrl+1 to
            ' Ctrl+8, tabs 9 and 10 use Ctrl+Tab from the previous tab, and tab 11 uses Ctrl+9,
            ' the last-tab shortcut.
            Select Case intIETabIndex
                Case 1
                    strKeystrokes = "[^CTRL+1]"
                Case 2
                    strKeystrokes = "[^CTRL+2]"
                Case 3
                    strKeystrokes = "[^CTRL+3]"
                Case 4
                    strKeystrokes = "[^CTRL+4]"
                Case 5
                    strKeystrokes = "[^CTRL+5]"
                Case 6
                    strKeystrokes = "[^CTRL+6]"
                Case 7
                    strKeystrokes = "[^CTRL+7]"
                Case 8
                    strKeystrokes = "[^CTRL+8]"
                Case intBrowserCount
                    strKeystrokes = "[^CTRL+9]"
                Case Else
                    strKeystrokes = "[^CTRL+TAB]"
            End Select

            ' The first switch is made with False as the third argument and a 100 ms settle time.
            ' Every later switch passes True and waits only 10 ms, relying on the frame already
            ' being active.
            If intIETabIndex = 1 Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Send Keystroke (" & strKeystrokes & ") -> intIETabIndex = " & intIETabIndex, 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                End If

                If SwitchIETab_OneTabOnly(strKeystrokes, hwndIEFrame, False) Then
                    objTimer.Pause(100, 0)
                    ' When no Browser is reported as visible, that tab number is simply not
                    ' assigned, which later makes the function return False.
                    objVisibleBrowser = GetCurrentlyVisibleBrowser(hwndIEFrame)
                    If objVisibleBrowser IsNot Nothing Then
                        hwndIEServer = objVisibleBrowser.HwndIEServer
                        objVisibleBrowser.IETabIndex = intIETabIndex
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "objVisibleBrowser.hwndIEServer = " & Hex(objVisibleBrowser.HwndIEServer.ToInt32).ToString & " -> intIETabIndex = " & intIETabIndex, 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                        End If
                    End If
                End If
            Else
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Send Keystroke (" & strKeystrokes & ") -> intIETabIndex = " & intIETabIndex, 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                End If

                If SwitchIETab_OneTabOnly(strKeystrokes, hwndIEFrame, True) Then
                    objTimer.Pause(10, 0)
                    objVisibleBrowser = GetCurrentlyVisibleBrowser(hwndIEFrame)
                    If objVisibleBrowser IsNot Nothing Then
                        objVisibleBrowser.IETabIndex = intIETabIndex
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "objVisibleBrowser.hwndIEServer = " & Hex(objVisibleBrowser.HwndIEServer.ToInt32).ToString & " -> intIETabIndex = " & intIETabIndex, 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                        End If
                    End If
                End If
            End If
        Next

        'Verify that every Browser of the IE Frame window received an IE Tab Index
        For Each objBrowser As CBrowser In Me
            ' Only Browsers whose main frame handle equals hwndIEFrame are checked; Browsers of
            ' other frames never affect the result.
            If objBrowser.HwndMainIEFrame = hwndIEFrame Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "objBrowser.hwndIEServer = " & Hex(objBrowser.HwndIEServer.ToInt32).ToString & " -> objBrowser.IETabIndex = " & objBrowser.IETabIndex, 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                End If

                ' The first unassigned Browser ends the check at once and jumps to cleanup with
                ' the result still False.
                If objBrowser.IETabIndex = 0 Then
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Found a CBrowser.IETabIndex that was NOT SET! -> Function FAILED -> Return FALSE!", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                    End If
                    GoTo CleanUp
                End If
            End If
        Next

        RefreshBrowserIETabIndexValues_ByIEFrame = True

CleanUp:
        ' From here errors are ignored, so a failure while restoring window order still lets the
        ' cursor be restored.
        On Error Resume Next

        If blnIEFrameIsTopMost Then
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "blnIEFrameIsTopMost = True -> RESTORE IE App's ORIGINAL NON-Topmost status and give Foxtrot the Input Focus", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Bef call to -> BringWindowTopMost(hwndIEFrame=" & Hex(hwndIEFrame.ToInt32).ToString & ", False, , mobjSession.OpMode=" & mobjSessionSettings.OpMode & ")", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
            End If

            ' The frame loses its topmost state and input goes to the handle in
            ' mobjSessionSettings.FTAppHandle. The op mode is Edit while FoxtrotIsStarting is set,
            ' otherwise the session's OpMode; IIf evaluates both alternatives before choosing.
            mobjFTWin32.BringWindowTopMost(hwndIEFrame, mobjSessionSettings.FTAppHandle, False, 50, CType(IIf(mobjSessionSettings.FoxtrotIsStarting, GalvoTra.genmOpMode.Edit, mobjSessionSettings.OpMode), GalvoTra.genmOpMode), False, 500)

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Aft call to -> BringWindowTopMost(hwndIEFrame=" & Hex(hwndIEFrame.ToInt32).ToString & ", False, , mobjSession.OpMode=" & mobjSessionSettings.OpMode & ")", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
            End If

            blnIEFrameIsTopMost = False
        End If

        If blnCursorPosSaved Then
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "RESTORE Mouse Cursor to Original Position BEFORE the Send > (X,Y) => (" & objCursorPos.X & "," & objCursorPos.Y & ")", 1, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
            End If
            ' The cursor goes back to the coordinates captured before the keystrokes, even when
            ' indexing failed.
            mobjFTWin32.SetCursorPos(objCursorPos.X, objCursorPos.Y)
        End If

        objCursorPos = Nothing
        objTimer = Nothing
        objVisibleBrowser = Nothing

        Exit Function

ErrorHandler:
        intErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.Red)
        End If
        ' Resume Next continues with the statement after the failing one, so a failed switch or
        ' trace call lets the loop go on to the next tab.
        Resume Next
    End Function

    ''' <summary>
    ''' Each Browser's RefreshDocuments is called in collection order. A failure is traced, and
    ''' Resume Next carries on with the remaining Browsers.
    ''' </summary>
    Public Sub RefreshDocCollection()
        Dim intErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.Black)
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Go through ALL Browsers and REFRESH each Browser's collection of Documents (MAIN and CHILD Frame Docs).", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
        End If

        For Each objBrowser As CBrowser In Me
            objBrowser.RefreshDocuments()
        Next

        On Error Resume Next

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.Black)
        End If

        Exit Sub

ErrorHandler:
        intErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.Red)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' The search stops at the first matching document across all Browsers. If objHTMLDoc is
    ''' Nothing, no document can match, because only non-Nothing documents are compared, and nothing
    ''' is refreshed.
    ''' </summary>
    Public Sub RefreshDocsTableCollection(ByRef objHTMLDoc As mshtml.HTMLDocument)
        Dim intErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.Black)
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Go through ALL Browsers and REFRESH each Document's Tables Collection.", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
        End If

        For Each objBrowser As CBrowser In Me
            For Each objDoc As CHTMLDoc In objBrowser.HTMLDocs
                ' A document matches by reference or by sharing the same firstChild. The firstChild
                ' side is only evaluated when both documents and their firstChild exist. Only the
                ' first match is refreshed.
                If objDoc.HTMLDoc IsNot Nothing AndAlso (objDoc.HTMLDoc Is objHTMLDoc OrElse (objHTMLDoc IsNot Nothing AndAlso objDoc.HTMLDoc.firstChild IsNot Nothing AndAlso objDoc.HTMLDoc.firstChild Is objHTMLDoc.firstChild)) Then
                    objDoc.Tables.RefreshTables(objDoc.HTMLDoc)
                    ' GoTo leaves both nested loops at once, so later Browsers are never examined
                    ' after a match.
                    GoTo ExitSub
                End If
            Next
        Next

ExitSub:
        On Error Resume Next

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.Black)
        End If

        Exit Sub

ErrorHandler:
        intErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.Red)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Unlike RefreshDocsTableCollection, every document of every Browser is refreshed, including
    ''' ones whose HTMLDoc is Nothing, which is passed to RefreshTables as is.
    ''' </summary>
    Public Sub RefreshDocTableCollections()
        Dim intErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.Black)
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Go through ALL Browsers and REFRESH each Document's Tables Collection.", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
        End If

        For Each objBrowser As CBrowser In Me
            For Each objDoc As CHTMLDoc In objBrowser.HTMLDocs
                objDoc.Tables.RefreshTables(objDoc.HTMLDoc)
            Next
        Next

        On Error Resume Next

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.Black)
        End If

        Exit Sub

ErrorHandler:
        intErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.Red)
        End If
        ' An error in one document's refresh is traced, and execution resumes after it, so the
        ' remaining documents are still refreshed.
        Resume Next
    End Sub

    ''' <summary>
    ''' Only Browsers with no documents at all are refreshed; the others keep their current document
    ''' lists.
    ''' </summary>
    Public Sub RefreshMissingDocs()
        Dim intErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.Black)
        End If

        For Each objBrowser As CBrowser In Me
            ' And does not short-circuit, so MainHTMLDoc is read even when Count is not 0; a
            ' Browser qualifies only when both conditions hold.
            If objBrowser.HTMLDocs.Count = 0 And objBrowser.HTMLDocs.MainHTMLDoc Is Nothing Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "FOUND Browser with MISSING Docs -> objBrowser: HwndIEFrameTab(" & Hex(objBrowser.HwndIEFrameTab.ToInt32).ToString & "), HwndMainIEFrame(" & Hex(objBrowser.HwndMainIEFrame.ToInt32).ToString & "), HwndIEServer(" & Hex(objBrowser.HwndIEServer.ToInt32).ToString & "), HwndTopParentWindow(" & Hex(objBrowser.HwndTopParentWindow.ToInt32).ToString & ") -> Call -> CBrowser.RefreshDocuments", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                End If

                ' In debug builds the message box is modal, so each missing Browser blocks the
                ' refresh until the user clicks OK.
#If DEBUG Then
                MsgBox("Found Browser With Missing Doc -> HwndIEFrameTab(" & Hex(objBrowser.HwndIEFrameTab.ToInt32).ToString & ") -> RefreshDocuments", MsgBoxStyle.OkOnly, MethodBase.GetCurrentMethod.ToString)
#End If

                objBrowser.RefreshDocuments()
            End If
        Next

        On Error Resume Next

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.Black)
        End If

        Exit Sub

ErrorHandler:
        intErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.Red)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns False when the key is absent, when no Browser comes back for it, or when an error
    ''' occurs before MyBase.Remove runs. Errors jump to ExitFunction, so the remaining steps are
    ''' skipped rather than resumed.
    ''' </summary>
    Public Overrides Function Remove(ByVal strKey As String) As Boolean
        Dim objBrowser As CBrowser
        Dim intCookie As Integer

        On Error GoTo ErrorHandler

        If MyBase.ItemExists(strKey) Then
            objBrowser = Browser(strKey)
            If objBrowser IsNot Nothing Then
                ' The cookie is read before Dispose, because it is still needed after the Browser
                ' is gone to release its Shell Windows registration.
                intCookie = objBrowser.Cookie

                ' Handlers are detached before disposal so this collection no longer receives
                ' RefindHwndIEServer or FindElementsParentDoc events from the removed Browser.
                RemoveHandler objBrowser.RefindHwndIEServer, AddressOf RefindHwndIEServer_EventHandler
                RemoveHandler objBrowser.FindElementsParentDoc, AddressOf FindElementsParentDoc_EventHandler

                objBrowser.Dispose()
                objBrowser = Nothing

                ' The base collection removal happens after disposal, so a Dispose failure leaves
                ' the key in the collection.
                Remove = MyBase.Remove(strKey)

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "After removing CBrowser(" & strKey & ") -> Cookie(" & intCookie & ")", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Bef Call -> CShellWindowsEventHandlerThreads.RemoveItem(" & intCookie & ", WindowRegistered) -> To Stop STA Thread and Dispose of Thread Object", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                End If

                ' The registration is released with the cookie saved earlier and the
                ' WindowRegistered event type, only after the Browser has left the collection.
                mobjShellWindowsEventHandler.ShellWindowsEventHandlerThreads.RemoveItem(intCookie, GalvoTra.genmShellWindowsEventType.WindowRegistered)

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Aft Call -> CShellWindowsEventHandlerThreads.RemoveItem(" & intCookie & ", WindowRegistered) -> To Stop STA Thread and Dispose of Thread Object", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                End If
            End If
        End If

ExitFunction:
        On Error Resume Next
        objBrowser = Nothing
        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.Red)
        End If
        GoTo ExitFunction
    End Function

    ''' <summary>
    ''' Removal by position is handed to RemoveByIndex; any error is traced and the sub returns
    ''' without raising it.
    ''' </summary>
    Public Overrides Sub RemoveAt(ByVal intPositionIndex As Integer)
        On Error GoTo ErrorHandler

        RemoveByIndex(intPositionIndex)

ExitSub:
        On Error Resume Next
        Exit Sub

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.Red)
        End If
        GoTo ExitSub
    End Sub

End Class
