' Builds up and registers browser wrappers in this collection, and holds two helpers used
' alongside that work. AddBrowser_Shell takes a browser that has its WebBrowser object and gives
' it a key derived from the cookie. It passes on the collection's shared settings, helpers and
' per-event handling flags, and subscribes two of its events to this class. It then sets its
' window handles and tab index before calling the base collection's Add.
' GetFirstExistingFrameTabWindow scans the stored frame-tab handle array for a window that still
' exists, and GetReadyStateString turns a ready state into a trace label. Every method uses the
' same pattern: errors jump to a handler that traces them and resumes at the statement after the
' failing one.
Imports System.Runtime.InteropServices
Imports FTCollection.CGeneric_Collection
Imports FTBrowser.CBrowser
Imports FTWin32.CWin32Helper
Imports GalvoTra

Partial Public Class CBrowsers
    Inherits FTCollection.CGeneric_Collection

#Region "Private Class Level variables"

    'Special Classes

    'Public Component Classes

#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Returns False without touching the collection when the browser or its WebBrowser is Nothing.
    ''' Otherwise it configures the browser and sets the result to True right after the base Add
    ''' call. With blnRefreshDocuments set, the browser's documents are refreshed before it is
    ''' added.
    ''' </summary>
    Private Function AddBrowser_Shell(ByRef objNewBrowser As CBrowser, intCookie As Integer, Optional ByVal blnRefreshDocuments As Boolean = False) As Boolean

        Dim intCount As Integer
        Dim strKey As String = ""

        ' Any runtime error goes to Err_Renamed, which traces it and resumes at the following
        ' statement, so the remaining setup steps still run after one of them fails.
        On Error GoTo Err_Renamed

        ' The default result of False is what the two early exits below return.
        AddBrowser_Shell = False

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & ") -> Thread = " & Threading.Thread.CurrentThread.GetApartmentState.ToString)
            End If
        End If

        ' Without a browser object there is nothing to configure or store, so control goes
        ' straight to the exit trace.
        If objNewBrowser Is Nothing Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & "): objNewBrowser is Nothing! -> LEAVING Function.")
                End If
            End If
            GoTo Exit_renamed
        End If

        ' The window handles below are read from WebBrowser.HWND, so a browser without its
        ' WebBrowser is left out of the collection.
        If objNewBrowser.WebBrowser Is Nothing Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & "): objNewBrowser.WebBrowser is Nothing! -> LEAVING Function.")
                End If
            End If
            GoTo Exit_renamed

        End If

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                ' Traces the handle in hex together with its window class name, to tell which kind
                ' of window the browser reports.
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & "): objNewBrowser.WebBrowser.hwnd = " & Hex(objNewBrowser.WebBrowser.HWND) & " -> ClassName = '" & mobjFTWin32.GetWndClassName(New IntPtr(objNewBrowser.WebBrowser.HWND)) & "'")
            End If
        End If

        With objNewBrowser
            ' The collection key comes from the cookie; for example, cookie 7 gives the key
            ' "IE_TAB_7", which the base Add call uses later.
            strKey = "IE_TAB_" & intCookie
            .Key = strKey

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & "): Bef -> objNewBrowser.SessionSettings = mobjSessionSettings")
                End If
            End If
            ' The collection's session settings, input sender and target helpers are handed to the
            ' browser, so every browser added here works with the same objects held by this
            ' collection.
            .SessionSettings = mobjSessionSettings

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & "): Bef -> objNewBrowser.FTSendInput = mobjFTSendInput")
                End If
            End If
            .FTSendInput = mobjFTSendInput

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & "): Bef -> objNewBrowser.TargetBrowserHelper = mobjTargetBrowserHelper")
                End If
            End If
            .TargetBrowserHelper = mobjTargetBrowserHelper

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & "): Bef -> objNewBrowser.TargetHelper = mobjTargetHelper")
                End If
            End If
            .TargetHelper = mobjTargetHelper

            'An instance of the browser has been created so set its events accordingly
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & "): Bef Calling -> HandleHTMLDocEvent -> " &
                                                 "mblnHandleOnClick=" & mblnHandleOnClick & ", " &
                                                 "mblnHandleOnFocusIn=" & mblnHandleOnFocusIn & ", " &
                                                 "mblnHandleOnFocusOut=" & mblnHandleOnFocusOut & ", " &
                                                 "mblnHandleOnKeyDown=" & mblnHandleOnKeyDown & ", " &
                                                 "mblnHandleOnKeyPress=" & mblnHandleOnKeyPress & ", " &
                                                 "mblnHandleOnKeyUp=" & mblnHandleOnKeyUp & ", " &
                                                 "mblnHandleOnMouseDown=" & mblnHandleOnMouseDown & ", " &
                                                 "mblnHandleOnMouseMove=" & mblnHandleOnMouseMove & ", " &
                                                 "mblnHandleOnMouseOver=" & mblnHandleOnMouseOver & ", " &
                                                 "mblnHandleOnMouseUp=" & mblnHandleOnMouseUp)
                End If
            End If
            ' Each of the ten HTML document event types is switched on or off from the matching
            ' collection-level flag; the trace items before and after record all ten flags.
            .HandleHTMLDocEvent(genmHTMLEventType.eHEClick) = mblnHandleOnClick
            .HandleHTMLDocEvent(genmHTMLEventType.eHEFocusIn) = mblnHandleOnFocusIn
            .HandleHTMLDocEvent(genmHTMLEventType.eHEFocusOut) = mblnHandleOnFocusOut
            .HandleHTMLDocEvent(genmHTMLEventType.eHEKeyDown) = mblnHandleOnKeyDown
            .HandleHTMLDocEvent(genmHTMLEventType.eHEKeyPress) = mblnHandleOnKeyPress
            .HandleHTMLDocEvent(genmHTMLEventType.eHEKeyUp) = mblnHandleOnKeyUp

            .HandleHTMLDocEvent(genmHTMLEventType.eHEMouseDown) = mblnHandleOnMouseDown
            .HandleHTMLDocEvent(genmHTMLEventType.eHEMouseMove) = mblnHandleOnMouseMove
            .HandleHTMLDocEvent(genmHTMLEventType.eHEMouseOver) = mblnHandleOnMouseOver
            .HandleHTMLDocEvent(genmHTMLEventType.eHEMouseUp) = mblnHandleOnMouseUp

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & "): Aft Calling -> HandleHTMLDocEvent -> " &
                                                 "mblnHandleOnClick=" & mblnHandleOnClick & ", " &
                                                 "mblnHandleOnFocusIn=" & mblnHandleOnFocusIn & ", " &
                                                 "mblnHandleOnFocusOut=" & mblnHandleOnFocusOut & ", " &
                                                 "mblnHandleOnKeyDown=" & mblnHandleOnKeyDown & ", " &
                                                 "mblnHandleOnKeyPress=" & mblnHandleOnKeyPress & ", " &
                                                 "mblnHandleOnKeyUp=" & mblnHandleOnKeyUp & ", " &
                                                 "mblnHandleOnMouseDown=" & mblnHandleOnMouseDown & ", " &
                                                 "mblnHandleOnMouseMove=" & mblnHandleOnMouseMove & ", " &
                                                 "mblnHandleOnMouseOver=" & mblnHandleOnMouseOver & ", " &
                                                 "mblnHandleOnMouseUp=" & mblnHandleOnMouseUp)

                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & "): Bef Calling -> AddHandler")
                End If
            End If
            ' The browser's RefindHwndIEServer and FindElementsParentDoc events are routed to this
            ' collection's handlers; AddHandler attaches once per call, so running this method
            ' twice on the same object would attach each handler twice.
            AddHandler .RefindHwndIEServer, AddressOf RefindHwndIEServer_EventHandler
            AddHandler .FindElementsParentDoc, AddressOf FindElementsParentDoc_EventHandler

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & "): Bef -> objNewBrowser.FTBrowserIE = mobjFTBrowserIE")
                End If
            End If
            .FTBrowserIE = mobjFTBrowserIE


            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & "): Bef -> objNewBrowser.HwndTopParentWindow =objNewBrowser.WebBrowser.HWND(" & Hex(objNewBrowser.WebBrowser.HWND) & ")")
                End If
            End If

            ' Both the top parent window and the main IE frame start as the WebBrowser's own
            ' window handle, while the frame tab and IE server handles are left at zero here.
            .HwndTopParentWindow = New IntPtr(objNewBrowser.WebBrowser.HWND)
            .HwndMainIEFrame = New IntPtr(objNewBrowser.WebBrowser.HWND)

            .HwndIEFrameTab = IntPtr.Zero
            .HwndIEServer = IntPtr.Zero

            ' The tab index is one past the count returned for the main frame window, taken before
            ' this browser is added; for example, a count of 2 gives IETabIndex 3.
            intCount = Me.GetTotalBrowserCountInIEFrameWindow(.HwndMainIEFrame)
            .IETabIndex = intCount + 1

            ' Refreshing happens before the browser enters the collection, so its documents are
            ' loaded by the time other code can reach it through its key.
            If blnRefreshDocuments Then
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & "): >>>>Before refreshing the browser documents.>>>>")
                    End If
                End If
                objNewBrowser.RefreshDocuments()
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & "): <<<<After refreshing the browser documents.<<<<")
                    End If
                End If
            End If

        End With

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("*")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & "): Add CBrowser to Collection using Key -> '" & objNewBrowser.Key & "'", 1)
                mobjDiagnostics.AddTraceDivider("*")
            End If
        End If

        ' The browser is stored under the key assigned above; the result is set to True right
        ' after this call.
        MyBase.Add(objNewBrowser, objNewBrowser.Key)
        AddBrowser_Shell = True

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("*")
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & "): Added objNewBrowser to collection -> Add(objNewBrowser, '" & objNewBrowser.Key & "')", 1)
                mobjDiagnostics.AddTraceDivider("*")
            End If
        End If

