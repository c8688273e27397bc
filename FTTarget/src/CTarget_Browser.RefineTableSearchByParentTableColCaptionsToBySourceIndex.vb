' Narrows a list of table search candidates to those whose surroundings match what the action
' recorded for the target table. The tests are: the parent table at a given level has matching
' column captions or column count, there is no parent table at that level, or a source index
' matches. Each filter walks the input candidates in order, then clears and refills a result
' candidate collection and a parallel match-object collection. RefineTableSearchByParentTables
' applies the per-level parent check one level at a time over temporary copies, passing each
' level's survivors to the next.
Option Strict Off
Option Explicit On

Partial Public Class CTarget_Browser
	
    '-------------------------------------------
    'REFINE TABLE SEARCH by COLUMN CAPTIONS
    'after performing GPS Table Search for Target Table Element, get Table Candidates that have COLUMN CAPTIONS 
    'in same POSITIONS as Target Table Element -> ensure Parent Element Hierarchy of the HTML Table matches Target Table Element
    '-------------------------------------------
    Private Sub RefineTableSearchByParentTable_ColCaptions(ByRef objTableCandidates As FTBrowser.CSearchCandidates, ByRef objTableCandidates_MatchObjs As JalriRel.CMatchCollection, _
                                                 ByRef objResultingCandidateTables As FTBrowser.CSearchCandidates, ByRef objResultingCandidateTables_MatchObjs As JalriRel.CMatchCollection, _
                                                 ByRef objAction As FTScriptProject.CAction, ByVal intParentLev As Integer)
        ' Parent table found for the current candidate; it is overwritten on each pass of the loop
        ' and released in ExitHandler.
        Dim objTargetParentTable As FTScriptProject.CHTMLTable = Nothing
        Dim objCandidateTable As FTScriptProject.CHTMLTable = Nothing
        
        ' Any run-time error jumps to ErrHandler, which traces it and resumes at the statement
        ' after the one that failed, so the loop keeps going instead of the method ending.
        On Error GoTo ErrHandler
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 1)
        End If
        
        ' If any collection or the action is Nothing, the method exits before clearing anything,
        ' so the result collections keep whatever they held before the call.
        If objAction Is Nothing Or objTableCandidates Is Nothing Or objTableCandidates_MatchObjs Is Nothing Or objResultingCandidateTables Is Nothing Or objResultingCandidateTables_MatchObjs Is Nothing Then
            GoTo ExitHandler
        End If

        ' Both outputs are cleared together so that positions in the result candidates and in the
        ' result match objects start out aligned at 1.
        objResultingCandidateTables.ClearCollection(True)
        objResultingCandidateTables_MatchObjs.ClearCollection(True)

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Search through Candidate Tables to find Parent Tables with same COLUMN CAPTIONS.  There are " & objTableCandidates.Count & " candidates.", 2)
        End If

        For intPos As Integer = 1 To objTableCandidates.Count
            ' Candidates are 1-based; each one is resolved to its HTML table wrapper, whose Table
            ' element is the start of the parent walk and supplies the sourceIndex shown in
            ' traces.
            objCandidateTable = GetSearchCandidate_Table(objTableCandidates(intPos))
            ' The level counts outward from the candidate table, so intParentLev 1 is the nearest
            ' enclosing table.
            objTargetParentTable = GetTableAtParentLevel(objCandidateTable.Table, intParentLev) 'gets the parent table objTIE is in at 'intParentLev' level
            ' Nothing here means the candidate has no parent table at intParentLev, so it is
            ' rejected; otherwise TableCaptionMatches checks that parent's captions against what
            ' the action stores for the same level.
            If Not objTargetParentTable Is Nothing Then
                'get parent table's header row to see if it matches column captions of parent table (stored with action object)
                If TableCaptionMatches(objTargetParentTable, objAction, intParentLev) Then
                    ' The candidate is added to the results by its browser, document and own keys;
                    ' the input collection is not modified.
                    objResultingCandidateTables.AddTableCandidate(objCandidateTable.ParentBrowserKey, objCandidateTable.ParentDocKey, objCandidateTable.Key)
                    ' After the add, Count equals the new candidate's position, so the match
                    ' object from input position intPos lands at the same position; e.g. keeping
                    ' inputs 2 and 4 puts their match objects at result positions 1 and 2.
                    objResultingCandidateTables_MatchObjs.InsertMatchObject(objTableCandidates_MatchObjs.ItemByExtCollectionIndex(intPos), objResultingCandidateTables.Count)
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "*** -> Parent Table Element (SourceIndex=" & objTargetParentTable.Table.sourceIndex & ") MATCHES the COLUMN CAPTIONS for Parent Table Level " & intParentLev & " -> ADD Candidate Table (SourceIndex=" & objCandidateTable.Table.sourceIndex & ") to the collection!", 3)
                    End If
                Else
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Parent Table Element (SourceIndex=" & objTargetParentTable.Table.sourceIndex & ") does NOT match the COLUMN CAPTIONS for Parent Table Level " & intParentLev, 2)
                    End If
                End If
            Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Candidate Table (SourceIndex=" & objCandidateTable.Table.sourceIndex & ") does NOT have a Parent Table at Parent Table Level " & intParentLev, 2)
                End If
            End If
        Next intPos
 
