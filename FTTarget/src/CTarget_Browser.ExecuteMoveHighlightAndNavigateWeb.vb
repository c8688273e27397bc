' Two browser-target actions live here: one moves the current cell of an HTML table located on the
' page, and one drives a browser tab to a URL, home, back, forward or refresh.
' Execute_MoveHighlight finds the table through RetryGetTable and brings it forward with SetSLI
' and SwitchToTargetIEServerTab. It then applies the row move before the column move and scrolls
' the resulting cell into view. Execute_NavigateWeb gets the topmost browser objects and raises
' the wait-until-ready event around the navigation. For an absolute URL it also polls
' mobjRunSettings.BrowserStatus. Both use On Error GoTo with a shared PROC_EXIT cleanup block, but
' their handlers resume differently.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports mshtml

Imports EvlaRo
Imports FTBrowser
Imports JalriRel
Imports GalvoTra
Imports FTScriptProject
Imports MeltaRia
Imports FTTimer
Imports FTWin32
Imports SHDocVw

Partial Public Class CTarget_Browser
    ' *********************************************************************************
    '  Summary:    Browser CTarget class implementation
    ' 
    ' *********************************************************************************

#Region " ----- DECLARATIONS -----"

    ' xxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxx
    '  Class Level Data - CWin32Helper
    ' xxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxx

