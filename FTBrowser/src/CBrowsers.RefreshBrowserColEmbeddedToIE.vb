' Rebuilds the browser collection by walking chains of window classes and passing each 'Internet
' Explorer_Server' window it finds to one of the class's add routines. RefreshBrowserCol_IE goes
' down through IEFrame, Frame Tab, TabWindowClass and Shell DocObject View windows.
' RefreshBrowserCol_EmbeddedBrowsers goes down through Shell Embedding and Shell DocObject View
' windows. RefreshBrowserCol_HTA lists HTML Application host windows directly with FindWindowEx.
' Window searches go through the shared mobjTargetHelper or through FindWindowEx, and every trace
' call first checks that mobjDiagnostics exists and that tracing is on. All three routines handle
' errors the same way: the error is logged, execution resumes at the next statement, and EndProc
' records the exit.
Partial Public Class CBrowsers
    Inherits FTCollection.CGeneric_Collection

    'Data members
    '----------------------------------------------------------------

    Public Sub RefreshBrowserCol_EmbeddedBrowsers()
        'Purpose:   Refreshes the Browser collection.  Locates all Browser windows and updates the collection accordingly.
        '           UPDATE: Checks for ALL browsers that use the XP 'Shell Embedding' Window Class as a parent.  This
        '                   includes the current Windows Shell (explorer.exe), Microsoft Word (all versions), Google
        '                   Chrome Browser.
        'Input:     None
        'Output:    None
        Const cstrCaller As String = "RefreshBrowserCol_EmbeddedBrowsers"
        ' These are filled from Err at the top of the handler, before any trace call runs, so the
        ' number and text that get logged belong to the statement that failed.
        Dim intErrNumber As Integer
        Dim strErrDescription As String
        ' In each handle array, slot 0 is an unused placeholder and the matches sit in slots 1 to
        ' UBound, so UBound equals the number of matches and 0 means none.
        Dim aryHwndShellEmbedding() As IntPtr
        Dim aryHwndShellDocObjectView() As IntPtr '07/10/13 - VS 2012 - add Shell DocObject View to the loop, no longer using Iexplore search string
        Dim aryHwndIEServer() As IntPtr
        Dim hwndTopWindow As IntPtr
        ' Each counter is used twice: first by the trace loop that lists one level's matches, then
        ' by the search loop over those same matches. This works only because the listing loop
        ' finishes before the For of the search loop resets the counter, so the listing must not
        ' be moved inside that loop.
        Dim k As Integer
        Dim i As Integer
        Dim j As Integer

        ' Any error below jumps to ErrorHandler, which logs it and resumes at the following
        ' statement, so one failed window search or add does not stop the scan of the remaining
        ' windows.
        On Error GoTo ErrorHandler
        ' Tracing is checked twice, once for the object existing and once for IsTraceOn, so with
        ' no diagnostics object the same searches still run, just without logging.
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
        End If

        'Return all matching windows for the specified parent/child and search strings
        ReDim aryHwndShellEmbedding(0)
        ' The first search starts with no parent handle. The array was just reset to its single
        ' placeholder slot, so an empty search leaves UBound at 0.
        mobjTargetHelper.FindMatchingWindows_ByClassName(Nothing, _
                                                         "Shell Embedding", _
                                                         False, _
                                                         False, _
                                                         aryHwndShellEmbedding)
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                With mobjDiagnostics
                    If UBound(aryHwndShellEmbedding) = 0 Then
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "aryHwndShellEmbedding[] -> NO matching candidates found!", 1)
                    Else
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "aryHwndShellEmbedding[] -> " & _
                                      "FOUND " & UBound(aryHwndShellEmbedding) & " windows (ClassName='Shell Embedding'):", 1)
                        For k = 1 To UBound(aryHwndShellEmbedding)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "aryHwndShellEmbedding[" & k & "]:  " & _
                                          Hex(aryHwndShellEmbedding(k).ToInt32).ToString, 2)
                        Next k
                    End If
                End With
            End If
        End If

        ' With no Shell Embedding windows nothing below can match, so control goes straight to
        ' EndProc. For example, a search that returns two handles gives UBound 2, and the loop
        ' below visits slots 1 and 2.
        If UBound(aryHwndShellEmbedding) < 1 Then
            GoTo EndProc
        End If

        ' There are three nested levels. Each Shell Embedding window is searched for Shell
        ' DocObject View children, each of those is searched for Internet Explorer_Server windows,
        ' and each server found is added.
        For k = 1 To UBound(aryHwndShellEmbedding)
            ' The array is reset before each parent is searched, so a parent with no matches
            ' cannot loop over the handles found for the previous parent.
            ReDim aryHwndShellDocObjectView(0)
            mobjTargetHelper.FindMatchingWindows_ByClassName(aryHwndShellEmbedding(k), _
                                                             "Shell DocObject View", _
                                                             False, _
                                                             False, _
                                                             aryHwndShellDocObjectView)
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    With mobjDiagnostics
                        If UBound(aryHwndShellDocObjectView) = 0 Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "aryHwndShellDocObjectView[] -> NO matching candidates found!", 1)
                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "aryHwndShellDocObjectView[] -> " & _
                                          "FOUND " & UBound(aryHwndShellDocObjectView) & " windows (ClassName='Shell DocObject View'):", 1)
                            For i = 1 To UBound(aryHwndShellDocObjectView)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                              "aryHwndShellDocObjectView[" & i & "]:  " & _
                                              Hex(aryHwndShellDocObjectView(i).ToInt32).ToString, 2)
                            Next i
                        End If
                    End With
                End If
            End If

            ' An empty DocObject search leaves UBound at 0, so For 1 To 0 runs no times and this
            ' parent is skipped without an explicit check.
            For i = 1 To UBound(aryHwndShellDocObjectView)
                ReDim aryHwndIEServer(0)
                mobjTargetHelper.FindMatchingWindows_ByClassName(aryHwndShellDocObjectView(i), _
                                                                 "Internet Explorer_Server", _
                                                                 False, _
                                                                 False, _
                                                                 aryHwndIEServer)
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        With mobjDiagnostics
                            If UBound(aryHwndIEServer) = 0 Then
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                              "aryHwndIEServer[] -> NO matching candidates found!", 1)
                            Else
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                              "aryHwndIEServer[] -> " & _
                                              "FOUND " & UBound(aryHwndIEServer) & " windows (ClassName='Internet Explorer_Server'):", 1)
                                For j = 1 To UBound(aryHwndIEServer)
                                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                  "aryHwndIEServer[" & j & "]:  " & _
                                                  Hex(aryHwndIEServer(j).ToInt32).ToString, 2)
                                Next j
                            End If
                        End With
                    End If
                End If

                ' Each server handle is paired with the window that mobjFTWin32.GetTopParentWindow
                ' returns for it. That window is worked out before the trace so the log can show
                ' it, then both go to AddBrowser_EmbeddedIEWindow with True.
                For j = 1 To UBound(aryHwndIEServer)
                    'Found matching children for the specified parent window; add children to the Browser v1 collection
                    hwndTopWindow = mobjFTWin32.GetTopParentWindow(aryHwndIEServer(j))
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("*")
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                         "Detected EMBEDDED 'Internet Explorer_Server' Window " & _
                                                         "(hWndIEServer=" & Hex(aryHwndIEServer(j).ToInt32).ToString & ", " & _
                                                         "hWndTopWindow=" & Hex(hwndTopWindow.ToInt32).ToString & ") " & _
                                                         "-> Attempt to Add a NEW CBrowser object to the collection via " & _
                                                         "AddBrowser_EmbeddedIEWindow()", 1)
                            mobjDiagnostics.AddTraceDivider("*")
                        End If
                    End If
                    AddBrowser_EmbeddedIEWindow(aryHwndIEServer(j), hwndTopWindow, True)
                Next j
            Next i
        Next k

