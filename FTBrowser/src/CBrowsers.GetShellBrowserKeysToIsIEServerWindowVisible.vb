' Extends the CBrowsers collection with lookups over Internet Explorer windows and the CBrowser
' items it holds, plus the wiring for shell window events. Two methods walk the collection itself:
' one gathers keys of IE_TAB_ items that show a real page, the other counts items tied to a given
' frame handle. The window lookups combine FindWindowEx, the mobjFTWin32 visibility test and
' sibling helpers that fill frame-tab and server handles through ByRef arguments. Every method
' uses the classic On Error pattern with CleanExit and ProcedureError labels, and every trace call
' is gated on mobjDiagnostics existing with tracing on.
Imports System.Runtime.InteropServices

Imports QuataTia
Imports FTSendInput
Imports JalriRel
Imports EvlaRo
Imports GalvoTra
Imports FTScriptProject
Imports FTWin32
Imports FenreBex
Imports CyleNo

Partial Public Class CBrowsers
    Inherits FTCollection.CGeneric_Collection


    ''' <summary>
    ''' Get the Only Shell CBrowsers with a Key as 'IE_TAB_' -> 
    ''' <para>This is for those WebBrowser object Collectors NOT accessed (created) using .Branch() by a StateMachine substate</para>
    ''' </summary>
    ''' <param name="lstShellBrowserKeys"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' lstShellBrowserKeys -> "ByRef" will RETURN the LIST of Shell CBrowsers with a Key as 'IE_TAB_' -> 
    ''' to the CALLER of this Method
    ''' <para>- For those WebBrowser object Collectors NOT accessed (created) using .Branch() by a StateMachine substate</para>
    ''' </remarks>
    Public Function GetShellBrowserKeys(ByRef lstShellBrowserKeys As List(Of String)) As Boolean
        ' Reused across iterations, but it is only tested in the branch where the read has just
        ' succeeded, so a URL left over from an earlier browser is never compared.
        Dim strCBrowserDotWebBrowserDotLocationURL As String = ""
        ' Err number and text saved when one browser's URL read fails; they feed only the skip
        ' trace and are kept apart from the ProcedureError copies.
        Dim intError_Number As Integer = 0
        Dim strError_Description As String = ""
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        ' Errors outside the guarded URL read jump to ProcedureError, which traces them and
        ' resumes at the statement after the one that failed.
        On Error GoTo ProcedureError

        ' Stays False unless the list ends up non-empty, so a True result always comes with at
        ' least one key.
        GetShellBrowserKeys = False

        If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
            Call mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Default)
        End If

        ' The caller must pass an existing list; it is emptied first so keys from an earlier call
        ' never mix with this call's results.
        lstShellBrowserKeys.Clear()

        For Each mobjCBrowser As CBrowser In Me

            ' --------------------------------------------------------------------------------------------------------
            ' Process CBrowsers for THIS Manifest
            ' --------------------------------------------------------------------------------------------------------
            If (InStr(mobjCBrowser.Key, "IE_TAB_") = 1) Then
                ' InStr is 1-based and returns 0 when the text is absent, so the test above keeps
                ' only keys that begin with IE_TAB_: "IE_TAB_2" gives 1 and passes, while
                ' "MY_IE_TAB_2" gives 4 and is skipped. Items marked for removal are then skipped
                ' too, so their WebBrowser is never touched.
                If (Not mobjCBrowser.MarkedForRemoval) Then

                    ' --------------------
                    ' Is a Shell Browser
                    ' --------------------
                    On Error Resume Next
                    ' Reading LocationURL goes through the browser's COM object and can raise; the
                    ' inline Resume Next just above turns that into an Err value tested on the
                    ' next line instead of a jump to ProcedureError.
                    strCBrowserDotWebBrowserDotLocationURL = mobjCBrowser.WebBrowser.LocationURL
                    ' A failed read means the browser is traced and skipped, never added, and the
                    ' loop moves to the next item.
                    If (Err.Number <> 0) Then
                        intError_Number = Err.Number
                        strError_Description = Err.Description

                        If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                            Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                              "Browser(" & mobjCBrowser.Key & ").WebBrowser.LocationURL Is NOT accessible" & " -> " &
                                                              "SKIP CBrowser(" & mobjCBrowser.Key & ")" & " -> " &
                                                              "Error " & intError_Number & ": '" & strError_Description & "'",
                                                              0, 0, False, genmTraceLineColor.Default, True, False)
                        End If
                        ' Err is cleared and the main handler restored; without the restore, every
                        ' later error in this method would be passed over silently by Resume Next.
                        Call Err.Clear()
                        On Error GoTo ProcedureError
                    Else
                        ' This branch must restore the main handler as well, because the inline
                        ' Resume Next set above is still in force here.
                        On Error GoTo ProcedureError

                        ' Only the text about:blank is excluded, since it carries no loaded page;
                        ' every other URL that could be read leads to the key being added below.
                        If (strCBrowserDotWebBrowserDotLocationURL = "about:blank") Then

                            ' --------------------------------------
                            ' ONLY WANT to access an ACTUAL WebPage
                            ' --------------------------------------
                            If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                                  "Browser(" & mobjCBrowser.Key & ").WebBrowser.LocationURL" & " = " & "'" & strCBrowserDotWebBrowserDotLocationURL & "'" & " -> " &
                                                                  "Do NOT add Shell CBrowser(" & mobjCBrowser.Key & ")" & " to the RETURNED List",
                                                                  0, 0, False, genmTraceLineColor.Default, True, False)
                            End If

                        Else
                            ' --------------------------------------------
                            ' ONLY WANT an ACTUAL WebPage
                            ' --------------------------------------------
                            If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                                  "Browser(" & mobjCBrowser.Key & ").WebBrowser.LocationURL" & " = " & "'" & strCBrowserDotWebBrowserDotLocationURL & "'" & " -> " &
                                                                  "ADD Shell CBrowser(" & mobjCBrowser.Key & ")" & " to the RETURNED List",
                                                                  0, 0, False, genmTraceLineColor.Default, True, False)
                            End If
                            ' Only the key string is stored; the list holds no reference to the
                            ' CBrowser itself.
                            lstShellBrowserKeys.Add(mobjCBrowser.Key)

                        End If
                    End If

                Else
                    ' Ignore -> No longer exists -> Browser.CloseBrowser()

                End If
            Else
                ' NOT Shell CBrowser -> Ignore

            End If
        Next

        ' Example: three IE_TAB_ items, one marked for removal, one on about:blank and one on a
        ' web page, give a one-entry list and True; if every item is blank, unreadable or marked,
        ' the count is 0 and the result stays False.
        If (lstShellBrowserKeys.Count > 0) Then

            ' -----------------------------
            ' Diagnostics: Trace the List
            ' -----------------------------
            If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                ' With tracing on, the collected keys are written between two divider lines, each
                ' with its zero-based list index.
                Call mobjDiagnostics.AddTraceDivider("+", 1, 100, genmTraceLineColor.Default)
                For i = 0 To lstShellBrowserKeys.Count - 1
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "lstShellBrowserKeys[" & i & "]" & " = " & lstShellBrowserKeys.Item(i).ToString, 2, 0, False, genmTraceLineColor.Default, True, False)
                Next
                Call mobjDiagnostics.AddTraceDivider("+", 1, 100, genmTraceLineColor.Default)
            End If

            GetShellBrowserKeys = True

        Else
            ' --- RETURN: 0 (Zero) Shell CBrowsers
            If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "lstShellBrowserKeys.Count = 0 -> NO CBrowser objects with Keys -> 'IE_TAB_'", 1, 0, False, genmTraceLineColor.Default, True, False)
            End If

        End If