ExitHandler: 
        ' Cleanup runs on both the normal and the early-exit path, and further errors are ignored
        ' here so a failing trace call cannot send control back into ErrHandler.
        On Error Resume Next
        objCandidateTable = Nothing
        objTargetParentTable = Nothing
        
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 1)
        End If
        
        Exit Sub
        
ErrHandler: 
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        End If
        
        ' Resume Next continues with the statement after the one that raised the error, which is
        ' why the remaining candidates and the cleanup still run after a failure.
        Resume Next
    End Sub


    '-------------------------------------------
    'REFINE TABLE SEARCH by COLUMN COUNT
    'after performing GPS Table Search for Target Table Element, get Table Candidates that have COLUMN COUNT 
    'matching column count of parent tables
    '-------------------------------------------
    Private Sub RefineTableSearchByParentTable_ColCount(ByRef objTableCandidates As FTBrowser.CSearchCandidates, ByRef objTableCandidates_MatchObjs As JalriRel.CMatchCollection, _
                                                 ByRef objResultingCandidateTables As FTBrowser.CSearchCandidates, ByRef objResultingCandidateTables_MatchObjs As JalriRel.CMatchCollection, _
                                                 ByRef objAction As FTScriptProject.CAction, ByVal intParentLev As Integer)
        ' Parent table of the current candidate at intParentLev; it is reset in ExitHandler.
        Dim objTargetParentTable As FTScriptProject.CHTMLTable = Nothing
        Dim objCandidateTable As FTScriptProject.CHTMLTable = Nothing
        
        On Error GoTo ErrHandler
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 1)
        End If
        
        ' Same guard as the caption filter: a missing argument leaves the results untouched.
        If objAction Is Nothing Or objTableCandidates Is Nothing Or objTableCandidates_MatchObjs Is Nothing Or objResultingCandidateTables Is Nothing Or objResultingCandidateTables_MatchObjs Is Nothing Then
            GoTo ExitHandler
        End If

        objResultingCandidateTables.ClearCollection(True)
        objResultingCandidateTables_MatchObjs.ClearCollection(True)

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Search through Candidate Tables to find Parent Tables with same COLUMN COUNT.  There are " & objTableCandidates.Count & " candidates.", 1)
        End If

        For intPos As Integer = 1 To objTableCandidates.Count
            objCandidateTable = GetSearchCandidate_Table(objTableCandidates(intPos))
            ' A Nothing result means the candidate has no parent table at this level, so it is
            ' rejected in the Else branch below.
            objTargetParentTable = GetTableAtParentLevel(objCandidateTable.Table, intParentLev) 'gets the parent table objTIE is in at 'intParentLev' level
            If Not objTargetParentTable Is Nothing Then
                ' The candidate is accepted when its parent's column total equals the
                ' TotalColCount recorded for this level, or whenever IgnoreColCount is set for
                ' that level. E.g. with 5 recorded columns, a parent with 5 passes, and one with 4
                ' passes only if IgnoreColCount is True. Or evaluates both sides, so
                ' GetTotalColumns runs even when the count is ignored.
                If objTargetParentTable.GetTotalColumns() = objAction.ParentTables(intParentLev).TotalColCount Or objAction.ParentTables(intParentLev).IgnoreColCount Then
                    objResultingCandidateTables.AddTableCandidate(objCandidateTable.ParentBrowserKey, objCandidateTable.ParentDocKey, objCandidateTable.Key)
                    ' As in the other filters, Count after the add is the position where the match
                    ' object is inserted, keeping both result collections parallel.
                    objResultingCandidateTables_MatchObjs.InsertMatchObject(objTableCandidates_MatchObjs.ItemByExtCollectionIndex(intPos), objResultingCandidateTables.Count)
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            ' The trace repeats the count test to report which rule let the
                            ' candidate in; when both hold, the exact count match is the one
                            ' reported.
                            If objTargetParentTable.GetTotalColumns = objAction.ParentTables(intParentLev).TotalColCount Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "*** -> Candidate Table (SourceIndex=" & objCandidateTable.Table.sourceIndex & ") -> Parent Table Element (SourceIndex=" & objTargetParentTable.Table.sourceIndex & ") MATCHES the COLUMN COUNT (" & objAction.ParentTables(intParentLev).TotalColCount & ") for Parent Table Level " & intParentLev & " -> ADD Candidate Table (SourceIndex=" & objCandidateTable.Table.sourceIndex & ") to the collection!", 2)
                            ElseIf objAction.ParentTables(intParentLev).IgnoreColCount Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "*** -> IGNORE COLUMN COUNT -> Candidate Table (SourceIndex=" & objCandidateTable.Table.sourceIndex & ") -> Parent Table Element (SourceIndex=" & objTargetParentTable.Table.sourceIndex & ") -> Table Col Count=" & objTargetParentTable.GetTotalColumns & " for Parent Table Level " & intParentLev & " -> ADD Candidate Table (SourceIndex=" & objCandidateTable.Table.sourceIndex & ") to the collection!", 2)
                            End If
                        End If
                    End If
                Else
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Candidate Table (SourceIndex=" & objCandidateTable.Table.sourceIndex & ") -> Parent Table Element (SourceIndex=" & objTargetParentTable.Table.sourceIndex & "; ColumnCount=" & objTargetParentTable.GetTotalColumns & ") does NOT match the COLUMN COUNT (" & objAction.ParentTables(intParentLev).TotalColCount & ") for Parent Table Level " & intParentLev, 1)
                    End If
                End If
            Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Candidate Table (SourceIndex=" & objCandidateTable.Table.sourceIndex & ") does NOT have a Parent Table at Parent Table Level " & intParentLev, 1)
                End If
            End If
        Next intPos
 