' EndProc is reached both by the early jump when nothing is found and by falling through after the
' loops. On Error Resume Next here stops a failure in the exit trace from entering the handler
' again.
EndProc:
        On Error Resume Next
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
        End If
        Exit Sub

ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                          intErrNumber, _
                                                                          strErrDescription)
        End If
        ' Resume Next continues at the statement after the one that failed, so an error inside a
        ' loop lets the loop carry on instead of ending the method.
        Resume Next
    End Sub

    ''' <summary>
    ''' Lists the top-level HTML Application host windows one at a time. For each one, it adds that
    ''' host's first direct 'Internet Explorer_Server' child as an IE-type browser.
    ''' </summary>
    Public Sub RefreshBrowserCol_HTA()
        'Purpose:   Refreshes the Browser collection v2 by identifying Internet Explorer processes
        'Accepts:   None
        'Returns:   None
        Const cstrCaller As String = "RefreshBrowserCol_HTA"
        Dim intErrNumber As Integer
        Dim strErrDescription As String
        Dim hwndHTA As IntPtr
        ' This holds only the first direct server child of the current host and is reassigned for
        ' every host.
        Dim hwndIEServer As IntPtr

        On Error GoTo ErrorHandler
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
        End If

        ' FindWindowEx with a zero parent and a zero child-after handle returns the first matching
        ' top-level window, or zero if there is none, in which case the loop below never runs.
        hwndHTA = modInternetExplorer.FindWindowEx(IntPtr.Zero, _
                                IntPtr.Zero, _
                                "HTML Application Host Window Class", _
                                vbNullString)
        ' The loop ends when FindWindowEx returns zero after the last host window has been
        ' visited.
        While hwndHTA <> IntPtr.Zero
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "Found HTA (HTML Application) Window -> " & _
                                                     "hwndHTA=" & Hex(hwndHTA.ToInt32).ToString)
            End If

            'Found an HTA/IE Process
            hwndIEServer = modInternetExplorer.FindWindowEx(hwndHTA, _
                                    IntPtr.Zero, _
                                    "Internet Explorer_Server", _
                                    vbNullString)
            ' FindWindowEx with hwndHTA as the parent checks only that window's direct children
            ' and returns only the first match. A host whose server window sits deeper, or that
            ' has several server windows, therefore adds at most one entry, and a zero result
            ' means the host is skipped.
            If hwndIEServer <> IntPtr.Zero Then
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                         "Found HTA (HTML Application) IE Window's IE Server Window -> " & _
                                                         "hwndIEServer=" & Hex(hwndIEServer.ToInt32).ToString)
                End If

                ' The handle goes through the non-IE add path with the PublicObject_IE type, True,
                ' and Nothing as the last argument. Unlike the IE path, there is no Frame Tab or
                ' IEFrame handle to pass here.
                Call AddBrowser_NonIEWindow(hwndIEServer, _
                                            GalvoTra.genmBrowserType.PublicObject_IE, _
                                            True, _
                                            Nothing)
            End If

            ' Nothing converts to IntPtr.Zero, so this is the same top-level search as the first
            ' call. Passing the current host as the child-after handle continues from the window
            ' after it. For example, with three hosts the calls return the first, second and third
            ' host, then zero.
            hwndHTA = modInternetExplorer.FindWindowEx(Nothing, _
                            hwndHTA, _
                            "HTML Application Host Window Class", _
                            vbNullString)
        End While

