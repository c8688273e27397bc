' Holds browser-specific helpers of the CTarget_Browser partial class: reporting a failed action
' according to its error-handling setting, testing an action or an element string for ITI markers,
' judging whether an HTML table holds data rows, and reading the Win32 window-class chain above an
' 'Internet Explorer_Server' window to tell whether IE is embedded in another application or hosts
' an HTA. The methods do not call one another; they share the class's mobjStack, mobjDiagnostics
' and mobjFTWin32 objects instead. Every method writes runtime errors to the diagnostics trace,
' when tracing is on, instead of raising them to the caller. The two window checks then return at
' once, while the other methods resume at the next statement.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Reflection
Imports mshtml
Imports SHDocVw
Imports GalvoTra
Imports GalvoTra.DispatchIDs
Imports FTScriptProject

Partial Public Class CTarget_Browser
	Implements IDisposable


    'MODULE LEVEL VARIABLES ***********************************************************

    'EVENTS ***************************************************************************

    'Overload CTarget.HandleErrorCondition to handle Browser Errors...
    Public Sub HandleErrorCondition(Optional ByRef strCustomErrMsg As String = "")
        ' Reports a failed action according to the ERRORHANDLING extended property of the action
        ' the stack is currently executing. Only the show-message option does anything; the
        ' ignore/suppress option falls through with no event. The ByRef custom message is read but
        ' never changed here.
        On Error GoTo ERROR_HANDLER
        Dim strUnhandledErrMsg As String

        ' The property value is converted to the handling enum. A value matching neither case does
        ' nothing.
        Select Case CType(mobjStack.GetCurrentActionToExecute().ExtProp.Value("ERRORHANDLING"), genmActionErrorHandlingOptions)
            Case CType(genmActionErrorHandlingOptions.genmErrHandlingShowErrorMessage, genmActionErrorHandlingOptions)
                ' Outside the error-suppressed run state, the project is aborted first, and the
                ' message gets a fixed prefix, the custom text and the failing location. In the
                ' suppressed state only the custom text is kept, so an empty custom message raises
                ' no FTError at all.
                If mobjRunSettings.RunState <> genmRunState.genmRunStateErrorSuppressed Then
                    RaiseEvent FTAbortProject(True, 999)
                    strUnhandledErrMsg = "The script has been stopped.  "
                    strUnhandledErrMsg = strUnhandledErrMsg & strCustomErrMsg
                    With mobjStack
                        If .GetCurrentTaskTypeToExecute = genmTaskType.genmMainTask Then
                            strUnhandledErrMsg = strUnhandledErrMsg & vbNewLine & vbNewLine & _
                            "The problem occurred on step " & .GetTopStackItem.ActionPointer & " of the " & mobjActionDefs.RetrieveActionNameFromActionType(genmAction.genmActionExecuteIL) & " on line " & _
                                .StackItems(.StackItems.StackCount - 1).ActionPointer - 1 & " in the task named " & _
                            mobjFTWin32.QuoteWrap(.StackItems(.StackItems.StackCount - 1).TaskName, True) & "."
                        Else
                            ' Other task types report only the top stack item's pointer as the
                            ' line, with that item's task name.
                            strUnhandledErrMsg = strUnhandledErrMsg & vbNewLine & vbNewLine & _
                            "The problem occurred on line " & .GetTopStackItem.ActionPointer & " in the task named " & _
                            mobjFTWin32.QuoteWrap(.GetTopStackItem.TaskName, True) & "."
                        End If
                    End With
                Else
                    strUnhandledErrMsg = strCustomErrMsg
                End If
                'RAISE ERROR EVENT
                If strUnhandledErrMsg <> "" Then RaiseEvent FTError(strUnhandledErrMsg, "Foxtrot", 0, &H30S)

            ' Ignore/suppress: left empty on purpose, so there is no abort and no message.
            Case CType(genmActionErrorHandlingOptions.genmErrHandlingIgnoreSuppressError, genmActionErrorHandlingOptions)

        End Select
        On Error Resume Next
        Exit Sub
