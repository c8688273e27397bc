' Resolves the window handles that make up a browser tab and maps them to CBrowser entries held in
' this collection. GetFrameTabsIEServerHwnd walks down a fixed chain of child window classes from
' a 'Frame Tab' window, GetParentIEFrameHwnd climbs up through parents to the enclosing 'IEFrame',
' and GetIEWindowHandlesFromFrameTabHandle combines the two, retrying the downward walk for a
' bounded time. GetMostRecentlyCreatedFrameTab and GetTopmostIETabsCBrowserObj search the
' collection itself; the latter looks up by the frame tab handle as a key and falls back to a
' search by server handle. All methods share mobjDiagnostics for optional tracing and mobjFTWin32
' for window queries, and each logs trapped errors to the trace before resuming or exiting.
Imports GalvoTra

Partial Public Class CBrowsers
    Inherits FTCollection.CGeneric_Collection
    Implements IDisposable

    ''' <summary>
    ''' Returns the 'Internet Explorer_Server' grandchild-of-child of a 'Frame Tab' window, or
    ''' IntPtr.Zero when the handle is zero, no longer a window, or any level of the chain is
    ''' missing.
    ''' </summary>
    Public Function GetFrameTabsIEServerHwnd(ByVal hwndFrameTab As IntPtr) As IntPtr
        On Error GoTo PROC_ERR

        ' Set first so that every path that never reaches the innermost success branch returns
        ' Zero.
        GetFrameTabsIEServerHwnd = IntPtr.Zero

        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 0)

        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Find descendant Child 'Internet Explorer_Server' Window for -> 'Frame Tab' Window (" + Hex(hwndFrameTab.ToInt32).ToString + ")")

        ' A zero handle and a handle that is no longer a window both skip the walk and fall
        ' through to PROC_EXIT with the Zero result.
        If hwndFrameTab = IntPtr.Zero Then
            If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Invalid Window Handle for 'Frame Tab' Window (0) -> Exit Function")

        ElseIf mobjFTWin32.IsWindow(hwndFrameTab) = False Then
            If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "'Frame Tab' Window (" + Hex(hwndFrameTab.ToInt32).ToString + ") does NOT Exist! -> Exit Function")

        Else
            ' FindWindowEx with a Zero child-after handle returns the first direct child of the
            ' named class and searches only one level, so the chain must match exactly: Frame Tab,
            ' then TabWindowClass, then Shell DocObject View, then Internet Explorer_Server. If a
            ' level holds several children of that class, only the first is followed.
            Dim hwndTabWindowClass As IntPtr = FindWindowEx(hwndFrameTab, IntPtr.Zero, "TabWindowClass", Nothing)
            If hwndTabWindowClass <> IntPtr.Zero Then
                If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Found Child 'TabWindowClass' Window (" + Hex(hwndTabWindowClass.ToInt32).ToString + ") of 'Frame Tab' Window (" + Hex(hwndFrameTab.ToInt32).ToString + ") -> Caption='" & mobjFTWin32.GetWndCaption(hwndTabWindowClass) & "'")

                Dim hwndShellDocObjectView As IntPtr = FindWindowEx(hwndTabWindowClass, IntPtr.Zero, "Shell DocObject View", Nothing)
                If hwndShellDocObjectView <> IntPtr.Zero Then
                    If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Found Child 'Shell DocObject View' Window (" & Hex(hwndShellDocObjectView.ToInt32).ToString & ") of 'TabWindowClass' Window (" & Hex(hwndTabWindowClass.ToInt32).ToString & ")")

                    Dim hwndIEServer As IntPtr = FindWindowEx(hwndShellDocObjectView, IntPtr.Zero, "Internet Explorer_Server", Nothing)
                    If hwndIEServer <> IntPtr.Zero Then
                        ' This is the only place a non-zero result is assigned.
                        GetFrameTabsIEServerHwnd = hwndIEServer
                        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Found Child 'Internet Explorer_Server' Window (" & Hex(hwndIEServer.ToInt32).ToString & ") of 'Shell DocObject View' Window (" & Hex(hwndShellDocObjectView.ToInt32).ToString & ")")

                    Else
                        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Could NOT find Child 'Internet Explorer_Server' Window of 'Shell DocObject View' Window (" & Hex(hwndShellDocObjectView.ToInt32).ToString & ")")
                    End If

                Else
                    If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Could NOT find Child 'Shell DocObject View' Window of 'TabWindowClass' Window (" & Hex(hwndTabWindowClass.ToInt32).ToString & ")")
                End If

            Else
                If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Could NOT find Child 'TabWindowClass' Window of 'Frame Tab' Window (" & Hex(hwndFrameTab.ToInt32).ToString & ")")
            End If
        End If

PROC_EXIT:
        ' Errors are ignored from here on, so a failure in the trace-exit call cannot jump back
        ' into PROC_ERR.
        On Error Resume Next
        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod, 0)

        Exit Function

PROC_ERR:
        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description, 0)

        ' Resume Next continues at the statement after the one that failed, so an error in one
        ' lookup or trace call does not abandon the walk; the result stays Zero unless the success
        ' assignment already ran.
        Resume Next

    End Function
    ''' <summary>
    ''' Fills the server, enclosing IEFrame and top-level parent handles for a frame tab. Returns
    ''' True only when a server handle was found; the other two outputs may still be set when it
    ''' returns False.
    ''' </summary>
    Public Function GetIEWindowHandlesFromFrameTabHandle(ByVal hwndFrameTab As IntPtr, ByRef hwndIEServer As IntPtr, ByRef hwndIEFrame As IntPtr, ByRef hwndTopParentWindow As IntPtr) As Boolean
        Dim myIEServerHandleTimer As FTTimer.CHighPerformanceTimer = Nothing
        Dim myPauseTimer As FTTimer.CHighPerformanceTimer = Nothing

        On Error GoTo PROC_ERR

        GetIEWindowHandlesFromFrameTabHandle = False

        ' Outputs are cleared before validation so the early exits leave all three as Zero and the
        ' method returns False.
        hwndIEServer = IntPtr.Zero
        hwndIEFrame = IntPtr.Zero
        hwndTopParentWindow = IntPtr.Zero

        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod, 0)

        If hwndFrameTab = IntPtr.Zero Then
            If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Invalid Window Handle for 'Frame Tab' Window (0) -> Exit Function")

            GoTo PROC_EXIT
        ElseIf mobjFTWin32.IsWindow(hwndFrameTab) = False Then

            If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "'Frame Tab' Window (" & Hex(hwndFrameTab.ToInt32).ToString & ") does NOT Exist! -> Exit Function")

            GoTo PROC_EXIT
        End If

        ' First attempt is made immediately, with no pause.
        hwndIEServer = GetFrameTabsIEServerHwnd(hwndFrameTab)
        If hwndIEServer = IntPtr.Zero Then
            If mobjDiagnostics?.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("<")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "FAILED to find -> 'Internet Explorer_Server' Handle -> hwndIEServer(" & Hex(hwndIEServer.ToInt32).ToString & ") -> For hwndFrameTab(" & Hex(hwndFrameTab.ToInt32).ToString & ")", 2, , True)
                mobjDiagnostics.AddTraceDivider("<")
            End If

            ' Polls for a server window that did not exist on the first try: each pass pauses 5
            ' and walks the chain again, until the first timer's elapsed value exceeds 2000. If it
            ' never appears, hwndIEServer stays Zero and the method still goes on to fill the
            ' other two outputs.
            myIEServerHandleTimer = New FTTimer.CHighPerformanceTimer
            myPauseTimer = New FTTimer.CHighPerformanceTimer
            myIEServerHandleTimer.StartTimer()
            Do Until myIEServerHandleTimer.CalculateElapsedTime > 2000
                myPauseTimer.Pause(5)

                hwndIEServer = GetFrameTabsIEServerHwnd(hwndFrameTab)
                ' Success here is a strictly positive handle value rather than a non-Zero one; a
                ' hit ends the loop at once.
                If hwndIEServer.ToInt32 > 0 Then
                    If mobjDiagnostics?.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("<", 2, 100, genmTraceLineColor.tlcMagenta)
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "FOUND -> 'Internet Explorer_Server' Handle -> hwndIEServer(" & Hex(hwndIEServer.ToInt32).ToString & ") -> For hwndFrameTab(" & Hex(hwndFrameTab.ToInt32).ToString & ")", 2, genmTraceLineColor.tlcMagenta)
                        mobjDiagnostics.AddTraceDivider("<", 2, 100, genmTraceLineColor.tlcMagenta)
                    End If

                    Exit Do
                Else
                    If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "FAILED to find -> 'Internet Explorer_Server' Handle -> hwndIEServer(" & Hex(hwndIEServer.ToInt32).ToString & ") -> For hwndFrameTab(" & Hex(hwndFrameTab.ToInt32).ToString & ")", 2)
                End If
            Loop
        Else
            If mobjDiagnostics?.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("<", 2, 100, genmTraceLineColor.tlcMagenta)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "FOUND -> 'Internet Explorer_Server' Handle -> hwndIEServer(" & Hex(hwndIEServer.ToInt32).ToString & ") -> For hwndFrameTab(" & Hex(hwndFrameTab.ToInt32).ToString & ")", 2, genmTraceLineColor.tlcMagenta)
                mobjDiagnostics.AddTraceDivider("<", 2, 100, genmTraceLineColor.tlcMagenta)
            End If
        End If

        ' NOTE: this will be the hwndIEFrame of the FrameTab...I think
        '       even if its NOT the foreground window...I think
        hwndIEFrame = GetParentIEFrameHwnd(hwndFrameTab)

        ' Computed from the frame tab, not from the server window, so it is filled even when the
        ' server search timed out.
        hwndTopParentWindow = mobjFTWin32.GetTopParentWindow(hwndFrameTab)

