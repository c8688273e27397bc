Option Strict Off
Option Explicit On

Imports EvlaRo.CDiag
Imports FTWin32.CConstants
Imports FTTarget.CTimer
Imports mshtml
Imports VB = Microsoft.VisualBasic
Imports GalvoTra
Imports JalriRel
Imports FTCollection
Imports FTBrowser
Imports FTScriptProject

Partial Public Class CTarget_Browser
    Implements IDisposable

    ' Diagnostic settings

#Region "Refine Element Search Funct"

    '******************************************************************************************************
    '*  RefineElemSearchByParentTables
    '*
    '*  Purpose:    REFINE an input list of ELEMENT Candidates, by matching the 'ExpectedParentTables' specified in the Action Object
    '*
    '*  IMPORTANT:  When building the list of ELEMENT Candidates, it finds  ELEMENTS which are selected IDENTICALLY
    '*              to the identiried ElementAction.ElemPath - that is after removing all OBSOLETE PATH sections.
    '*
    '******************************************************************************************************

    Private Sub RefineElemSearchByParentTables(ByRef objElemCandidates As CSearchCandidates, _
                                                    ByRef objElemCandidates_MatchObjs As CMatchCollection, _
                                                    ByRef objResultingCandidateElems As CSearchCandidates, _
                                                    ByRef objResultingCandidateElems_MatchObjs As CMatchCollection, _
                                                    ByRef objAction As CAction)

        ' Side effect: elems without an enclosing table are removed from both input collections
        ' (passed ByRef), so the caller's candidate list shrinks even when no result is produced.
        Dim objTableCandidates As CSearchCandidates = Nothing
        Dim objTableCandidates_MatchObjs As CMatchCollection = Nothing

        Dim objRefine_TableCandidates As CSearchCandidates = Nothing
        Dim objRefine_TableCandidates_MatchObjs As CMatchCollection = Nothing

        Dim objElem As IHTMLElement = Nothing
        Dim objTable As CHTMLTable = Nothing

        'CodeBlock Start *****>

        On Error GoTo ProcError

        'Trace Funct Call
        '----------------
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        'CodeBlock End   <*****

        Dim intErrNum As Integer
        Dim strErrDescription As String

        Dim i As Integer
        Dim j As Integer

        If (objAction Is Nothing) Or _
            (objElemCandidates Is Nothing) Or _
            (objElemCandidates_MatchObjs Is Nothing) Or _
            (objResultingCandidateElems Is Nothing) Or _
            (objResultingCandidateElems_MatchObjs Is Nothing) Then

            GoTo ProcExit

        End If

        'Cannot trim list based on PARENT TABLES if the Target Elem is NOT contained within a Table!
        '-------------------------------------------------------------------------------------------
        If objAction.ParentTables.Count = 0 Then

            'Trace
            '------
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                 "The Target Elem is NOT contained within ANY Tables -> CANNOT trim list based on PARENT TABLES!")
                End If
            End If

            ' The exit happens before the results are cleared, so a previous result set is not
            ' reset on this path.
            GoTo ProcExit

        End If

        'Search through candidate Elements to find Matching PARENT TABLES
        '-----------------------------------------------------------------
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                             "Search through candidate Elements to find Matching PARENT TABLES. There are " & objElemCandidates.Count & " elem candidates.")
            End If
        End If

        ' Results are cleared only here, after the guards. The early exits above leave the result
        ' collections holding whatever they held before the call.
        objResultingCandidateElems.ClearCollection(True)
        objResultingCandidateElems_MatchObjs.ClearCollection(True)

        'Step 1 - build a collection of Parent Table Objects which contain CANDIDATE ELEMENTS
        'Then filter this COLLECTION for tables which contain the Target Table -> these Tables are likely MATCHES (of the Target's Parent Table)
        '-----------------------------------------------------------------------------------------------------------------------------------------
        objTableCandidates = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.TableCandidates)
        objTableCandidates_MatchObjs = New CMatchCollection
        objTableCandidates_MatchObjs.Diagnostics = mobjDiagnostics

        j = 1
        ' The For loop restarts here after each removal. Removing item i shifts the next item into
        ' slot i, and j = i makes the new pass begin on that shifted item. Example: with 5
        ' candidates where item 3 has no table, item 3 is removed, items 4 and 5 become 3 and 4,
        ' and the next pass starts at i = 3.
        While j <= objElemCandidates_MatchObjs.Count

            For i = j To objElemCandidates_MatchObjs.Count

                ' Candidates are reached through the match collection's ExtCollectionIndex, so the
                ' order and membership of objElemCandidates_MatchObjs drive this walk, not the
                ' candidate collection.
                objElem = GetSearchCandidate_Elem(objElemCandidates(objElemCandidates_MatchObjs.Item(i).ExtCollectionIndex))

                'Retreive the immediate Parent Table for this Elem
                '-------------------------------------------------
                objTable = GetTableAtParentLevel(objElem, 1)

                'An error occured -> reset the loop to test the next elem!
                '---------------------------------------------------------
                j = i

                'Remove the Elem Candidate from the list ->  can NOT be a match, if it is NOT contained within a parent table!
                '-------------------------------------------------------------------------------------------------------------
                If (objTable Is Nothing) Then

                    'NOTE -> need to remove from MatchCollection AND NOT the Candidate collection, since the element is present in both collections
                    '---------------------------------------------------------------------------------------------------------------------------------
                    objElemCandidates_MatchObjs.RemoveAt(i)

                    'NOTE -> sync Elem (Candidate & MatchCollection) otherwise list will keep bloating & items will NOT match!
                    '-------------------------------------------------------------------------------------------------------
                    objElemCandidates.SyncCollectionWithMatchCollection(objElemCandidates_MatchObjs)

                    'Exit - at this point, the Collections have changed, so the For Next loop is invalid! -> must be reset ('j = Value' is reset), to retest the next element in the list!
                    '---------------------------------------------------------------------------------------------------------------------------------------------------------------
                    GoTo Continue_While

                End If

                'Add this Parent Table, if NOT ALREADY added
                '-------------------------------------------
                If Not (objTableCandidates.ContainsObject(objTable)) Then

                    ' ContainsObject keeps one entry per table, since several candidate elems can
                    ' share the same parent table.
                    objTableCandidates.AddTableCandidate(objTable.ParentBrowserKey, objTable.ParentDocKey, objTable.Key)
                    ' Table candidates carry no match object of their own. The index given is the
                    ' position of the table just added, which keeps both collections the same
                    ' length.
                    objTableCandidates_MatchObjs.InsertMatchObject(Nothing, objTableCandidates.Count)

                End If

            Next i

            Exit While