CleanExit:
        ' Reached both by falling through at the normal end and through a jump; Resume Next here
        ' makes a failure in the exit trace be ignored rather than sent to ProcedureError.
        On Error Resume Next
        If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
            Call mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Default)
        End If
        Exit Function

ProcedureError:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
            Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        End If

        ' Resume Next goes back to the statement after the one that raised, so an error inside the
        ' loop skips only that statement and the scan goes on; the result keeps whatever value it
        ' held at that point.
        Resume Next
    End Function

    ''' <summary>
    ''' This Method will Get the TopMost VISIBLE (if any) IEFrame and FrameTab Window for the IEFrame Window
    ''' </summary>
    ''' <param name="hwndIEFrame"></param>
    ''' <param name="hwndFrameTab"></param>
    ''' <param name="hwndIEServer"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' hwndIEFrame -> "ByRef" Will SPECIFY the IEFrame Window to search for the VISIBLE IEFrame Window and its FrameTab Window
    ''' <para>- If the SPECIFIED IEFrame Window is NOT VISIBLE OR a matching FrameTab Window <B>DOES NOT EXIST</B> -> THEN STOP the search and RETURN: FALSE </para>
    ''' <para>- If NO IEFrame Window is SPECIFIED -> search all 'IEFrame' Windows of the DESKTOP Window</para>
    ''' <para>- On EXIT RETURN "ByRef" the VISIBLE IEFrame Window (if any) to the CALLER of this Method.</para>
    ''' 
    ''' hwndIEServer -> "ByRef" -> RETURNED: "ByRef" to the CALLER of this Method
    ''' 
    ''' blnFindMostRecentlyCreatedFrameTab
    ''' <para>= FALSE (Optional) -> Find the <B>VISIBLE FrameTab</B> Window if any.</para>
    ''' <para>= TRUE -> Find the Most Recently Created FrameTab Window.</para>
    ''' </remarks>
    Public Function GetTopMostIEFrameAndFrameTab(ByRef hwndIEFrame As IntPtr,
                                                 ByRef hwndFrameTab As IntPtr,
                                                 ByRef hwndIEServer As IntPtr,
                                                 Optional ByVal blnFindMostRecentlyCreatedFrameTab As Boolean = False) As Boolean
        ' The frame handle under test; in the desktop search it is also the after-window passed to
        ' FindWindowEx, so each call continues past the previous match.
        Dim hwndIEFrame_Next As IntPtr

        ' ===============================================================================================================================
        ' Get Visible IEFrame or hwndFrameTab
        ' ===============================================================================================================================

        On Error GoTo ProcedureError

        ' Only a successful tab lookup sets this to True; invisible frames, failed lookups and
        ' errors all leave False.
        GetTopMostIEFrameAndFrameTab = False

        If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
            Call mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Default)
        End If

        ' Both tab handles start from zero on every call, so values from an earlier call are not
        ' carried into this search.
        hwndFrameTab = IntPtr.Zero
        hwndIEServer = IntPtr.Zero

        ' A non-zero hwndIEFrame limits the check to that single window and is returned unchanged;
        ' zero asks for a search over every top-level IEFrame window.
        If (hwndIEFrame <> IntPtr.Zero) Then

            ' ---------------------------------------------------------------------------
            ' Find Frame Tab for SPECIFIED 'IEFrame' Window
            ' ---------------------------------------------------------------------------
            hwndIEFrame_Next = hwndIEFrame

            ' ------------------------
            ' Is 'IEFrame' Win Visible
            ' ------------------------
            If ((mobjFTWin32.IsWindowVisible(hwndIEFrame_Next))) Then
                ' Only a visible specified frame is examined further; a hidden one ends the method
                ' with False and no other frame is tried.
                If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "SPECIFIED 'IEFrame' Window (" & Hex(hwndIEFrame_Next.ToInt32) & ") is VISIBLE", 0, 0, False, genmTraceLineColor.Default, True, False)
                End If

                ' ------------------------
                ' Get VISIBLE FrameTab
                ' ------------------------
                If (blnFindMostRecentlyCreatedFrameTab = False) Then
                    ' ---------------------------------------------
                    ' a. Find the VISIBLE FrameTab of the IEFrame
                    ' ---------------------------------------------
                    If (GetCurrentlyVisibleFrameTab(hwndIEFrame_Next,
                                                    hwndFrameTab,
                                                    hwndIEServer)) Then
                        ' The helper fills hwndFrameTab and hwndIEServer through its ByRef
                        ' arguments, so on success those are exactly what the caller receives.
                        GetTopMostIEFrameAndFrameTab = True

                        If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                            Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                              "Return = True" & " -> " &
                                                              "Found Visible IE Tab for SPECIFIED 'IEFrame' Window" & " (" & Hex(hwndIEFrame_Next.ToInt32) & ")" & " -> " &
                                                              "hwndFrameTab(" & Hex(hwndFrameTab.ToInt32) & ")" & " -> " &
                                                              "hwndIEServer(" & Hex(hwndIEServer.ToInt32) & ")",
                                                              0, 0, False, genmTraceLineColor.Default, True, False)
                        End If
                    Else
                        If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                            Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "GetCurrentlyVisibleFrameTab() RETURNED False" & " -> " &
                                                                                                              "Could NOT find a Visible 'Frame Tab' Window for SPECIFIED 'IEFrame' Window" & " (" & Hex(hwndIEFrame_Next.ToInt32) & ")",
                                                              0, 0, False, genmTraceLineColor.Default, True, False)
                        End If
                    End If

                Else
                    ' ----------------------------------
                    ' b. MostRecentlyCreatedFrameTab
                    ' ----------------------------------
                    If (GetMostRecentlyCreatedFrameTab(hwndIEFrame_Next,
                                                       hwndFrameTab,
                                                       hwndIEServer)) Then
                        ' Same outcome as the visible-tab branch, but the optional flag routes the
                        ' choice of tab to the most-recently-created helper instead.
                        GetTopMostIEFrameAndFrameTab = True

                        If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                            Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                              "Return = True" & " -> " &
                                                              "Found Most Recently Created CBrowser for SPECIFIED 'IEFrame' Window" & " (" & Hex(hwndIEFrame_Next.ToInt32) & ")" & " -> " &
                                                              "hwndFrameTab(" & Hex(hwndFrameTab.ToInt32) & ")" & " -> " &
                                                              "hwndIEServer(" & Hex(hwndIEServer.ToInt32) & ")",
                                                              0, 0, False, genmTraceLineColor.Default, True, False)
                        End If
                    Else
                        If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                            Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "GetMostRecentlyCreatedFrameTab() RETURNED False" & " -> " &
                                                                                                              "Could NOT find Most Recently Created 'Frame Tab' Window for" & " -> " &
                                                                                                              "'IEFrame' Window" & " (" & Hex(hwndIEFrame_Next.ToInt32) & ")",
                                                              0, 0, False, genmTraceLineColor.Default, True, False)
                        End If
                    End If

                End If
            Else
                If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                    ' For an invisible specified frame no helper runs, so the result stays False
                    ' and both tab handles stay at zero.
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "SPECIFIED 'IEFrame' Window (" & Hex(hwndIEFrame_Next.ToInt32) & ") is INvisible", 0, 0, False, genmTraceLineColor.Default, True, False)
                End If

            End If

        Else
            ' -------------------------------------------------------------------------------------------
            ' Find TopMostVisible IEFrame and the current VISIBLE Child 'Frame Tab' Window
            ' -------------------------------------------------------------------------------------------
            hwndIEFrame = IntPtr.Zero

            ' ------------------------------
            ' a. Get IEFrame Window
            ' ------------------------------
            hwndIEFrame_Next = FindWindowEx(IntPtr.Zero, IntPtr.Zero, "IEFrame", Nothing)
            ' hwndIEFrame was cleared above and is set only when a frame yields a tab, so a
            ' fruitless search returns zero in it. FindWindowEx with a zero parent walks top-level
            ' IEFrame windows in Z order from the top, so the first visible frame that yields a
            ' tab is the top-most one.
            Do While (hwndIEFrame_Next <> IntPtr.Zero)
                If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found Child 'IEFrame' Window" & " (" & Hex(hwndIEFrame_Next.ToInt32) & ")" & " of DESKTOP Window", 0, 0, False, genmTraceLineColor.Default, True, False)
                End If

                ' ------------------------
                ' Is 'IEFrame' Win Visible
                ' ------------------------
                If (mobjFTWin32.IsWindowVisible(hwndIEFrame_Next)) Then
                    If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                        Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "'IEFrame' Window" & " (" & Hex(hwndIEFrame_Next.ToInt32) & ") is VISIBLE", 0, 0, False, genmTraceLineColor.Default, True, False)
                    End If

                    ' ------------------------
                    ' Get currently VISIBLE FrameTab
                    ' ------------------------
                    If (blnFindMostRecentlyCreatedFrameTab = False) Then
                        ' -------------------------------------------
                        ' 1. Find 'TabWindowClass' Window -> VISIBLE
                        ' -------------------------------------------
                        If (GetCurrentlyVisibleFrameTab(hwndIEFrame_Next,
                                                        hwndFrameTab,
                                                        hwndIEServer)) Then
                            ' The frame is published only now, alongside the handles the helper
                            ' filled, and Exit Do stops the walk at this first match. Example:
                            ' frames A (hidden), B (visible, no tab found) and C (visible, tab
                            ' found) in Z order skip A and B and return C.
                            hwndIEFrame = hwndIEFrame_Next
                            GetTopMostIEFrameAndFrameTab = True

                            If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                                  "Return = True" & " -> " &
                                                                  "Found TopMost Visible 'IEFrame' Window" & " -> " &
                                                                  "hwndIEFrame(" & Hex(hwndIEFrame.ToInt32) & ")" & " -> " &
                                                                  "hwndFrameTab(" & Hex(hwndFrameTab.ToInt32) & ")" & " -> " &
                                                                  "hwndIEServer(" & Hex(hwndIEServer.ToInt32) & ")",
                                                                  0, 0, False, genmTraceLineColor.Default, True, False)
                            End If

                            Exit Do
                        Else
                            ' A visible frame whose tab lookup fails does not end the search; the
                            ' loop carries on with the next IEFrame.
                            If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "GetCurrentlyVisibleFrameTab() RETURNED False" & " -> " &
                                                                                                                  "Could NOT find a Visible 'Frame Tab' Window for" & " -> " &
                                                                                                                  "'IEFrame' Window" & " (" & Hex(hwndIEFrame_Next.ToInt32) & ")",
                                                                  0, 0, False, genmTraceLineColor.Default, True, False)
                            End If
                        End If

                    Else
                        ' ----------------------------------------------------------------
                        ' 2. Find the MostRecentlyCreated 'Frame Tab' Window of the IEFrame
                        ' ----------------------------------------------------------------
                        If (GetMostRecentlyCreatedFrameTab(hwndIEFrame_Next,
                                                           hwndFrameTab,
                                                           hwndIEServer)) Then
                            ' Same publication as the visible-tab case, so hwndIEFrame is set here
                            ' only when the most-recently-created lookup succeeds.
                            hwndIEFrame = hwndIEFrame_Next
                            GetTopMostIEFrameAndFrameTab = True

                            If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                                  "Return = True" & " -> " &
                                                                  "Found TopMost Visible 'IEFrame' Window" & " -> " &
                                                                  "hwndIEFrame(" & Hex(hwndIEFrame.ToInt32) & ")" & " -> " &
                                                                  "hwndFrameTab(" & Hex(hwndFrameTab.ToInt32) & ")" & " -> " &
                                                                  "hwndIEServer(" & Hex(hwndIEServer.ToInt32) & ")",
                                                                  0, 0, False, genmTraceLineColor.Default, True, False)
                            End If
                            Exit Do

                        Else
                            If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "GetMostRecentlyCreatedFrameTab() RETURNED False" & " -> " &
                                                                                                                  "Could NOT find Most Recently Created 'Frame Tab' Window for" & " -> " &
                                                                                                                  "'IEFrame' Window" & " (" & Hex(hwndIEFrame_Next.ToInt32) & ")",
                                                                  0, 0, False, genmTraceLineColor.Default, True, False)
                            End If
                        End If

                    End If
                Else
                    ' Unlike the specified-frame branch, an invisible frame here is just passed
                    ' over and the search continues.
                    If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
                        Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "'IEFrame' Window" & " (" & Hex(hwndIEFrame_Next.ToInt32) & ") is INvisible", 0, 0, False, genmTraceLineColor.Default, True, False)
                    End If

                End If

                ' Passing the current handle as the after-window moves the enumeration past it;
                ' the loop ends when FindWindowEx returns zero, leaving the result False if no
                ' frame matched.
                hwndIEFrame_Next = FindWindowEx(IntPtr.Zero, hwndIEFrame_Next, "IEFrame", Nothing)
            Loop

        End If

