' Gathers information about HTML elements in an automated browser session and turns stored search
' candidates back into live documents, elements and tables. GetElemsInfo does not read the element
' directly. It sets request flags on the shared mobjSessionSettings, fires onfocusin on the
' element, and then reads back whatever the session settings hold once the event returns. It also
' turns the document's onfocusin handling on for the duration of the call when it was off. The
' three GetSearchCandidate_ functions resolve a candidate by walking mobjBrowsers to a browser
' key, then a document key, then a source index or table key. GetTableCellsChildElems fills a
' candidate collection using that same browser, document and source-index triple.
' GetPosIndex_ITIElemWithLeftLabel and IsMoveInTable answer positional questions about tables, and
' every method logs errors through mobjDiagnostics instead of raising them.
Option Strict Off
Option Explicit On

Imports JalriRel
Imports GalvoTra
Imports FTBrowser
Imports FTScriptProject
Imports CyleNo
Imports ZenviZa
Imports QuaneRio
Imports FTWin32
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports FenreBex

Partial Public Class CTarget_Browser

#Region " Class-Scope Declarations "


#End Region

#Region " Private Functions "

    ''' <summary>
    ''' The element's details come back indirectly, through the focus event and the shared session
    ''' settings. The caller picks values with the three blnGet flags. The rectangle is written into
    ''' the CRect the caller passes in, so a Nothing rect makes that request a no-op. When
    ''' objHTMLElem is Nothing, none of the ByRef outputs change.
    ''' </summary>
    Private Sub GetElemsInfo(ByVal objHTMLElem As mshtml.IHTMLElement, _
                                ByVal blnGetElemsParentIEHwnd As Boolean, ByRef hwndElemsParentIE As IntPtr, _
                                ByVal blnGetElemsScreenRect As Boolean, ByRef objElemsScreenRect As FTWin32.CRect, _
                                ByVal blnGetElemsBrowserType As Boolean, Optional ByRef venmElemsBrowserType As genmBrowserType = genmBrowserType.giBROWSERTYPE_UNKNOWN)

        'objHTMLElem = HTML Elem Object for which to Get Info...
        'blnGetElemsParentIEHwnd = True whether Retrieve the Element's Parent IE Window Handle
        'hwndElemsParentIE = IE Wnd Handle Retrieved
        'blnGetElemsScreenRect = True whether Retrieve the Element's Screen Rect
        'objElemsScreenRect = Element's Screen Rect value retrieved
        '  NOTE: CLIENT Coordinates are Not being considered right now as, too many Frame Scroll and Movement variables must be considered...
        'blnGetElemsBrowserType = True whether Retrieve the Element's Parent Window Browser Type
        'venmElemsBrowserType = Element's Parent Window Browser Type value retrieved

        'This function will call the 'FireEvent("onfocusin")' on the Target HTML Element Object passed as a Parameter
        'The purpose of doing this is to intercept the 'OnFocusIn' Event that is being raised by the Target HTML Element

        Dim blnOrigHandleOnFocusIn As Boolean = True

        ' blnOrigHandleOnFocusIn starts as True, so an early jump to the cleanup block for a
        ' Nothing element skips the restore branch and leaves the document's onfocusin handling
        ' exactly as it was.
        On Error GoTo ErrorHandler

        ' Every trace call in this class is doubly guarded, first by the Nothing check on
        ' mobjDiagnostics and then by IsTraceOn, so diagnostics are optional and cost nothing when
        ' off.
        If Not mobjDiagnostics Is Nothing Then _
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod, 0)

        ' A Nothing element skips the flag setup and the event entirely and goes straight to
        ' cleanup.
        If objHTMLElem Is Nothing Then
            If Not mobjDiagnostics Is Nothing Then _
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "objHTMLElem Is Nothing -> Abort!", 1)
            GoTo ContinueProcessing
        End If

        Dim objHTMLElem3 As mshtml.IHTMLElement3

        ' The current handler state is remembered before anything changes. If handling was off, it
        ' is switched on only for this call, and the cleanup block switches it back off using this
        ' saved value.
        blnOrigHandleOnFocusIn = Me.HandleHTMLDocEvent(genmHTMLEventType.OnFocusIn)
        If blnOrigHandleOnFocusIn = False Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "NO Event Handler for OnFocusIn Event -> blnOrigHandleOnFocusIn = " & CStr(blnOrigHandleOnFocusIn), 1)
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Bef call -> HandleHTMLDocEvent(genmHTMLEventType.OnFocusIn) = " & CStr(Not blnOrigHandleOnFocusIn), 1)
            End If
            ' Writing Not blnOrigHandleOnFocusIn here means writing True, because this branch runs
            ' only when the original state was False.
            Me.HandleHTMLDocEvent(genmHTMLEventType.OnFocusIn) = Not blnOrigHandleOnFocusIn
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Aft call -> HandleHTMLDocEvent(genmHTMLEventType.OnFocusIn) = " & CStr(Not blnOrigHandleOnFocusIn), 1)
            End If
        Else
            If Not mobjDiagnostics Is Nothing Then _
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Event Handler for OnFocusIn Event ALREADY EXISTS -> blnOrigHandleOnFocusIn = " & CStr(blnOrigHandleOnFocusIn) & " -> No need to Add the Event Handler!", 1)
        End If

        ' These flags are read while the fired event is processed. The rectangle flag is set only
        ' when there is a caller-supplied CRect to copy the result into.
        If blnGetElemsParentIEHwnd = True Then mobjSessionSettings.UseFocusEventToGetIEHwnd = True
        If blnGetElemsScreenRect = True Then
            If Not objElemsScreenRect Is Nothing Then mobjSessionSettings.UseFocusEventToGetElemScreenRect = True
        End If
        If blnGetElemsBrowserType = True Then
            mobjSessionSettings.UseFocusEventToGetBrowserType = True
            ' The browser type is reset to None before firing, so a type left over from an earlier
            ' call can't be returned if the event does not set a new one.
            mobjSessionSettings.ElementsBrowserType = genmBrowserType.None
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "BEFORE Triggering OnFocusIn event MANUALLY -> objHTMLElem3.FireEvent('onfocusin')")
        End If

        ' Assigning to IHTMLElement3 queries the COM object for that interface (Option Strict Off
        ' allows the implicit conversion), because fireEvent lives on IHTMLElement3. Any error
        ' here or in fireEvent is logged, and execution resumes at the next statement, so the
        ' read-back steps still run.
        objHTMLElem3 = objHTMLElem
        objHTMLElem3.fireEvent("onfocusin")

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "AFTER Triggering OnFocusIn event MANUALLY -> objHTMLElem3.FireEvent('onfocusin')")
        End If

        If blnGetElemsParentIEHwnd = True Then
            ' The handle is read from the session settings after the event returns and converted
            ' to IntPtr for the ByRef output.
            hwndElemsParentIE = CType(mobjSessionSettings.ElementsIEWndHandle, System.IntPtr) 'Return this Element's ParentIE Window Handle...
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Retrieved the Target Element's Parent IEServer 'Window Handle' > " & Hex(CType(mobjSessionSettings.ElementsIEWndHandle, System.IntPtr).ToInt32))
            End If
        End If
        If blnGetElemsScreenRect = True Then
            If Not objElemsScreenRect Is Nothing Then
                ' The caller's own CRect object is filled through its Copy method and the ByRef
                ' reference is never reassigned. This is why a Nothing rect cannot receive a
                ' result.
                objElemsScreenRect.Copy(mobjSessionSettings.ElementsScreenRect)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Retrieved the Target Element's Bounding SCREEN RECT (L,T)(W,H) > (" & CStr(objElemsScreenRect.Left) & "," & CStr(objElemsScreenRect.Top) & ")(" & CStr(objElemsScreenRect.Width) & "," & CStr(objElemsScreenRect.Height) & ")]")
                End If
            End If
        End If
        If blnGetElemsBrowserType = True Then
            ' The value returned is whatever the session settings hold after the event. It stays
            ' None when nothing set it during the event.
            venmElemsBrowserType = mobjSessionSettings.ElementsBrowserType 'Return the Element's Parent Doc's Parent Browser Type on which this Element resides...
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Retrieved the Target Element's Parent Doc's HOST BrowserType -> " & CStr(venmElemsBrowserType.ToString))
            End If
        End If

        ' All three request flags are cleared, including ones this call never set, so no capture
        ' request outlives the call. The Nothing-element path skips this, but it also never set
        ' any flags.
        mobjSessionSettings.UseFocusEventToGetIEHwnd = False
        mobjSessionSettings.UseFocusEventToGetElemScreenRect = False
        mobjSessionSettings.UseFocusEventToGetBrowserType = False

        If Not mobjDiagnostics Is Nothing Then _
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod, 0)