' Jumping here abandons the current For pass, whose upper bound was taken before the removal, and
' the While re-enters it at the index held in j.
Continue_While:

        End While

        ' The refined collections receive the output of the parent-level walk, which starts at
        ' level 1 (the immediate parent table) and is filled by the call below.
        objRefine_TableCandidates = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.TableCandidates)
        objRefine_TableCandidates_MatchObjs = New CMatchCollection
        objRefine_TableCandidates_MatchObjs.Diagnostics = mobjDiagnostics

        'Step 2 - go thru the Parent Table candidates from the most inermost Parent to OUTER
        'STOP at the 1st Parent level which does NOT contain ANY MATCHES -> PREVIOUS LEVEL contains ALL TABLES which are LIKELY to contain the ELEM
        '----------------------------------------------------------------------------------------------------

        '----------------------------------------------------------------------------------------------------------------
        RefineTableSearchByParentTables(objTableCandidates, objTableCandidates_MatchObjs, objRefine_TableCandidates, objRefine_TableCandidates_MatchObjs, objAction, 1)
        '----------------------------------------------------------------------------------------------------------------

        If objRefine_TableCandidates.Count = 0 Then

        ElseIf objRefine_TableCandidates.Count >= 1 Then

            'Nb. Multiple Element candidates can be collected for a single table
            '-------------------------------------------------------------------
            For j = 1 To objRefine_TableCandidates.Count

                ' Several elems can resolve to one surviving table, so each table can add more
                ' than one result.
                objTable = GetSearchCandidate_Table(objRefine_TableCandidates(j))

                ' This walk goes by candidate position rather than through the match collection.
                ' That is valid only because the collections were synced after every removal in
                ' Step 1.
                For i = 1 To objElemCandidates.Count

                    ' Is compares references, so an elem is kept only when GetTableAtParentLevel
                    ' returns the very same CHTMLTable instance that was stored as a table
                    ' candidate.
                    objElem = GetSearchCandidate_Elem(objElemCandidates(i))

                    'Include the current BROWSER's COLLECTION index / variable 'mlngIndex_Table_Current'
                    '----------------------------------------------
                    If GetTableAtParentLevel(objElem, 1) Is objTable Then

                        objResultingCandidateElems.AddElemCandidate(objElemCandidates(i).ParentBrowserKey, objElemCandidates(i).HTMLDocKey, objElemCandidates(i).ElemSourceIndex)
                        ' ItemByExtCollectionIndex(i) fetches the match object tied to candidate
                        ' i, and Count is the slot just filled, so each result stays paired with
                        ' its own match data.
                        objResultingCandidateElems_MatchObjs.InsertMatchObject(objElemCandidates_MatchObjs.ItemByExtCollectionIndex(i), objResultingCandidateElems.Count)

                    End If

                Next i

            Next j

        End If