#End Region

    ' -----------------------------------------------------------------------------
    '  FUNCTION:   Execute_MoveHighlight
    ' 
    '  Summary: Sets/Verifies the XFD Browser Object view
    '   satisfying the ExtProp properties:
    '       KEYWORD
    '       X_DIRECTION
    '       X_DIRECTION_ROWS
    '       Y_DIRECTION
    '       Y_DIRECTION_COLS
    ' -----------------------------------------------------------------------------
    Public Function Execute_MoveHighlight(ByRef objAction As CAction) As Boolean
        ' The result starts False and only the row and column move calls below can change it, so
        ' every early exit reports failure unless a row move already succeeded.
        Dim blnRetval As Boolean
        Dim objHTMLTable As CHTMLTable
        Dim objMatch As CMatchObject
        Dim intX_Direction_Rows As Integer
        Dim intY_Direction_Cols As Integer
        Dim strWinText As String
        Dim strClassName As String
        Dim strTemp As String

        ' *************************************************************************
        '  Initialization
        ' *************************************************************************
        On Error GoTo PROC_ERR

        ' False is the answer for a Nothing action, a table that cannot be found, a failed window
        ' switch, or a row type that matches none of the cases below.
        blnRetval = False
        ' These four locals are filled ByRef by TranslateHighlightProperties; each keeps its
        ' initial value if no UP, DOWN, LEFT or RIGHT case runs.
        intX_Direction_Rows = 0
        intY_Direction_Cols = 0
        strWinText = ""
        ' strWinText is read again in the cleanup block, where an empty value means no SLI reset
        ' or error is applied.
        strClassName = ""

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 3)
        End If

        ' *************************************************************************
        '  Validation
        ' *************************************************************************
        If objAction Is Nothing Then
            ' The jump skips all work but still runs cleanup, so the function returns False and
            ' the exit trace is still written.
            GoTo PROC_EXIT
        End If

        ' *************************************************************************
        '  Perform Action
        ' *************************************************************************
        ' xxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxx
        '   Get the TargetObject - were working with HTML Tables here (XFD Browser
        '   Object)
        '   MATCH object can have any number of attributes that identify the HTML Table
        ' xxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxx
        objMatch = New CMatchObject()
        ' The match object shares this target's diagnostics so that its tracing goes to the same
        ' log; it is disposed in cleanup on every path.
        objMatch.Diagnostics = mobjDiagnostics
        ' Nothing here means no table matched the action's MATCH attributes, and the Else branch
        ' below handles that case.
        objHTMLTable = RetryGetTable(objAction, True, objMatch)
        If Not objHTMLTable Is Nothing Then
            ' xxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxx
            '   BRING the TargetObject's Server Window (mobjHTMLTable.Table) to the TOP...
            ' xxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxx
            If Not SetSLI(objHTMLTable.Table) Then
                ' If the table's window cannot be brought forward, no move is attempted and the
                ' result stays False.
                GoTo PROC_EXIT
            End If
            ' The tab switch must succeed before any move; otherwise the move would act on a table
            ' whose tab is not the active one.
            If Not SwitchToTargetIEServerTab(objHTMLTable.Table) Then
                GoTo PROC_EXIT
            End If

            If Not mobjDiagnostics Is Nothing Then
                ' Row and column are logged before and after the moves, so the change in
                ' CurCellPos shows up in the trace.
                If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "BEFORE MOVING the HIGHLIGHT -> Row=" & CStr(objHTMLTable.CurCellPos.Row) & ", Column=" & CStr(objHTMLTable.CurCellPos.Col))
            End If
            ' xxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxx
            '   Move the XFD Browser Object's highlighted CURCELL
            ' xxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxx
            With objAction.ExtProp
                ' ROWTYPE is cast to the move enum; a value that matches none of these cases (LEFT
                ' or RIGHT, for example) leaves blnRetval False, and that False then carries
                ' through every column And below.
                Select Case DirectCast(.Value("ROWTYPE"), GenmMoveHighlight)
                    ' NOCHANGE sets True without touching the table, so the column step alone
                    ' decides the outcome.
                    Case GenmMoveHighlight.gintMOVEHIGHLIGHT_NOCHANGE
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Move the ROW HIGHLIGHT -> NO CHANGE")
                        End If
                        'A MOVEHIGHLIGHT of type NOCHANGE is ALWAYS successfull...
                        blnRetval = True
                    Case GenmMoveHighlight.gintMOVEHIGHLIGHT_FIRST
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Move the ROW HIGHLIGHT -> Move To First Row")
                        End If
                        ' The row result overwrites blnRetval and becomes the value that the
                        ' column step And-s against.
                        blnRetval = objHTMLTable.MoveToFirstRow
                    Case GenmMoveHighlight.gintMOVEHIGHLIGHT_LAST
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Move the ROW HIGHLIGHT -> Move To Last Row")
                        End If
                        blnRetval = objHTMLTable.MoveToLastRow
                    Case GenmMoveHighlight.gintMOVEHIGHLIGHT_UP
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Move the ROW HIGHLIGHT -> Move UP " & CStr(.Value("ROWNUM")))
                        End If
                        ' True asks for the row translation, which fills intX_Direction_Rows; on
                        ' failure the function exits before any row move, returning False.
                        If Not TranslateHighlightProperties(objAction, objHTMLTable, intX_Direction_Rows, intY_Direction_Cols, strWinText, strClassName, True) Then
                            GoTo PROC_EXIT
                        End If
                        ' The count passed here is the translated value, not the raw ROWNUM shown
                        ' in the trace line above.
                        blnRetval = objHTMLTable.MoveUp(intX_Direction_Rows)
                    Case GenmMoveHighlight.gintMOVEHIGHLIGHT_DOWN
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Move the ROW HIGHLIGHT -> Move DOWN " & CStr(.Value("ROWNUM")))
                        End If
                        ' Same translation as the UP case; only the direction of the move that
                        ' follows differs.
                        If Not TranslateHighlightProperties(objAction, objHTMLTable, intX_Direction_Rows, intY_Direction_Cols, strWinText, strClassName, True) Then
                            GoTo PROC_EXIT
                        End If
                        ' For example, ROWNUM translated to 3 moves the current cell three rows
                        ' down, and the table method's Boolean becomes the row result.
                        blnRetval = objHTMLTable.MoveDown(intX_Direction_Rows)
                End Select
                ' Column moves are And-ed into blnRetval, so when both axes move, both must
                ' succeed. NOCHANGE here keeps the row result.
                Select Case DirectCast(.Value("COLTYPE"), GenmMoveHighlight)
                    ' No column move: blnRetval keeps whatever the row step produced, including
                    ' False.
                    Case GenmMoveHighlight.gintMOVEHIGHLIGHT_NOCHANGE
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Move the COLUMN HIGHLIGHT -> NO CHANGE")
                        End If
                    Case GenmMoveHighlight.gintMOVEHIGHLIGHT_FIRST
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Move the COLUMN HIGHLIGHT -> Move To First Column")
                        End If
                        ' For example, a successful row move (True) And a failed MoveToFirstCol
                        ' (False) gives False, so the whole action fails.
                        blnRetval = blnRetval And objHTMLTable.MoveToFirstCol
                    Case GenmMoveHighlight.gintMOVEHIGHLIGHT_LAST
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Move the COLUMN HIGHLIGHT -> Move To Last Column")
                        End If
                        ' And is not short-circuiting, so MoveToLastCol runs even when the row
                        ' step already failed.
                        blnRetval = blnRetval And objHTMLTable.MoveToLastCol
                    Case GenmMoveHighlight.gintMOVEHIGHLIGHT_LEFT
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Move the COLUMN HIGHLIGHT -> Move LEFT " & CStr(.Value("COLNUM")))
                        End If
                        ' False asks for the column translation into intY_Direction_Cols; if it
                        ' fails after a successful row move, the jump leaves blnRetval at the
                        ' row's True.
                        If Not TranslateHighlightProperties(objAction, objHTMLTable, intX_Direction_Rows, intY_Direction_Cols, strWinText, strClassName, False) Then
                            GoTo PROC_EXIT
                        End If
                        ' The column count comes from the translated value, not from the raw
                        ' COLNUM logged above.
                        blnRetval = blnRetval And objHTMLTable.MoveLeft(intY_Direction_Cols)
                    Case GenmMoveHighlight.gintMOVEHIGHLIGHT_RIGHT
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Move the COLUMN HIGHLIGHT -> Move RIGHT " & CStr(.Value("COLNUM")))
                        End If
                        If Not TranslateHighlightProperties(objAction, objHTMLTable, intX_Direction_Rows, intY_Direction_Cols, strWinText, strClassName, False) Then
                            GoTo PROC_EXIT
                        End If
                        ' The column move runs after the row move has already changed the table's
                        ' current cell.
                        blnRetval = blnRetval And objHTMLTable.MoveRight(intY_Direction_Cols)
                End Select
            End With
            If Not mobjDiagnostics Is Nothing Then
                ' This trace logs the position after both moves, whether or not they succeeded.
                If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "After MOVING the HIGHLIGHT -> Row=" & CStr(objHTMLTable.CurCellPos.Row) & ", Column=" & CStr(objHTMLTable.CurCellPos.Col))
            End If
            ' Scrolling runs even when a move returned False, so the view always follows whatever
            ' cell is current; True aligns the cell to the top of the view.
            objHTMLTable.CurCell.scrollIntoView(True)
        Else
            ' With no table found, SetSLI is called without a target; the result stays False
            ' either way.
            If Not SetSLI() Then
                GoTo PROC_EXIT
            End If
        End If

