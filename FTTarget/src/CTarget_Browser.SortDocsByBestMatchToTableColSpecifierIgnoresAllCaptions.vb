' Compares the documents in the open browsers and the tables on a page against the values saved in
' a script action. SortDocsByBestMatch first removes stale browser objects. It then walks every
' browser, or only those of the action's BROWSERTYPE when that property is set, and for each
' document records comparisons of domain, URL, frame name and nameProp in two parallel collections
' that the caller passes in. TableCaptionMatches compares a candidate table's column captions with
' those stored for one parent-table level of the action, choosing the older or newer caption rules
' by the action's version. TableCellElemsMatch checks two cell lists tag by tag, and
' TableColSpecifierIgnoresAllCaptions reports whether a column specifier selects no column at all.
' Every method writes trace output only when mobjDiagnostics is set and tracing is on, and sends
' runtime errors to a handler that logs them.
Option Strict Off
Option Explicit On

Partial Public Class CTarget_Browser
    Implements System.IDisposable
    
    ''' <summary>
    ''' Fills objDocCandidates and objDocCandidates_MatchObjs in step. Each document examined adds
    ''' one (browser key, document key) pair and one CMatchObject with Domain and URL comparisons,
    ''' plus FrameName and NameProp for actions newer than 1.0.5. Returns True only when the
    ''' candidate collection ends up non-empty. venmFrameNameMethod decides how a document's frame
    ''' name is read.
    ''' </summary>
    Private Function SortDocsByBestMatch(ByRef objAction As FTScriptProject.CAction, ByRef objDocCandidates As FTBrowser.CSearchCandidates, ByRef objDocCandidates_MatchObjs As JalriRel.CMatchCollection, Optional ByVal venmFrameNameMethod As GalvoTra.genmFrameNameMethod = 0) As Boolean
        
        ' The handler logs the error and resumes at the statement after the failing one, so an
        ' error inside the loops does not end the search; the remaining documents are still
        ' examined.
        On Error GoTo ErrorHandler
        
        Dim objMatchObj As JalriRel.CMatchObject
        Dim strHTMLDocDomain As String
        Dim strHTMLDocURL As String
        Dim strHTMLDocFrameName As String
        Dim strHTMLDocNameProp As String
        Dim strHTMLDocBrowserKey As String
        Dim intDocIdx As Integer
        Dim intBrowserIdx As Integer
        Dim blnAddCandidateDoc As Boolean
        Dim strDocDomain As String
        Dim strDocFrameName As String
        Dim strDocNameProp As String
        Dim strDocURL As String
        Dim objCurrDoc As FTBrowser.CHTMLDoc
        Dim objCurrBrowser As FTBrowser.CBrowser
        Dim enmTargetBrowserType As GalvoTra.genmBrowserType
        Dim objReturnedFrame As mshtml.FramesCollection
        Dim blnUseCurrentBrowser As Boolean
        Dim intBrowserCounter As Integer
        Dim intDocCounter As Integer
        Dim ErrNumber As Integer
        Dim ErrDescription As String
        Dim aMethod As System.Reflection.MethodBase

        SortDocsByBestMatch = False
        strDocFrameName = ""

        ' Or evaluates both tests, which is harmless here; if either collection is missing, the
        ' method returns False without clearing anything.
        If objDocCandidates Is Nothing Or objDocCandidates_MatchObjs Is Nothing Then GoTo ExitSub

        ' Both collections are emptied before the search so their positions start together from 1
        ' and no entries from an earlier call mix with the new ones.
        objDocCandidates_MatchObjs.ClearCollection(True)
        objDocCandidates.ClearCollection(True)

        'First, check to see if the target has the BROWSERTYPE property
        'If it does, use it to decide which browsers to examine
        If objAction.ExtProp.PropertyExists("BROWSERTYPE") = True Then
            ' The property value is cast to the browser-type enum. A stored value of 0 acts the
            ' same as a missing property: every browser is examined.
            enmTargetBrowserType = CType(objAction.ExtProp.value("BROWSERTYPE"), GalvoTra.genmBrowserType)
        Else
            enmTargetBrowserType = 0
        End If

        If mobjDiagnostics Is Nothing = False Then

            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod, 1)
            End If

        End If

        If objAction Is Nothing Then
            GoTo ExitSub
        End If

        ' Stale entries are removed before mobjBrowsers is walked, so the loop below examines only
        ' the browsers left after this cleanup.
        mobjBrowsers.RemoveStaleBrowserObjects()

        If mobjDiagnostics Is Nothing = False Then

            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceDivider("-", 1)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Search for Domains that EXACTLY Match the Target Domain.")
            End If

        End If

        'Get Document Domain
        strHTMLDocDomain = UCase(objAction.HTMLDocDomain)

        'Get Document URL
        strHTMLDocURL = Trim(UCase(Me.mobjTargetBrowserHelper.AdjustURL(objAction.HTMLDocURL)))

        'Get HTMLDoc FrameName
        strHTMLDocFrameName = UCase(objAction.HTMLDocFrameName)

        'Get HTMLDoc nameProp
        strHTMLDocNameProp = UCase(objAction.HTMLDocNameProp)

        If mobjDiagnostics Is Nothing = False Then

            If mobjDiagnostics.IsTraceOn = True Then
                ' The action's target values were uppercased above, and each document's values are
                ' uppercased in the loop, so every comparison ignores case.
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Search through ALL Browser Documents to find BEST match for Target Doc (Domain='" & strHTMLDocDomain & "', FrameName='" & strHTMLDocFrameName & "', NameProp='" & strHTMLDocNameProp & "', AdjustedURL='" & strHTMLDocURL & "')", 2)
                ' The counters advance only while tracing, so they only number the lines in the
                ' trace output; without tracing they stay 0.
                intDocCounter = 0
                intBrowserCounter = 0
            End If

        End If

        ' Called regardless of the tracing state; what it writes is left to
        ' DiagnosticDump_Browsers.
        mobjBrowsers.DiagnosticDump_Browsers(System.Reflection.MethodInfo.GetCurrentMethod(), "Current Browsers: ", 2)


        'Loop through every CBrowser object in the Browsers Collection
        'Var: objCurrBrowser
        For Each objCurrBrowser In mobjBrowsers

            'Only boost the Browser Counter if tracing is on
            If mobjDiagnostics Is Nothing = False Then

                If mobjDiagnostics.IsTraceOn = True Then
                    intBrowserCounter = intBrowserCounter + 1
                    ' A numeric key is logged in hex, so a key of "255" shows as FF; any other key
                    ' is logged as it stands.
                    If IsNumeric(objCurrBrowser.Key) = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Examine -> Browser(" & CStr(intBrowserCounter) & ") -> Key(" & Hex(CInt(objCurrBrowser.Key)) & ") -> Cookie(" & CStr(objCurrBrowser.Cookie) & ") -> BrowserType(" & objCurrBrowser.BrowserType.ToString & ") -> objBrowser.hwndIEFrameTab=" & Hex(objCurrBrowser.HwndIEFrameTab.ToInt32) & " -> objBrowser.HwndIEServer=" & Hex(objCurrBrowser.HwndIEServer.ToInt32) & " -> objBrowser.HwndTopParentWindow=" & Hex(objCurrBrowser.HwndTopParentWindow.ToInt32), 2)
                    Else
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Examine -> Browser(" & CStr(intBrowserCounter) & ") -> Key(" & objCurrBrowser.Key & ") -> Cookie(" & CStr(objCurrBrowser.Cookie) & ") -> BrowserType(" & objCurrBrowser.BrowserType.ToString & ") -> objBrowser.hwndIEFrameTab=" & Hex(objCurrBrowser.HwndIEFrameTab.ToInt32) & " -> objBrowser.HwndIEServer=" & Hex(objCurrBrowser.HwndIEServer.ToInt32) & " -> objBrowser.HwndTopParentWindow=" & Hex(objCurrBrowser.HwndTopParentWindow.ToInt32), 2)
                    End If
                End If

            End If

            'Init Use Current Browser flag to TRUE
            blnUseCurrentBrowser = True

            'Decide if you should use the current browser
            If enmTargetBrowserType = 0 Then

                If mobjDiagnostics Is Nothing = False Then

                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Browser(" & CStr(intBrowserCounter) & ") -> Action (v" & CStr(objAction.Version) & "." & CStr(objAction.VersionMinor) & "." & CStr(objAction.VersionRevision) & ") -> Does NOT have ExtProp for 'BrowserType' -> Search ALL Browsers for Best Candidate Doc -> EXAMINE this Browser for Best Candidate Doc", 3)
                    End If

                End If

                'Leave blnUseCurrentBrowser = True

            ElseIf objCurrBrowser.BrowserType <> enmTargetBrowserType Then

                If mobjDiagnostics Is Nothing = False Then

                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Browser(" & CStr(intBrowserCounter) & ") -> Action (v" & CStr(objAction.Version) & "." & CStr(objAction.VersionMinor) & "." & CStr(objAction.VersionRevision) & ") -> HAS ExtProp for 'BrowserType' -> objAction.BrowserType(" & enmTargetBrowserType.ToString & ") <> objBrowser.BrowserType(" & objCurrBrowser.BrowserType.ToString & ") -> SKIP this Browser for Best Candidate Doc", 3)
                    End If

                End If

                ' Reached only when the action named a browser type and this browser's type
                ' differs; the Continue For below then skips all of this browser's documents.
                blnUseCurrentBrowser = False

            Else

                If mobjDiagnostics Is Nothing = False Then

                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Browser(" & CStr(intBrowserCounter) & ") -> Action (v" & CStr(objAction.Version) & "." & CStr(objAction.VersionMinor) & "." & CStr(objAction.VersionRevision) & ") -> HAS ExtProp for 'BrowserType' -> objAction.BrowserType(" & enmTargetBrowserType.ToString & ") = objBrowser.BrowserType(" & objCurrBrowser.BrowserType.ToString & ") -> EXAMINE this Browser for Best Candidate Doc", 3)
                    End If

                End If

                'Leave blnUseCurrentBrowser = True

            End If

            If blnUseCurrentBrowser = False Then
                Continue For
            End If

            'Loop through every CHTMLDoc object in the currently selected CBrowser object
            'Var: objCurrDoc
            For Each objCurrDoc In objCurrBrowser.HTMLDocs

                'Increment the Document Counter - only if tracing is on
                If mobjDiagnostics Is Nothing = False Then

                    If mobjDiagnostics.IsTraceOn = True Then
                        intDocCounter = intDocCounter + 1
                        ' intDocCounter runs across all browsers, so document numbers in the trace
                        ' keep rising from one browser to the next.
                        objCurrDoc.AddHTMLDocTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Examine Document(" & CStr(intDocCounter) & ")", 3)
                        If IsNumeric(objCurrBrowser.Key) = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Document(" & CStr(intDocCounter) & ") -> objBrowser.Key(" & Hex(CInt(objCurrBrowser.Key)) & ") -> objBrowser.Cookie(" & CStr(objCurrBrowser.Cookie) & ") -> objBrowser.hwndIEFrameTab=" & Hex(objCurrBrowser.HwndIEFrameTab.ToInt32) & " -> objBrowser.HwndIEServer=" & Hex(objCurrBrowser.HwndIEServer.ToInt32) & " -> objBrowser.HwndTopParentWindow=" & Hex(objCurrBrowser.HwndTopParentWindow.ToInt32), 4)
                        Else
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Document(" & CStr(intDocCounter) & ") -> objBrowser.Key(" & objCurrBrowser.Key & ") -> objBrowser.Cookie(" & CStr(objCurrBrowser.Cookie) & ") -> objBrowser.hwndIEFrameTab=" & Hex(objCurrBrowser.HwndIEFrameTab.ToInt32) & " -> objBrowser.HwndIEServer=" & Hex(objCurrBrowser.HwndIEServer.ToInt32) & " -> objBrowser.HwndTopParentWindow=" & Hex(objCurrBrowser.HwndTopParentWindow.ToInt32), 4)
                        End If
                    End If


                End If

                'Create a temporary CMatchObject
                objMatchObj = New JalriRel.CMatchObject

                'Initialize the strHTMLDoc variables in prep for comparison
                On Error Resume Next
                ' Reading a document's domain can fail, so the inline Resume Next catches the
                ' error here and the domain is compared as blank instead of the error reaching
                ' ErrorHandler.
                strDocDomain = UCase(objCurrDoc.HTMLDoc.domain)
                If Err.Number <> 0 Then

                    If mobjDiagnostics Is Nothing = False Then

                        If mobjDiagnostics.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Document(" & CStr(intDocCounter) & ") -> Could NOT obtain objHTMLDoc.HTMLDoc.domain -> ERROR " & CStr(Err.Number) & ": [" & Err.Description & "] -> Adjust Domain Name to be BLANK", 4)
                        End If

                    End If

                    strDocDomain = ""

                End If
                ' Restores the shared handler so that errors in the later steps are traced.
                On Error GoTo ErrorHandler

                'Compare the document's Domain with the Action's HTMLDoc Domain
                objMatchObj.AddComparisonString(strDocDomain, strHTMLDocDomain, 0, GalvoTra.genmMatchComparisonMethod.gMCMDirectComparison, "Domain")

                ' Blanking first matters. If reading the URL fails, the handler resumes after the
                ' assignment and the comparison then uses a blank URL rather than the previous
                ' document's URL.
                strDocURL = ""
                strDocURL = Trim(UCase(Me.mobjTargetBrowserHelper.AdjustURL(objCurrDoc.HTMLDoc.url)))

                ' URL is the only field compared with StartsWith; the others use direct
                ' comparison. Both sides went through AdjustURL, Trim and UCase, so leading and
                ' trailing spaces and case do not affect the result.
                objMatchObj.AddComparisonString(strDocURL, strHTMLDocURL, 0, GalvoTra.genmMatchComparisonMethod.gMCMStartsWith, "URL")

                'Compare the document's FrameName with the Action's HTMLDoc FrameName (if appropriate)
                If objAction.CompareVersion(GalvoTra.genmActionVersion.gAV_LessThanOrEqual, 1, 0, 5) = True Then

                    ' Actions at version 1.0.5 or older get only the Domain and URL comparisons,
                    ' so their match objects hold two comparisons instead of four.
                    If mobjDiagnostics Is Nothing = False Then

                        If mobjDiagnostics.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Action was created PRIOR to version 1.0.6 -> Created in version -> " & CStr(objAction.Version) & "." & CStr(objAction.VersionMinor) & "." & CStr(objAction.VersionRevision) & "; It does NOT have properties available for 'FrameName' and 'NameProp'.", 4)
                        End If

                    End If

                Else
                    Select Case venmFrameNameMethod
                        Case GalvoTra.genmFrameNameMethod.gFNM_First
                            ' Actions from 11.0.0 through 11.0.10 inclusive read the name at index
                            ' 0 of the document's frames collection, as gFNM_OnlyIfSingle does;
                            ' every other version uses the document overload, as gFNM_Exact does.
                            ' For example, 11.0.4 takes the frames route, while 11.0.11 and 10.9.0
                            ' take the document route. And, not AndAlso, so both version checks
                            ' always run.
                            If objAction.CompareVersion(GalvoTra.genmActionVersion.gAV_GreaterThanOrEqual, 11, 0, 0) And objAction.CompareVersion(GalvoTra.genmActionVersion.gAV_LessThanOrEqual, 11, 0, 10) Then
                                strDocFrameName = UCase(mobjTargetBrowserHelper.GetFrameName(objCurrDoc.HTMLDoc.frames, 0))
                            Else
                                strDocFrameName = UCase(mobjTargetBrowserHelper.GetFrameName(objCurrDoc.HTMLDoc))
                            End If

                        Case GalvoTra.genmFrameNameMethod.gFNM_OnlyIfSingle
                            strDocFrameName = UCase(mobjTargetBrowserHelper.GetFrameName(objCurrDoc.HTMLDoc.frames, 0))

                        Case GalvoTra.genmFrameNameMethod.gFNM_Exact
                            strDocFrameName = UCase(mobjTargetBrowserHelper.GetFrameName(objCurrDoc.HTMLDoc))

                    End Select

                    ' The frame name is compared directly after uppercasing, so a missing name on
                    ' both sides compares blank against blank.
                    objMatchObj.AddComparisonString(strDocFrameName, strHTMLDocFrameName, 0, GalvoTra.genmMatchComparisonMethod.gMCMDirectComparison, "FrameName")


                    'Compare the document's NameProp with the Action's HTMLDoc NameProp
                    strDocNameProp = ""
                    ' As with the URL, strDocNameProp is blanked just before this read, so a
                    ' failed read compares a blank value rather than the previous document's
                    ' value.
                    strDocNameProp = UCase(objCurrDoc.HTMLDoc.nameProp)

                    objMatchObj.AddComparisonString(strDocNameProp, strHTMLDocNameProp, 0, GalvoTra.genmMatchComparisonMethod.gMCMDirectComparison, "NameProp")

                End If


                'Try adding the Browser/HTMLDoc IDs to the Collection
                objDocCandidates.AddDocCandidate(objCurrDoc.ParentBrowserKey, objCurrDoc.Key)

                'Try adding the matchObj to the Collection
                objDocCandidates_MatchObjs.InsertMatchObject(objMatchObj, objDocCandidates.Count)

                'Dispose of the match object to free memory
                If Not (objMatchObj Is Nothing) Then
                    ' Each pass releases this method's reference after the object has been handed
                    ' to InsertMatchObject, whose index is the candidate count read just after
                    ' AddDocCandidate.
                    objMatchObj.Dispose()
                    objMatchObj = Nothing
                End If

            Next    'loop to next HTMLDoc

        Next        'loop to next Browser

        ' The result depends only on the candidate count, not on how well any document matched;
        ' ranking the candidates is left to the caller and the match objects.
        If objDocCandidates.Count > 0 Then
            SortDocsByBestMatch = True
        End If

ExitSub:
        ' ExitSub is reached both from the early exits and after the loops; Resume Next keeps
        ' errors during cleanup and tracing from re-entering the handler.
        On Error Resume Next

        If mobjDiagnostics Is Nothing = False Then

            If mobjDiagnostics.IsTraceOn = True Then
                ' Also runs on the early exit paths, where the collections may be empty or may not
                ' have been cleared.
                DiagnosticDump_MatchingHTMLDocs(objDocCandidates, objDocCandidates_MatchObjs, System.Reflection.MethodInfo.GetCurrentMethod, "Best Candidate Docs Based on DomainName, FrameName, NameProp, URL", 1)
            End If

        End If


        ' Normally already Nothing, because each pass disposes its own match object.
        If Not (objMatchObj Is Nothing) Then
            objMatchObj.Dispose()
            objMatchObj = Nothing
        End If

        If mobjDiagnostics Is Nothing = True Then Exit Function
        If mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod, 1)                                                     'IGNORE THIS LINE DURING TRACE ADD
        End If
        Exit Function


ErrorHandler:

        ErrNumber = Err.Number
        ErrDescription = Err.Description

        If mobjDiagnostics Is Nothing = False Then

            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, ErrNumber, ErrDescription)
            End If

        End If

        ' Resuming at the next statement is what lets a document with a failed read stay in the
        ' results. For example, an error reading the URL resumes at the comparison with strDocURL
        ' still blank, and the document is still added as a candidate.
        Resume Next


    End Function
    
    ''' <summary>
    ''' Returns True when the candidate table's column captions, narrowed by the action's
    ''' ColSpecifier, equal the action's saved captions narrowed in the same way. Actions older than
    ''' 5.4.3 always use parent table 1 and the _Bef_V5_4_3 helpers. Newer actions use the parent
    ''' table at intParentTableLevel and the IncludeSubTables helpers.
    ''' </summary>
    Private Function TableCaptionMatches(ByRef objTable As FTScriptProject.CHTMLTable, ByRef objAction As FTScriptProject.CAction, ByVal intParentTableLevel As Integer) As Boolean

        On Error GoTo ErrorHandler
        Dim strCandidateTable_FullCaptions As String
        Dim strCandidateTable_ParentTable_Captions As String
        Dim strTargetTable_ParentTable_Captions As String
        Dim ErrNumber As Integer
        Dim ErrDescription As String
        Dim aMethod As System.Reflection.MethodBase

        TableCaptionMatches = False

        If mobjDiagnostics Is Nothing = False Then

            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod, 2)
            End If

        End If

        ' Either object missing leaves the result False and goes straight to the exit trace.
        If objTable Is Nothing Or objAction Is Nothing Then
            GoTo ExitSub
        End If

        With objAction

            ' Before 5.4.3, intParentTableLevel is ignored and Item(1) is used throughout this
            ' branch, whatever level the caller asked for.
            If .CompareVersion(GalvoTra.genmActionVersion.gAV_LessThan, 5, 4, 3) = True Then

                'Get the full length column captions from the candidate table
                strCandidateTable_FullCaptions = objTable.GetColCaptions_Bef_V5_4_3()


                '*************************************************************************************************
                'Get the FULL LENGTH Candidate Table Column Captions from objTable.ColHeaders.Col1Headers.Col2Headers.Col3Headers etc.
                'WHERE Col2Headers etc. is governed by the .ColSpecifier property defined in the Action
                '*************************************************************************************************

                If mobjDiagnostics Is Nothing = False Then

                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Returned from GetColCaptions_Bef_V5_4_3() -> strCandidateTable_FullCaptions='" & strCandidateTable_FullCaptions & "'", 3)
                    End If

                End If

                ' With UseAllCols set, the specifier step is skipped for both sides, so the
                ' candidate's full caption string must equal ColCaptions exactly as saved.
                If .ParentTables.Item(1).UseAllCols = True Then

                    If mobjDiagnostics Is Nothing = False Then

                        If mobjDiagnostics.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Table_UseAllCols = True -> Validate the FULL LENGTH of ALL Column Captions in the Candidate Table", 3)
                        End If

                    End If

                    ' Only this branch compares an unnarrowed candidate string; in the other
                    ' branch the candidate and target strings are narrowed by the same
                    ' ColSpecifier, so they are built in the same way before they are compared.
                    strCandidateTable_ParentTable_Captions = strCandidateTable_FullCaptions
                    strTargetTable_ParentTable_Captions = .ParentTables.Item(1).ColCaptions

                Else

                    If mobjDiagnostics Is Nothing = False Then

                        If mobjDiagnostics.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Table_UseAllCols = False -> Table_ColSpecifier='" & .ParentTables.Item(1).ColSpecifier & "'", 3)
                        End If

                    End If


                    'Get the FULL LENGTH Candidate Table Column Captions from objTable.ColHeaders.Col1Headers.Col2Headers.Col3Headers etc.
                    'WHERE Col2Headers etc. is governed by the .ColSpecifier property defined in the Action
                    strCandidateTable_ParentTable_Captions = GetTableHdrStrFromColSpecifierStr_Bef_V5_4_3(strCandidateTable_FullCaptions, .ParentTables.Item(1).ColSpecifier)

                    'Get the FULL LENGTH Target Table Column Captions from objAction.ParentTables.Items(1).ColHeaders.Col1Headers.Col2Headers.Col3Headers etc.
                    'WHERE Col2Headers etc. is governed by the .ColSpecifier property defined in the Action
                    strTargetTable_ParentTable_Captions = GetTableHdrStrFromColSpecifierStr_Bef_V5_4_3(.ParentTables.Item(1).ColCaptions, .ParentTables.Item(1).ColSpecifier)

                End If

            Else

                ' In the 5.4.3 and newer path there is no UseAllCols shortcut: both strings always
                ' go through GetTableHdrStrFromColSpecifierStr_IncludeSubTables with the specifier
                ' of the level being checked. intParentTableLevel must be a valid index into
                ' ParentTables. If it is not, the error goes to the handler and the result stays
                ' False.
                strCandidateTable_FullCaptions = objTable.GetColCaptions_IncludeSubTables

                If mobjDiagnostics Is Nothing = False Then

                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "strCandidateTable_FullCaptions='" & strCandidateTable_FullCaptions & "'", 3)
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ParentTable(" & intParentTableLevel & ").ColCaptions='" & .ParentTables.Item(intParentTableLevel).ColCaptions & "'", 3)
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ParentTable(" & intParentTableLevel & ").ColSpecifier='" & .ParentTables.Item(intParentTableLevel).ColSpecifier, 3)
                    End If

                End If


                'Get the FULL LENGTH Candidate Table Column Captions from objTable.ColHeaders.Col1Headers.Col2Headers.Col3Headers etc.
                'WHERE Col2Headers etc. is governed by the .ColSpecifier property defined in the Action
                strCandidateTable_ParentTable_Captions = GetTableHdrStrFromColSpecifierStr_IncludeSubTables(strCandidateTable_FullCaptions, .ParentTables.Item(intParentTableLevel).ColSpecifier)

                'Get the FULL LENGTH Target Table Column Captions from objAction.ParentTables.Items(1).ColHeaders.Col1Headers.Col2Headers.Col3Headers etc.
                'WHERE Col2Headers etc. is governed by the .ColSpecifier property defined in the Action
                strTargetTable_ParentTable_Captions = GetTableHdrStrFromColSpecifierStr_IncludeSubTables(.ParentTables.Item(intParentTableLevel).ColCaptions, .ParentTables.Item(intParentTableLevel).ColSpecifier)

            End If


            If mobjDiagnostics Is Nothing = False Then

                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "strCandidateTable_Captions='" & strCandidateTable_ParentTable_Captions & "'", 3)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "strTargetTable_Captions='" & strTargetTable_ParentTable_Captions & "'", 3)
                End If

            End If

            'Compare the candidate column captions with the target column captions
            'If they match, then return True
            If strCandidateTable_ParentTable_Captions = strTargetTable_ParentTable_Captions Then
                ' Plain string equality under the default Binary compare, so the narrowed strings
                ' must be identical, including letter case, for a match.
                TableCaptionMatches = True

                If mobjDiagnostics Is Nothing = False Then

                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "** --->> The Table Column Captions MATCH the one saved in the Action at Parent Table Level " & intParentTableLevel, 4)
                    End If

                End If

            End If

        End With

ExitSub:
        On Error Resume Next

        If mobjDiagnostics Is Nothing = True Then Exit Function
        If mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod, 2)                                                     'IGNORE THIS LINE DURING TRACE ADD
        End If

        Exit Function


ErrorHandler:

        ErrNumber = Err.Number
        ErrDescription = Err.Description

        If mobjDiagnostics Is Nothing = False Then

            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, ErrNumber, ErrDescription)
            End If

        End If

        ' After an error, execution leaves through ExitSub, so no comparison is made on partly
        ' built strings.
        Resume ExitSub

    End Function
    
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' PROCEDURE DESCRIPTION:
    '   This function tests to make sure that the collection of HTML elems that are passed in
    '   are of equal length and each element in the lists is of equal type.
    '
    ' PARAMETERS:
    '   objTableCellElems1  - Contains list of HTML Elements
    '   objTableCellElems2  - Contains list of HTML Elements
    '
    ' RETURNS: True if both lists hold the same element types in the same order
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function TableCellElemsMatch(ByRef objTableCellElems1 As FTBrowser.CSearchCandidates, ByRef objTableCellElems2 As FTBrowser.CSearchCandidates) As Boolean

        On Error GoTo ErrorHandler
        Dim blnCellsMatch As Boolean
        Dim objTempElem1 As mshtml.IHTMLElement
        Dim objTempElem2 As mshtml.IHTMLElement
        Dim intCellCounter As Integer
        Dim ErrNumber As Integer
        Dim ErrDescription As String

        TableCellElemsMatch = False
        objTempElem1 = Nothing
        objTempElem2 = Nothing

        If objTableCellElems1 Is Nothing Or objTableCellElems2 Is Nothing Then
            GoTo ExitSub
        End If

        ' Lists of different lengths fail at once. Past this point both counts are equal, so
        ' indexing list 1 with list 2's count stays in range.
        If objTableCellElems1.Count <> objTableCellElems2.Count Then
            'Nope - these lists don't match
            GoTo ExitSub
        End If

        ' With equal counts, this case means two empty lists, which count as a match.
        If objTableCellElems1.Count = 0 And objTableCellElems2.Count = 0 Then

            TableCellElemsMatch = True

        Else

            blnCellsMatch = False

            ' Items are read by 1-based position. For example, tags (TD, TD, TH) against (TD, TD,
            ' TD) agree at positions 1 and 2, differ at 3, and return False.
            For intCellCounter = 1 To objTableCellElems2.Count

                objTempElem1 = Me.GetSearchCandidate_Elem(objTableCellElems1.Item(intCellCounter))
                objTempElem2 = Me.GetSearchCandidate_Elem(objTableCellElems2.Item(intCellCounter))

                ' Only tag names are compared, as exact strings; the cells' contents and
                ' attributes play no part.
                If objTempElem1.tagName = objTempElem2.tagName Then
                    blnCellsMatch = True
                Else
                    blnCellsMatch = False
                    Exit For
                End If

            Next

            TableCellElemsMatch = blnCellsMatch

        End If

ExitSub:
        On Error Resume Next

        ' Clears both element references on every exit path, including after the early exits.
        objTempElem1 = Nothing
        objTempElem2 = Nothing

        Exit Function


ErrorHandler:

        ErrNumber = Err.Number
        ErrDescription = Err.Description

        If mobjDiagnostics Is Nothing = False Then

            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, ErrNumber, ErrDescription)
            End If

        End If

        ' After logging, execution continues with the statement after the one that failed.
        Resume Next

    End Function
    
    ''' <summary>
    ''' Returns True when the specifier, as parsed by ParseTableColSpecifierStr, lists no column
    ''' number above 0. That means no caption would be compared.
    ''' </summary>
    Private Function TableColSpecifierIgnoresAllCaptions(ByVal strColSpecifier As String) As Boolean

        On Error GoTo ErrorHandler
        Dim intColArray() As Integer
        Dim intColArrayCounter As Integer
        Dim intUB_intColArray As Integer
        Dim ErrNumber As Integer
        Dim ErrDescription As String

        'Init return function as TRUE - we assume all columns are to be ignored
        'CHANGE TO FALSE AND STOP LOOKING WHEN FIRST COL > 0 IS FOUND
        TableColSpecifierIgnoresAllCaptions = True

        'Init column array
        ReDim intColArray(0)
        ' intColArray is filled by reference. The loop below starts at 1, so slot 0 is never read.
        ' If parsing leaves only slot 0, UBound is 0, the loop body never runs, and the result
        ' stays True.
        ParseTableColSpecifierStr(strColSpecifier, intColArray)

        With Me

            For intColArrayCounter = 1 To UBound(intColArray)

                ' Zero and negative entries count as ignored columns. For example, parsed entries
                ' (slot 0, 0, -1) return True, while (slot 0, 0, 2) return False at index 2.
                If intColArray(intColArrayCounter) > 0 Then
                    'We have a column to examine - set return value to FALSE and exit the loop
                    TableColSpecifierIgnoresAllCaptions = False
                    Exit For
                End If

            Next

        End With

ExitSub:
        On Error Resume Next

        Exit Function


ErrorHandler:

        ErrNumber = Err.Number
        ErrDescription = Err.Description

        If mobjDiagnostics Is Nothing = False Then

            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, ErrNumber, ErrDescription)
            End If

        End If

        ' After logging, execution continues with the next statement, so an error during parsing
        ' is followed by the loop running over whatever the array then holds.
        Resume Next

    End Function
    
End Class
