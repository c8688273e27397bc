' Keeps the Shell Browser collection in step with the Internet Explorer windows on screen. A
' nested window search runs IEFrame, then Frame Tab, then TabWindowClass, then Shell DocObject
' View, then Internet Explorer_Server, and each IEFrame / Frame Tab / IEServer handle triple is
' passed to UpdateShellBrowserWithFrameTabAndIEServerHandles. Registration and revocation by
' cookie add a browser through RefreshBrowserCol_Shell or remove one through RemoveByCookie, and
' two thin event handlers hand work to FindElementsParentDoc and RefindHwndIEServer. The methods
' share the optional mobjDiagnostics tracer, mobjRunSettings.BrowserStatus and the mblnRefreshing
' flag. Each method traps errors with On Error GoTo, traces them and resumes at the next
' statement, so no error reaches the caller.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.Runtime.InteropServices.ComTypes
Imports SHDocVw
Imports System.Runtime.InteropServices
Imports FTWin32.CWin32API.Structures
Imports FTWin32.CWin32API.WinAPI

Imports FTWin32.CWin32API.Enums.WM_Enum
Imports FTWin32.CWin32API.Enums.VK_Enum
Imports FTWin32.CWin32API.Enums.SysWinMsg_Enum


Partial Public Class CBrowsers
    Inherits FTCollection.CGeneric_Collection


    Implements System.IDisposable

#Region " Member Classes "
#End Region

#Region " Member Variables "
#End Region

#Region " Constructor "

#End Region