CleanExit:
        On Error Resume Next
        If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
            Call mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Default)
        End If
        Exit Function

ProcedureError:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
            Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        End If

        ' The error is traced and the search ends. False is returned with both tab handles reset.
        GetTopMostIEFrameAndFrameTab = False
        hwndFrameTab = IntPtr.Zero
        hwndIEServer = IntPtr.Zero
        Resume CleanExit
    End Function

    ''' <summary>
    ''' Gets the Total Number of KNOWN Browsers belonging to the given IEFrame Window
    ''' </summary>
    ''' <param name="hwndIEFrame"></param>
    ''' <returns></returns>
    Public Function GetTotalBrowserCountInIEFrameWindow(hwndIEFrame As IntPtr) As Integer
        ' Running count; the function value is assigned from it only after the loop completes.
        Dim intTotalCBrowsers_InIEFrameWindow As Integer = 0
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ProcedureError

        ' If an error interrupts the loop, ProcedureError resumes at CleanExit, so the partial
        ' count is discarded and 0 is returned.
        GetTotalBrowserCountInIEFrameWindow = 0

        ' Items are matched on HwndMainIEFrame alone, whatever their key or removal mark. Example:
        ' four items with frame handles A, B, A, A give 3 for A, 1 for B and 0 for any other
        ' handle; a zero argument counts items whose stored frame handle is zero.
        For Each mobjCBrowser As CBrowser In Me
            ' ---------------------------
            ' Is Browser for IEFrame
            ' ---------------------------
            If (mobjCBrowser.HwndMainIEFrame = hwndIEFrame) Then

                intTotalCBrowsers_InIEFrameWindow += 1
            End If
        Next

        ' Return
        GetTotalBrowserCountInIEFrameWindow = intTotalCBrowsers_InIEFrameWindow

' Only errors are traced in this method; no enter or exit trace is written.
CleanExit:
        On Error Resume Next
        Exit Function

ProcedureError:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
            Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        End If

        Resume CleanExit
    End Function

    ''' <summary>
    ''' Initialize the Global mobjShellWindowsEventHandler Object to handle the Shell Windows Events
    ''' </summary>
    Public Sub InitializeShellWindowsEventHandlers()
        ' The handlers are attached before the two subscriptions are made, so an event raised as
        ' soon as a subscription is active already has a receiver. AddHandler adds a delegate each
        ' time it runs, so calling this method twice makes each event run its handler twice.
        On Error GoTo ProcedureError

        ' ----------------------
        ' Add Shell/IE/Tab Event
        ' ----------------------
        AddHandler mobjShellWindowsEventHandler.WindowRegistered, AddressOf HandleWindowRegistered
        AddHandler mobjShellWindowsEventHandler.WindowRevoked, AddressOf HandleWindowRevoked

        ' -----------------------------------
        ' Add WINDOW REGISTERED Shell Event
        ' -----------------------------------

        ' New Shell/IE/Tab WebPages 
        Call mobjShellWindowsEventHandler.AddEventHandler(genmShellWindowsEventType.WindowRegistered)

        ' Important to Re-Link the TabIndex on Close or Move
        Call mobjShellWindowsEventHandler.AddEventHandler(genmShellWindowsEventType.WindowRevoked)