PROC_EXIT:
        On Error Resume Next
        ' The Boolean result is decided only here, from hwndIEServer alone, which covers normal
        ' completion, the early exits and any path that passed through PROC_ERR.
        If hwndIEServer <> IntPtr.Zero Then GetIEWindowHandlesFromFrameTabHandle = True

        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod, 0)

        Exit Function

PROC_ERR:
        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description, 0)

        ' Resume Next lets the method continue after a failed step, so later handle lookups still
        ' run.
        Resume Next

    End Function

    ''' <summary>
    ''' Finds a CBrowser whose main IEFrame handle equals hwndIEFrame and returns its frame tab and
    ''' server handles, with True when one matched.
    ''' </summary>
    Public Function GetMostRecentlyCreatedFrameTab(ByVal hwndIEFrame As IntPtr, ByRef hwndFrameTab As IntPtr, ByRef hwndIEServer As IntPtr) As Boolean

        On Error GoTo PROC_ERR

        GetMostRecentlyCreatedFrameTab = False
        hwndFrameTab = IntPtr.Zero
        hwndIEServer = IntPtr.Zero

        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod, 0)

        ' A Zero frame handle returns False with both outputs Zero, without scanning.
        If hwndIEFrame = IntPtr.Zero Then GoTo PROC_EXIT

        ' The scan has no Exit For, so the last matching entry in enumeration order wins; with
        ' entries A, B and C all on the same frame, C's handles are returned.
        For Each objBrowser As CBrowser In Me

            If objBrowser.HwndMainIEFrame = hwndIEFrame Then
                hwndFrameTab = objBrowser.HwndIEFrameTab
                hwndIEServer = objBrowser.HwndIEServer
                GetMostRecentlyCreatedFrameTab = True
            End If
        Next