#Region " Methods "


    ''' <summary>
    ''' Rebuilds the link between every Shell Browser and its window handles by searching each level
    ''' of the window tree under every IEFrame. An empty search at any level only skips that branch.
    ''' Nothing is returned; the matching and refreshing happen inside
    ''' UpdateShellBrowserWithFrameTabAndIEServerHandles, once per Internet Explorer_Server window
    ''' found.
    ''' </summary>
    Private Sub UpdateShellBrowsersWithFrameTabAndIEServerHandles()
        'PURPOSE: Purpose is to re-match the Shell Browsers with their IEServer (and FrameTab) handles

        On Error GoTo ErrorHandler

        ' Tracing needs both a diagnostics object and tracing switched on. Each trace block in
        ' this class checks the two in that order, so a missing tracer never raises an error.
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then _
                                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.NotSet)
        End If

        ' The search result arrays start with one slot. The code treats slot 0 as unused: UBound 0
        ' means no match, and matches are read from index 1 upward. For example, three IEFrame
        ' windows give UBound 3, and indices 1 to 3 are used.
        Dim arypWin_MatchingHwndList() As System.IntPtr = New System.IntPtr(0) {}
        Dim arypWin_MatchingHwndFrameTabList() As System.IntPtr
        Dim arypWin_MatchingHwndShellDocObjectViewList() As System.IntPtr
        Dim arypWin_MatchingHwndIEServerList() As System.IntPtr
        Dim arypWin_MatchingHwndIEServerWindowList() As System.IntPtr

        Dim i, j, k, l, m As Integer

        ' The top-level search passes IntPtr.Zero as its parent, so the IEFrame windows are not
        ' searched for under any particular window handle.
        mobjTargetHelper.FindMatchingWindows_ByClassName(System.IntPtr.Zero, "IEFrame", False, False, arypWin_MatchingHwndList)

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                With mobjDiagnostics
                    ' UBound equals the match count because slot 0 is never a match, so "FOUND n"
                    ' reports exactly the number of handles listed by the loop that follows.
                    If UBound(arypWin_MatchingHwndList) = 0 Then 'No candidates were found
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "aryHwndIEFrame[] -> NO matching candidates found!", 1, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                    Else
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "aryHwndIEFrame[] -> FOUND " & UBound(arypWin_MatchingHwndList) & " windows (ClassName='IEFrame'):", 1, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                        For i = 1 To UBound(arypWin_MatchingHwndList)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "aryHwndIEFrame[" & i & "]:  " & Hex(arypWin_MatchingHwndList(i).ToInt32).ToString, 2, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                        Next
                    End If
                End With
            End If
        End If

        ' With no IEFrame found, UBound is 0 and nothing below runs. The exit trace is still
        ' written.
        If UBound(arypWin_MatchingHwndList) >= 1 Then
            For i = 1 To UBound(arypWin_MatchingHwndList)

                'Find other parent windows to the IEFrame window
                arypWin_MatchingHwndFrameTabList = New System.IntPtr(0) {}
                ' Each level gets a fresh one-slot array before it is searched, so its UBound
                ' counts only the matches under the current parent. The Frame Tab windows are
                ' searched for under IEFrame handle i.
                mobjTargetHelper.FindMatchingWindows_ByClassName(arypWin_MatchingHwndList(i), "Frame Tab", False, False, arypWin_MatchingHwndFrameTabList)

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        With mobjDiagnostics
                            If UBound(arypWin_MatchingHwndFrameTabList) = 0 Then 'No candidates were found
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "aryHwndFrameTab[] -> NO matching candidates found!", 1, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                            Else
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "aryHwndFrameTab[] -> FOUND " & UBound(arypWin_MatchingHwndFrameTabList) & " windows (ClassName='Frame Tab'):", 1, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                                For j = 1 To UBound(arypWin_MatchingHwndFrameTabList)
                                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "aryHwndFrameTab[" & j & "]:  " & Hex(arypWin_MatchingHwndFrameTabList(j).ToInt32).ToString, 2, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                                Next
                            End If
                        End With
                    End If
                End If

                ' This array holds the TabWindowClass windows found under Frame Tab j. The next
                ' array holds the Shell DocObject View windows found under each of those.
                For j = 1 To UBound(arypWin_MatchingHwndFrameTabList)
                    'Find other parent windows to the Frame Tab window
                    arypWin_MatchingHwndShellDocObjectViewList = New System.IntPtr(0) {}
                    mobjTargetHelper.FindMatchingWindows_ByClassName(arypWin_MatchingHwndFrameTabList(j), "TabWindowClass", False, False, arypWin_MatchingHwndShellDocObjectViewList)

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            With mobjDiagnostics
                                If UBound(arypWin_MatchingHwndShellDocObjectViewList) = 0 Then 'No candidates were found
                                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "aryHwndTabWindow[] -> NO matching candidates found!", 1, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                                Else
                                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "aryHwndTabWindow[] -> FOUND " & UBound(arypWin_MatchingHwndShellDocObjectViewList) & " windows (ClassName='TabWindowClass'):", 1, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                                    For k = 1 To UBound(arypWin_MatchingHwndShellDocObjectViewList)
                                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "aryHwndTabWindow[" & k & "]:  " & Hex(arypWin_MatchingHwndShellDocObjectViewList(k).ToInt32).ToString, 2, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                                    Next
                                End If
                            End With
                        End If
                    End If

                    For k = 1 To UBound(arypWin_MatchingHwndShellDocObjectViewList)
                        'Find other parent windows to the Shell DocObject View window
                        arypWin_MatchingHwndIEServerList = New System.IntPtr(0) {}
                        ' The parent here is TabWindowClass window k. The results are Shell
                        ' DocObject View windows, and the next level searches under them for
                        ' Internet Explorer_Server windows.
                        mobjTargetHelper.FindMatchingWindows_ByClassName(arypWin_MatchingHwndShellDocObjectViewList(k), "Shell DocObject View", False, False, arypWin_MatchingHwndIEServerList)

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                With mobjDiagnostics
                                    If UBound(arypWin_MatchingHwndIEServerList) = 0 Then 'No candidates were found
                                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "aryHwndShellDocObjectView[] -> NO matching candidates found!", 1, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                                    Else
                                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "aryHwndShellDocObjectView[] -> FOUND " & UBound(arypWin_MatchingHwndIEServerList) & " windows (ClassName='Shell DocObject View'):", 1, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                                        For l = 1 To UBound(arypWin_MatchingHwndIEServerList)
                                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "aryHwndShellDocObjectView[" & l & "]:  " & Hex(arypWin_MatchingHwndIEServerList(l).ToInt32).ToString, 2, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                                        Next
                                    End If
                                End With
                            End If
                        End If

                        For l = 1 To UBound(arypWin_MatchingHwndIEServerList)
                            'Find IEServer window
                            arypWin_MatchingHwndIEServerWindowList = New System.IntPtr(0) {}
                            ' Internet Explorer_Server windows are searched for under Shell
                            ' DocObject View window l. This is the deepest level, and each match
                            ' found here leads to one update call.
                            mobjTargetHelper.FindMatchingWindows_ByClassName(arypWin_MatchingHwndIEServerList(l), "Internet Explorer_Server", False, False, arypWin_MatchingHwndIEServerWindowList)

                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    With mobjDiagnostics
                                        If UBound(arypWin_MatchingHwndIEServerWindowList) = 0 Then 'No candidates were found
                                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "aryHwndIEServer[] -> NO matching candidates found!", 1, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                                        Else
                                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "aryHwndIEServer[] -> FOUND " & UBound(arypWin_MatchingHwndIEServerWindowList) & " windows (ClassName='Internet Explorer_Server'):", 1, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                                            For m = 1 To UBound(arypWin_MatchingHwndIEServerWindowList)
                                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "aryHwndIEServer[" & m & "]:  " & Hex(arypWin_MatchingHwndIEServerWindowList(m).ToInt32).ToString, 2, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                                            Next
                                        End If
                                    End With
                                End If
                            End If

                            ' Each IEServer found leads to one update call with IEFrame i, Frame
                            ' Tab j and IEServer m. The TabWindowClass and Shell DocObject View
                            ' handles only guide the search and are not passed on. For example,
                            ' one IEFrame with two Frame Tabs, each leading to one IEServer, gives
                            ' two calls that share the same IEFrame handle.
                            For m = 1 To UBound(arypWin_MatchingHwndIEServerWindowList)
                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceDivider("*", 1, 100, GalvoTra.genmTraceLineColor.NotSet)
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Detected IE Tab's 'Internet Explorer_Server' Window (hWndIEServer=" & Hex(arypWin_MatchingHwndIEServerWindowList(m).ToInt32).ToString & ", " & "'Frame Tab'=" & Hex(arypWin_MatchingHwndFrameTabList(j).ToInt32).ToString & ")", 1, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                                        mobjDiagnostics.AddTraceDivider("*", 1, 100, GalvoTra.genmTraceLineColor.NotSet)
                                    End If
                                End If

                                'When passing the Frame Tab handle, it matches with and refreshes a Shell Browser (by finding it's IEServer handle, based on the aryHwndTabWindow parent)
                                UpdateShellBrowserWithFrameTabAndIEServerHandles(arypWin_MatchingHwndList(i), _
                                                                                 arypWin_MatchingHwndFrameTabList(j), _
                                                                                 arypWin_MatchingHwndIEServerWindowList(m))
                            Next
                        Next

                    Next

                Next

            Next
        End If

        ''''''''''''
        '*** TRACING
        ''''''''''''
        On Error Resume Next

        ' On Error Resume Next comes just before this point, so a failure while writing the exit
        ' trace is ignored and cannot re-enter the error handler.
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.NotSet)
            End If
        End If

        ' Exit Sub keeps the normal path from falling through into the error handler below it.
        Exit Sub

ErrorHandler:
        ' Err.Number and Err.Description are copied first, before any tracing call runs that could
        ' change the Err object.
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDesc, 0, GalvoTra.genmTraceLineColor.FromEnum_Red)
            End If
        End If

        ' Resume Next continues at the statement after the one that failed. A failed search or
        ' update therefore skips only that step, and the walk carries on with the remaining
        ' windows.
        Resume Next

    End Sub


    ''' <summary>
    ''' Answers an element's request for the CHTMLDoc it belongs to by filling the ByRef
    ''' objReturnedParentDoc with the result of FindElementsParentDoc. If that call raises an error,
    ''' the assignment is skipped and the caller's variable keeps the value it had before.
    ''' </summary>
    Private Sub FindElementsParentDoc_EventHandler(ByRef objElem As mshtml.IHTMLElement, ByRef objReturnedParentDoc As CHTMLDoc)
        'PURPOSE: Finds the CHTMLDoc object for the Element that triggered this event

        On Error GoTo ErrorHandler


        'User code starts here
        '-------------------------------------------------------

        objReturnedParentDoc = FindElementsParentDoc(objElem)

        ' Errors are ignored from here, and Exit Sub ends the normal path before the handler.
        On Error Resume Next
        Exit Sub

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDesc, 0, GalvoTra.genmTraceLineColor.FromEnum_Red)
            End If
        End If

        Resume Next

    End Sub


    ''' <summary>
    ''' Handles a window registered with the ShellWindows helper. The browser is offered to
    ''' RefreshBrowserCol_Shell under its cookie, BrowserStatus is kept up to date, and
    ''' blnKeepThreadAlive reports to the caller whether a new CBrowser was added. The method
    ''' returns only after any running scan for new browser windows has finished.
    ''' </summary>
    Private Sub HandleWindowRegistered(ByVal intCookie As Integer, ByRef objNewWebBrowser As SHDocVw.WebBrowser, ByRef blnKeepThreadAlive As Boolean)
        'PURPOSE: Adds a single Shell Browser to the collection

        '*** NOTES: 1.  The passed-in window that was registered with ShellWindows helper object
        '             will be objNewWebBrowser
        '           2.  If a new Shell Browser is added by this procedure then set an upward
        '             flag (blnKeepThreadAlive) to allow it to fire a CBrowser object's ElementRefreshOnSet event
        '             which sets a reference to the collection of documents -> CHTMLDocs
        '             In any other instance, allow execution to pass back to the WatchForChanges Thread (parent)
        '             which will trigger oParentBrowser.ElementRefreshOnSet event

        On Error GoTo ErrorHandler

        ' The flag is cleared first, so any path that does not add a browser returns False. That
        ' includes an error that skips the True assignment.
        blnKeepThreadAlive = False

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & intCookie & ")" & " -> " & "Thread = " & System.Threading.Thread.CurrentThread.GetApartmentState.ToString, 0, GalvoTra.genmTraceLineColor.NotSet)

                With mobjDiagnostics
                    ' These traces read ReadyState, Busy and HWND from the new browser. If any of
                    ' them fails, the handler traces the error and continues with the next
                    ' statement.
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objNewWebBrowser.ReadyState = " & GetReadyStateString(objNewWebBrowser.ReadyState), 1, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objNewWebBrowser.Busy = " & objNewWebBrowser.Busy, 1, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objNewWebBrowser.hwnd (IEFrame Window) = " & Hex(objNewWebBrowser.HWND), 1, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                End With
            End If
        End If

        ' The status is set before RefreshBrowserCol_Shell runs, so other code can see that the
        ' collection is being refreshed while the new window is matched against the defined Shell
        ' browsers.
        mobjRunSettings.BrowserStatus = GalvoTra.genmBrowserStatus.BrowserIsRefreshingCollection

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("*", 1, 100, GalvoTra.genmTraceLineColor.NotSet)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & intCookie & "): Update Browser Status -> mobjSession.Run.BrowserStatus = " & mobjRunSettings.BrowserStatus.ToString, 1, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                mobjDiagnostics.AddTraceDivider("*", 1, 100, GalvoTra.genmTraceLineColor.NotSet)
            End If
        End If

        'Do the defined (Shell) browsers intersect with the newly registered IEFrame window handle?
        'Only refreshing single IEFrame window handles so .regRefreshCollection.All not necessary
        If Not Me.RefreshBrowserCol_Shell(intCookie, objNewWebBrowser) Then

            'This new site was NOT added into the collection
            '----------------------------------------------
            If mobjRunSettings.BrowserStatus = GalvoTra.genmBrowserStatus.BrowserIsRefreshingCollection Then
                ' The status is reset only if it still shows the refreshing state set above. A
                ' different status set during RefreshBrowserCol_Shell is left in place. When a
                ' browser is added, the refreshing status is not reset here.
                mobjRunSettings.BrowserStatus = GalvoTra.genmBrowserStatus.NotSet
            End If

        Else

            'A NEW site was added into the collection
            '----------------------------------------------
            blnKeepThreadAlive = True

            ' After a successful add, the whole Browsers collection is dumped to the trace so the
            ' new cookie's entry can be checked.
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then _
                DiagnosticDump_Browsers(System.Reflection.MethodBase.GetCurrentMethod, "Browsers Collection -> Aft Adding CBrowser with Cookie(" & intCookie & ")", 1, GalvoTra.genmTraceLineColor.NotSet)
            End If

        End If

        'Check if the 'Scan for new browser windows' function is still running
        'If it is then stall
        While mblnRefreshing
            ' DoEvents keeps the message queue of this thread moving while mblnRefreshing is set,
            ' so the method waits for the scan to finish without freezing the UI. Until the flag
            ' is cleared, the loop does not end.
            System.Windows.Forms.Application.DoEvents()
        End While

        ' From here on, trace errors are ignored so that the exit logging cannot send control back
        ' into the handler.
        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & intCookie & ")" & " -> " & "Thread = " & System.Threading.Thread.CurrentThread.GetApartmentState.ToString, 0, GalvoTra.genmTraceLineColor.NotSet)
            End If
        End If

        Exit Sub

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDesc, 0, GalvoTra.genmTraceLineColor.FromEnum_Red)
            End If
        End If

        ' When an error is trapped, the method resumes at the next statement. A failure before the
        ' add leaves blnKeepThreadAlive False and the method still runs to its end.
        Resume Next

    End Sub

    ''' <summary>
    ''' Handles a window revoked from the ShellWindows helper by removing, through RemoveByCookie,
    ''' the CBrowser registered under the same cookie. The trace lines before and after the call
    ''' show whether RemoveByCookie returned.
    ''' </summary>
    Private Sub HandleWindowRevoked(ByVal intCookie As Integer)
        'PURPOSE: Removes a single Shell Browser from the collection

        On Error GoTo ErrorHandler

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & intCookie & ")" & " -> " & "Thread = " & System.Threading.Thread.CurrentThread.GetApartmentState.ToString, 0, GalvoTra.genmTraceLineColor.NotSet)

                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef scheduling removal of CBrowser with Cookie(" & intCookie & ")", 0, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
            End If
        End If

        ' The cookie is the only key used here. No window handle or browser object is checked.
        RemoveByCookie(intCookie)

        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft scheduling removal of CBrowser with Cookie(" & intCookie & ")", 0, 0, False, GalvoTra.genmTraceLineColor.NotSet, True, False)
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & intCookie & ")" & " -> " & "Thread = " & System.Threading.Thread.CurrentThread.GetApartmentState.ToString, 0, GalvoTra.genmTraceLineColor.NotSet)
            End If
        End If

        Exit Sub

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDesc, 0, GalvoTra.genmTraceLineColor.FromEnum_Red)
            End If
        End If

        Resume Next

    End Sub


    ''' <summary>
    ''' Handles a request to find the Internet Explorer_Server handle again for a given Frame Tab
    ''' handle by passing the handle to RefindHwndIEServer. Any error from that call is traced and
    ''' not raised to the sender.
    ''' </summary>
    Private Sub RefindHwndIEServer_EventHandler(ByVal hwndFrameTab As IntPtr)
        'PURPOSE: To refind a matching hwndIEServer, based on given hwndFrameTab

        On Error GoTo ErrorHandler


        'User code starts here
        '-------------------------------------------------------

        Call Me.RefindHwndIEServer(hwndFrameTab)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDesc, 0, GalvoTra.genmTraceLineColor.FromEnum_Red)
            End If
        End If


        ' Resume Next goes on to the statement after the failed call, which ends the method
        ' without raising the error.
        Resume Next


    End Sub


#End Region

#Region " Events "

#End Region

End Class