CleanExit:
        On Error Resume Next
        Exit Sub

ProcedureError:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
            Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        End If
        ' Resume Next continues with the step after the one that failed, so a failing AddHandler
        ' or subscription does not stop the remaining ones.
        Resume Next
    End Sub

    ''' <summary>
    ''' Is there a VISIBLE CBrowser with the SPECIFIED hwndIEServer handle which is hosted by a 'TabWin' Window at the last known TabIndex position
    ''' </summary>
    ''' <param name="hwndIEFrame"></param>
    ''' <param name="intExpectedIETabIndexPos"></param>
    ''' <param name="hwndIEServer"></param>
    ''' <param name="blnIETabIndexesAreOutOfSynch"></param>
    ''' <returns></returns>
    Private Function IsIEServerWindowVisible(hwndIEFrame As IntPtr,
                                             intExpectedIETabIndexPos As Integer,
                                             hwndIEServer As IntPtr,
                                             ByRef blnIETabIndexesAreOutOfSynch As Boolean) As Boolean
        Dim objCurrentlyVisibleBrowser As CBrowser

        On Error GoTo ProcedureError

        ' Both outputs are reset before the guard, so every early exit reports not visible and in
        ' synch.
        IsIEServerWindowVisible = False

        blnIETabIndexesAreOutOfSynch = False

        ' Any zero handle or a position of 0 or less ends the call with both outputs False, so
        ' positions are taken as 1-based. Or does not short-circuit, so all three plain
        ' comparisons are evaluated.
        If (hwndIEFrame = IntPtr.Zero Or hwndIEServer = IntPtr.Zero Or intExpectedIETabIndexPos <= 0) Then

            GoTo CleanExit
        End If

        ' ------------------------------------------
        ' Is there a VISIBLE CBrowser 
        ' ------------------------------------------
        objCurrentlyVisibleBrowser = GetCurrentlyVisibleBrowser(hwndIEFrame)
        ' With no visible browser in the frame nothing can be concluded, and both outputs stay
        ' False.
        If (objCurrentlyVisibleBrowser IsNot Nothing) Then

            ' A matching server handle means the wanted page is the visible one, whatever its tab
            ' index.
            If (objCurrentlyVisibleBrowser.HwndIEServer = hwndIEServer) Then
                IsIEServerWindowVisible = True

            ElseIf (objCurrentlyVisibleBrowser.IETabIndex <> intExpectedIETabIndexPos) Then
                ' Example: expected position 3, while the visible browser has another server
                ' handle and IETabIndex 2; the result is False and the flag True, reporting that
                ' the stored position no longer matches. Had that browser's IETabIndex been 3,
                ' both would stay False.
                blnIETabIndexesAreOutOfSynch = True

            End If
        End If

CleanExit:
        On Error Resume Next
        ' The local reference to the visible browser is released before leaving.
        objCurrentlyVisibleBrowser = Nothing
        Exit Function

ProcedureError:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If (mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn) Then
            Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        End If

        ' Resume Next returns to the statement after the failing one, so an error while checking
        ' the visible browser leaves the outputs at their reset values unless a later statement
        ' sets them.
        Resume Next
    End Function

End Class