ProcExit:

        ' Cleanup ignores its own errors, so every remaining collection is still disposed when one
        ' Dispose call fails.
        On Error Resume Next

        'Diagnostic Clean up
        '-------------------
        objElem = Nothing
        objTable = Nothing

        If Not (objTableCandidates Is Nothing) Then

            objTableCandidates.Dispose()
            objTableCandidates = Nothing

        End If

        If Not (objTableCandidates_MatchObjs Is Nothing) Then

            objTableCandidates_MatchObjs.Dispose()
            objTableCandidates_MatchObjs = Nothing

        End If

        If Not (objRefine_TableCandidates Is Nothing) Then

            objRefine_TableCandidates.Dispose()
            objRefine_TableCandidates = Nothing

        End If

        If Not (objRefine_TableCandidates_MatchObjs Is Nothing) Then

            objRefine_TableCandidates_MatchObjs.Dispose()
            objRefine_TableCandidates_MatchObjs = Nothing

        End If

        If Not (mobjDiagnostics Is Nothing) Then

            'Trace Exit Method
            '-----------------
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If

        End If

        'CodeBlock End   <*****

        Exit Sub

' The error is logged and Resume Next continues with the statement after the failing one. A
' failure inside a loop therefore does not abort the refinement, and objElem or objTable keep
' their previous value when the assignment itself failed.
ProcError:

        ' Err is copied before any trace call, since a further call can reset the Err object.
        intErrNum = Err.Number
        strErrDescription = Err.Description

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, _
                                                intErrNum, _
                                                strErrDescription)
            End If
        End If

        'CodeBlock End   <*****

        Resume Next

    End Sub

    '******************************************************************************************************
    '*  RefineElemSearchBySourceIndex
    '*
    '*  Purpose:    REFINE an input list of ELEMENT Candidates, by matching the SOURCE INDEX (NOT ID) specified in the Action Object
    '*
    '******************************************************************************************************

    Private Sub RefineElemSearchBySourceIndex(ByRef objElemCandidates As CSearchCandidates, _
                                                        ByRef objElemCandidates_MatchObjs As CMatchCollection, _
                                                        ByRef objResultingCandidateElems As CSearchCandidates, _
                                                        ByRef objResultingCandidateElems_MatchObjs As CMatchCollection, _
                                                        ByRef objAction As CAction)

        ' Keeps every candidate whose sourceIndex equals the action's ElemSrcIndex. The input
        ' collections are not changed, and the results are rebuilt from empty.
        Dim objElem As IHTMLElement = Nothing

        'CodeBlock Start *****>

        On Error GoTo ProcError

        'Trace Funct Call
        '----------------
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 2)
            End If
        End If

        'CodeBlock End   <*****

        Dim intErrNum As Integer
        Dim strErrDescription As String

        Dim i As Integer

        If (objAction Is Nothing) Or _
            (objElemCandidates Is Nothing) Or _
            (objElemCandidates_MatchObjs Is Nothing) Or _
            (objResultingCandidateElems Is Nothing) Or _
            (objResultingCandidateElems_MatchObjs Is Nothing) Then

            GoTo ProcExit

        End If

        ' The results are cleared before matching, so they hold only this pass's matches. An empty
        ' candidate list leaves them empty.
        objResultingCandidateElems.ClearCollection(True)
        objResultingCandidateElems_MatchObjs.ClearCollection(True)

        'Trace
        '------
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                             "Search through Candidate Elems to find " & Chr(39) & _
                                             "EXACT Source Index" & Chr(39) & _
                                             "(" & objAction.ElemSrcIndex & ") -> There are " & objElemCandidates.Count & " Candidates", 2)
            End If
        End If

        For i = 1 To objElemCandidates.Count

            ' All exact matches are kept, not just the first, so the result can hold more than one
            ' elem. This happens when candidates come from different documents, whose source
            ' indexes are counted separately.
            objElem = GetSearchCandidate_Elem(objElemCandidates(i))

            'Include the current BROWSER's COLLECTION index / variable 'mlngIndex_Table_Current'
            '----------------------------------------------
            If objAction.ElemSrcIndex = objElem.sourceIndex Then

                objResultingCandidateElems.AddElemCandidate(objElemCandidates(i).ParentBrowserKey, objElemCandidates(i).HTMLDocKey, objElemCandidates(i).ElemSourceIndex)
                ' ItemByExtCollectionIndex(i) pairs the new result with candidate i's match
                ' object, and Count gives the slot just added.
                objResultingCandidateElems_MatchObjs.InsertMatchObject(objElemCandidates_MatchObjs.ItemByExtCollectionIndex(i), objResultingCandidateElems.Count)

                'Trace
                '------
                If Not (mobjDiagnostics Is Nothing) Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("*", 2, 100)
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Found Elem with EXACT MATCH for SOURCE INDEX", 3, 0)
                        mobjDiagnostics.AddTraceDivider("*", 2, 100)
                    End If
                End If

            End If

        Next i


