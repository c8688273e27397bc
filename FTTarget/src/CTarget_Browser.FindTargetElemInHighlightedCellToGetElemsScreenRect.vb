' Locates browser targets for an action. A table is found, or supplied by the caller, and then
' either its highlighted cell or the best-matching element inside that cell is returned, with the
' action updated from what was found. FindTargetTable ranks the browser documents and searches
' them for the table. The other methods resolve a browser by its server window handle, fetch the
' element a document has flagged as the target, build a default column specifier, collect elements
' by tag name, choose a caption to validate against, and read an element's parent window handle
' and screen rectangle. Each method has an error handler that traces the error when tracing is on
' and resumes at the next statement. The table and element searches switch tracing off unless
' target-search tracing is also enabled, and restore it before they leave.
Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports FTBrowser
Imports EvlaRo
Imports FTTimer
Imports FTCollection
Imports MiraRex
Imports GalvoTra
Imports FTScriptProject
Imports MeltaRia
Imports JalriRel
Imports CyleNo
Imports QuaneRio
Imports ZenviZa
Imports FTWin32
Imports FenreBex
Imports mshtml
Imports System.ComponentModel

Partial Public Class CTarget_Browser

#Region "Target Elements Search Methods"

    ''' <summary>
    ''' Returns the element inside the target table's highlighted cell that best matches the action,
    ''' or Nothing. When objOrigTargetTable is given, the table search is skipped. strRetErrMsg is
    ''' cleared on entry and is set only when the table or its highlighted cell is missing. If the
    ''' cell yields no candidates, the result is Nothing with an empty message.
    ''' </summary>
    Public Function FindTargetElemInHighlightedCell(ByRef objAction As CAction, _
                                                    ByVal blnApplyRetryAttempts As Boolean, _
                                                    ByRef strRetErrMsg As String, _
                                                    Optional ByRef objOrigTargetTable As CHTMLTable = Nothing _
                                                    ) As mshtml.IHTMLElement

        ' A runtime error is traced and execution resumes at the following statement. The method
        ' therefore still reaches the cleanup and trace code below and returns whatever
        ' objHTMLElem holds at that point.
        On Error GoTo ErrHandler

        Dim objHTMLElem As mshtml.IHTMLElement
        Dim blnTempTraceState As Boolean
        Dim objTargetTable As CHTMLTable = Nothing
        ' Receives the table's match data from RetryGetTable. It stays as newly created when the
        ' caller supplies the table.
        Dim objTargetTable_MatchObj As CMatchObject = Nothing
        Dim objSearchCandidates As CSearchCandidates = Nothing
        Dim objMatchCollection_ElemCandidates As CMatchCollection = Nothing
        Dim objRefinedElem As mshtml.IHTMLElement = Nothing
        Dim objBestMatch_ElemInCell_MatchObj As CMatchObject = Nothing

        objHTMLElem = Nothing
        strRetErrMsg = ""

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(Reflection.MethodInfo.GetCurrentMethod)
            End If
        End If

        ' Records the trace state before step 2 may switch tracing off, so that ExitFunction can
        ' turn it back on.
        If mobjDiagnostics IsNot Nothing Then blnTempTraceState = mobjDiagnostics.IsTraceOn

        ' A missing action leaves every local at Nothing and falls straight through to cleanup, so
        ' Nothing is returned with no error message.
        If objAction Is Nothing Then
        Else

            '***** STEP #1 - Find Target Table first ****

            objTargetTable_MatchObj = New CMatchObject
            objTargetTable_MatchObj.Diagnostics = mobjDiagnostics

            If objOrigTargetTable IsNot Nothing Then
                objTargetTable = objOrigTargetTable
            Else
                ' RetryGetTable is told whether to apply retry attempts and is given the match
                ' object to fill. That object is disposed at exit whether or not a table was
                ' found.
                objTargetTable = RetryGetTable(objAction, blnApplyRetryAttempts, objTargetTable_MatchObj)
            End If

            If objTargetTable Is Nothing Then
                strRetErrMsg = "Foxtrot did not find the Table."
            Else
                ' CurCell is the table's highlighted cell. Without it there is nowhere to look for
                ' the element, so the search stops here.
                If objTargetTable.CurCell Is Nothing Then
                    strRetErrMsg = "Foxtrot did not find a highlighted cell in the table."
                Else

                    '***** STEP #2 - Now go find the Target Element inside this TableCell - 

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn And Not mobjDiagnostics.IncludeTargetSearchTrace Then
                            mobjDiagnostics.IsTraceOn = False ' Only turn on full trace if user has also chosen to activate the 'Include Target Search Trace' option
                        End If
                    End If

                    ' The candidates are typed as cells in the highlighted row.
                    ' GetElementInTableCell fills this list and the parallel match collection from
                    ' the table's highlighted cell for this action.
                    objSearchCandidates = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.CELLINHIGHLIGHTEDROW)
                    objMatchCollection_ElemCandidates = New CMatchCollection
                    objMatchCollection_ElemCandidates.Diagnostics = mobjDiagnostics
                    objBestMatch_ElemInCell_MatchObj = New CMatchObject
                    objBestMatch_ElemInCell_MatchObj.Diagnostics = mobjDiagnostics
                    Call GetElementInTableCell(objAction, objTargetTable, objSearchCandidates, objMatchCollection_ElemCandidates)

                    ' Now Refine the search at the element level

                    ' Need to tell it here whether this is MATCHED LABEL/VALUE or whether it is SINGLE VALUE
                    '  for this not needed - it has to here be SINGLE VALUE - User either wants to locate specified LINK Value OR IMAGE ALT TEXT or HTML TEXT value
                    '  Can only be 1 or 0 available values to match here.


                    If objSearchCandidates.count = 1 Then
                        ' Candidate lists are indexed from 1. With exactly one candidate no
                        ' ranking is needed: the element is taken directly, and the match record
                        ' at external index 1 is copied into the best-match object that
                        ' UpdateActionWithElemsBrowserType receives.
                        objRefinedElem = GetSearchCandidate_Elem(objSearchCandidates(1))
                        objBestMatch_ElemInCell_MatchObj.Copy(objMatchCollection_ElemCandidates.ItemByExtCollectionIndex(1))
                    ElseIf objSearchCandidates.count > 1 Then
                        ' Several candidates are ranked by RefineElemSearch, which returns the
                        ' chosen element and fills the best-match object. Zero candidates skip
                        ' both branches and leave objRefinedElem as Nothing.
                        objRefinedElem = RefineElemSearch(objSearchCandidates, objMatchCollection_ElemCandidates, objAction, objBestMatch_ElemInCell_MatchObj)
                    End If
                End If
            End If
        End If

        ' From here on errors are ignored without tracing. A failure while updating the action or
        ' disposing objects therefore cannot stop the result from being returned.
        On Error Resume Next
        If objRefinedElem IsNot Nothing Then
            ' The return value is set before the action update, so it survives a failure inside
            ' UpdateActionWithElemsBrowserType.
            objHTMLElem = objRefinedElem
            Call UpdateActionWithElemsBrowserType(objAction, objRefinedElem, objBestMatch_ElemInCell_MatchObj)
        End If