PROC_EXIT:
        On Error Resume Next
        If mobjDiagnostics?.IsTraceOn Then
            If GetMostRecentlyCreatedFrameTab = True Then
                ' Visibility is queried only to label the trace line and does not affect the
                ' result.
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Return MOST RECENTLY CREATED 'Frame Tab' Window (hwndFrameTab=" & Hex(hwndFrameTab.ToInt32).ToString & CStr(IIf(mobjFTWin32.IsWindowVisible(hwndFrameTab), " (VISIBLE)", " (INvisible)")) & ") of 'IEFrame' Window (" & Hex(hwndIEFrame.ToInt32).ToString & ") -> Return TRUE")
            Else
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Did NOT find Most Recently Created 'Frame Tab' Window of 'IEFrame' Window (" & Hex(hwndIEFrame.ToInt32).ToString & ") -> Return FALSE")
            End If
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod, 0)
        End If

        Exit Function

PROC_ERR:
        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description, 0)

        ' Unlike the other handlers this one jumps to PROC_EXIT, so an error stops the scan and
        ' the outputs keep the last match seen before it.
        GoTo PROC_EXIT

    End Function
    ''' <summary>
    ''' Climbs the parent chain from hWndTarget and returns the first ancestor whose class name is
    ''' 'IEFrame', or IntPtr.Zero when the handle is invalid or no ancestor has that class.
    ''' </summary>
    Public Function GetParentIEFrameHwnd(ByVal hWndTarget As IntPtr) As IntPtr
        On Error GoTo PROC_ERR

        Dim hWndParentIEFrame As IntPtr


        GetParentIEFrameHwnd = IntPtr.Zero

        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod, 0)

        If hWndTarget = IntPtr.Zero Then
            If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Invalid Window Handle for Target Window (0) -> Exit Function")

            GoTo PROC_EXIT
        ElseIf mobjFTWin32.IsWindow(hWndTarget) = False Then
            If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Target Window (" & Hex(hWndTarget.ToInt32).ToString & ") does NOT Exist! -> Exit Function")

            GoTo PROC_EXIT
        End If


        ' The walk starts at the parent, so the target itself is never tested; passing an IEFrame
        ' window returns an IEFrame ancestor if one exists, not the window itself.
        hWndParentIEFrame = mobjFTWin32.MyGetParent(hWndTarget)
        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "hWndTarget=" & Hex(hWndTarget.ToInt32).ToString & " -> ClassName(" & Hex(hWndTarget.ToInt32).ToString & "='" & mobjFTWin32.GetWndClassName(hWndTarget) & "' -> mobjFTWin32.MyGetParent(hWndTarget=" & Hex(hWndTarget.ToInt32).ToString & ") -> Result => hwndParent(" & Hex(hWndParentIEFrame.ToInt32).ToString & ") -> ClassName(" & Hex(hWndParentIEFrame.ToInt32).ToString & "='" & mobjFTWin32.GetWndClassName(hWndParentIEFrame) & "'")

        ' The loop ends either on a match or when MyGetParent yields Zero at the top of the chain,
        ' which leaves the result Zero.
        Do While hWndParentIEFrame <> IntPtr.Zero
            If mobjFTWin32.GetWndClassName(hWndParentIEFrame) = "IEFrame" Then
                If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Found Parent 'IEFrame' Window (" & Hex(hWndParentIEFrame.ToInt32).ToString & ") -> Target Window(" & Hex(hWndTarget.ToInt32).ToString & ")")

                GetParentIEFrameHwnd = hWndParentIEFrame
                Exit Do
            End If

            hWndParentIEFrame = mobjFTWin32.MyGetParent(hWndParentIEFrame)
            If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Examine NEXT Parent -> hwndParent=" & Hex(hWndParentIEFrame.ToInt32).ToString & " -> ClassName(" & Hex(hWndParentIEFrame.ToInt32).ToString & "='" & mobjFTWin32.GetWndClassName(hWndParentIEFrame) & "'")
        Loop


PROC_EXIT:
        On Error Resume Next
        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod, 0)

        Exit Function