EndProc:
        On Error Resume Next
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
        End If
        Exit Sub

ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                          intErrNumber, _
                                                                          strErrDescription)
        End If
        ' Execution resumes after the failing statement. A failure in a search or add for one host
        ' still moves on to the next FindWindowEx call in the loop.
        Resume Next
    End Sub

    ''' <summary>
    ''' Walks from IEFrame windows down through Frame Tab, TabWindowClass and Shell DocObject View
    ''' windows to Internet Explorer_Server windows. Each server is added together with its Frame
    ''' Tab and IEFrame ancestors through AddBrowser_IEWindow.
    ''' </summary>
    Private Sub RefreshBrowserCol_IE()
        'Purpose:   Refreshes the Browser collection.  Locates all Browser windows and updates the collection accordingly.
        '           UPDATE: Most recently, the App passes in the CTarget_Helper object that serves as the main Integration API
        '                   for locating matching windows.
        'Input:     None.
        'Output:    None.
        Const cstrCaller As String = "RefreshBrowserCol_IE"
        Dim intErrNumber As Integer
        Dim strErrDescription As String
        ' There is one handle array for each level of the window chain, each filled from slot 1
        ' with slot 0 left empty.
        Dim aryHwndIEFrame() As IntPtr
        Dim aryHwndFrameTab() As IntPtr
        Dim aryHwndTabWindow() As IntPtr
        Dim aryHwndShellDocObjectView() As IntPtr '07/10/13 - VS 2012 - add Shell DocObject View to the loop, no longer using Iexplore search string
        Dim aryHwndIEServer() As IntPtr
        ' There is one counter per nesting level: k for IEFrame, i for Frame Tab, j for
        ' TabWindowClass, n for DocObject View and m for the server windows. Each counter is first
        ' used to list its level's matches in the trace and is then reset by the For that loops
        ' over them.
        Dim k As Integer
        Dim i As Integer
        Dim j As Integer
        Dim n As Integer
        Dim m As Integer

        '02/14/09 - prevent recursion in COMObjectMode design (won't exit until calling app releases objects first)
        On Error GoTo ErrorHandler
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
        End If

        ' The flag stays raised for the whole walk and is lowered only at EndProc. The handler
        ' resumes instead of exiting, so every run reaches EndProc and clears the flag. Of the
        ' three refresh routines here, only this one sets it.
        mblnRefreshing = True

        'Return all matching windows for the specified parent/child and search strings
        ReDim aryHwndIEFrame(0)
        ' Only this top search has no parent handle. Each lower level passes the handle found one
        ' level up as the parent.
        mobjTargetHelper.FindMatchingWindows_ByClassName(Nothing, _
                                                         "IEFrame", _
                                                         False, _
                                                         False, _
                                                         aryHwndIEFrame)
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                With mobjDiagnostics
                    If UBound(aryHwndIEFrame) = 0 Then
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "aryHwndIEFrame[] -> NO matching candidates found!", 1)
                    Else
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "aryHwndIEFrame[] -> " & _
                                      "FOUND " & UBound(aryHwndIEFrame) & " windows (ClassName='IEFrame'):", 1)
                        For k = 1 To UBound(aryHwndIEFrame)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "aryHwndIEFrame[" & k & "]:  " & _
                                          Hex(aryHwndIEFrame(k).ToInt32).ToString, 2)
                        Next k
                    End If
                End With
            End If
        End If

        ' When no IEFrame windows are found, control goes to EndProc, which still clears
        ' mblnRefreshing.
        If UBound(aryHwndIEFrame) < 1 Then
            GoTo EndProc
        End If

        ' aryHwndIEFrame(k) and aryHwndFrameTab(i) keep their handles while the inner loops run,
        ' which is how the innermost add receives the server, tab and frame handles together.
        For k = 1 To UBound(aryHwndIEFrame)
            'Return all matching windows for the specified parent/child and search strings
            ReDim aryHwndFrameTab(0)
            mobjTargetHelper.FindMatchingWindows_ByClassName(aryHwndIEFrame(k), _
                                                             "Frame Tab", _
                                                             False, _
                                                             False, _
                                                             aryHwndFrameTab)
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    With mobjDiagnostics
                        If UBound(aryHwndFrameTab) = 0 Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "aryHwndFrameTab[] -> NO matching candidates found!", 1)
                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "aryHwndFrameTab[] -> " & _
                                          "FOUND " & UBound(aryHwndFrameTab) & " windows (ClassName='Frame Tab'):", 1)
                            For i = 1 To UBound(aryHwndFrameTab)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                              "aryHwndFrameTab[" & i & "]:  " & _
                                              Hex(aryHwndFrameTab(i).ToInt32).ToString, 2)
                            Next i
                        End If
                    End With
                End If
            End If

            For i = 1 To UBound(aryHwndFrameTab)
                ' The array is cleared before each tab is searched. Otherwise a tab with no
                ' TabWindowClass children would loop over the previous tab's handles.
                ReDim aryHwndTabWindow(0)
                mobjTargetHelper.FindMatchingWindows_ByClassName(aryHwndFrameTab(i), _
                                                                 "TabWindowClass", _
                                                                 False, _
                                                                 False, _
                                                                 aryHwndTabWindow)
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        With mobjDiagnostics
                            If UBound(aryHwndTabWindow) = 0 Then
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                              "aryHwndTabWindow[] -> NO matching candidates found!", 1)
                            Else
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                              "aryHwndTabWindow[] -> " & _
                                              "FOUND " & UBound(aryHwndTabWindow) & " windows (ClassName='TabWindowClass'):", 1)
                                For j = 1 To UBound(aryHwndTabWindow)
                                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                  "aryHwndTabWindow[" & j & "]:  " & _
                                                  Hex(aryHwndTabWindow(j).ToInt32).ToString, 2)
                                Next j
                            End If
                        End With
                    End If
                End If

                For j = 1 To UBound(aryHwndTabWindow)
                    ReDim aryHwndShellDocObjectView(0)
                    mobjTargetHelper.FindMatchingWindows_ByClassName(aryHwndTabWindow(j), _
                                                                     "Shell DocObject View", _
                                                                     False, _
                                                                     False, _
                                                                     aryHwndShellDocObjectView)
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            With mobjDiagnostics
                                If UBound(aryHwndShellDocObjectView) = 0 Then
                                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                  "aryHwndShellDocObjectView[] -> NO matching candidates found!", 1)
                                Else
                                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                  "aryHwndShellDocObjectView[] -> " & _
                                                  "FOUND " & UBound(aryHwndShellDocObjectView) & " windows (ClassName='Shell DocObject View'):", 1)
                                    For n = 1 To UBound(aryHwndShellDocObjectView)
                                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                      "aryHwndShellDocObjectView[" & n & "]:  " & _
                                                      Hex(aryHwndShellDocObjectView(n).ToInt32).ToString, 2)
                                    Next n
                                End If
                            End With
                        End If
                    End If

                    ' A DocObject View with no servers gives UBound 0, so the m loop runs no times
                    ' and nothing is added for that view.
                    For n = 1 To UBound(aryHwndShellDocObjectView)
                        ReDim aryHwndIEServer(0)
                        mobjTargetHelper.FindMatchingWindows_ByClassName(aryHwndShellDocObjectView(n), _
                                                                         "Internet Explorer_Server", _
                                                                         False, _
                                                                         False, _
                                                                         aryHwndIEServer)
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                With mobjDiagnostics
                                    If UBound(aryHwndIEServer) = 0 Then
                                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                      "aryHwndIEServer[] -> NO matching candidates found!", 1)
                                    Else
                                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                      "aryHwndIEServer[] -> " & _
                                                      "FOUND " & UBound(aryHwndIEServer) & " windows (ClassName='Internet Explorer_Server'):", 1)
                                        For m = 1 To UBound(aryHwndIEServer)
                                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                          "aryHwndIEServer[" & m & "]:  " & _
                                                          Hex(aryHwndIEServer(m).ToInt32).ToString, 2)
                                        Next m
                                    End If
                                End With
                            End If
                        End If

                        ' For example, one IEFrame with two tabs, each holding one TabWindowClass,
                        ' one DocObject View and one server, makes two AddBrowser_IEWindow calls.
                        ' Both use the same aryHwndIEFrame(k) but a different aryHwndFrameTab(i).
                        For m = 1 To UBound(aryHwndIEServer)
                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceDivider("*")
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                 "Detected IE Tab's 'Internet Explorer_Server' Window " & _
                                                                 "(hWndIEServer=" & Hex(aryHwndIEServer(m).ToInt32).ToString & ", " & _
                                                                 "'Frame Tab'=" & Hex(aryHwndFrameTab(i).ToInt32).ToString & ") " & _
                                                                 "-> Attempt to Add a NEW CBrowser object to the collection via " & _
                                                                 "AddBrowser_IEWindow()", 1)
                                    mobjDiagnostics.AddTraceDivider("*")
                                End If
                            End If
                            ' The trace above shows the Frame Tab handle but not the IEFrame
                            ' handle, even though both are passed here with True.
                            AddBrowser_IEWindow(aryHwndIEServer(m), _
                                                aryHwndFrameTab(i), _
                                                aryHwndIEFrame(k), _
                                                True)
                        Next m
                    Next n
                Next j
            Next i
        Next k

' On Error Resume Next comes first so that the flag is reset and the exit trace runs even if an
' earlier trace call failed.
EndProc:
        On Error Resume Next
        mblnRefreshing = False
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
        End If
        Exit Sub

ErrorHandler:
        intErrNumber = Err.Number()
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                          intErrNumber, _
                                                                          strErrDescription)
        End If
        ' Execution continues after the failing statement. The walk carries on and still reaches
        ' EndProc, which clears mblnRefreshing.
        Resume Next
    End Sub

End Class