' Both normal completion and every GoTo land here, so the cleanup and the strWinText handling
' below run on all paths.
PROC_EXIT:
        ' *************************************************************************
        '  Procedure Cleanup
        ' *************************************************************************
        On Error Resume Next
        ' On Error Resume Next above means a failure while disposing or tracing cannot re-enter
        ' PROC_ERR.
        objHTMLTable = Nothing
        If Not objMatch Is Nothing Then
            ' The match object is disposed on every path because it is created before any check
            ' that could fail.
            objMatch.Dispose()
            objMatch = Nothing
        End If

        If Not mobjDiagnostics Is Nothing Then
            ' The exit trace is written before the SLI reset below, so trace lines from that reset
            ' appear after the exit entry.
            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0)
        End If

        'Reset the SLI - only if there is an associated Keyword
        If strWinText <> "" Then
            ' strWinText is only non-empty when TranslateHighlightProperties filled it, so actions
            ' without a translated move skip this block.
            Select Case strWinText
                ' This case is taken only when the text exactly equals the string form of 40000;
                ' it then logs a message and records a soft action error.
                Case CStr(40000)
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "No database loaded.")
                    End If
                    ' A soft error is recorded without changing blnRetval, so the function's
                    ' Boolean result and the run's error state are set separately.
                    mobjRunSettings.Error_Action.SetError(GenmActionErrorType.gintACTION_ERROR_SOFT, MethodBase.GetCurrentMethod())
                    strTemp = ""
                    ' HandleErrorCondition receives an empty string built just before the call.
                    Call HandleErrorCondition(strTemp)
                Case Else
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), strWinText)
                    End If
                    ' Any other text is passed to SetSLI_Wnd with a zero window handle, so the
                    ' text alone is what the call gets to work with.
                    Call SetSLI_Wnd(IntPtr.Zero, strWinText)
            End Select
        End If

        ' The assignment comes after all cleanup, so side effects from cleanup never change the
        ' returned value.
        Execute_MoveHighlight = blnRetval
        Exit Function