ExitHandler: 
        On Error Resume Next
        objCandidateTable = Nothing
        objTargetParentTable = Nothing
        
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 1)
        End If
        
        Exit Sub
        
ErrHandler: 
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        End If
        
        Resume Next
    End Sub


    '---------------------------------------
    'REFINE TABLE SEARCH by PARENT TABLE
    '   after performing GPS Table Search for Target Table Element, get Table Candidates that have NO PARENT TABLE at the Parent Table Level
    '   this is called if the Target Table Element has NO Parent Table at a Parent Level (Parent Table Dimension), but ONE or more Table Candidates do
    '---------------------------------------
    Private Sub RefineTableSearchByParentTable_NoParentTable(ByRef objTableCandidates As FTBrowser.CSearchCandidates, ByRef objTableCandidates_MatchObjs As JalriRel.CMatchCollection, _
                                                             ByRef objResultingCandidateTables As FTBrowser.CSearchCandidates, ByRef objResultingCandidateTables_MatchObjs As JalriRel.CMatchCollection, _
                                                             ByRef objAction As FTScriptProject.CAction, ByVal intParentLev As Integer)
        ' Current candidate's table wrapper; its own Table element is the start of the parent
        ' lookup.
        Dim objCandidateTable As FTScriptProject.CHTMLTable = Nothing
        Dim objParentTable As FTScriptProject.CHTMLTable = Nothing
        
        On Error GoTo ErrHandler
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 1)
        End If
        
        ' A missing argument exits before the results are cleared, leaving them as they were.
        If objAction Is Nothing Or objTableCandidates Is Nothing Or objTableCandidates_MatchObjs Is Nothing Or objResultingCandidateTables Is Nothing Or objResultingCandidateTables_MatchObjs Is Nothing Then
            GoTo ExitHandler
        End If

        objResultingCandidateTables.ClearCollection(True)
        objResultingCandidateTables_MatchObjs.ClearCollection(True)

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Search through Candidate Tables to find MATCHING Candidates that have NO Parent Tables at Parent Table Level " & intParentLev & " -> There are " & objTableCandidates.Count & " candidates.", 1)
        End If

        For intPos As Integer = 1 To objTableCandidates.Count
            objCandidateTable = GetSearchCandidate_Table(objTableCandidates(intPos))
            objParentTable = GetTableAtParentLevel(objCandidateTable.Table, intParentLev) 'gets the parent table objTIE is in at 'intParentLev' level
            ' This is the reverse of the other filters: a candidate is kept only when no parent
            ' table exists at intParentLev. That fits a target whose recorded parent hierarchy
            ' stops before this level.
            If objParentTable Is Nothing Then
                objResultingCandidateTables.AddTableCandidate(objCandidateTable.ParentBrowserKey, objCandidateTable.ParentDocKey, objCandidateTable.Key)
                ' The match object from input position intPos goes to the result position just
                ' filled, so both collections stay aligned.
                objResultingCandidateTables_MatchObjs.InsertMatchObject(objTableCandidates_MatchObjs.ItemByExtCollectionIndex(intPos), objResultingCandidateTables.Count)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "*** -> Candidate Table (SourceIndex=" & objCandidateTable.Table.sourceIndex & ") has NO Parent Table at Parent Table Level " & intParentLev & " -> It's a MATCH! -> ADD Candidate Table (SourceIndex=" & objCandidateTable.Table.sourceIndex & ") to the collection!", 2)
                End If
            Else
                If Not mobjDiagnostics Is Nothing Then
                    ' objParentTable is known to be set here, so its sourceIndex can be read for
                    ' the trace.
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Candidate Table (SourceIndex=" & objCandidateTable.Table.sourceIndex & ") HAS a Parent Table (SourceIndex=" & objParentTable.Table.sourceIndex & ") at Parent Table Level " & intParentLev & " -> does NOT match Target Table's Parentage", 1)
                End If
            End If
        Next intPos