' Shared handler: the error number and text are copied into locals and logged in red only when
' tracing is on. Execution then resumes at the statement after the one that failed.
ERROR_HANDLER:
        Dim lngErrNum As Integer
        Dim strErrDesc As String
        lngErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns True only when the action's extended properties hold all four ITI keys; any missing
    ''' key, or a Nothing action, gives False. Only the existence of the keys is tested, never their
    ''' values.
    ''' </summary>
    Public Function IsActionTargetAnITIElemWithLeftLabel(ByRef objAction As CAction) As Boolean
        On Error GoTo ERROR_HANDLER

        Dim bRet As Boolean

        bRet = False
        If objAction Is Nothing Then GoTo CLEANUP_AND_EXIT

        'If Actions ExtProperties contains hidden values for ITI_MAINSECTION_TEXT, 
        'ITI_SUBSECTION_TEXT, ITI_LEFT_LABEL_TEXT, & ITI_LEFT_LABEL_POS_INDEX
        'then this is a specially identified ITIElem with a Left label.
        'In all other cases, it is NOT!
        With objAction
            ' And (not AndAlso) evaluates all four PropertyExists calls even after one fails. The
            ' result is the same either way.
            If .ExtProp.PropertyExists("ITI_MAINSECTION_TEXT") And _
                .ExtProp.PropertyExists("ITI_SUBSECTION_TEXT") And _
                .ExtProp.PropertyExists("ITI_LEFT_LABEL_TEXT") And _
                .ExtProp.PropertyExists("ITI_LEFT_LABEL_POS_INDEX") Then

                bRet = True
            End If
        End With

' Both the normal path and the Nothing-action jump end here, so the result is assigned in one
' place.
CLEANUP_AND_EXIT:
        On Error Resume Next
        IsActionTargetAnITIElemWithLeftLabel = bRet
        Exit Function

ERROR_HANDLER:
        Dim lngErrNum As Integer
        Dim strErrDesc As String
        lngErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed)
        End If
        Resume Next
    End Function

    Public Function IsDynamicNameOrID_ITI(ByRef strElemProperty As String) As Boolean
        On Error GoTo ERROR_HANDLER
        Dim bRet As Boolean

        bRet = False

        With strElemProperty
            Dim lngStart1, lngStart2 As Integer
            ' CompareMethod.Text makes the search case-insensitive, so [@number=' matches too.
            lngStart1 = InStr(1, .ToString, "[@Number='", CompareMethod.Text)

            If lngStart1 > 0 Then
                ' lngStart2 is the 1-based position of the marker's closing apostrophe (the marker
                ' is 10 characters long, so start + 9), and the end search begins one past it.
                ' Example: in "x[@Number='5']" the marker starts at 2, lngStart2 is 11, and the
                ' search from 12 finds "']" at 13, giving True. An empty value, "[@Number='']",
                ' also passes, because the search starts on the apostrophe of "']".
                lngStart2 = lngStart1 + (Len("[@Number='") - 1)

                Dim lngEndLocation As Integer
                lngEndLocation = InStr(lngStart2 + 1, .ToString, "']", CompareMethod.Text)
                If lngEndLocation > 0 Then
                    bRet = True
                End If
            End If
        End With

        IsDynamicNameOrID_ITI = bRet
        Exit Function

ERROR_HANDLER:
        Dim lngErrNum As Integer
        Dim strErrDesc As String
        lngErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed)
        End If
        Resume Next
    End Function

    '*********************************************************************************
    'DESCRIPTION:   Check if a given table is an HTML table of a search tabe (multi row/
    '               multi col)
    'PARAMETERS:    objTable - in - The HTML table to test
    'RETURNS:       TRUE if is a datatable, FALSE if not
    '*********************************************************************************
    Public Function IsDataTable(ByRef objTable As CHTMLTable) As Boolean
        ' Decides whether the table holds data rows by comparing cell contents rather than by
        ' markup alone. Each row gets one flag in bRow. The table counts as a data table only if
        ' at least one flag is False, so a table whose rows all count as header or matching rows
        ' returns False.
        On Error GoTo ERROR_HANDLER
        Dim lngRow As Integer
        Dim lngCol As Integer
        Dim objRow As IHTMLTableRow
        Dim bRow() As Boolean                'boolean array to hold truth of whether each row in table is equal to row above it and/or is a table header
        Dim bRowTemp As Boolean
        Dim bRet As Boolean
        Dim objSearchCandRow1, objSearchCandRow2 As FTBrowser.CSearchCandidates

        bRet = False
        ' A missing wrapper or DOM table returns False before the candidate lists are created.
        If objTable Is Nothing OrElse objTable.Table Is Nothing Then GoTo CLEANUP_AND_EXIT

        ' Two candidate lists of the table-cell type: the first receives the child elements of a
        ' row's first cell, and the second those of each later cell in turn. Both are disposed in
        ' the cleanup block.
        objSearchCandRow1 = New FTBrowser.CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.genmSearchCandidateTypeTableCell)
        objSearchCandRow2 = New FTBrowser.CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.genmSearchCandidateTypeTableCell)

        ' One flag per row. A table with no rows gives an empty array, so the final IndexOf
        ' returns -1 and the result is False.
        ReDim bRow(objTable.Table.rows.length - 1)
        For lngRow = 0 To objTable.Table.rows.length - 1
            objRow = objTable.Table.rows.item(lngRow)
            ' Row 0 is always treated as a header, whatever its first cell's tag, and so is any
            ' row whose first cell is a TH.
            If CType(objRow.cells.item(0), IHTMLElement).tagName = "TH" Or lngRow = 0 Then
                'row is a Table header row
                bRowTemp = True
            ElseIf CType(objRow.cells.item(0), IHTMLElement).tagName = "TD" Then
                ' Each cell after the first is gathered into the second list and compared with the
                ' first cell's list. The first mismatch ends the scan of this row with False.
                For lngCol = 0 To objRow.cells.length - 1
                    If lngCol = 0 Then
                        GetTableCellsChildElems(objRow.cells.item(lngCol), objTable, objSearchCandRow1, True)
                    Else
                        GetTableCellsChildElems(objRow.cells.item(lngCol), objTable, objSearchCandRow2, True)
                        bRowTemp = TableCellElemsMatch(objSearchCandRow1, objSearchCandRow2)

                        If bRowTemp = False Then
                            'the row is not identical to the row above, therefore is not a table
                            Exit For
                        End If
                    End If
                Next lngCol
            End If
            ' bRowTemp is not reset per row. A row with a single TD cell, or a row whose first
            ' cell is neither TH nor TD, therefore records the value left by the previous row.
            bRow(lngRow) = bRowTemp
        Next

        'If all the rows are identidical to the rows above, then it is not any kind of valid datatable/search table
        'assume valid datatable/search table until evidence to the contrary is discovered
        bRet = True
        ' Example: flags True, True, False give IndexOf = 2, so the result stays True. Flags True,
        ' True give -1, and the result is False.
        If Array.IndexOf(bRow, False) < 0 Then bRet = False

' Reached both on normal completion and on the early exit. Running under Resume Next means a
' failed Dispose does not skip the remaining cleanup.
CLEANUP_AND_EXIT:
        On Error Resume Next
        objRow = Nothing
        If objSearchCandRow1 IsNot Nothing Then
            objSearchCandRow1.Dispose()
            objSearchCandRow1 = Nothing
        End If
        If objSearchCandRow2 IsNot Nothing Then
            objSearchCandRow2.Dispose()
            objSearchCandRow2 = Nothing
        End If
        IsDataTable = bRet
        Exit Function

ERROR_HANDLER:
        Dim lngErrNum As Integer
        Dim strErrDesc As String
        lngErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed)
        End If
        Resume Next
    End Function

    '*********************************************************************************
    'DESCRIPTION:   Determine if the active browser is a Browser launched as a third
    '               party application, hosting an embedded instance of IE within
    '               it's own frame. For example, the Windows Explorer file browser
    'PARAMETERS:    hWndIEServer   - in   - The handle of the IE winClass 'Internet Explorer_Server'
    '               hWndTopWindow  - out  - The parent / owner / top level window of the IE instance
    'RETURNS:       TRUE if is an embedded IE browser, FALSE if not
    '*********************************************************************************
    Public Function IsEmbeddedIEBrowser(ByVal hwndIEServer As IntPtr, ByRef hWndTopWindow As IntPtr) As Boolean
        ' Walks up the window-class chain from an IE server window. Its parent must be 'Shell
        ' DocObject View', and that window's parent must be 'Shell Embedding'. Only when the whole
        ' chain matches is the hosting application's top-level window stored in hWndTopWindow and
        ' True returned; on every other path hWndTopWindow is left unchanged.
        On Error GoTo ERROR_HANDLER
        Dim bRet As Boolean
        Dim hwndParent As IntPtr

        bRet = False

        ' A zero handle is rejected before any Win32 call is made.
        If hwndIEServer = System.IntPtr.Zero Then GoTo CLEANUP_AND_EXIT

        If mobjFTWin32.IsWindow(hwndIEServer) = False Then
            ' These trace lines are written only when both tracing and LogHookedMsgs are on. They
            ' log the handle in hex together with the reason for the result.
            If mobjDiagnostics IsNot Nothing AndAlso (mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "IsWindow(" & Hex(hwndIEServer.ToInt32()) & ") = 0 -> Return FALSE", 1, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
            GoTo CLEANUP_AND_EXIT
        Else
            If mobjFTWin32.GetWndClassName(hwndIEServer) <> "Internet Explorer_Server" Then
                If mobjDiagnostics IsNot Nothing AndAlso (mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "hwndIEServer(" & Hex(hwndIEServer.ToInt32()) & ") does NOT have ClassName 'Internet Explorer_Server' -> ClassName='" & mobjFTWin32.GetWndClassName(hwndIEServer) & "' -> Return FALSE", 1, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
                GoTo CLEANUP_AND_EXIT
            Else
                hwndParent = mobjFTWin32.MyGetParent(hwndIEServer)
                If mobjFTWin32.GetWndClassName(hwndParent) <> "Shell DocObject View" Then
                    If mobjDiagnostics IsNot Nothing AndAlso (mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Parent Window (" & Hex(hwndParent.ToInt32()) & ") is NOT a 'Shell DocObject View' Window -> ClassName='" & mobjFTWin32.GetWndClassName(hwndParent) & "' -> Return FALSE", 1, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
                    GoTo CLEANUP_AND_EXIT
                Else
                    If mobjDiagnostics IsNot Nothing AndAlso (mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "PARENT Window (" & Hex(hwndParent.ToInt32()) & ") IS a 'Shell DocObject View' Window", 1, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
                    ' Moves up one more level, so the grandparent of the server window is checked
                    ' next.
                    hwndParent = mobjFTWin32.MyGetParent(hwndParent)
                    If mobjFTWin32.GetWndClassName(hwndParent) <> "Shell Embedding" Then
                        If mobjDiagnostics IsNot Nothing AndAlso (mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Parent Window (" & Hex(hwndParent.ToInt32()) & ") is NOT a 'Shell Embedding' Window -> ClassName='" & mobjFTWin32.GetWndClassName(hwndParent) & "' -> Return FALSE", 1, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
                        GoTo CLEANUP_AND_EXIT
                    Else
                        If mobjDiagnostics IsNot Nothing AndAlso (mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "PARENT Window (" & Hex(hwndParent.ToInt32()) & ") IS a 'Shell Embedding' Window' -> Return TRUE", 1, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
                        ' From the Shell Embedding window, the topmost ancestor is taken as the
                        ' window of the application that embeds IE.
                        hwndParent = mobjFTWin32.GetTopParentWindow(hwndParent)
                        If mobjDiagnostics IsNot Nothing AndAlso (mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "TOP Parent Window Handle of the Third Party app = " & Hex(hwndParent.ToInt32()), 1, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
                        hWndTopWindow = hwndParent
                        bRet = True
                    End If
                End If
            End If
        End If

CLEANUP_AND_EXIT:
        On Error Resume Next
        IsEmbeddedIEBrowser = bRet
        Exit Function

ERROR_HANDLER:
        Dim lngErrNum As Integer
        Dim strErrDesc As String
        lngErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed)
        End If
        ' Unlike the handlers that resume, this one jumps to cleanup, so any error returns the
        ' bRet reached so far. That value is False on every path before the final match.
        GoTo CLEANUP_AND_EXIT
    End Function

    '*********************************************************************************
    'DESCRIPTION:   Determine if the active browser is belongs to 
    '               an HTML application (.HTA).
    'PARAMETERS:    hWndIEServer   - in   - The handle to the IE winClass 'Internet Explorer_Server'
    'RETURNS:       TRUE if hosting an HTA, FALSE if not.
    '*********************************************************************************
    Public Function IsHTMLApplication(ByVal hwndIEServer As IntPtr) As Boolean
        ' Makes the same first checks as IsEmbeddedIEBrowser but goes only one level up: the
        ' direct parent of the server window must be an 'HTML Application Host Window Class'
        ' window. No owner handle is returned.
        On Error GoTo ERROR_HANDLER
        Dim bRet As Boolean
        Dim hwndParent As IntPtr

        bRet = False

        If hwndIEServer = System.IntPtr.Zero Then GoTo CLEANUP_AND_EXIT

        If mobjFTWin32.IsWindow(hwndIEServer) = False Then
            If mobjDiagnostics IsNot Nothing AndAlso (mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "IsWindow(" & Hex(hwndIEServer.ToInt32()) & ") = 0 -> Return FALSE", 1, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
            GoTo CLEANUP_AND_EXIT
        Else
            If mobjFTWin32.GetWndClassName(hwndIEServer) <> "Internet Explorer_Server" Then
                If mobjDiagnostics IsNot Nothing AndAlso (mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "hwndIEServer(" & Hex(hwndIEServer.ToInt32()) & ") does NOT have ClassName 'Internet Explorer_Server' -> ClassName='" & mobjFTWin32.GetWndClassName(hwndIEServer) & "' -> Return FALSE", 1, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
                GoTo CLEANUP_AND_EXIT
            Else
                hwndParent = mobjFTWin32.MyGetParent(hwndIEServer)
                If mobjFTWin32.GetWndClassName(hwndParent) <> "HTML Application Host Window Class" Then
                    If mobjDiagnostics IsNot Nothing AndAlso (mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Parent Window (" & Hex(hwndParent.ToInt32()) & ") is NOT an 'HTML Application Host Window Class' Window -> ClassName='" & mobjFTWin32.GetWndClassName(hwndParent) & "' -> Return FALSE", 1, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
                    GoTo CLEANUP_AND_EXIT
                Else
                    If mobjDiagnostics IsNot Nothing AndAlso (mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs) Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "PARENT Window (" & Hex(hwndParent.ToInt32()) & ") IS an 'HTML Application Host Window Class' Window -> Return TRUE", 1, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
                    bRet = True
                End If
            End If
        End If

CLEANUP_AND_EXIT:
        On Error Resume Next
        IsHTMLApplication = bRet
        Exit Function

ERROR_HANDLER:
        Dim lngErrNum As Integer
        Dim strErrDesc As String
        lngErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed)
        End If
        ' An error ends the check and returns False, because bRet is set to True only as the last
        ' step.
        GoTo CLEANUP_AND_EXIT
    End Function


End Class