ProcExit:

        ' Errors during cleanup are ignored, so the exit trace is still written.
        On Error Resume Next

        'Diagnostic Clean up
        '-------------------
        objElem = Nothing

        If Not (mobjDiagnostics Is Nothing) Then

            'Trace Exit Method
            '-----------------
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 2)
            End If

        End If

        'CodeBlock End   <*****

        Exit Sub

' The error is logged and the loop continues with the next statement, so one unreadable candidate
' does not discard the matches already found.
ProcError:

        intErrNum = Err.Number
        strErrDescription = Err.Description

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, _
                                                intErrNum, _
                                                strErrDescription)
            End If
        End If

        'CodeBlock End   <*****

        Resume Next

    End Sub

#End Region

#Region "Refine Table Search Funct"

    '******************************************************************************************************
    '*  RefineTableSearch
    '*
    '*  Purpose:    REFINE an input list of TABLE Candidates, by matching the FOLLOWING info as specified within the Action object
    '*                  a) Column Headers
    '*                  b) Table's Source Index
    '*              ONLY if absolutely necessary!
    '*
    '*  IMPORTANT:  When called by this FUNCTION, 'RefineTableSearch_ByHeaderCaptions' refines the list of Table candidates
    '*              by matching the COLUMN CAPTION list in the BROWSER Col object with the COLUMN CAPTIONS specified in the ACTION object
    '*              -> this is done form EACH TABLE object based on the COLUMN COUNT specified by the ACTION object;
    '*              ie. the list of COLUMN CAPTIONS are matched based on the ARRAY movement from LEFT TO RIGHT of the NO. of COLUMNS specified in the Action obkect
    '*
    '*              This INDEXED-BASED method is approriate, since the ACTION object ONLY EXPECTS a specific number of COLUMN captions to be shown for the particular number of cols to be matched
    '*              even through there may be MULTIPLE (MORE) COLUMNS
    '*
    '******************************************************************************************************

    Private Function RefineTableSearch(ByRef objTableCandidates As CSearchCandidates, _
                                        ByRef objTableCandidates_MatchObjs As CMatchCollection, _
                                        ByRef objAction As CAction, _
                                        ByRef objTargetTable_MatchObj As CMatchObject) As CHTMLTable

        ' Returns a table only when exactly one candidate survives the path chosen by the action's
        ' version. Ties and empty results return Nothing and leave objTargetTable_MatchObj
        ' unchanged.
        Dim objRefinedCandidateTables As CSearchCandidates = Nothing
        Dim objRefinedCandidateTables_MatchObjs As CMatchCollection = Nothing

        Dim objRefinedCandidateTables_2nd As CSearchCandidates = Nothing
        Dim objRefinedCandidateTables_2nd_MatchObjs As CMatchCollection = Nothing

        'CodeBlock Start *****>

        On Error GoTo ProcError

        ' Nothing stays the result on every path that does not narrow the list to one table,
        ' including errors that Resume Next past the assignments.
        RefineTableSearch = Nothing

        'Trace Funct Call
        '----------------
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        'CodeBlock End   <*****

        Dim intErrNum As Integer
        Dim strErrDescription As String

        ' objTargetTable_MatchObj must already exist, because a match is returned by Copy into it
        ' rather than by replacing the reference.
        If (objTableCandidates Is Nothing) Or _
            (objTableCandidates_MatchObjs Is Nothing) Or _
            (objAction Is Nothing) Or _
            (objTargetTable_MatchObj Is Nothing) Then

            GoTo ProcExit

        End If

        'Attempt to match the Target's LEFT TOP OFFSET -> if OFFSET is > 0!
        'ie Only check the OFFSET of the Target Table, if it is NOT the 1st table in the Doc!
        '-----------------------------------------------------------------------------------
        If objAction.CompareVersion(genmActionVersion.Version_4, 3, 0, 4, False) Then

            'Trace
            '------
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Action was created in v3.0.4 or LATER")
                End If
            End If

            ' This path filters into separate working collections, so the caller's
            ' objTableCandidates is left as passed in. The column-count and caption paths below
            ' trim the caller's collection in place.
            objRefinedCandidateTables = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.TableCandidates)
            objRefinedCandidateTables_MatchObjs = New CMatchCollection
            objRefinedCandidateTables_MatchObjs.Diagnostics = mobjDiagnostics

            '-------------------------------------------------------------------------------------------------------------
            RefineTableSearchByLeftTopOffset(objTableCandidates, _
                                        objTableCandidates_MatchObjs, _
                                        objRefinedCandidateTables, _
                                        objRefinedCandidateTables_MatchObjs, _
                                        objAction)
            '-------------------------------------------------------------------------------------------------------------

            'If ONLY 1 Table matched the OFFSET then ASSUMME this is the best matching Table!
            '--------------------------------------------------------------------------------
            If objRefinedCandidateTables.Count = 1 Then

                'Trace
                '------
                If Not (mobjDiagnostics Is Nothing) Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found ONE Table MATCHING -> Target Table's Left Top Offset (L=" & objAction.ParentTables(1).OffsetLeft & ",T=" & objAction.ParentTables(1).OffsetTop & ") -> Exit Funct")
                    End If
                End If

                'Set the RETURNED matched Table object
                '-------------------------------------
                RefineTableSearch = GetSearchCandidate_Table(objRefinedCandidateTables.Item(1))

                'Also, return the MATCH OBJECT
                '-----------------------------
                objTargetTable_MatchObj.Copy(objRefinedCandidateTables_MatchObjs.ItemByExtCollectionIndex(1))

            ElseIf objRefinedCandidateTables.Count = 0 Then

                'Trace
                '------
                If Not (mobjDiagnostics Is Nothing) Then
                    If mobjDiagnostics.IsTraceOn Then
                        ' No fallback follows. When no table matches the offset, column count and
                        ' captions are not tried and the function returns Nothing.
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found NO Table Matching -> Target Table's Left Top Offset (L=" & objAction.ParentTables(1).OffsetLeft & ",T=" & objAction.ParentTables(1).OffsetTop & ") -> Exit Funct")
                    End If
                End If


            ElseIf objRefinedCandidateTables.Count > 1 Then

                'Several tables match the Target OFFSET -> lets test for their Source Indexs
                '---------------------------------------------------------------------------
                objRefinedCandidateTables_2nd = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.TableCandidates)
                ' The second-stage collections exist only when several tables share the offset.
                ' Otherwise they stay Nothing, which the cleanup checks for.
                objRefinedCandidateTables_2nd_MatchObjs = New CMatchCollection
                objRefinedCandidateTables_2nd_MatchObjs.Diagnostics = mobjDiagnostics

                'Trace
                '------
                If Not (mobjDiagnostics Is Nothing) Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                     "Found MULTIPLE Tables (" & objRefinedCandidateTables.Count & ") Matching -> Target Table's Left Top Offset (L=" & objAction.ParentTables(1).OffsetLeft & ",T=" & objAction.ParentTables(1).OffsetTop & ") -> Trim List by Table Source Index")
                    End If
                End If

                '-------------------------------------------------------------------------
                RefineTableSearchBySourceIndex(objRefinedCandidateTables, _
                                                objRefinedCandidateTables_MatchObjs, _
                                                objRefinedCandidateTables_2nd, _
                                                objRefinedCandidateTables_2nd_MatchObjs, _
                                                objAction)
                '-------------------------------------------------------------------------

                'If ONLY 1 Table matched the OFFSET then ASSUMME this is the best matching Table!
                '--------------------------------------------------------------------------------
                If objRefinedCandidateTables_2nd.Count = 1 Then

                    'Trace
                    '------
                    If Not (mobjDiagnostics Is Nothing) Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found ONE Table MATCHING -> Target Table's Source Index ('" & objAction.ParentTables(1).SrcIndex & "') -> Exit Funct")
                        End If
                    End If

                    'Set the RETURNED matched Table object
                    '-------------------------------------
                    RefineTableSearch = GetSearchCandidate_Table(objRefinedCandidateTables_2nd.Item(1))

                    'Also, return the MATCH OBJECT
                    '-----------------------------
                    objTargetTable_MatchObj.Copy(objRefinedCandidateTables_2nd_MatchObjs.ItemByExtCollectionIndex(1))

                ElseIf objRefinedCandidateTables_2nd.Count > 1 Then

                    'Trace
                    '------
                    If Not (mobjDiagnostics Is Nothing) Then
                        If mobjDiagnostics.IsTraceOn Then
                            ' Source index is the last tie-break on this path. If it leaves more
                            ' than one table, no choice is made and Nothing is returned.
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                         "Found MULTIPLE Tables (" & objRefinedCandidateTables_2nd.Count & ") Matching -> Target Table's Source Index ('" & objAction.ParentTables(1).SrcIndex & "') -> Failed to Trim list to One Table -> Exit Funct")
                        End If
                    End If

                ElseIf objRefinedCandidateTables_2nd.Count = 0 Then

                    'Trace
                    '------
                    If Not (mobjDiagnostics Is Nothing) Then
                        If mobjDiagnostics.IsTraceOn Then
                            ' None of the offset matches has the expected source index. Nothing is
                            ' returned, and the tables that matched the offset alone are not used
                            ' as a fallback.
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found NO Table Matching -> Target Table's Source Index ('" & objAction.ParentTables(1).SrcIndex & "') -> Exit Funct")
                        End If
                    End If

                End If

            End If

        ElseIf objAction.CompareVersion(genmActionVersion.Version_3, 1, 0, 5, False) Then

            'Trace
            '------
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                 "Action was created in v1.0.5 or LATER -> " & _
                                                 "Trim candidate list by matching Target Table's TOTAL NUMBER of COLUMNS -> Exit Funct")
                End If
            End If

            'Attemmpt to match the Target's TOTAL NUMBER OF COLUMNS, if available
            '--------------------------------------------------------------------
            RefineTableSearchByColCount(objTableCandidates, objTableCandidates_MatchObjs, objAction)

            'If ONLY 1 Table matched the COLUMN COUNT then ASSUMME this is the best matching Table!
            '--------------------------------------------------------------------------------------
            If objTableCandidates.Count = 1 Then

                'Trace
                '------
                If Not (mobjDiagnostics Is Nothing) Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found ONE Table MATCHING -> Target Table's TOTAL NUMBER of COLUMNS ('" & objAction.ParentTables(1).TotalColCount & "') -> Exit Funct")
                    End If
                End If

                'Set the RETURNED matched Table object
                '-------------------------------------
                RefineTableSearch = GetSearchCandidate_Table(objTableCandidates.Item(1))

                'Also, return the MATCH OBJECT
                '-----------------------------
                objTargetTable_MatchObj.Copy(objTableCandidates_MatchObjs.ItemByExtCollectionIndex(1))

            ElseIf objTableCandidates.Count = 0 Then

                'Trace
                '------
                If Not (mobjDiagnostics Is Nothing) Then
                    If mobjDiagnostics.IsTraceOn Then
                        ' A column-count miss ends the search. Captions are tried only to break
                        ' ties, never to recover from zero matches.
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found NO Table Matching -> Target Table's TOTAL NUMBER of COLUMNS ('" & objAction.ParentTables(1).TotalColCount & "') -> Exit Funct")
                    End If
                End If

            ElseIf objTableCandidates.Count > 1 Then

                'Trace
                '------
                If Not (mobjDiagnostics Is Nothing) Then
                    If mobjDiagnostics.IsTraceOn Then
                        ' Header captions are matched against the collection already trimmed by
                        ' column count, so a table must pass both tests.
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found MULTIPLE Tables (" & objTableCandidates.Count & ") Matching -> Target Table's TOTAL NUMBER of COLUMNS ('" & objAction.ParentTables(1).TotalColCount & "') -> Refine search by Matching Target Table's HEADER COLUMN CAPTIONS")
                    End If
                End If

                'Attempt to match 1st to LAST COLUMN captions IN THE LIST EXPECTED IN THE AACTION object
                '---------------------------------------------------------------------------------------
                RefineTableSearchByHeaderCaptions(objTableCandidates, objTableCandidates_MatchObjs, objAction)

                'NB. The TARGET TABLE HEADER COLUMN CAPTION list is REDUCED by the ActionObj.ParentTable.TotalColCount value!

                'If ONLY 1 Table matched the COLUMN CAPTIONS then ASSUMME this is the best matching Table!
                '------------------------------------------------------------------------------------------
                If objTableCandidates.Count = 1 Then

                    'Trace
                    '------
                    If Not (mobjDiagnostics Is Nothing) Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found ONE Table MATCHING -> Target Table's HEADER CAPTIONS ('" & objAction.ParentTables(1).ColCaptions & "') -> Exit Funct")
                        End If
                    End If

                    'Set the RETURNED matched Table object
                    '-------------------------------------
                    RefineTableSearch = GetSearchCandidate_Table(objTableCandidates.Item(1))

                    'Also, return the MATCH OBJECT
                    '-----------------------------
                    objTargetTable_MatchObj.Copy(objTableCandidates_MatchObjs.ItemByExtCollectionIndex(1))

                ElseIf objTableCandidates.Count = 0 Then

                    'Trace
                    '------
                    If Not (mobjDiagnostics Is Nothing) Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found NO Tables Matching -> Target Table's HEADER COLUMN CAPTIONS ('" & objAction.ParentTables(1).ColCaptions & "') -> Exit Funct")
                        End If
                    End If

                ElseIf objTableCandidates.Count > 1 Then

                    'Trace
                    '------
                    If Not (mobjDiagnostics Is Nothing) Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found MULTIPLE Tables (" & objTableCandidates.Count & ") Matching -> Target Table's HEADER COLUMN CAPTIONS ('" & objAction.ParentTables(1).ColCaptions & "') -> FAILED to Trim list down to 1 Table -> Exit Funct")
                        End If
                    End If

                End If

            End If

        Else
            'Action created in v1.0.5 or earlier

            'Trace
            '------
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn Then
                    ' This oldest path matches on captions alone, with no column-count step before
                    ' it.
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Action was created in v1.0.5 or earlier > Trim candidate list by Matching the Target Table's HEADER COLUMN CAPTIONS")
                End If
            End If

            'Attempt to match 1st to LAST COLUMN captions IN THE LIST EXPECTED IN THE AACTION object
            '---------------------------------------------------------------------------------------
            RefineTableSearchByHeaderCaptions(objTableCandidates, objTableCandidates_MatchObjs, objAction)

            'NB. The TARGET TABLE HEADER COLUMN CAPTION list is REDUCED by the ActionObj.ParentTable.TotalColCount value!

            'If ONLY 1 Table matched the COLUMN CAPTIONS then ASSUMME this is the best matching Table!
            '------------------------------------------------------------------------------------------
            If objTableCandidates.Count = 1 Then

                'Trace
                '------
                If Not (mobjDiagnostics Is Nothing) Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found ONE Table MATCHING -> Target Table's Header Captions ('" & objAction.ParentTables(1).ColCaptions & "') -> Exit Funct")
                    End If
                End If

                'Set the RETURNED matched Table object
                '-------------------------------------
                RefineTableSearch = GetSearchCandidate_Table(objTableCandidates.Item(1))

                'Also, return the MATCH OBJECT
                '-----------------------------
                objTargetTable_MatchObj.Copy(objTableCandidates_MatchObjs.ItemByExtCollectionIndex(1))

            ElseIf objTableCandidates.Count = 0 Then

                'Trace
                '------
                If Not (mobjDiagnostics Is Nothing) Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found NO Tables Matching -> Target Table's Header Captions ('" & objAction.ParentTables(1).ColCaptions & "') -> Exit Funct")
                    End If
                End If

            Else

                'Trace
                '------
                If Not (mobjDiagnostics Is Nothing) Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found MULTIPLE Tables (" & objTableCandidates.Count & ") Matching -> Target Table's Header Captions ('" & objAction.ParentTables(1).ColCaptions & "') -> FAILED to Trim list down to 1 Table -> Exit Funct")
                    End If
                End If

            End If

        End If