' Errors from the moves, the table calls or the window switch arrive here.
PROC_ERR:
        ' These locals copy Err before the tracing calls, which could otherwise overwrite the
        ' error number and description.
        Dim intErrorNumber As Integer
        Dim strErrorDescription As String
        intErrorNumber = Err.Number
        strErrorDescription = Err.Description
        ' *************************************************************************
        '  Standard Error Trapping
        ' *************************************************************************
        If Not mobjDiagnostics Is Nothing Then
            ' The error is recorded only when tracing is on; nothing else reports it.
            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription, 0)
        End If
        ' *************************************************************************
        '  Module Specific Error Handler
        ' *************************************************************************
        Resume Next
    End Function ' --- End of FUNCTION: Execute_MoveHighlight

    ' -----------------------------------------------------------------------------
    '  FUNCTION:   Execute_NavigateWeb
    ' 
    '  Summary:    NAVIGATE - move to a URL or webpage related URL
    ' -----------------------------------------------------------------------------
    Public Function Execute_NavigateWeb(ByRef objAction As CAction) As Boolean
        ' The result turns True only after a browser was found and the navigation plus both wait
        ' events completed.
        Dim blnRetval As Boolean
        ' objBrowser and the three browser handles below are out values filled ByRef by
        ' RetryGetTopmostIETabsCBrowserObj.
        Dim objBrowser As CBrowser = Nothing
        Dim objMaximizedIE As InternetExplorer = Nothing
        Dim objWebBrowser As SHDocVw.WebBrowser = Nothing
        Dim objWebBrowser_V1 As WebBrowser_V1 = Nothing
        ' This timeout is never set unless BROWSER_TIMING_TIMEOUT is True, so it stays 0 otherwise
        ' and is still passed to both wait events.
        Dim intWaitUntilBrowserReadyTimeout As Integer
        Dim objTimerNavigation_Start As CHighPerformanceTimer = Nothing
        Dim objTimerNavigation_Stall As CHighPerformanceTimer = Nothing
        Dim strURL As String
        Dim blnWaitUntilBrowserReady As Boolean
        ' Only the absolute-URL case sets this flag, so only that navigation polls BrowserStatus;
        ' the others get a fixed pause instead.
        Dim blnWaitForLoadStatus As Boolean

        ' *************************************************************************
        '  Initialization
        ' *************************************************************************
        On Error GoTo PROC_ERR

        blnRetval = False
        blnWaitForLoadStatus = False


        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 3)
        End If

        ' *************************************************************************
        '  Validation
        ' *************************************************************************
        If objAction Is Nothing Then
            ' A Nothing action returns False but still goes through cleanup, including the
            ' Workbench window activation.
            GoTo PROC_EXIT
        End If

        ' *************************************************************************
        '  Perform Action
        ' *************************************************************************
        objMaximizedIE = Nothing
        objWebBrowser = Nothing
        objWebBrowser_V1 = Nothing

        ' Of the objects filled here, only objWebBrowser is tested; the trace lines below also
        ' read objBrowser's handles whenever tracing is on.
        Call RetryGetTopmostIETabsCBrowserObj(objAction, objBrowser, objMaximizedIE, objWebBrowser, objWebBrowser_V1, False)

        If Not objWebBrowser Is Nothing Then
            ' Waiting defaults to off; it turns on only when BROWSER_TIMING_TIMEOUT exists and
            ' converts to True.
            blnWaitUntilBrowserReady = False
            'WAIT_UNTIL_BROWSER_READY properties
            If objAction.ExtProp.PropertyExists("BROWSER_TIMING_TIMEOUT") Then
                If CType(objAction.ExtProp.Value("BROWSER_TIMING_TIMEOUT"), Boolean) Then
                    blnWaitUntilBrowserReady = True
                    If objAction.ExtProp.PropertyExists("BROWSER_TIMING_TIMEOUT_SECS") Then
                        ' The configured seconds are used as given; when the property is absent,
                        ' the 5 below applies.
                        intWaitUntilBrowserReadyTimeout = CInt(objAction.ExtProp.Value("BROWSER_TIMING_TIMEOUT_SECS"))
                    Else
                        intWaitUntilBrowserReadyTimeout = 5
                    End If
                End If
            End If

            ' The ready wait is raised before navigating so that the browser has settled before
            ' Navigate2, GoHome and the others run.
            mobjRunSettings.RaiseEvent_WaitUntilBrowserIsReady(blnWaitUntilBrowserReady, intWaitUntilBrowserReadyTimeout)

            'Now that everything is suitably ready we can do the navigation...
            With objAction.ExtProp
                ' TYPE picks the navigation; a value matching no case navigates nothing but still
                ' pauses, waits and returns True.
                Select Case DirectCast(.Value("TYPE"), GenmNavigateWebType)

                    Case GenmNavigateWebType.gintNAVIGATEWEB_ABSOLUTEURL
                        'Translate the URL in case there are tokens
                        strURL = CStr(.Value("URL"))
                        ' Tokens inside the URL are expanded before navigating, so the URL that
                        ' gets logged and used is the translated one.
                        strURL = mobjEngine_Tokens.TranslateEntireString(strURL)
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Before -> objWebBrowser.Navigate2('" & strURL & "') -> objBrowser.HwndIEFrameTab(" & Hex(objBrowser.HwndIEFrameTab.ToInt32()) & CStr(IIf(mobjFTWin32.IsWindowVisible(objBrowser.HwndIEFrameTab), " (VISIBLE)", " (INvisible)")) & ") -> objBrowser.HwndMainIEFrame(" & Hex(objBrowser.HwndMainIEFrame.ToInt32()) & ") -> objBrowser.hwndIEServer(" & Hex(objBrowser.HwndIEServer.ToInt32()) & ")")
                        End If
                        ' Navigate2 starts the navigation; load state is tracked afterwards
                        ' through BrowserStatus rather than from this call.
                        objWebBrowser.Navigate2(strURL)
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Aft -> objWebBrowser.Navigate2('" & strURL & "') -> objBrowser.HwndIEFrameTab(" & Hex(objBrowser.HwndIEFrameTab.ToInt32()) & CStr(IIf(mobjFTWin32.IsWindowVisible(objBrowser.HwndIEFrameTab), " (VISIBLE)", " (INvisible)")) & ") -> objBrowser.HwndMainIEFrame(" & Hex(objBrowser.HwndMainIEFrame.ToInt32()) & ") -> objBrowser.hwndIEServer(" & Hex(objBrowser.HwndIEServer.ToInt32()) & ")")
                            Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Set -> blnWaitForLoadStatus = True")
                        End If
                        ' Setting the flag selects the BrowserStatus polling loop below in place
                        ' of the fixed 400 pause.
                        blnWaitForLoadStatus = True
                    Case GenmNavigateWebType.gintNAVIGATEWEB_HOMEPAGE
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Before -> objWebBrowser.GoHome() -> objBrowser.HwndIEFrameTab(" & Hex(objBrowser.HwndIEFrameTab.ToInt32()) & ") -> objBrowser.HwndMainIEFrame(" & Hex(objBrowser.HwndMainIEFrame.ToInt32()) & ") -> objBrowser.hwndIEServer(" & Hex(objBrowser.HwndIEServer.ToInt32()) & ")")
                        End If
                        ' GoHome, GoBack, GoForward and Refresh do not set the wait flag, so they
                        ' take the 400 pause path.
                        objWebBrowser.GoHome()
                    Case GenmNavigateWebType.gintNAVIGATEWEB_BACK
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Before -> objWebBrowser.GoBack() -> objBrowser.HwndIEFrameTab(" & Hex(objBrowser.HwndIEFrameTab.ToInt32()) & ") -> objBrowser.HwndMainIEFrame(" & Hex(objBrowser.HwndMainIEFrame.ToInt32()) & ") -> objBrowser.hwndIEServer(" & Hex(objBrowser.HwndIEServer.ToInt32()) & ")")
                        End If
                        objWebBrowser.GoBack()
                    Case GenmNavigateWebType.gintNAVIGATEWEB_FWD
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Before -> objWebBrowser.GoForward() -> objBrowser.HwndIEFrameTab(" & Hex(objBrowser.HwndIEFrameTab.ToInt32()) & ") -> objBrowser.HwndMainIEFrame(" & Hex(objBrowser.HwndMainIEFrame.ToInt32()) & ") -> objBrowser.hwndIEServer(" & Hex(objBrowser.HwndIEServer.ToInt32()) & ")")
                        End If
                        objWebBrowser.GoForward()
                    Case GenmNavigateWebType.gintNAVIGATEWEB_REFRESH
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Before -> objWebBrowser.Refresh() -> objBrowser.HwndIEFrameTab(" & Hex(objBrowser.HwndIEFrameTab.ToInt32()) & ") -> objBrowser.HwndMainIEFrame(" & Hex(objBrowser.HwndMainIEFrame.ToInt32()) & ") -> objBrowser.hwndIEServer(" & Hex(objBrowser.HwndIEServer.ToInt32()) & ")")
                        End If
                        ' REFRESH_COMPLETELY is passed instead of a plain Refresh call, so the
                        ' refresh uses the complete-refresh constant.
                        objWebBrowser.Refresh2(GenmRefreshConstants.REFRESH_COMPLETELY)
                End Select
            End With

            'Now, lets stall to allow the webpage to begin loading
            objTimerNavigation_Stall = New CHighPerformanceTimer()

            'WAIT - if we are performing a navigation on which we should WAIT
            If blnWaitForLoadStatus Then
                ' The status values are set outside this method, so this loop only observes them.
                If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "<<<<----- Wait for mobjRunSettings.BrowserStatus = Loading OR Loading_ShellWindows_WindowRegistered ----->>>>", 1)

                ' A separate timer measures the total wait while objTimerNavigation_Stall supplies
                ' the 10-step pauses between checks.
                objTimerNavigation_Start = New CHighPerformanceTimer()
                objTimerNavigation_Start.StartTimer()

                ' The loop polls until one of the two loading statuses appears or the elapsed time
                ' reaches 4000, whichever comes first.
                Do While objTimerNavigation_Start.CalculateElapsedTime() < 4000
                    Call objTimerNavigation_Stall.Pause(10, 0)
                    ' The window-registered status is checked first, but either status ends the
                    ' wait the same way.
                    If (mobjRunSettings.BrowserStatus = GenmBrowserStatus.gintBROWSER_LOADING_SHELLWINDOWS_WINDOWREGISTERED) Then
                        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            Call mobjDiagnostics.AddTraceDivider("<<++", 1, 100)
                            Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Detected -> mobjRunSettings.BrowserStatus = Loading_ShellWindows_WindowRegistered -> STOP Waiting and call -> WaitUntilBrowserIsReady", 1)
                            Call mobjDiagnostics.AddTraceDivider("<<++", 1, 100)
                        End If
                        ' Exit Do leaves the loop as soon as the status is seen, so the full 4000
                        ' is used only when neither status shows up.
                        Exit Do
                    ElseIf (mobjRunSettings.BrowserStatus = GenmBrowserStatus.gintBROWSER_LOADING) Then
                        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            Call mobjDiagnostics.AddTraceDivider("<<--", 1, 100)
                            Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Detected -> mobjRunSettings.BrowserStatus = Loading -> STOP Waiting and call -> WaitUntilBrowserIsReady", 1)
                            Call mobjDiagnostics.AddTraceDivider("<<--", 1, 100)
                        End If
                        Exit Do
                    End If
                Loop

                ' The status is read again after the loop, so this warning fires only when the
                ' wait timed out; the method still goes on and returns True.
                If Not (mobjRunSettings.BrowserStatus = GenmBrowserStatus.gintBROWSER_LOADING) And _
                   Not (mobjRunSettings.BrowserStatus = GenmBrowserStatus.gintBROWSER_LOADING_SHELLWINDOWS_WINDOWREGISTERED) Then
                    If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        Call mobjDiagnostics.AddTraceDivider("<<--Warning-->>", 1, 100)
                        Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "FAILED to detect Events -> ShellWindows_WindowRegistered, BeforeNavigate2, or FileDownload -> Timeout value reached -> mobjRunSettings.BrowserStatus = " & mobjRunSettings.BrowserStatus.ToString, 1)
                        Call mobjDiagnostics.AddTraceDivider("<<--Warning-->>", 1, 100)
                    End If
                End If
            Else
                'A Brief Pause to allow the browser to 'catch up' after the navigation
                Call objTimerNavigation_Stall.Pause(400, 0)
            End If
            ' The second ready wait, after navigating, is what actually holds execution until the
            ' new page is ready, using the same flag and timeout as before.
            mobjRunSettings.RaiseEvent_WaitUntilBrowserIsReady(blnWaitUntilBrowserReady, intWaitUntilBrowserReadyTimeout)
            ' True means the navigation was issued and the waits returned, even when the loading
            ' status was never detected.
            blnRetval = True
        Else
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "RetryGetTopmostIETabsCBrowserObj() RETURNED -> objWebBrowser = NOTHING! -> ABORT Script!")
            End If
            ' Without a browser object nothing is navigated; SetSLI is called and the function
            ' returns False.
            Call SetSLI()
        End If