ExitFunction:

        If mobjDiagnostics IsNot Nothing Then
            ' Tracing is turned back on only when it was on at entry and the search switched it
            ' off. Tracing that was off at entry is never enabled.
            If Not mobjDiagnostics.IsTraceOn And blnTempTraceState Then
                mobjDiagnostics.IsTraceOn = True
            End If
        End If

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                ' Nothing here covers a missing table, a missing cell, zero candidates and a
                ' failed refinement alike. The error message is the only way for a caller to tell
                ' them apart.
                If objRefinedElem Is Nothing Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Target HTML Element NOT Found in Table.", _
                                                 0, , False, genmTraceLineColor.notapplicable, True, False)
                Else
                    ' IncludeDetailedTargetInfo chooses a full element dump through
                    ' mobjTargetBrowserHelper over a single trace line.
                    If mobjDiagnostics.IncludeDetailedTargetInfo Then
                        mobjTargetBrowserHelper.LogElemDetails(objRefinedElem, Reflection.MethodInfo.GetCurrentMethod, "Target HTML Element FOUND in Table:", 1)
                    Else
                        mobjDiagnostics.AddElemTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Target HTML Element FOUND in Table:", objRefinedElem, 1, genmTraceLineColor.notapplicable)
                    End If
                End If
            End If
        End If

        ' Only the local reference is released. The table is not disposed, because it may be the
        ' caller's objOrigTargetTable.
        objTargetTable = Nothing
        If objTargetTable_MatchObj IsNot Nothing Then
            objTargetTable_MatchObj.Dispose()
            objTargetTable_MatchObj = Nothing
        End If

        objRefinedElem = Nothing
        If objBestMatch_ElemInCell_MatchObj IsNot Nothing Then
            objBestMatch_ElemInCell_MatchObj.Dispose()
            objBestMatch_ElemInCell_MatchObj = Nothing
        End If

        If objSearchCandidates IsNot Nothing Then
            objSearchCandidates.Dispose()
            objSearchCandidates = Nothing
        End If

        If objMatchCollection_ElemCandidates IsNot Nothing Then
            objMatchCollection_ElemCandidates.Dispose()
            objMatchCollection_ElemCandidates = Nothing
        End If


        FindTargetElemInHighlightedCell = objHTMLElem

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(Reflection.MethodInfo.GetCurrentMethod)
            End If
        End If

        Exit Function 'EXIT POINT