' Only the working collections built here are disposed. The returned table was fetched from them
' before this point.
ProcExit:

        On Error Resume Next

        'Diagnostic Clean up
        '-------------------
        If Not (objRefinedCandidateTables Is Nothing) Then

            objRefinedCandidateTables.Dispose()
            objRefinedCandidateTables = Nothing

        End If

        If Not (objRefinedCandidateTables_MatchObjs Is Nothing) Then

            objRefinedCandidateTables_MatchObjs.Dispose()
            objRefinedCandidateTables_MatchObjs = Nothing

        End If

        If Not (objRefinedCandidateTables_2nd Is Nothing) Then

            objRefinedCandidateTables_2nd.Dispose()
            objRefinedCandidateTables_2nd = Nothing

        End If

        If Not (objRefinedCandidateTables_2nd_MatchObjs Is Nothing) Then

            objRefinedCandidateTables_2nd_MatchObjs.Dispose()
            objRefinedCandidateTables_2nd_MatchObjs = Nothing

        End If

        If Not (mobjDiagnostics Is Nothing) Then

            'Trace Exit Method
            '-----------------
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If

        End If

        'CodeBlock End   <*****

        Exit Function

' Same handling as the other methods: the error is logged and execution resumes at the next
' statement, so one failing step does not stop the remaining branches.
ProcError:

        intErrNum = Err.Number
        strErrDescription = Err.Description

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, _
                                                intErrNum, _
                                                strErrDescription)
            End If
        End If

        'CodeBlock End   <*****

        Resume Next

    End Function