ExitHandler: 
        On Error Resume Next
        ' Both references are released on every exit path, including the early guard exit.
        objParentTable = Nothing
        objCandidateTable = Nothing
        
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 1)
        End If
        
        Exit Sub
        
ErrHandler: 
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        End If
        
        Resume Next
    End Sub
	
	
    '-------------------------------------------
    'REFINE TABLE SEARCH by PARENT TABLE
    '   after performing GPS Table Search for Target Table Element, get Table Candidates that have same Parent Tables as the Target Table Element.
    '   this is called if the Table Search does not find a match!
    '-------------------------------------------
    Private Sub RefineTableSearchByParentTables(ByRef objTableCandidates As FTBrowser.CSearchCandidates, ByRef objTableCandidates_MatchObjs As JalriRel.CMatchCollection, _
                                                    ByRef objResultingCandidateTables As FTBrowser.CSearchCandidates, ByRef objResultingCandidateTables_MatchObjs As JalriRel.CMatchCollection, _
                                                    ByRef objAction As FTScriptProject.CAction, ByVal intStartAtParentLev As Integer)
        ' Parent level being filtered by the loop below.
        Dim intPTCnt As Integer
        ' Working copies of the candidates and their match objects. Each level filters these, and
        ' they are replaced by the survivors whenever a level leaves more than one.
        Dim objTempCandidateTables As FTBrowser.CSearchCandidates = Nothing
        Dim objTempCandidateTables_MatchObjs As JalriRel.CMatchCollection = Nothing
        
        On Error GoTo ErrHandler
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod())
        End If
        
        ' Besides missing collections, a start level below 1 also ends the method, since parent
        ' levels are counted from 1.
        If objAction Is Nothing Or objTableCandidates Is Nothing Or objTableCandidates_MatchObjs Is Nothing Or objResultingCandidateTables Is Nothing Or objResultingCandidateTables_MatchObjs Is Nothing Or intStartAtParentLev < 1 Then
            GoTo ExitHandler
        End If

        ' Results are cleared before any further exit, so the version check below and a level-1
        ' dead end both return empty results.
        objResultingCandidateTables.ClearCollection(True)
        objResultingCandidateTables_MatchObjs.ClearCollection(True)

        '3.4.3 - start copying candidate and match obj lists to Temp collections
        objTempCandidateTables = New FTBrowser.CSearchCandidates(mobjDiagnostics, GalvoTra.genmSearchCandidateType.enmTableSrchCol)
        objTempCandidateTables_MatchObjs = New JalriRel.CMatchCollection
        objTempCandidateTables_MatchObjs.Diagnostics = Me.mobjDiagnostics
        ' The inputs are copied into the temporary pair, so the caller's collections are never
        ' filtered in place and the temporaries can be overwritten level by level.
        Call CopyMatchCollection_HTMLTables(objTableCandidates, objTableCandidates_MatchObjs, objTempCandidateTables, objTempCandidateTables_MatchObjs, True)

        ' When the action's version comparison against 5, 4, 3 returns True, the parent check is
        ' skipped and the cleared results are returned empty.
        If objAction.CompareVersion(GalvoTra.genmActionVersion.enmScriptVersionID, 5, 4, 3, False) Then
            GoTo ExitHandler
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Search through Candidate Tables to find MATCHING PARENT TABLES.  There are " & objTableCandidates.Count & " Table Candidates.")
        End If

        ' If the action records fewer parent tables than the start level, the target has no parent
        ' at that level, so only candidates that also lack one there are kept.
        If objAction.ParentTables.Count < intStartAtParentLev Then
            Call RefineTableSearchByParentTable_NoParentTable(objTempCandidateTables, objTempCandidateTables_MatchObjs, objResultingCandidateTables, objResultingCandidateTables_MatchObjs, objAction, intStartAtParentLev)
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then Call DiagnosticDump_MatchingTables(objResultingCandidateTables, objResultingCandidateTables_MatchObjs, System.Reflection.MethodBase.GetCurrentMethod(), "ParentLevel(" & intPTCnt & ") -> FOUND " & objResultingCandidateTables.Count & " Candidate Tables that MATCH the Target Table's Parentage (in this case, those that have NO Parent Table at Parent Table Level " & intStartAtParentLev & ")!")
            End If
        Else
            'loop through parent table hierarchy for Target Table Element:
            ' at each parent table level, check Parent Table of Candidates as well
            For intPTCnt = intStartAtParentLev To objAction.ParentTables.Count
                ' Each level filters the current working set rather than the original input, so
                ' successive levels narrow the list step by step.
                Call RefineTableSearchByParentTable(objTempCandidateTables, objTempCandidateTables_MatchObjs, objResultingCandidateTables, objResultingCandidateTables_MatchObjs, objAction, intPTCnt)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then Call DiagnosticDump_MatchingTables(objResultingCandidateTables, objResultingCandidateTables_MatchObjs, System.Reflection.MethodBase.GetCurrentMethod(), "ParentLevel(" & intPTCnt & ") -> FOUND " & objResultingCandidateTables.Count & " Candidate Tables after call to RefineTableSearchByParentTable().")
                End If

                ' One survivor ends the search at once, even if deeper levels remain. Several
                ' survivors become the working set for the next level, so after the last level all
                ' of them stay in the results. No survivors leads to the fallback below.
                If objResultingCandidateTables.Count = 1 Then
                    'we only have ONE PARENT TABLE or NO PARENT TABLE to search for and currently, there is only ONE RESULTING CANDIDATE TABLE further filtered based on Parent Table
                    Exit For
                ElseIf objResultingCandidateTables.Count > 1 Then 'there are multiple Resulting Candidate Tables  - but there IS Parent Table to search for
                    'compare objTIETable.ParentTables (intPTCnt) -> to multiple resulting candidates ->
                    'if resulting candidate's Parent Table does match at this level, then keep the candidate table
                    Call CopyMatchCollection_HTMLTables(objResultingCandidateTables, objResultingCandidateTables_MatchObjs, objTempCandidateTables, objTempCandidateTables_MatchObjs, True)
                ElseIf objResultingCandidateTables.Count = 0 Then
                    ' With no survivors above level 1, the previous working set is restored as the
                    ' result, so a level that rejects everything does not undo earlier narrowing.
                    ' E.g. 4 inputs, level 1 keeps 3, level 2 keeps 0: the result is those 3. If
                    ' the loop began above level 1, this restores the full input copy; at level 1
                    ' the loop stops with empty results instead.
                    If intPTCnt > 1 Then
                        Call CopyMatchCollection_HTMLTables(objTempCandidateTables, objTempCandidateTables_MatchObjs, objResultingCandidateTables, objResultingCandidateTables_MatchObjs, True)
                        Exit For
                    Else
                        'at ParentLevel 1, if BOTH the TARGET TABLE ELEMENT, and this resulting candidate table do not have a parent table,
                        'then the Collection is ZERO -> the Target and Candidate Table match but their Parent Tables (which are missing on BOTH the TARGET and candidate tables = match!
                        Exit For
                    End If
                End If
            Next intPTCnt
        End If