ContinueProcessing:

        ' Cleanup runs under Resume Next so that restoring the handler state is always attempted,
        ' even if a trace call fails.
        On Error Resume Next

        objHTMLElem3 = Nothing

        ' Handling is switched back off only when this call switched it on. If a handler already
        ' existed, it is left in place.
        If blnOrigHandleOnFocusIn = False Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Restore Original state where NO Event Handler exists for OnFocusIn Event -> blnOrigHandleOnFocusIn = " & CStr(blnOrigHandleOnFocusIn), 1)
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Bef call -> HandleHTMLDocEvent(genmHTMLEventType.OnFocusIn) = " & CStr(blnOrigHandleOnFocusIn), 1)
            End If
            Me.HandleHTMLDocEvent(genmHTMLEventType.OnFocusIn) = blnOrigHandleOnFocusIn
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Aft call -> HandleHTMLDocEvent(genmHTMLEventType.OnFocusIn) = " & CStr(blnOrigHandleOnFocusIn), 1)
            End If
        Else
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Originally, Event Handler for OnFocusIn Event ALREADY EXISTED -> blnOrigHandleOnFocusIn = " & CStr(blnOrigHandleOnFocusIn) & " -> No need to Remove the Event Handler!", 1)
            End If
        End If

        Exit Sub