' Common exit for the normal path and both early exits; Resume Next from here on keeps a failing
' exit trace from re-entering the error handler.
Exit_renamed:

        On Error Resume Next

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod, "Cookie(" & intCookie & ")")
            End If
        End If

        Exit Function

Err_Renamed:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
            End If
        End If
        ' Continues with the statement after the one that failed, so one failing step never aborts
        ' the whole method.
        Resume Next

    End Function

    ''' <summary>
    ''' Looks through maryHwndNewFrameTabWindows from index 1 upward for the first handle that is
    ''' still a window. It returns True with that handle and its index, or False with both outputs
    ''' at zero. For example, if element 1 is closed and element 2 is live, the result is True with
    ''' element 2's handle and index 2.
    ''' </summary>
    Private Function GetFirstExistingFrameTabWindow(ByRef hwndExistingFrameTab As IntPtr, _
                                                        ByRef intExistingFrameTabAryIndex As Integer) As Boolean

        Dim intCount As Integer = 0

        Dim hwndFrameTab As IntPtr = IntPtr.Zero

        On Error GoTo Err_Renamed

        GetFirstExistingFrameTabWindow = False

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod)
            End If
        End If

        ' The ByRef outputs are reset first, so a caller sees zero values whenever no live window
        ' is found.
        hwndFrameTab = IntPtr.Zero
        hwndExistingFrameTab = IntPtr.Zero
        intExistingFrameTabAryIndex = 0

        ' Index 0 is not scanned, so an upper bound below 1 means there are no entries to check.
        If UBound(maryHwndNewFrameTabWindows) < 1 Then

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The array maryHwndNewFrameTabWindows has no items, it has no existing frame tabs.")
                End If
            End If
            GoTo Exit_renamed
        End If

        ' The loop stops at the first handle for which IsWindow is true; later entries, live or
        ' not, are not looked at.
        For intCount = 1 To UBound(maryHwndNewFrameTabWindows)
            hwndFrameTab = maryHwndNewFrameTabWindows(intCount)
            If mobjFTWin32.IsWindow(hwndFrameTab) Then
                hwndExistingFrameTab = hwndFrameTab
                intExistingFrameTabAryIndex = intCount
                GetFirstExistingFrameTabWindow = True
                Exit For
            End If
        Next intCount