ExitHandler: 
        On Error Resume Next
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then Call DiagnosticDump_MatchingTables(objResultingCandidateTables, objResultingCandidateTables_MatchObjs, System.Reflection.MethodBase.GetCurrentMethod(), "FOUND " & objResultingCandidateTables.Count & " Candidate Tables based on PARENT TABLES.")
        End If
        ' The temporaries are tested for Nothing because the first guard jumps here before they
        ' exist. They are disposed because they are created in this method and never returned to
        ' the caller.
        If Not objTempCandidateTables Is Nothing Then
            objTempCandidateTables.Dispose()
            objTempCandidateTables = Nothing
        End If
        If Not objTempCandidateTables_MatchObjs Is Nothing Then
            objTempCandidateTables_MatchObjs.Dispose()
            objTempCandidateTables_MatchObjs = Nothing
        End If
        
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod())
        End If
        
        Exit Sub
        
ErrHandler: 
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        End If
        
        ' Execution resumes at the statement after the failing one, so a failed level call still
        ' lets the loop examine its result count.
        Resume Next
    End Sub


    '-------------------------------------------
    'REFINE TABLE SEARCH by SOURCE INDEX
    'after performing GPS Table Search for Target Table Element, take only those Tables - if any that have the same source index
    'this will only be called if the GPS Table Search had to resort to guessing - and found NO PERFECT MATCH!
    '-------------------------------------------
    Private Sub RefineTableSearchBySourceIndex(ByRef objTableCandidates As FTBrowser.CSearchCandidates, ByRef objTableCandidates_MatchObjs As JalriRel.CMatchCollection, _
                                                    ByRef objResultingCandidateTables As FTBrowser.CSearchCandidates, ByRef objResultingCandidateTables_MatchObjs As JalriRel.CMatchCollection, _
                                                    ByRef objAction As FTScriptProject.CAction)
        ' Current candidate's table wrapper, released in ExitHandler.
        Dim objCandidateTable As FTScriptProject.CHTMLTable = Nothing
        
        On Error GoTo ErrHandler
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod())
        End If
        
        ' A missing argument exits before the results are cleared.
        If objAction Is Nothing Or objTableCandidates Is Nothing Or objTableCandidates_MatchObjs Is Nothing Or objResultingCandidateTables Is Nothing Or objResultingCandidateTables_MatchObjs Is Nothing Then
            GoTo ExitHandler
        End If

        objResultingCandidateTables.ClearCollection(True)
        objResultingCandidateTables_MatchObjs.ClearCollection(True)

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Search through Candidate Tables to find 'EXACT Source Index'. There are " & objTableCandidates.Count & " candidates.")
        End If

        ' Every candidate is tested, and several with the same source index are all kept, in input
        ' order.
        For intPos As Integer = 1 To objTableCandidates.Count
            objCandidateTable = GetSearchCandidate_Table(objTableCandidates(intPos))
            ' This compares the candidate table's own sourceIndex with the SrcIndex stored for
            ' parent level 1 of the action. AndAlso stops before ParentTables(1) is indexed when
            ' the action records no parent tables, and in that case nothing is kept.
            If objAction.ParentTables.Count >= 1 AndAlso objAction.ParentTables(1).SrcIndex = objCandidateTable.Table.sourceIndex Then
                objResultingCandidateTables.AddTableCandidate(objCandidateTable.ParentBrowserKey, objCandidateTable.ParentDocKey, objCandidateTable.Key)
                ' The match object from input position intPos goes to the result position just
                ' filled, keeping the two result collections parallel.
                objResultingCandidateTables_MatchObjs.InsertMatchObject(objTableCandidates_MatchObjs.ItemByExtCollectionIndex(intPos), objResultingCandidateTables.Count)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found Table Element that EXACTLY matches SOURCE INDEX of the Target Table Element")
                End If
            End If
        Next intPos

ExitHandler: 
        ' Errors are ignored during cleanup so a failing trace call cannot loop back into
        ' ErrHandler.
        On Error Resume Next
        objCandidateTable = Nothing
        
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod())
        End If
        
        Exit Sub
        
ErrHandler: 
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        End If
        
        ' Resume Next continues after the failing statement, so the remaining candidates are still
        ' checked.
        Resume Next
    End Sub

End Class