ErrorHandler:
        ' Errors are logged, and Resume Next continues at the statement after the failing one, so
        ' this Sub never raises to its caller and may still reach the read-back and cleanup steps.
        Dim intErrNum As Integer = Err.Number
        Dim strErrMessage As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then _
             If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, intErrNum, strErrMessage, 0)

        Resume Next

    End Sub

    ''' <summary>
    ''' Returns a 1-based position for objHTMLElem among value cells that share the same left label.
    ''' The search covers every row and cell of objElementsTable and matches label cells whose class
    ''' is exactly "txt-left label" and whose caption equals strLeftLabelText. The label's next TD
    ''' sibling counts when its class is "txt-left" and it holds a child with the target's tag name.
    ''' Example: three "Name" labels, each followed by a cell with an INPUT, and the target is in
    ''' the third; the count reaches 3 there and 3 is returned. Returns 0 when nothing matches, for
    ''' Nothing inputs, or after an error.
    ''' </summary>
    Private Function GetPosIndex_ITIElemWithLeftLabel(ByVal objHTMLElem As mshtml.IHTMLElement, _
                                                        ByVal objElementsTable As mshtml.IHTMLElement, _
                                                        ByVal strLeftLabelText As String) As Integer

        'This function is used to Ascertain the PosIndex for an ITI Elem that is under an ITITable with a Left Label...

        Dim objIHTMLTable As mshtml.IHTMLTable = Nothing
        Dim objIHTMLTableRow As mshtml.IHTMLTableRow = Nothing
        Dim objIHTMLTableCell_Parent As mshtml.IHTMLElement = Nothing
        Dim objIHTMLElem_Refresh As mshtml.IHTMLElement = Nothing
        Dim objIHTMLElem_ParentChildRefresh As mshtml.IHTMLElement = Nothing
        Dim intItemCount As Integer

        On Error GoTo ErrorHandler

        ' 0 is the "not found" result that every early exit and the error path leave in place.
        GetPosIndex_ITIElemWithLeftLabel = 0
        intItemCount = 0

        If objHTMLElem Is Nothing Or objElementsTable Is Nothing Then GoTo ContinueProcessing

        ' objElementsTable must expose IHTMLTable (a TABLE element) for the rows and cells walk
        ' below to work.
        objIHTMLTable = objElementsTable

        For Each objIHTMLTableRow In objIHTMLTable.rows
            For Each objIHTMLTableCell_Parent In objIHTMLTableRow.cells
                ' Both className and caption are compared as exact strings, so a cell with extra
                ' classes or a different class order does not match. Because And does not
                ' short-circuit, GetElemCaption is called for every cell.
                If objIHTMLTableCell_Parent.className = "txt-left label" And mobjTargetBrowserHelper.GetElemCaption(objIHTMLTableCell_Parent) = strLeftLabelText Then
                    objIHTMLElem_ParentChildRefresh = mobjTargetBrowserHelper.FindNextSiblingElemByTagName(objIHTMLTableCell_Parent, "TD")
                    ' A matching label with no following TD ends the whole search with 0, not just
                    ' this cell.
                    If objIHTMLElem_ParentChildRefresh Is Nothing Then GoTo ContinueProcessing
                    If objIHTMLElem_ParentChildRefresh.className = "txt-left" Then
                        objIHTMLElem_Refresh = mobjTargetBrowserHelper.FindChildElemByTagName(objIHTMLElem_ParentChildRefresh, objHTMLElem.tagName)
                        ' Continue For moves to the next cell in the same row, and such a value
                        ' cell is not counted.
                        If objIHTMLElem_Refresh Is Nothing Then Continue For
                        intItemCount = intItemCount + 1
                        ' Only a value cell that contains the target fixes the result. Earlier
                        ' matching cells merely raise the count.
                        If mobjTargetBrowserHelper.ContainsElem(objIHTMLElem_ParentChildRefresh, objHTMLElem) Then
                            'Found the Table Cell!
                            GetPosIndex_ITIElemWithLeftLabel = intItemCount
                            GoTo ContinueProcessing
                        Else
                            'currently not supported...
                        End If
                    End If
                End If
            Next
        Next

ContinueProcessing:

        On Error Resume Next

        objIHTMLTable = Nothing
        objIHTMLTableRow = Nothing
        objIHTMLTableCell_Parent = Nothing
        objIHTMLElem_Refresh = Nothing
        objIHTMLElem_ParentChildRefresh = Nothing

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrMessage As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then _
             If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, intErrNum, strErrMessage, 0)

        ' Resume Next keeps going after an error, so the result is whatever was last assigned,
        ' usually 0.
        Resume Next

    End Function

    ''' <summary>
    ''' Resolves a candidate to its CHTMLDoc. The candidate's ParentBrowserKey is looked up in
    ''' mobjBrowsers, then its HTMLDocKey in that browser's HTMLDocs. Document, table and element
    ''' candidates are all accepted. Any other candidate type, a missing browser or a missing
    ''' document returns Nothing, and the missing cases are only traced.
    ''' </summary>
    Private Function GetSearchCandidate_Doc(ByVal objDocCandidate As FTBrowser.CSearchCandidate) As FTBrowser.CHTMLDoc

        'This Function returns an HTML Doc based outa a Search Candidate

        Dim objParentBrowser As FTBrowser.CBrowser = Nothing

        On Error GoTo ErrorHandler

        GetSearchCandidate_Doc = Nothing

        If objDocCandidate Is Nothing Then GoTo ContinueProcessing
        ' Or evaluates all three comparisons. Only the type check matters here, since each
        ' accepted type is resolved through the same two keys.
        If objDocCandidate.SearchCandidateType = genmSearchCandidateType.HTMLDocCandidate Or _
            objDocCandidate.SearchCandidateType = genmSearchCandidateType.HTMLTableCandidate Or _
            objDocCandidate.SearchCandidateType = genmSearchCandidateType.HTMLElemCandidate Then
            objParentBrowser = mobjBrowsers.Browser(objDocCandidate.ParentBrowserKey)
            If Not objParentBrowser Is Nothing Then
                GetSearchCandidate_Doc = objParentBrowser.HTMLDocs.HTMLDoc(objDocCandidate.HTMLDocKey)
                If GetSearchCandidate_Doc Is Nothing Then
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CBrowser(" & CStr(objDocCandidate.ParentBrowserKey) & ") Exists -> CHTMLDoc(" & CStr(objDocCandidate.HTMLDocKey) & ") does NOT exist -> Error -> Return Nothing!")
                    End If
                End If
            Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CBrowser(" & CStr(objDocCandidate.ParentBrowserKey) & ") does NOT exist -> Looking for CHTMLDoc(" & CStr(objDocCandidate.HTMLDocKey) & ") -> Error -> Return Nothing!")
                End If
            End If
        Else
        End If

ContinueProcessing:

        On Error Resume Next

        objParentBrowser = Nothing

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrMessage As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, intErrNum, strErrMessage, 0)
        End If

        ' Unlike GetElemsInfo, this handler jumps to cleanup instead of resuming, so a failed
        ' lookup abandons the rest of the function and returns whatever was assigned so far,
        ' normally Nothing.
        GoTo ContinueProcessing

    End Function

    ''' <summary>
    ''' Resolves an element candidate to the live element in three steps: browser key, then document
    ''' key, then the document's all collection indexed by ElemSourceIndex. The source index is a
    ''' position in document order, so if the page's DOM has changed since the candidate was
    ''' recorded, the same index can reach a different element or none. Only HTMLElemCandidate is
    ''' accepted; every other type returns Nothing.
    ''' </summary>
    Private Function GetSearchCandidate_Elem(ByVal objElemCandidate As FTBrowser.CSearchCandidate) As mshtml.IHTMLElement

        'This Function returns an HTMLITI Element based outa a Search Candidate

        Dim objParentBrowser As FTBrowser.CBrowser = Nothing
        Dim objParentDoc As FTBrowser.CHTMLDoc = Nothing

        On Error GoTo ErrorHandler

        GetSearchCandidate_Elem = Nothing

        If objElemCandidate Is Nothing Then GoTo ContinueProcessing
        If objElemCandidate.SearchCandidateType = genmSearchCandidateType.HTMLElemCandidate Then
            objParentBrowser = mobjBrowsers.Browser(objElemCandidate.ParentBrowserKey)
            If Not objParentBrowser Is Nothing Then
                objParentDoc = objParentBrowser.HTMLDocs.HTMLDoc(objElemCandidate.HTMLDocKey)
                If Not objParentDoc Is Nothing Then
                    ' all.item with a numeric index returns the element at that ordinal as an
                    ' Object, and Option Strict Off lets it convert implicitly to IHTMLElement.
                    GetSearchCandidate_Elem = objParentDoc.HTMLDoc.all.item(objElemCandidate.ElemSourceIndex)
                    If GetSearchCandidate_Elem Is Nothing Then
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CBrowser(" & CStr(objElemCandidate.ParentBrowserKey) & ") Exists -> CHTMLDoc(" & CStr(objElemCandidate.HTMLDocKey) & ") Exists -> IHTMLElement(" & CStr(objElemCandidate.ElemSourceIndex) & ") does NOT exist -> Error -> Return Nothing!")
                        End If
                    End If
                Else
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CBrowser(" & CStr(objElemCandidate.ParentBrowserKey) & ") Exists -> CHTMLDoc(" & CStr(objElemCandidate.HTMLDocKey) & ") does NOT exist -> Looking For -> IHTMLElement(" & CStr(objElemCandidate.ElemSourceIndex) & ") -> Error -> Return Nothing!")
                    End If
                End If
            Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CBrowser(" & CStr(objElemCandidate.ParentBrowserKey) & ") does NOT exist -> Looking For -> CHTMLDoc(" & CStr(objElemCandidate.HTMLDocKey) & ") -> IHTMLElement(" & CStr(objElemCandidate.ElemSourceIndex) & ") -> Error -> Return Nothing!")
                End If
            End If
        Else
        End If