PROC_EXIT:
        ' *************************************************************************
        '  Procedure Cleanup
        ' *************************************************************************
        On Error Resume Next
        ' References are dropped on every path, including after an error, because PROC_ERR resumes
        ' here.
        objWebBrowser = Nothing
        objWebBrowser_V1 = Nothing
        objBrowser = Nothing
        objMaximizedIE = Nothing
        objTimerNavigation_Start = Nothing
        objTimerNavigation_Stall = Nothing

        ' Restore the FT Runner as the Active Window 
        ' for continued FT Runtime during Workbench OpMode
        If mobjSessionSettings.OpMode = GenmOpMode.gintOPMODE_WORKBENCH Then
            ' In Workbench mode the FT window is activated on every exit, success or failure, so
            ' focus returns to it after the browser took it.
            Call mobjFTWin32.ActivateWindow(mobjSessionSettings.FTAppHandle)
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0)
        End If

        Execute_NavigateWeb = blnRetval
        Exit Function

PROC_ERR:
        ' SetSLI runs first in the handler, before Err is copied, so its result is not checked and
        ' it runs even if the error came from SetSLI.
        SetSLI()
        Dim intErrorNumber As Integer
        Dim strErrorDescription As String
        intErrorNumber = Err.Number
        strErrorDescription = Err.Description
        ' *************************************************************************
        '  Standard Error Trapping
        ' *************************************************************************
        If Not mobjDiagnostics Is Nothing Then
            ' Tracing is the only record of the error; after this, execution resumes at PROC_EXIT
            ' and the function returns blnRetval.
            If mobjDiagnostics.IsTraceOn Then Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription, 0)
        End If
        ' *************************************************************************
        '  Module Specific Error Handler
        ' *************************************************************************
        Resume PROC_EXIT
    End Function ' --- End of FUNCTION: Execute_NavigateWeb

End Class