Exit_renamed:

        On Error Resume Next

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                ' When no live window is found after a full scan, intCount has run one past the
                ' upper bound and hwndFrameTab holds the last handle checked, so the trace shows
                ' those values rather than a match.
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "maryHwndNewFrameTabWindows[" & intCount & "] has the first existing Window handle [" & Hex(hwndFrameTab.ToInt32).ToString & "] .")
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod)
            End If
        End If

        Exit Function

Err_Renamed:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
            End If
        End If
        ' Resumes after the failing statement; the outputs keep whatever values they had reached
        ' at that point.
        Resume Next

    End Function

    ''' <summary>
    ''' Turns a ready state into a trace label made of the state's name and its numeric value. For
    ''' example, READYSTATE_COMPLETE gives "READYSTATE_COMPLETE (4)", since concatenating an enum
    ''' with &amp; uses its underlying number.
    ''' </summary>
    Private Function GetReadyStateString(ByVal venmReadyState As SHDocVw.tagREADYSTATE) As String

        On Error GoTo Err_Renamed

        ' Any value outside the five listed states matches no case and returns this empty string.
        GetReadyStateString = ""

        Select Case venmReadyState
            Case SHDocVw.tagREADYSTATE.READYSTATE_UNINITIALIZED
                GetReadyStateString = "READYSTATE_UNINITIALIZED " & "(" & SHDocVw.tagREADYSTATE.READYSTATE_UNINITIALIZED & ")"
            Case SHDocVw.tagREADYSTATE.READYSTATE_LOADING
                GetReadyStateString = "READYSTATE_LOADING " & "(" & SHDocVw.tagREADYSTATE.READYSTATE_LOADING & ")"
            Case SHDocVw.tagREADYSTATE.READYSTATE_LOADED
                GetReadyStateString = "READYSTATE_LOADED " & "(" & SHDocVw.tagREADYSTATE.READYSTATE_LOADED & ")"
            Case SHDocVw.tagREADYSTATE.READYSTATE_INTERACTIVE
                GetReadyStateString = "READYSTATE_INTERACTIVE " & "(" & SHDocVw.tagREADYSTATE.READYSTATE_INTERACTIVE & ")"
            Case SHDocVw.tagREADYSTATE.READYSTATE_COMPLETE
                GetReadyStateString = "READYSTATE_COMPLETE " & "(" & SHDocVw.tagREADYSTATE.READYSTATE_COMPLETE & ")"
        End Select

        On Error Resume Next

        Exit Function

Err_Renamed:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
            End If
        End If
        ' An error here is only traced, and the result keeps the value it had before the failing
        ' statement.
        Resume Next

    End Function

#End Region

End Class