#End Region

#Region "Refine Table Search Sub Funct"

#Region "Refine by Target Table's Header Columns"

    '******************************************************************************************************
    '*  RefineTableSearchByColCount
    '*
    '*  Purpose:    Match COLUMN COUNT in a BROWSER Col object with the TOTAL NUMBER OF COLUMNS specified in the ACTION object for the currenr EXPEXTED PARENT TABLE
    '*
    '******************************************************************************************************

    Private Sub RefineTableSearchByColCount(ByRef objTableCandidates As CSearchCandidates, _
                                            ByRef objTableCandidates_MatchObjs As CMatchCollection, _
                                            ByRef objAction As CAction)

        ' Filters objTableCandidates and its match collection in place. RefineTableSearch reads
        ' objTableCandidates.Count right after calling this, so the surviving tables must end up
        ' in the passed-in collections.
        Dim objTargetCandidate_MatchedCols As CSearchCandidates = Nothing
        Dim objTargetCandidate_MatchedCols_MatchObjs As CMatchCollection = Nothing
        Dim objTable As CHTMLTable = Nothing

        'CodeBlock Start *****>

        On Error GoTo ProcError

        'Trace Funct Call
        '----------------
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        'CodeBlock End   <*****

        Dim intErrNum As Integer
        Dim strErrDescription As String

        Dim i As Integer

        ' Any missing argument leaves the input collections untouched.
        If (objTableCandidates Is Nothing) Or _
            (objTableCandidates_MatchObjs Is Nothing) Or _
            (objAction Is Nothing) Then

            GoTo ProcExit

        End If

        'Trace
        '------
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                             "Match TOTAL NUMBER OF COLUMNS in the Target Table > " & objAction.ParentTables(1).TotalColCount)
            End If
        End If

        ' Matches are gathered in these temporary collections first and copied back over the input
        ' at the end, so the input is not modified while it is being iterated.
        objTargetCandidate_MatchedCols = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.TableCandidates)
        objTargetCandidate_MatchedCols_MatchObjs = New CMatchCollection
        objTargetCandidate_MatchedCols_MatchObjs.Diagnostics = mobjDiagnostics

        'Determine if a Match can be found for the TOTAL NUMBER of COLUMNS for any given Candidate Table
        '------------------------------------------------------------------------------------------------
        For i = 1 To objTableCandidates.Count

            objTable = GetSearchCandidate_Table(objTableCandidates(i))

            ' When IgnoreColCount is set every table passes, so the list comes back with the same
            ' tables, only re-indexed, and the column count has no effect.
            With objAction
                'If the required Total No. Cols can be found (or if the Col Count is NOT an expectation of the Search)
                'then add the Table as a MATCHING Table Candidate!
                '-------------------------------------------------
                If (objTable.GetTotalColumns(0) = .ParentTables(1).TotalColCount Or .ParentTables(1).IgnoreColCount) Then

                    objTargetCandidate_MatchedCols.AddTableCandidate(objTable.ParentBrowserKey, objTable.ParentDocKey, objTable.Key)
                    ' The match object tied to candidate i is carried over, so each kept table
                    ' keeps its original match data after re-indexing.
                    objTargetCandidate_MatchedCols_MatchObjs.InsertMatchObject(objTableCandidates_MatchObjs.ItemByExtCollectionIndex(i), objTargetCandidate_MatchedCols.Count)

                    'Trace
                    '------
                    If Not (mobjDiagnostics Is Nothing) Then
                        If mobjDiagnostics.IsTraceOn Then
                            ' The test is repeated here only for tracing. A table whose count
                            ' matches exactly is reported as a column match even when
                            ' IgnoreColCount is also set.
                            If (objTable.GetTotalColumns(0) = .ParentTables(1).TotalColCount) Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                             "** --->> The Table (SourceIndex=" & DirectCast(objTable.Table, IHTMLElement).sourceIndex & ") MATCHES the REQUIRED Number of Columns (" & _
                                                             .ParentTables(1).TotalColCount & ") -> ADD it to the Collection of MATCHING Table Candidates!", 1)
                            ElseIf .ParentTables(1).IgnoreColCount Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                             "** --->> IGNORE COLUMN COUNT -> Table (SourceIndex=" & DirectCast(objTable.Table, IHTMLElement).sourceIndex & ") has " & objTable.GetTotalColumns(0) & " Columns -> ADD it to the Collection of MATCHING Table Candidates!", 1)

                            End If
                        End If
                    End If

                End If

            End With

        Next i

        'REINDEX and INSERT Matching TABLES but capture their CORRESPONDING MATCH OBJECTS
        '--------------------------------------------------------------------------------
        CopyMatchCollection_HTMLTables(objTargetCandidate_MatchedCols, objTargetCandidate_MatchedCols_MatchObjs, objTableCandidates, objTableCandidates_MatchObjs, True)

ProcExit:

        On Error Resume Next

        'Diagnostic Clean up
        '-------------------
        objTable = Nothing

        If Not (objTargetCandidate_MatchedCols Is Nothing) Then

            objTargetCandidate_MatchedCols.Dispose()
            objTargetCandidate_MatchedCols = Nothing

        End If

        If Not (objTargetCandidate_MatchedCols_MatchObjs Is Nothing) Then

            objTargetCandidate_MatchedCols_MatchObjs.Dispose()
            objTargetCandidate_MatchedCols_MatchObjs = Nothing

        End If

        If Not (mobjDiagnostics Is Nothing) Then

            'Trace Exit Method
            '-----------------
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If

        End If

        'CodeBlock End   <*****

        Exit Sub

' An error is logged and skipped. If it happens before the copy-back, the copy still runs with
' whatever matches were gathered so far.
ProcError:

        intErrNum = Err.Number
        strErrDescription = Err.Description

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, _
                                                intErrNum, _
                                                strErrDescription)
            End If
        End If

        'CodeBlock End   <*****

        Resume Next

    End Sub

#End Region

#End Region

End Class