ErrHandler: 'ERROR HANDLING AREA

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
            End If
        End If

        ' Resume Next continues at the statement after the one that failed. The remaining steps
        ' run with whatever values were set before the error, and the method leaves through the
        ' same cleanup path.
        Resume Next
    End Function

#End Region

#Region "Public Tag Name Utility Functions"

    ''' <summary>
    ''' Returns the target table's highlighted cell itself, not an element inside it, or Nothing. In
    ''' that case strRetErrMsg says whether the table or the cell was missing. This method does not
    ''' switch tracing off during the search.
    ''' </summary>
    Public Function FindTargetHighlight(ByRef objAction As CAction, ByVal blnApplyRetryAttempts As Boolean, ByRef strRetErrMsg As String, _
                                      Optional ByRef objOrigTargetTable As CHTMLTable = Nothing) As mshtml.IHTMLElement

        On Error GoTo ErrHandler

        'To locate the Target Highlight
        '1. find the table that contains the highlight  (in the new Calculations Input table it is the Floorsets Table)
        '2. Once the Table container is found, return the Cell containing the highlight via the 'CurCell' attribute


        Dim objHTMLElem As mshtml.IHTMLElement
        ' Either the caller's table or the one found by RetryGetTable. This method only reads its
        ' CurCell.
        Dim objTargetTable As CHTMLTable = Nothing
        Dim objTargetTable_MatchObj As CMatchObject = Nothing

        objHTMLElem = Nothing
        strRetErrMsg = ""

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(Reflection.MethodInfo.GetCurrentMethod)
            End If
        End If

        If objAction Is Nothing Then

        Else
            '***** STEP #1 - Find Target Table first ****

            objTargetTable_MatchObj = New CMatchObject
            objTargetTable_MatchObj.Diagnostics = mobjDiagnostics

            If objOrigTargetTable IsNot Nothing Then
                objTargetTable = objOrigTargetTable
            Else
                ' RetryGetTable fills objTargetTable_MatchObj with the table's match data, which
                ' is later passed on to the action update.
                objTargetTable = RetryGetTable(objAction, blnApplyRetryAttempts, objTargetTable_MatchObj)
            End If

            If objTargetTable Is Nothing Then
                strRetErrMsg = "Foxtrot did not find the Table."
            Else
                If objTargetTable.CurCell Is Nothing Then
                    strRetErrMsg = "Foxtrot did not find a highlighted cell in the table."
                Else

                    ' The highlighted cell element is returned as is, with no search inside it for
                    ' candidates.
                    objHTMLElem = objTargetTable.CurCell
                    ' The action is updated with the cell and the table's match object, since no
                    ' element-level match exists here. When the caller supplied the table, this is
                    ' the newly created match object, which no search has filled.
                    Call UpdateActionWithElemsBrowserType(objAction, objTargetTable.CurCell, objTargetTable_MatchObj)


                End If
            End If
        End If

ExitFunction:
        ' Errors in tracing or cleanup are ignored from here to the exit.
        On Error Resume Next

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                If objHTMLElem Is Nothing Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Either the Table was NOT Found or it did not have a HIGHLIGHTED Table Cell.", _
                                                 0, , False, genmTraceLineColor.notapplicable, True, False)
                Else
                    If mobjDiagnostics.IncludeDetailedTargetInfo Then
                        mobjTargetBrowserHelper.LogElemDetails(objHTMLElem, Reflection.MethodInfo.GetCurrentMethod, "Target HIGHLIGHTED Table Cell FOUND in the Target Table:", 1)
                    Else
                        mobjDiagnostics.AddElemTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Target HIGHLIGHTED Table Cell FOUND in the Target Table:", objHTMLElem, 1, genmTraceLineColor.notapplicable)
                    End If
                End If
            End If
        End If

        ' Releases only the reference, so a table supplied by the caller stays intact.
        objTargetTable = Nothing
        If objTargetTable_MatchObj IsNot Nothing Then
            objTargetTable_MatchObj.Dispose()
            objTargetTable_MatchObj = Nothing
        End If

        ' The result is assigned after cleanup. It stays Nothing for a missing action, a missing
        ' table or a missing cell.
        FindTargetHighlight = objHTMLElem

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(Reflection.MethodInfo.GetCurrentMethod)
            End If
        End If

        Exit Function 'EXIT POINT

ErrHandler: 'ERROR HANDLING AREA

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Searches the browser documents for the table described by the action and returns it, or
    ''' Nothing. Both objAction and objTargetTable_MatchObj must be set. The match object is passed
    ''' to SearchDocsForTargetTable and left for the caller to dispose. venmFrameNameMethod, FULL by
    ''' default, is forwarded to the document ranking.
    ''' </summary>
    Public Function FindTargetTable(ByRef objAction As CAction, ByRef objTargetTable_MatchObj As CMatchObject, Optional ByVal venmFrameNameMethod As genmFrameNameMethod = genmFrameNameMethod.FULL) As CHTMLTable

        On Error GoTo ErrHandler

        Dim objTargetTable As CHTMLTable
        Dim blnTempTraceState As Boolean
        Dim objSearchCandidates As CSearchCandidates = Nothing
        Dim objMatchCollection_DocsByBestMatch As CMatchCollection = Nothing


        objTargetTable = Nothing
        ' Records the trace state before the search may switch it off, so that it can be restored
        ' at ExitFunction.
        If mobjDiagnostics IsNot Nothing Then blnTempTraceState = mobjDiagnostics.IsTraceOn

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(Reflection.MethodInfo.GetCurrentMethod)
            End If
        End If

        ' Or evaluates both sides. With either argument missing nothing is searched, and Nothing
        ' is returned.
        If objAction Is Nothing Or objTargetTable_MatchObj Is Nothing Then

        Else

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn And Not mobjDiagnostics.IncludeTargetSearchTrace Then
                    mobjDiagnostics.IsTraceOn = False ' Only turn on full trace if user has also chosen to activate the 'Include Target Search Trace' option
                End If
            End If

            ' The candidates are whole browser documents. SortDocsByBestMatch fills both this list
            ' and the match collection, and the documents are searched for the table only when it
            ' returns True.
            objSearchCandidates = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.BROWSERDOC)
            objMatchCollection_DocsByBestMatch = New CMatchCollection
            objMatchCollection_DocsByBestMatch.Diagnostics = mobjDiagnostics
            If SortDocsByBestMatch(objAction, objSearchCandidates, objMatchCollection_DocsByBestMatch, venmFrameNameMethod) Then
                objTargetTable = SearchDocsForTargetTable(objSearchCandidates, objMatchCollection_DocsByBestMatch, objAction, objTargetTable_MatchObj)
            End If
        End If

ExitFunction:
        On Error Resume Next

        If mobjDiagnostics IsNot Nothing Then
            If Not mobjDiagnostics.IsTraceOn And blnTempTraceState Then
                mobjDiagnostics.IsTraceOn = True
            End If
        End If

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                If objTargetTable Is Nothing Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Target Table NOT Found.", , , False, genmTraceLineColor.notapplicable, True, False)
                Else
                    If mobjDiagnostics.IncludeDetailedTargetInfo Then
                        ' The trace logs the table's underlying Table element rather than the
                        ' CHTMLTable wrapper.
                        mobjTargetBrowserHelper.LogElemDetails(objTargetTable.Table, Reflection.MethodInfo.GetCurrentMethod, "Target Table FOUND:", 0)
                    Else
                        mobjDiagnostics.AddElemTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Target Table FOUND:", objTargetTable.Table, 1, genmTraceLineColor.notapplicable)
                    End If
                End If
            End If
        End If

        ' The candidate and match collections are created and disposed here; only the table and
        ' the caller's match object leave this method.
        If objSearchCandidates IsNot Nothing Then
            objSearchCandidates.Dispose()
            objSearchCandidates = Nothing
        End If

        If objMatchCollection_DocsByBestMatch IsNot Nothing Then
            objMatchCollection_DocsByBestMatch.Dispose()
            objMatchCollection_DocsByBestMatch = Nothing
        End If

        FindTargetTable = objTargetTable

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(Reflection.MethodInfo.GetCurrentMethod)
            End If
        End If

        Exit Function 'EXIT POINT

ErrHandler: 'ERROR HANDLING AREA

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Returns the CBrowser whose server window handle equals hwndIEServer, or Nothing when no
    ''' browser has that handle.
    ''' </summary>
    Public Function GetBrowserByIEServerHandle(ByVal hwndIEServer As IntPtr) As CBrowser
        On Error GoTo ErrHandler

        Dim objReturnBrowser As CBrowser
        Dim objBrowser As CBrowser


        objReturnBrowser = Nothing

        ' Browsers are first looked up by key, which is the handle's value as a decimal string: a
        ' handle of &H1A2B gives the key "6699". If that lookup yields Nothing, or raises an error
        ' that is traced and resumed past, objBrowser stays Nothing and the loop below compares
        ' each browser's HwndIEServer instead.
        objBrowser = mobjBrowsers.Browser(CStr(CInt(hwndIEServer)))

        If objBrowser Is Nothing Then

            ' The scan stops at the first browser whose stored handle matches. When none matches,
            ' objReturnBrowser stays Nothing.
            For Each objBrowser In mobjBrowsers
                If objBrowser.HwndIEServer = hwndIEServer Then
                    objReturnBrowser = objBrowser
                    Exit For
                End If
            Next objBrowser

        Else
            objReturnBrowser = objBrowser
        End If

        On Error Resume Next
        ' Clearing the loop variable does not affect objReturnBrowser, which still holds the
        ' match.
        objBrowser = Nothing

ExitFunction:
        GetBrowserByIEServerHandle = objReturnBrowser
        Exit Function

ErrHandler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Returns the target element from the first document, in any browser, that reports it contains
    ''' one. Returns Nothing when no document does.
    ''' </summary>
    Public Function GetCurrentTargetElem() As mshtml.IHTMLElement

        On Error GoTo ErrHandler

        Dim objTargetElem As mshtml.IHTMLElement
        Dim objBrowser As CBrowser
        Dim objHTMLDoc As CHTMLDoc

        objTargetElem = Nothing

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(Reflection.MethodInfo.GetCurrentMethod)
            End If
        End If

        For Each objBrowser In mobjBrowsers
            For Each objHTMLDoc In objBrowser.HTMLDocs
                If objHTMLDoc.ContainsTargetElem Then
                    ' The document stores the target as a source index, and document.all is
                    ' indexed with it to get the live element. GoTo leaves both loops at the first
                    ' hit, so later browsers and documents are not checked.
                    objTargetElem = objHTMLDoc.HTMLDoc.all.item(objHTMLDoc.TargetElemSourceIndex)
                    GoTo ExitFunction
                End If
            Next objHTMLDoc
        Next objBrowser

ExitFunction:
        On Error Resume Next


        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                If objTargetElem IsNot Nothing Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            Call mobjDiagnostics.AddElemTraceItem(Reflection.MethodInfo.GetCurrentMethod, "FOUND Target Element:", _
                                                                    objTargetElem, 0, genmTraceLineColor.notapplicable)
                        End If
                    End If
                Else
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            Call mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "FAILED to find Target Element -> Return Nothing!", , , False, , True, False)
                        End If
                    End If
                End If
                ' The exit trace is written only while tracing is on, whether or not an element
                ' was found.
                Call mobjDiagnostics.AddTraceExit(Reflection.MethodInfo.GetCurrentMethod)
            End If
        End If

        GetCurrentTargetElem = objTargetElem

        Exit Function 'EXIT POINT

ErrHandler: 'ERROR HANDLING AREA

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Builds a column specifier of [index,length] entries joined by semicolons, one entry per
    ''' parsed header, so that every column acts as a key column. For headers "Name" and "Qty" the
    ''' result is "[1,4];[2,3]".
    ''' </summary>
    Public Function GetDefaultTableColSpecifierString(ByRef strColCaptions As String) As String
        'Added Aug 21, 2008
        On Error GoTo ErrHandler

        'This function is used to create a default col specifier string to use to identify the target table
        'IF the User has NOT provided any declaration of which cols should be considered 'KEY COLUMN(S)'

        'It lets all the available columns to be considered as KEY COLUMN and also allows table with differing number of cols to be 
        'matched as long as the original target table was at least as long as the table currently being searched. field, with as many
        'characters as are in the header itself.

        Dim strArray_ColHdrs() As String

        Dim lngColNdx As Integer
        Dim strReturn As String
        Dim lngCalculatedLength() As Integer

        GetDefaultTableColSpecifierString = ""

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceEnter(Reflection.MethodInfo.GetCurrentMethod, genmTraceExitEnterOptions.FORCEINDENT)
            End If
        End If

        ' The loops read from index 1, so slot 0 is never used. When parsing leaves UBound at 0,
        ' both loops are skipped and an empty string is returned.
        ReDim strArray_ColHdrs(0)
        Call ParseTableHdrStr_New(strColCaptions, strArray_ColHdrs)

        ReDim lngCalculatedLength(UBound(strArray_ColHdrs))

        For lngColNdx = 1 To UBound(strArray_ColHdrs)
            If IsLegitimateTableCaption(strArray_ColHdrs(lngColNdx)) Then
                ' A header that IsLegitimateTableCaption accepts contributes its character count.
                ' Any other header contributes 0, so its entry reads as [n,0].
                lngCalculatedLength(lngColNdx) = Len(strArray_ColHdrs(lngColNdx))
            Else
                lngCalculatedLength(lngColNdx) = 0 'i think this is appropriate as when comparing tables with differing numbers of cols the longer table should be at least as long as the shorter table
            End If
        Next lngColNdx

        strReturn = ""
        For lngColNdx = 1 To UBound(lngCalculatedLength)
            strReturn = strReturn & "[" & lngColNdx & "," & lngCalculatedLength(lngColNdx) & "]"
            ' The separator is added after every entry except the last, so the string never ends
            ' with a semicolon.
            If lngColNdx < UBound(lngCalculatedLength) Then
                strReturn = strReturn & ";"
            End If
        Next lngColNdx

        GetDefaultTableColSpecifierString = strReturn