PROC_ERR:
        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description, 0)

        ' Resume Next keeps the climb going after a failed class-name or parent query.
        Resume Next

    End Function

    ''' <summary>
    ''' Returns the CBrowser for the visible tab of hwndIEFrame, or of the topmost frame when
    ''' hwndIEFrame is Zero; Nothing when no tab is found or no entry matches either lookup.
    ''' </summary>
    Public Function GetTopmostIETabsCBrowserObj(ByVal hwndIEFrame As IntPtr, Optional ByVal blnFindMostRecentlyCreatedFrameTab As Boolean = False) As [FTBrowser].CBrowser
        Dim hwndFrameTab As IntPtr = IntPtr.Zero
        Dim hwndIEServer As IntPtr = IntPtr.Zero

        On Error GoTo PROC_ERR

        GetTopmostIETabsCBrowserObj = Nothing

        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod, 0)

        ' The flag only selects which trace message is written after the search; it does not
        ' change the lookup.
        Dim blnHWndIEFrameSpecified As Boolean
        If hwndIEFrame <> IntPtr.Zero Then
            blnHWndIEFrameSpecified = True
            If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Caller SPECIFIED 'IEFrame' Window to search -> hwndIEFrame(" & Hex(hwndIEFrame.ToInt32) & ")")
        Else
            blnHWndIEFrameSpecified = False
            If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Caller did NOT specify 'IEFrame' Window to search -> FIND 'IEFrame' Window with Topmost Z-Order")
        End If

        ' The optional flag is passed through unchanged to choose how the tab is picked within the
        ' frame.
        If GetTopMostIEFrameAndFrameTab(hwndIEFrame, hwndFrameTab, hwndIEServer, blnFindMostRecentlyCreatedFrameTab) Then
            If mobjDiagnostics?.IsTraceOn Then
                If blnHWndIEFrameSpecified Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Found Currently Visible IE Tab for SPECIFIED hwndIEFrame(" & Hex(hwndIEFrame.ToInt32) & ") => hwndFrameTab(" & Hex(hwndFrameTab.ToInt32) & ") -> hwndIEServer(" & Hex(hwndIEServer.ToInt32) & ")")
                Else
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Found TopMost Visible IE App => hwndIEFrame(" & Hex(hwndIEFrame.ToInt32) & ") -> Currently Visible IE Tab => hwndFrameTab(" & Hex(hwndFrameTab.ToInt32) & ") -> hwndIEServer(" & Hex(hwndIEServer.ToInt32) & ")")
                End If
            End If

            ' Entries are keyed by the frame tab handle as a decimal string; a handle of &H1A2B
            ' becomes the key "6699". If this lookup raises, the assignment never happens, Resume
            ' Next lands on the Is Nothing test with the result still Nothing, and the fallback
            ' runs.
            GetTopmostIETabsCBrowserObj = Me.Browser(CStr(CInt(hwndFrameTab)))
            If GetTopmostIETabsCBrowserObj Is Nothing Then
                If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Failed to find CBrowser object with 'Frame Tab' Key for Currently Visible IE Tab -> hwndFrameTab(" & Hex(hwndFrameTab.ToInt32) & ") -> hwndIEServer(" & Hex(hwndIEServer.ToInt32) & ")")

                ' Fallback for a tab whose entry is not keyed by its current frame tab handle:
                ' searches by the frame and server handles instead, and its result, possibly
                ' Nothing, is returned as is.
                GetTopmostIETabsCBrowserObj = GetExistingBrowserByIEServerHandle(hwndIEFrame, hwndIEServer)
                If mobjDiagnostics?.IsTraceOn Then
                    If Not GetTopmostIETabsCBrowserObj Is Nothing Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Successfully found CBrowser object associated with -> hwndFrameTab(" & Hex(hwndFrameTab.ToInt32) & ") -> hwndIEServer(" & Hex(hwndIEServer.ToInt32))
                    Else
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Failed to find CBrowser object associated with -> hwndFrameTab(" & Hex(hwndFrameTab.ToInt32) & ") -> hwndIEServer(" & Hex(hwndIEServer.ToInt32))
                    End If
                End If
            Else
                If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Successfully found CBrowser object with 'Frame Tab' Key for Currently Visible IE Tab -> hwndFrameTab(" & Hex(hwndFrameTab.ToInt32) & ")")
            End If

        Else
            ' On this path the result stays Nothing from its initial assignment.
            If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Failed to find Topmost Visible IE App and Currently Visible IE Tab")
        End If

PROC_EXIT:
        On Error Resume Next
        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod, 0)

        Exit Function

PROC_ERR:
        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description, 0)

        ' Resume Next continues after the failing statement, so a failed trace or lookup still
        ' lets the method reach PROC_EXIT with whatever result was assigned.
        Resume Next

    End Function

End Class