ContinueProcessing:

        On Error Resume Next

        objParentDoc = Nothing
        objParentBrowser = Nothing

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrMessage As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, intErrNum, strErrMessage, 0)
        End If

        ' A failure at any step returns Nothing through the cleanup block instead of continuing.
        GoTo ContinueProcessing

    End Function

    ''' <summary>
    ''' Resolves a table candidate to the FTScriptProject.CHTMLTable stored in the document's Tables
    ''' collection under HTMLTableKey, not to a DOM element. The browser and document are found
    ''' through the same two-key chain as the other resolvers. Non-table candidates and any missing
    ''' level give Nothing.
    ''' </summary>
    Private Function GetSearchCandidate_Table(ByVal objTableCandidate As FTBrowser.CSearchCandidate) As FTScriptProject.CHTMLTable

        'This Function returns an HTML Table based outa a Search Candidate

        Dim objParentBrowser As FTBrowser.CBrowser = Nothing
        Dim objParentDoc As FTBrowser.CHTMLDoc = Nothing

        On Error GoTo ErrorHandler

        GetSearchCandidate_Table = Nothing

        If objTableCandidate Is Nothing Then GoTo ContinueProcessing
        If objTableCandidate.SearchCandidateType = genmSearchCandidateType.HTMLTableCandidate Then
            objParentBrowser = mobjBrowsers.Browser(objTableCandidate.ParentBrowserKey)
            If Not objParentBrowser Is Nothing Then
                objParentDoc = objParentBrowser.HTMLDocs.HTMLDoc(objTableCandidate.HTMLDocKey)
                If Not objParentDoc Is Nothing Then
                    GetSearchCandidate_Table = objParentDoc.Tables.HTMLTable(objTableCandidate.HTMLTableKey)
                    If GetSearchCandidate_Table Is Nothing Then
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CBrowser(" & CStr(objTableCandidate.ParentBrowserKey) & ") Exists -> CHTMLDoc(" & CStr(objTableCandidate.HTMLDocKey) & ") Exists -> CHTMLTable(" & CStr(objTableCandidate.HTMLTableKey) & ") does NOT exist -> Error -> Return Nothing!")
                        End If
                    End If
                Else
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CBrowser(" & CStr(objTableCandidate.ParentBrowserKey) & ") Exists -> CHTMLDoc(" & CStr(objTableCandidate.HTMLDocKey) & ") does NOT exist -> Looking For -> CHTMLTable(" & CStr(objTableCandidate.HTMLTableKey) & ") -> Error -> Return Nothing!")
                    End If
                End If
            Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CBrowser(" & CStr(objTableCandidate.ParentBrowserKey) & ") does NOT exist -> Looking For -> CHTMLDoc(" & CStr(objTableCandidate.HTMLDocKey) & ") -> CHTMLTable(" & CStr(objTableCandidate.HTMLTableKey) & ") -> Error -> Return Nothing!")
                End If
            End If
        Else
        End If