ExitFunction:
        On Error Resume Next

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceExit(Reflection.MethodInfo.GetCurrentMethod)
            End If
        End If


        Exit Function 'EXIT POINT

ErrHandler: 'ERROR HANDLING AREA

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Fills objResultingElems with one candidate for each element in the document whose tag name
    ''' equals strElemTagName, and returns True only when at least one was found. Each candidate is
    ''' stored by browser key, document key and source index rather than as the element itself. A
    ''' missing document, collection, inner document or tag name returns False and leaves the
    ''' collection untouched.
    ''' </summary>
    Public Function GetElemsByTagNameFromDoc(ByRef objHTMLDoc As CHTMLDoc, _
                                             ByVal strElemTagName As String, _
                                             ByRef objResultingElems As CSearchCandidates) As Boolean

        'Date: 3/21/2008
        'Purpose:
        'This function will take the input 'HTML_DOC' object and perform a search on the HTML doc (collection of HTML Elements)
        'that will locate any elements that match the 'strElemTagName' tagName.
        'It then will add all the matches to the produced 'objResultingElems' (CSearchCandidates) collection.
        'Changed from Sub to function since at the callers it doesnt appear we can just use the objResultingElems collection GUI
        'to signify whether we are successful or not since were manipulating the same collection
        'within this function (me.count remains 0 even if added items here)

        On Error GoTo ErrHandler

        'Logic:
        'The goal is to locate all the elements that match the 'strElemTagName' TagName. The 'objHTMLElems' should contain all the elements
        'and 'objResulingElems' will contain only those that match the tag name

        Dim blnReturn As Boolean
        Dim objHTMLElem As mshtml.IHTMLElement

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceEnter(Reflection.MethodInfo.GetCurrentMethod, genmTraceExitEnterOptions.FORCEINDENT)
            End If
        End If

        blnReturn = False
        If objHTMLDoc Is Nothing Or objResultingElems Is Nothing Or strElemTagName = "" Then
        Else

            If objHTMLDoc.HTMLDoc Is Nothing Then
            Else
                'Initialize the source collection ie. objResultingElems
                objResultingElems.ClearCollection(True)

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        Call mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Search Document for matching ELEMENT TAGNAME => '" & strElemTagName & "'")
                    End If
                End If

                ' Every element in the document is visited. Both names are upper-cased before
                ' comparing, so "td" matches an element whose tagName is "TD".
                For Each objHTMLElem In objHTMLDoc.HTMLDoc.all
                    If UCase(strElemTagName) = UCase(objHTMLElem.tagName) Then
                        Call objResultingElems.AddElemCandidate(objHTMLDoc.ParentBrowserKey, objHTMLDoc.Key, objHTMLElem.sourceIndex)
                    End If
                Next objHTMLElem

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        Call mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Search resulted in finding " & objResultingElems.count & " Elements that matched the TagName '" & strElemTagName & "'")
                    End If
                End If

                ' The count is read after the loop, so the return value reflects only matches
                ' found in this document.
                If objResultingElems.count > 0 Then
                    blnReturn = True
                End If
            End If
        End If

ExitFunction:
        On Error Resume Next

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceExit(Reflection.MethodInfo.GetCurrentMethod)
            End If
        End If


        GetElemsByTagNameFromDoc = blnReturn
        Exit Function 'EXIT POINT

ErrHandler: 'ERROR HANDLING AREA

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Returns the caption text that the action's target should be checked against, chosen by the
    ''' action's ELEM_CAPTION_VALIDATION extended property.
    ''' </summary>
    Public Function GetCaption(ByRef objAction As CAction) As String
        On Error GoTo ErrHandler

        Dim strLinkText As String

        strLinkText = ""

        With objAction
            ' NONE returns Nothing, so no caption is checked. FULL and CUSTOM both return the
            ' whole caption. LEADING and TRAILING keep the number of characters given by the
            ' matching extended property. Any other value leaves the empty string set above.
            Select Case DirectCast(.ExtProp.Value("ELEM_CAPTION_VALIDATION"), genmElemCaptionValidation)
                Case genmElemCaptionValidation.NONE
                    strLinkText = Nothing ' no validation is wanted - use coords for targeting
                Case genmElemCaptionValidation.FULL
                    strLinkText = .Caption
                Case genmElemCaptionValidation.CUSTOM
                    strLinkText = .Caption
                Case genmElemCaptionValidation.LEADING
                    ' With caption "Submit Order" and 6 leading characters, the result is
                    ' "Submit". A count longer than the caption returns the whole caption.
                    strLinkText = Left(.Caption, .ExtProp.Value("ELEM_CAPTION_LEADING_CHARS"))
                Case genmElemCaptionValidation.TRAILING
                    ' With caption "Submit Order" and 5 trailing characters, the result is
                    ' "Order".
                    strLinkText = Right(.Caption, .ExtProp.Value("ELEM_CAPTION_TRAILING_CHARS"))
            End Select
        End With

ExitFunction:
        GetCaption = strLinkText
        Exit Function

ErrHandler:

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Returns the handle of the server window that hosts objHTMLElem, or IntPtr.Zero. When the
    ''' caller passes a rectangle object, it is also filled with the element's screen rectangle.
    ''' </summary>
    Public Function GetElemsParentIEServerHandle(ByVal objHTMLElem As mshtml.IHTMLElement, _
                                                 Optional ByRef objElemsScreenRect As FTWin32.CRect = Nothing) As IntPtr

        On Error GoTo ErrHandler

        Dim hwndParentIEServer As IntPtr

        ' The return value starts at IntPtr.Zero. A failure inside GetElemsInfo, which is traced
        ' and resumed past, therefore yields Zero unless the handle was already filled.
        GetElemsParentIEServerHandle = IntPtr.Zero
        hwndParentIEServer = IntPtr.Zero

        If objElemsScreenRect Is Nothing Then
            ' The Boolean before each output argument tells GetElemsInfo whether to fill that
            ' argument. Without a rectangle object, only the parent handle is requested.
            Call GetElemsInfo(objHTMLElem, True, hwndParentIEServer, False, Nothing, False, Nothing)

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    ' The handle is traced in hexadecimal through its 32-bit value.
                    Call mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Parent IE Window Handle = " & Hex(hwndParentIEServer.ToInt32))
                End If
            End If
        Else
            ' Both the handle and the screen rectangle are requested here. The rectangle's edges
            ' are then written to the trace as left, top, right, bottom.
            Call GetElemsInfo(objHTMLElem, True, hwndParentIEServer, True, objElemsScreenRect, False, Nothing)

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    Call mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Parent 'Internet Explorer_Server' Window Handle = " & Hex(hwndParentIEServer.ToInt32) & _
                                                      "; <2> Elem Screen Rect (L,T,R,B)=(" & objElemsScreenRect.Left & "," & objElemsScreenRect.Top & "," & _
                                                      objElemsScreenRect.Right & "," & objElemsScreenRect.Bottom & ")")
                End If
            End If
        End If

        GetElemsParentIEServerHandle = hwndParentIEServer
        Exit Function

ExitFunction:
        On Error Resume Next
        Exit Function 'EXIT POINT

ErrHandler: 'ERROR HANDLING AREA

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Fills objElemsScreenRect with objHTMLElem's screen rectangle through GetElemsInfo, passing
    ''' False and IntPtr.Zero so that no window handle is requested.
    ''' </summary>
    Public Sub GetElemsScreenRect(ByVal objHTMLElem As mshtml.IHTMLElement, ByRef objElemsScreenRect As FTWin32.CRect)

        On Error GoTo ErrHandler

        Call GetElemsInfo(objHTMLElem, False, IntPtr.Zero, True, objElemsScreenRect, False, Nothing)

        Exit Sub 'EXIT POINT

ErrHandler: 'ERROR HANDLING AREA

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
            End If
        End If

        ' An error is traced and skipped, leaving the rectangle as GetElemsInfo left it.
        Resume Next
    End Sub

#End Region

End Class