ContinueProcessing:

        On Error Resume Next

        objParentDoc = Nothing
        objParentBrowser = Nothing

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrMessage As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, intErrNum, strErrMessage, 0)
        End If

        GoTo ContinueProcessing

    End Function

    ''' <summary>
    ''' Collects candidates for the meaningful descendants of a table cell into objTableCellElems
    ''' and returns that collection's Count. The outer call (blnFirstTime True) empties the
    ''' collection and refuses anything but TD or TH. Recursive calls pass False, so all levels
    ''' accumulate into the same collection. The candidates store the parent table's browser and
    ''' document keys, so GetSearchCandidate_Elem can resolve them later.
    ''' </summary>
    Private Function GetTableCellsChildElems(ByRef objHTMLElem As mshtml.IHTMLElement, _
                                                ByRef objParentTable As FTScriptProject.CHTMLTable, _
                                                ByRef objTableCellElems As FTBrowser.CSearchCandidates, _
                                                Optional ByVal blnFirstTime As Boolean = True) As Integer

        Dim objFirstChild As mshtml.IHTMLDOMNode = Nothing
        Dim objSibling As mshtml.IHTMLDOMNode = Nothing
        Dim objSiblingElem As mshtml.IHTMLElement = Nothing

        On Error GoTo ErrorHandler

        GetTableCellsChildElems = 0

        If objHTMLElem Is Nothing Or objParentTable Is Nothing Or objTableCellElems Is Nothing Then GoTo ContinueProcessing

        If blnFirstTime = True Then
            ' Clearing happens only on the outer call. Clearing inside recursion would discard
            ' what the enclosing levels had already collected.
            objTableCellElems.ClearCollection(True)
            ' A non-cell element on the outer call returns 0 with the collection already emptied.
            If objHTMLElem.tagName <> "TD" And objHTMLElem.tagName <> "TH" Then GoTo ContinueProcessing
        End If

        objSibling = objHTMLElem
        objFirstChild = objSibling.firstChild
        While Not objFirstChild Is Nothing
            ' nodeType 1 is an element node in the DOM. Text and comment nodes are skipped and do
            ' not advance any count.
            If objFirstChild.nodeType = 1 Then
                objSiblingElem = objFirstChild
                Select Case mobjTargetBrowserHelper.GetHTMLElemType(objSiblingElem, "", "")
                    ' Elements of these listed types are added as they are, and their own children
                    ' are never examined.
                    Case genmHtmlElemType.HTMLAnchor,
                        genmHtmlElemType.HTMLButton,
                        genmHtmlElemType.HTMLCheckbox,
                        genmHtmlElemType.HTMLDiv,
                        genmHtmlElemType.HTMLImage,
                        genmHtmlElemType.HTMLInput,
                        genmHtmlElemType.HTMLLabel,
                        genmHtmlElemType.HTMLOption,
                        genmHtmlElemType.HTMLRadio,
                        genmHtmlElemType.HTMLSelect,
                        genmHtmlElemType.HTMLSpan,
                        genmHtmlElemType.HTMLTextarea
                        ' Browser key, document key and sourceIndex form the triple that
                        ' GetSearchCandidate_Elem uses to look the element up again.
                        objTableCellElems.AddElemCandidate(objParentTable.ParentBrowserKey, objParentTable.ParentDocKey, objSiblingElem.sourceIndex)
                    Case Else
                        Dim intPreviousChildElems As Integer = 0
                        ' Any other element with children is searched recursively first. The value
                        ' returned is the collection's running Count, not just what this child
                        ' added.
                        If Not objFirstChild.firstChild Is Nothing Then intPreviousChildElems = GetTableCellsChildElems(objSiblingElem, objParentTable, objTableCellElems, False)
                        ' Such an element is added itself only when it has no child nodes or the
                        ' recursive call returned 0, and only if ElemFormatsText approves it.
                        If objFirstChild.firstChild Is Nothing Or (Not objFirstChild.firstChild Is Nothing And intPreviousChildElems = 0) Then
                            If mobjTargetBrowserHelper.ElemFormatsText(objSiblingElem, genmHtmlElemType.None) = True Then
                                objTableCellElems.AddElemCandidate(objParentTable.ParentBrowserKey, objParentTable.ParentDocKey, objSiblingElem.sourceIndex)
                            End If
                        End If
                End Select
            End If
            ' Siblings are walked in document order, so candidates are added in the order they
            ' appear within the cell.
            objFirstChild = objFirstChild.nextSibling
        End While
        GetTableCellsChildElems = objTableCellElems.Count

ContinueProcessing:

        On Error Resume Next

        objFirstChild = Nothing
        objSibling = Nothing
        objSiblingElem = Nothing

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrMessage As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, intErrNum, strErrMessage, 0)
        End If

        ' Resume Next continues the walk after an error, so the collection may hold a partial set
        ' of candidates.
        Resume Next

    End Function

    ''' <summary>
    ''' Checks that moving the row or column highlight by intTableRow rows or intTableColumn columns
    ''' stays inside the table. The direction comes from objAction's extended property "ROWTYPE" or
    ''' "COLTYPE". It returns False and sets strError when the target falls outside, and True
    ''' otherwise, including when the stored direction is neither of the two handled values.
    ''' </summary>
    Private Function IsMoveInTable(ByRef objAction As FTScriptProject.CAction, _
                                ByVal intTotalColumns As Integer, _
                                ByVal intTotalRows As Integer, _
                                ByVal intCurrentColumnPos As Integer, _
                                ByVal intCurrentRowPos As Integer, _
                                ByVal intTableRow As Integer, _
                                ByVal intTableColumn As Integer, _
                                ByVal blnMoveIsRow As Boolean, _
                                ByRef strError As String) As Boolean

        On Error GoTo ErrorHandler

        IsMoveInTable = False

        ' Current positions arrive 0-based and become 1-based here, to match the totals. They are
        ' ByVal, so the caller's values are not changed.
        intCurrentRowPos = intCurrentRowPos + 1
        intCurrentColumnPos = intCurrentColumnPos + 1

        With objAction.ExtProp
            If blnMoveIsRow = True Then
                Select Case DirectCast(.Value("ROWTYPE"), genmMoveHighlight)
                    Case genmMoveHighlight.RowNum_MoveUp
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Move the ROW HIGHLIGHT -> Move UP " & CStr(.Value("ROWNUM")))
                        End If
                        ' 1-based positions must stay at 1 or above. Example: current row 2
                        ' becomes 3, and moving up 3 gives 0, so the result is False with "Row: 0
                        ' is outside...".
                        If intCurrentRowPos - intTableRow <= 0 Then
                            strError = "Row: " & CStr(intCurrentRowPos - intTableRow) & " is outside of the current table boundaries."
                            GoTo ContinueProcessing
                        End If
                    Case genmMoveHighlight.RowNum_MoveDown
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Move the ROW HIGHLIGHT -> Move Down " & CStr(.Value("ROWNUM")))
                        End If
                        ' Example: current row 2 becomes 3, and moving down 2 in a 4-row table
                        ' gives 5, which is greater than 4, so the result is False with "Row: 5 is
                        ' outside...".
                        If intCurrentRowPos + intTableRow > intTotalRows Then
                            strError = "Row: " & CStr(intCurrentRowPos + intTableRow) & " is outside of the current table boundaries."
                            GoTo ContinueProcessing
                        End If
                End Select
            Else
                Select Case DirectCast(.Value("COLTYPE"), genmMoveHighlight)
                    Case genmMoveHighlight.ColNum_MoveLeft
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Move the COLUMN HIGHLIGHT -> Move LEFT " & CStr(.Value("ROWNUM")))
                        End If
                        ' The same lower bound applies to columns. Example: column 0 becomes 1,
                        ' and moving left 1 gives 0, which is rejected.
                        If intCurrentColumnPos - intTableColumn <= 0 Then
                            strError = "Column: " & CStr(intCurrentColumnPos - intTableColumn) & " is outside of the current table boundaries."
                            GoTo ContinueProcessing
                        End If
                    Case genmMoveHighlight.ColNum_MoveRight
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Move the COLUMN HIGHLIGHT -> Move RIGHT " & CStr(.Value("ROWNUM")))
                        End If
                        ' Moving right is rejected once the 1-based target exceeds
                        ' intTotalColumns. Example: column 4 becomes 5, and moving right 1 in a
                        ' 5-column table gives 6.
                        If intCurrentColumnPos + intTableColumn > intTotalColumns Then
                            strError = "Column: " & CStr(intCurrentColumnPos + intTableColumn) & " is outside of the current table boundaries."
                            GoTo ContinueProcessing
                        End If
                End Select
            End If
        End With

        ' Reached only when no bounds check failed. Every failure exits earlier with the result
        ' still False.
        IsMoveInTable = True

ContinueProcessing:

        On Error Resume Next

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrMessage As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, intErrNum, strErrMessage, 0)
        End If

        ' Resume Next continues after an error, so any later statement that runs, including the
        ' True assignment, still takes effect.
        Resume Next

    End Function


#End Region

End Class
