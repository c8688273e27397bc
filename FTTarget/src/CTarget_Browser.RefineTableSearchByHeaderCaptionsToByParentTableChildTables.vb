' Narrows a set of candidate HTML tables down to the table or tables that match a recorded target
' table. It uses several filters: header column captions, exact left and top offsets, and
' properties of ancestor tables at a given parent level. Each filter walks a CSearchCandidates
' collection alongside a parallel CMatchCollection and keeps the two aligned by adding a
' candidate, then inserting its match object at the new count. RefineTableSearchByParentTable
' chains the parent-level filters (column count, column captions, child-table column position,
' child-table row position); it stops as soon as a stage leaves exactly one table and falls back
' to an earlier stage's set when a stage leaves none. Results go into caller-supplied output
' collections, except in the header-caption filter, which writes its survivors back into its own
' input collections. Every routine traces an error and resumes at the next statement, and traces
' only when mobjDiagnostics is set and tracing is on.
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Imports FTEncryption
Imports mshtml

Imports FTBrowser
Imports MiraRex
Imports JalriRel
Imports EvlaRo
Imports GalvoTra
Imports FTHTMLParser
Imports FTScriptProject
Imports FTTimer
Imports FTToken
Imports FTToken.CToken


Partial Public Class CTarget_Browser
    Implements System.IDisposable


#Region "  Table Search Helper Functions  "

    ''' <summary>
    ''' Keeps only the candidate tables whose header column captions pass TableCaptionMatches, then
    ''' replaces the contents of both ByRef input collections with the survivors. The caller
    ''' therefore sees the filtered set in the same objects it passed in. Survivors keep their
    ''' original relative order, and each keeps its own match object. When any argument is Nothing,
    ''' the collections are left as they were.
    ''' </summary>
    Private Sub RefineTableSearchByHeaderCaptions(ByRef objTableCandidates As FTBrowser.CSearchCandidates, _
                                                  ByRef objTableCandidates_MatchObjs As JalriRel.CMatchCollection, _
                        ByRef objAction As FTScriptProject.CAction)

        ' Any runtime error jumps to ErrHandler, which traces it and resumes at the statement
        ' after the one that failed. A failure inside the loop skips only that step, and the sub
        ' still reaches CleanUp.
        On Error GoTo ErrHandler

        ' Working collections owned by this sub; they gather the survivors and are disposed in
        ' CleanUp once their contents have been copied back.
        Dim objResultingTableCandidates As FTBrowser.CSearchCandidates
        Dim objResultingTableCandidates_MatchObjs As JalriRel.CMatchCollection
        Dim objTableCandidate As FTScriptProject.CHTMLTable
        Dim x As Integer
        Dim intErrNum As Integer
        Dim strErrDesc As String

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.Major)
            End If
        End If

        ' VB Or evaluates every operand, which is harmless here because each operand is only a
        ' Nothing test. Jumping to CleanUp still writes the exit trace, so enter and exit entries
        ' stay paired.
        If objTableCandidates Is Nothing Or objTableCandidates_MatchObjs Is Nothing Or objAction Is Nothing Then
            GoTo CleanUp
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                ' Trace only; the captions shown are those recorded on the first entry of the
                ' action's ParentTables.
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Match ALL COLUMN Headers in the Target Table's HEADER Row > objAction.Table_ColCaptions='" & objAction.ParentTables.Item(1).ColCaptions & "'", 0, GalvoTra.genmTraceStatus.TraceIteration, False, GalvoTra.genmTraceLineColor.Major, True, False)
            End If
        End If

        ' Created as a TABLE candidate collection sharing mobjDiagnostics, to hold the candidates
        ' that pass the caption test.
        objResultingTableCandidates = New FTBrowser.CSearchCandidates(mobjDiagnostics, GalvoTra.genmSearchCandidateType.TABLE)
        objResultingTableCandidates_MatchObjs = New JalriRel.CMatchCollection
        objResultingTableCandidates_MatchObjs.Diagnostics = mobjDiagnostics

        ' Candidates are indexed from 1. An empty input skips the loop, and the copy below then
        ' runs with an empty result set.
        For x = 1 To objTableCandidates.Count
            ' GetSearchCandidate_Table turns the stored candidate entry into the CHTMLTable
            ' wrapper whose Table member supplies the sourceIndex traced below.
            objTableCandidate = GetSearchCandidate_Table(objTableCandidates.Item(x))
            If TableCaptionMatches(objTableCandidate, objAction, 1) = True Then
                ' A candidate is recorded by its browser key, document key and table key, so the
                ' result entry refers to the same table as the input entry.
                objResultingTableCandidates.AddTableCandidate(objTableCandidate.ParentBrowserKey, objTableCandidate.ParentDocKey, objTableCandidate.Key)
                ' The match object is looked up by the candidate's input index x and inserted at
                ' the result's new Count, which keeps position n of the candidates paired with
                ' position n of the match objects. Example: if candidates 2 and 5 of 5 pass,
                ' candidate 2 and its match go to position 1, and candidate 5 and its match go to
                ' position 2.
                objResultingTableCandidates_MatchObjs.InsertMatchObject(objTableCandidates_MatchObjs.ItemByExtCollectionIndex(x, 0), objResultingTableCandidates.Count)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "** --->> The Table (SourceIndex=" & objTableCandidate.Table.sourceIndex & ") Column Captions MATCH -> ADD it to the RETURNED Collection of MATCHING Table Candidates!", 1, GalvoTra.genmTraceStatus.TraceIteration, False, GalvoTra.genmTraceLineColor.Major, True, False)
                    End If
                End If

            End If
        Next

        ' Copies the survivors back over the ByRef input collections. This copy is the only way
        ' the filtered set reaches the caller, because the working collections are disposed right
        ' after.
        CopyMatchCollection_HTMLTables(objResultingTableCandidates, objResultingTableCandidates_MatchObjs, _
                objTableCandidates, objTableCandidates_MatchObjs, True)

' Reached both on the normal path and from the Nothing guard. Resume Next here keeps one failing
' Dispose from stopping the rest of the cleanup and the exit trace.
CleanUp:
        On Error Resume Next
        ' The Nothing test covers the early jump from the guard, where the working collections
        ' were never created.
        If Not objResultingTableCandidates Is Nothing Then
            objResultingTableCandidates.Dispose()
            objResultingTableCandidates = Nothing
        End If
        If Not objResultingTableCandidates_MatchObjs Is Nothing Then
            objResultingTableCandidates_MatchObjs.Dispose()
            objResultingTableCandidates_MatchObjs = Nothing
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.Major)
            End If
        End If
        ' Keeps control from falling through into ErrHandler.
        Exit Sub

ErrHandler:
        ' Err is copied into locals first, so the values traced are those of the failing
        ' statement.
        intErrNum = Err.Number
        strErrDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End If
        ' Continues after the failing statement instead of leaving the sub, so the later steps
        ' still run, and the caller is not told that an error happened.
        Resume Next

    End Sub

    ''' <summary>
    ''' Fills the caller's output collections with every candidate whose offsetLeft and offsetTop
    ''' both equal the values recorded for the action's first parent table. Unlike the
    ''' header-caption filter, it leaves the input collections unchanged. The output is cleared
    ''' first, so its earlier contents are discarded. If the action has no parent tables, nothing
    ''' matches and the output ends empty.
    ''' </summary>
    Private Sub RefineTableSearchByLeftTopOffset(ByRef objTableCandidates As FTBrowser.CSearchCandidates, _
                                                  ByRef objTableCandidates_MatchObjs As JalriRel.CMatchCollection, _
                                                  ByRef objResultingCandidateTables As FTBrowser.CSearchCandidates, _
                                                  ByRef objResultingCandidateTables_MatchObjs As JalriRel.CMatchCollection, _
                                                  ByRef objAction As FTScriptProject.CAction)

        ' Same handling as the other routines here: trace the error, then resume at the next
        ' statement.
        On Error GoTo ErrHandler

        Dim objCandidate_Table As FTScriptProject.CHTMLTable
        Dim x As Integer
        Dim intErrNum As Integer
        Dim strErrDesc As String

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.Major)
            End If
        End If

        ' Checked before the clear below, so a Nothing argument leaves the output collections
        ' exactly as they were.
        If objAction Is Nothing Or objTableCandidates Is Nothing Or objTableCandidates_MatchObjs Is Nothing Or objResultingCandidateTables Is Nothing Or objResultingCandidateTables_MatchObjs Is Nothing Then
            GoTo CleanUp
        End If

        ' Clearing here makes the output hold only this call's matches; both collections are
        ' cleared with the same True argument.
        objResultingCandidateTables.ClearCollection(True)
        objResultingCandidateTables_MatchObjs.ClearCollection(True)

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Search through Candidate Tables to find 'EXACT" & _
                                                " Element OFFSET match (L, T)'. There are " & objTableCandidates.Count & " candidates.", _
                                                0, GalvoTra.genmTraceStatus.TraceIteration, False, GalvoTra.genmTraceLineColor.Major, True, False)
            End If
        End If

        ' Lets the comparison and the trace below read .ParentTables straight from the action.
        With objAction

            For x = 1 To objTableCandidates.Count
                objCandidate_Table = GetSearchCandidate_Table(objTableCandidates.Item(x))
                ' AndAlso stops at the first false test, so Item(1) is never read when
                ' ParentTables is empty. The match is exact integer equality: a recorded left of
                ' 120 and top of 45 matches only a table at exactly 120, 45, not one at 121, 45.
                If .ParentTables.Count >= 1 AndAlso (.ParentTables.Item(1).OffsetLeft = objCandidate_Table.Table.offsetLeft) AndAlso _
                    (.ParentTables.Item(1).OffsetTop = objCandidate_Table.Table.offsetTop) Then

                    'this table candidate matches the Left, Top offsets.
                    objResultingCandidateTables.AddTableCandidate(objCandidate_Table.ParentBrowserKey, objCandidate_Table.ParentDocKey, objCandidate_Table.Key)
                    ' Same pairing rule as in the header-caption filter: the match object from
                    ' input position x goes to the output position just filled.
                    objResultingCandidateTables_MatchObjs.InsertMatchObject(objTableCandidates_MatchObjs.ItemByExtCollectionIndex(x, 0), objResultingCandidateTables.Count)

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                    "Found Table Element that EXACTLY matches 'Left' (" & .ParentTables.Item(1).OffsetLeft & ") " & _
                                        "and 'Top' (" & .ParentTables.Item(1).OffsetTop & ") OFFSET values of the Target Table Element", _
                                         0, GalvoTra.genmTraceStatus.TraceIteration, False, GalvoTra.genmTraceLineColor.Major, True, False)
                        End If
                    End If
                End If
            Next x

        End With

CleanUp:
        On Error Resume Next
        ' Only the local reference is dropped; the output collections belong to the caller and are
        ' not disposed here.
        objCandidate_Table = Nothing

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.Major)
            End If
        End If
        Exit Sub

ErrHandler:
        intErrNum = Err.Number
        strErrDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End If
        ' A failure on one candidate lets the loop go on to the next one.
        Resume Next

    End Sub

    ''' <summary>
    ''' Chains up to four filters at parent level intParentLev and copies the narrowest useful set
    ''' into the caller's output collections. Each stage filters the survivors of an earlier stage.
    ''' A stage that leaves exactly one table ends the search with that table, and a stage that
    ''' leaves none makes the search fall back to the set it was given. Example: 6 tables pass
    ''' column count, 3 pass column captions, none pass child column position and 2 pass child row
    ''' position; the output receives those 2 tables.
    ''' </summary>
    Private Sub RefineTableSearchByParentTable(ByRef objTableCandidates As FTBrowser.CSearchCandidates, _
                                                  ByRef objTableCandidates_MatchObjs As JalriRel.CMatchCollection, _
                                                  ByRef objResultingCandidateTables As FTBrowser.CSearchCandidates, _
                                                  ByRef objResultingCandidateTables_MatchObjs As JalriRel.CMatchCollection, _
                                                  ByRef objAction As FTScriptProject.CAction, _
                                                  ByVal intParentLev As Integer)

        On Error GoTo ErrHandler

        ' Each stage has its own candidate and match collection pair, created only when that stage
        ' runs and disposed in CleanUp. The caller's output is filled only by copying from one of
        ' these pairs.
        Dim objCandidateTables_ColCount As FTBrowser.CSearchCandidates
        Dim objCandidateTables_ColCount_MatchObjs As JalriRel.CMatchCollection

        Dim objCandidateTables_ColCapts As FTBrowser.CSearchCandidates
        Dim objCandidateTables_ColCapts_MatchObjs As JalriRel.CMatchCollection

        Dim objCandidateTables_ChildTblsColPos As FTBrowser.CSearchCandidates
        Dim objCandidateTables_ChildTblsColPos_MatchObjs As JalriRel.CMatchCollection

        Dim objCandidateTables_ChildTblsRowPos As FTBrowser.CSearchCandidates
        Dim objCandidateTables_ChildTblsRowPos_MatchObjs As JalriRel.CMatchCollection

        Dim intErrNum As Integer
        Dim strErrDesc As String

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.Major)
            End If
        End If

        ' A level below 1 is rejected because the child-position stages read
        ' ParentTables.Item(intParentLev) and the table at level intParentLev - 1. On this path
        ' the output is left as it was.
        If objAction Is Nothing Or objTableCandidates Is Nothing Or objTableCandidates_MatchObjs Is Nothing Or objResultingCandidateTables Is Nothing Or objResultingCandidateTables_MatchObjs Is Nothing Or intParentLev < 1 Then
            GoTo CleanUp
        End If

        objCandidateTables_ColCount = New FTBrowser.CSearchCandidates(mobjDiagnostics, GalvoTra.genmSearchCandidateType.TABLE)
        objCandidateTables_ColCount_MatchObjs = New JalriRel.CMatchCollection
        objCandidateTables_ColCount_MatchObjs.Diagnostics = mobjDiagnostics

        ' The column-count stage receives the whole input and writes its survivors into the first
        ' working pair.
        RefineTableSearchByParentTable_ColCount(objTableCandidates, objTableCandidates_MatchObjs, _
                    objCandidateTables_ColCount, objCandidateTables_ColCount_MatchObjs, objAction, intParentLev)

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                ' Trace only: lists the tables that survived column count.
                Call DiagnosticDump_MatchingTables(objCandidateTables_ColCount, objCandidateTables_ColCount_MatchObjs, System.Reflection.MethodBase.GetCurrentMethod(), "FOUND " & objCandidateTables_ColCount.Count & " Candidate Tables based on COLUMN COUNT.", 1, False)
            End If
        End If

        ' A single survivor is already a unique answer, so it is copied to the output and the
        ' remaining stages are skipped.
        If objCandidateTables_ColCount.Count = 1 Then
            CopyMatchCollection_HTMLTables(objCandidateTables_ColCount, objCandidateTables_ColCount_MatchObjs, _
                            objResultingCandidateTables, objResultingCandidateTables_MatchObjs, True)
            GoTo CleanUp
        ElseIf objCandidateTables_ColCount.Count = 0 Then
            ' With no survivors nothing is copied, so the output collections receive nothing from
            ' this call.
            GoTo CleanUp
        ElseIf objCandidateTables_ColCount.Count > 1 Then
            'do not EXIT SUB - continue searching
            objCandidateTables_ColCapts = New FTBrowser.CSearchCandidates(mobjDiagnostics, GalvoTra.genmSearchCandidateType.TABLE)
            objCandidateTables_ColCapts_MatchObjs = New JalriRel.CMatchCollection
            objCandidateTables_ColCapts_MatchObjs.Diagnostics = mobjDiagnostics

            ' The captions stage filters only the column-count survivors, never the original
            ' input.
            RefineTableSearchByParentTable_ColCaptions(objCandidateTables_ColCount, objCandidateTables_ColCount_MatchObjs, _
                        objCandidateTables_ColCapts, objCandidateTables_ColCapts_MatchObjs, objAction, intParentLev)

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    Call DiagnosticDump_MatchingTables(objCandidateTables_ColCapts, objCandidateTables_ColCapts_MatchObjs, System.Reflection.MethodBase.GetCurrentMethod(), "FOUND " & objCandidateTables_ColCapts.Count & " Candidate Tables based on COLUMN CAPTIONS.", 1, False)
                End If
            End If

            ' One caption survivor ends the search. When captions eliminate every table, all the
            ' column-count survivors are returned instead, so a caption mismatch never turns a
            ' search that had candidates into one with none.
            If objCandidateTables_ColCapts.Count = 1 Then
                CopyMatchCollection_HTMLTables(objCandidateTables_ColCapts, objCandidateTables_ColCapts_MatchObjs, _
                                objResultingCandidateTables, objResultingCandidateTables_MatchObjs, True)
                GoTo CleanUp
            ElseIf objCandidateTables_ColCapts.Count = 0 Then
                'no Column Captions were found - turn back to Count remaining Candidates
                CopyMatchCollection_HTMLTables(objCandidateTables_ColCount, objCandidateTables_ColCount_MatchObjs, _
                                objResultingCandidateTables, objResultingCandidateTables_MatchObjs, True)
                GoTo CleanUp
            ElseIf objCandidateTables_ColCapts.Count > 1 Then
                ' More than one table still matches after captions, so the child-table column
                ' position is tested on the caption survivors.
                objCandidateTables_ChildTblsColPos = New FTBrowser.CSearchCandidates(mobjDiagnostics, GalvoTra.genmSearchCandidateType.TABLE)
                objCandidateTables_ChildTblsColPos_MatchObjs = New JalriRel.CMatchCollection
                objCandidateTables_ChildTblsColPos_MatchObjs.Diagnostics = mobjDiagnostics

                RefineTableSearchByParentTable_ChildTablesColPos(objCandidateTables_ColCapts, objCandidateTables_ColCapts_MatchObjs, _
                            objCandidateTables_ChildTblsColPos, objCandidateTables_ChildTblsColPos_MatchObjs, objAction, intParentLev)

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        Call DiagnosticDump_MatchingTables(objCandidateTables_ChildTblsColPos, objCandidateTables_ChildTblsColPos_MatchObjs, System.Reflection.MethodBase.GetCurrentMethod(), "FOUND " & objCandidateTables_ChildTblsColPos.Count & " Candidate Tables based on CHILD TABLE COLUMN POSITION.", 1, False)
                    End If
                End If

                ' A unique column-position match is returned at once, skipping the row test.
                If objCandidateTables_ChildTblsColPos.Count = 1 Then
                    CopyMatchCollection_HTMLTables(objCandidateTables_ChildTblsColPos, objCandidateTables_ChildTblsColPos_MatchObjs, _
                                    objResultingCandidateTables, objResultingCandidateTables_MatchObjs, True)
                    GoTo CleanUp
                ElseIf objCandidateTables_ChildTblsColPos.Count = 0 Then
                    ' When no caption survivor matches the child column position, the row-position
                    ' test runs on the caption survivors instead, so row position can still pick
                    ' out the table. Example: 3 caption survivors and 0 column matches, then 1 row
                    ' match; that one table is returned.
                    objCandidateTables_ChildTblsRowPos = New FTBrowser.CSearchCandidates(mobjDiagnostics, GalvoTra.genmSearchCandidateType.TABLE)
                    objCandidateTables_ChildTblsRowPos_MatchObjs = New JalriRel.CMatchCollection
                    objCandidateTables_ChildTblsRowPos_MatchObjs.Diagnostics = mobjDiagnostics

                    RefineTableSearchByParentTable_ChildTablesRowPos(objCandidateTables_ColCapts, objCandidateTables_ColCapts_MatchObjs, _
                                objCandidateTables_ChildTblsRowPos, objCandidateTables_ChildTblsRowPos_MatchObjs, objAction, intParentLev)

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            Call DiagnosticDump_MatchingTables(objCandidateTables_ChildTblsRowPos, objCandidateTables_ChildTblsRowPos_MatchObjs, System.Reflection.MethodBase.GetCurrentMethod(), "FOUND " & objCandidateTables_ChildTblsRowPos.Count & " Candidate Tables based on CHILD TABLE ROW POSITION.", 1, False)
                        End If
                    End If

                    If objCandidateTables_ChildTblsRowPos.Count = 1 Then
                        CopyMatchCollection_HTMLTables(objCandidateTables_ChildTblsRowPos, objCandidateTables_ChildTblsRowPos_MatchObjs, _
                                            objResultingCandidateTables, objResultingCandidateTables_MatchObjs, True)
                        GoTo CleanUp
                    ElseIf objCandidateTables_ChildTblsRowPos.Count = 0 Then
                        'no Row Positions of Child Tables were matched, return back the Column Captions
                        CopyMatchCollection_HTMLTables(objCandidateTables_ColCapts, objCandidateTables_ColCapts_MatchObjs, _
                                            objResultingCandidateTables, objResultingCandidateTables_MatchObjs, True)
                        ' If row position also matches nothing, the caption survivors are
                        ' returned, being the last non-empty set.
                        GoTo CleanUp
                    ElseIf objCandidateTables_ChildTblsRowPos.Count > 1 Then
                        'return the Row Positions of the Child Tables
                        CopyMatchCollection_HTMLTables(objCandidateTables_ChildTblsRowPos, objCandidateTables_ChildTblsRowPos_MatchObjs, _
                                            objResultingCandidateTables, objResultingCandidateTables_MatchObjs, True)
                        ' Several row matches are returned as they are, because no further stage
                        ' exists to narrow them.
                        GoTo CleanUp
                    End If
                ElseIf objCandidateTables_ChildTblsColPos.Count > 1 Then
                    ' With several column-position matches, row position narrows those matches
                    ' rather than the caption set, so a table returned from here must match both
                    ' positions.
                    objCandidateTables_ChildTblsRowPos = New FTBrowser.CSearchCandidates(mobjDiagnostics, GalvoTra.genmSearchCandidateType.TABLE)
                    objCandidateTables_ChildTblsRowPos_MatchObjs = New JalriRel.CMatchCollection
                    objCandidateTables_ChildTblsRowPos_MatchObjs.Diagnostics = mobjDiagnostics

                    RefineTableSearchByParentTable_ChildTablesRowPos(objCandidateTables_ChildTblsColPos, objCandidateTables_ChildTblsColPos_MatchObjs, _
                                objCandidateTables_ChildTblsRowPos, objCandidateTables_ChildTblsRowPos_MatchObjs, objAction, intParentLev)

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            Call DiagnosticDump_MatchingTables(objCandidateTables_ChildTblsRowPos, objCandidateTables_ChildTblsRowPos_MatchObjs, System.Reflection.MethodBase.GetCurrentMethod(), "FOUND " & objCandidateTables_ChildTblsRowPos.Count & " Candidate Tables based on CHILD TABLE ROW POSITION.", 1, False)
                        End If
                    End If

                    If objCandidateTables_ChildTblsRowPos.Count = 1 Then
                        CopyMatchCollection_HTMLTables(objCandidateTables_ChildTblsRowPos, objCandidateTables_ChildTblsRowPos_MatchObjs, _
                                            objResultingCandidateTables, objResultingCandidateTables_MatchObjs, True)
                        GoTo CleanUp
                    ElseIf objCandidateTables_ChildTblsRowPos.Count = 0 Then
                        ' If none of the column-position matches has the right row position, the
                        ' column-position matches are returned unchanged.
                        CopyMatchCollection_HTMLTables(objCandidateTables_ChildTblsColPos, objCandidateTables_ChildTblsColPos_MatchObjs, _
                                            objResultingCandidateTables, objResultingCandidateTables_MatchObjs, True)
                        GoTo CleanUp
                    ElseIf objCandidateTables_ChildTblsRowPos.Count > 1 Then
                        'return the Row Positions of the Child Tables
                        CopyMatchCollection_HTMLTables(objCandidateTables_ChildTblsRowPos, objCandidateTables_ChildTblsRowPos_MatchObjs, _
                                            objResultingCandidateTables, objResultingCandidateTables_MatchObjs, True)
                        ' Several tables matching both positions are all returned; the caller
                        ' receives more than one candidate.
                        GoTo CleanUp
                    End If


                End If


            End If

        End If

' Stage collections that were never created are still Nothing and are skipped. The output
' collections are owned by the caller and are not touched here.
CleanUp: 'remove all object references in this sub
        On Error Resume Next
        If Not objCandidateTables_ColCount Is Nothing Then
            objCandidateTables_ColCount.Dispose()
            objCandidateTables_ColCount = Nothing
        End If
        If Not objCandidateTables_ColCount_MatchObjs Is Nothing Then
            objCandidateTables_ColCount_MatchObjs.Dispose()
            objCandidateTables_ColCount_MatchObjs = Nothing
        End If

        If Not objCandidateTables_ColCapts Is Nothing Then
            objCandidateTables_ColCapts.Dispose()
            objCandidateTables_ColCapts = Nothing
        End If
        If Not objCandidateTables_ColCapts_MatchObjs Is Nothing Then
            objCandidateTables_ColCapts_MatchObjs.Dispose()
            objCandidateTables_ColCapts_MatchObjs = Nothing
        End If


        If Not objCandidateTables_ChildTblsColPos Is Nothing Then
            objCandidateTables_ChildTblsColPos.Dispose()
            objCandidateTables_ChildTblsColPos = Nothing
        End If
        If Not objCandidateTables_ChildTblsColPos_MatchObjs Is Nothing Then
            objCandidateTables_ChildTblsColPos_MatchObjs.Dispose()
            objCandidateTables_ChildTblsColPos_MatchObjs = Nothing
        End If

        If Not objCandidateTables_ChildTblsRowPos Is Nothing Then
            objCandidateTables_ChildTblsRowPos.Dispose()
            objCandidateTables_ChildTblsRowPos = Nothing
        End If
        If Not objCandidateTables_ChildTblsRowPos_MatchObjs Is Nothing Then
            objCandidateTables_ChildTblsRowPos_MatchObjs.Dispose()
            objCandidateTables_ChildTblsRowPos_MatchObjs = Nothing
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.Major)
            End If
        End If
        Exit Sub

ErrHandler:
        intErrNum = Err.Number
        strErrDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End If
        ' Resuming lets the chain continue with whatever the failed stage left in its working
        ' collections.
        Resume Next

    End Sub

    ''' <summary>
    ''' For each candidate, finds its ancestor table at level intParentLev and the table at level
    ''' intParentLev - 1. It then asks mobjTargetBrowserHelper for the row and column at which the
    ''' lower table sits inside the higher one, and keeps the candidate when that column equals the
    ''' ChildTableColPos recorded for that level. The output is cleared first and filled in input
    ''' order with paired match objects; the input is not changed. A candidate missing either table
    ''' is dropped and only traced.
    ''' </summary>
    Private Sub RefineTableSearchByParentTable_ChildTablesColPos(ByRef objTableCandidates As FTBrowser.CSearchCandidates, _
                                                      ByRef objTableCandidates_MatchObjs As JalriRel.CMatchCollection, _
                                                      ByRef objResultingCandidateTables As FTBrowser.CSearchCandidates, _
                                                      ByRef objResultingCandidateTables_MatchObjs As JalriRel.CMatchCollection, _
                                                      ByRef objAction As FTScriptProject.CAction, _
                                                      ByVal intParentLev As Integer)

        On Error GoTo ErrHandler

        Dim x As Integer
        Dim objParentTable_high As FTScriptProject.CHTMLTable
        Dim objParentTable_low As FTScriptProject.CHTMLTable
        Dim objTableCandidate As FTScriptProject.CHTMLTable
        Dim intChildTablePos_Row As Integer
        Dim intChildTablePos_Col As Integer
        Dim intErrNum As Integer
        Dim strErrDesc As String

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Major)
            End If
        End If

        If objAction Is Nothing Or objTableCandidates Is Nothing Or objTableCandidates_MatchObjs Is Nothing Or objResultingCandidateTables Is Nothing Or objResultingCandidateTables_MatchObjs Is Nothing Then
            GoTo CleanUp
        End If

        ' Cleared before the loop, so a call in which no candidate matches leaves empty output
        ' collections.
        objResultingCandidateTables.ClearCollection(True)
        objResultingCandidateTables_MatchObjs.ClearCollection(True)

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Search through Candidate Tables to find Parent Tables with same COLUMN POSITION for its immediate Child Table." & _
                                                "  There are " & objTableCandidates.Count & " candidates.", _
                                                1, GalvoTra.genmTraceStatus.TraceIteration, False, GalvoTra.genmTraceLineColor.Major, True, False)
            End If
        End If

        With objAction

            For x = 1 To objTableCandidates.Count
                objTableCandidate = GetSearchCandidate_Table(objTableCandidates.Item(x))
                ' The high table is the one intParentLev levels above the candidate; if there is
                ' none, the candidate cannot be compared and is dropped.
                objParentTable_high = GetTableAtParentLevel(objTableCandidate.Table, intParentLev)
                If Not objParentTable_high Is Nothing Then
                    'a parent table at the parent level above this candidate table was found

                    'see if it has a child table
                    objParentTable_low = GetTableAtParentLevel(objTableCandidate.Table, intParentLev - 1)
                    ' The low table is one level below the high table. Example: with intParentLev
                    ' 2, the high table is the level-2 table and the low table is the level-1
                    ' table, and the position compared is where the level-1 table lies within the
                    ' level-2 table.
                    If Not objParentTable_low Is Nothing Then
                        'a child table of the immediate parent table was found!
                        Call mobjTargetBrowserHelper.GetChildTablesRowColPos(objParentTable_high.Table, objParentTable_low.Table, intChildTablePos_Row, intChildTablePos_Col)

                        ' Only the column is compared; the row returned by the same call is left
                        ' for the row-position filter. Example: with a recorded ChildTableColPos
                        ' of 3, a lower table found in column 3 keeps the candidate, and one found
                        ' in column 2 drops it.
                        If intChildTablePos_Col = objAction.ParentTables.Item(intParentLev).ChildTableColPos Then
                            'this parent table has a child table with the SAME COLUMN POSITION 
                            objResultingCandidateTables.AddTableCandidate(objTableCandidate.ParentBrowserKey, objTableCandidate.ParentDocKey, objTableCandidate.Key)
                            ' Pairing rule as elsewhere: the match object from input position x
                            ' moves to the output position just filled.
                            objResultingCandidateTables_MatchObjs.InsertMatchObject(objTableCandidates_MatchObjs.ItemByExtCollectionIndex(x, 0), objResultingCandidateTables.Count)
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "*** -> Parent Table Element (SourceIndex=" & objParentTable_high.Table.sourceIndex & ") has Child Table with MATCHING COLUMN POSITION (" & intChildTablePos_Col & ") for Parent Table Level " & intParentLev & " -> ADD Candidate Table (SourceIndex=" & objTableCandidate.Table.sourceIndex & ") to the collection!", 2, GalvoTra.genmTraceStatus.TraceIteration, False, GalvoTra.genmTraceLineColor.Major, True, False)
                                End If
                            End If
                        Else
                            ' Trace only; the mismatched candidate stays out of the output.
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                          "Parent Table Element (SourceIndex=" & _
                                            objParentTable_high.Table.sourceIndex & _
                                            ", ColPos=" & intChildTablePos_Col & ") has Child Table but does NOT match COLUMN POSITION (" & _
                                            .ParentTables.Item(intParentLev).ChildTableColPos & ") for Parent Table Level " & _
                                            intParentLev, 1, GalvoTra.genmTraceStatus.TraceIteration, False, GalvoTra.genmTraceLineColor.Major, True, False)
                                End If
                            End If
                        End If

                    Else
                        'this parent table does not have an immediate child table (eliminate this Candidate Table)
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Failed to find Parent Table's (SourceIndex=" & objTableCandidate.Table.sourceIndex & ") immediate Child Table.", 1, GalvoTra.genmTraceStatus.TraceIteration, False, GalvoTra.genmTraceLineColor.Major, True, False)
                            End If
                        End If

                    End If
                Else
                    'a parent table at the parent level above this candidate table was NOT found - this solution is wrong
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Candidate Table (SourceIndex=" & objTableCandidate.Table.sourceIndex & ") does NOT have a Parent Table at Parent Table Level " & intParentLev, 1, GalvoTra.genmTraceStatus.TraceIteration, False, GalvoTra.genmTraceLineColor.Major, True, False)
                        End If
                    End If
                End If
            Next
        End With


CleanUp:
        On Error Resume Next
        ' Only local references are dropped; the input and output collections belong to the
        ' caller.
        objTableCandidate = Nothing
        objParentTable_high = Nothing
        objParentTable_low = Nothing
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Major)
            End If
        End If
        Exit Sub

ErrHandler:
        intErrNum = Err.Number
        strErrDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End If
        Resume Next

    End Sub


    ''' <summary>
    ''' Same walk as the column-position filter, but it keeps a candidate when the row at which the
    ''' level intParentLev - 1 table sits inside the level intParentLev table equals the
    ''' ChildTableRowPos recorded for that level. RefineTableSearchByParentTable runs it either on
    ''' the caption survivors or on the column-position survivors, whichever that chain passes in.
    ''' </summary>
    Private Sub RefineTableSearchByParentTable_ChildTablesRowPos(ByRef objTableCandidates As FTBrowser.CSearchCandidates, _
                                                      ByRef objTableCandidates_MatchObjs As JalriRel.CMatchCollection, _
                                                      ByRef objResultingCandidateTables As FTBrowser.CSearchCandidates, _
                                                      ByRef objResultingCandidateTables_MatchObjs As JalriRel.CMatchCollection, _
                                                      ByRef objAction As FTScriptProject.CAction, _
                                                      ByVal intParentLev As Integer)

        On Error GoTo ErrHandler

        Dim x As Integer
        Dim objTableCandidate As FTScriptProject.CHTMLTable
        Dim objParentTable_high As FTScriptProject.CHTMLTable
        Dim objParentTable_low As FTScriptProject.CHTMLTable
        Dim intChildTablePos_Row As Integer
        Dim intChildTablePos_Col As Integer
        Dim intErrNum As Integer
        Dim strErrDesc As String

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Major)
            End If
        End If

        If objAction Is Nothing Or objTableCandidates Is Nothing Or objTableCandidates_MatchObjs Is Nothing Or objResultingCandidateTables Is Nothing Or objResultingCandidateTables_MatchObjs Is Nothing Then
            GoTo CleanUp
        End If

        ' Cleared before the loop, so earlier contents never mix with this call's matches.
        objResultingCandidateTables.ClearCollection(True)
        objResultingCandidateTables_MatchObjs.ClearCollection(True)

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Search through Candidate Tables to find Parent Tables with same ROW POSITION for its immediate Child Table." & _
                                                "  There are " & objTableCandidates.Count & " candidates.", _
                                                1, GalvoTra.genmTraceStatus.TraceIteration, False, GalvoTra.genmTraceLineColor.Major, True, False)
            End If
        End If

        With objAction

            For x = 1 To objTableCandidates.Count
                objTableCandidate = GetSearchCandidate_Table(objTableCandidates.Item(x))
                ' A candidate with no table intParentLev levels up is dropped.
                objParentTable_high = GetTableAtParentLevel(objTableCandidate.Table, intParentLev)
                If Not objParentTable_high Is Nothing Then
                    'a parent table at the parent level above this candidate table was found

                    'see if it has a child table
                    objParentTable_low = GetTableAtParentLevel(objTableCandidate.Table, intParentLev - 1)
                    ' Both ancestor tables are needed before the helper can report the lower
                    ' table's position.
                    If Not objParentTable_low Is Nothing Then
                        'a child table of the immediate parent table was found!
                        Call mobjTargetBrowserHelper.GetChildTablesRowColPos(objParentTable_high.Table, objParentTable_low.Table, intChildTablePos_Row, intChildTablePos_Col)
                        ' Only the row is compared here; the column from the same call is ignored.
                        ' Example: with a recorded ChildTableRowPos of 1, a lower table found in
                        ' row 1 keeps the candidate, and one found in row 4 drops it.
                        If intChildTablePos_Row = objAction.ParentTables.Item(intParentLev).ChildTableRowPos Then
                            'this parent table has a child table with the SAME ROW POSITION 
                            objResultingCandidateTables.AddTableCandidate(objTableCandidate.ParentBrowserKey, objTableCandidate.ParentDocKey, objTableCandidate.Key)
                            ' The match object from input position x is inserted at the output's
                            ' new Count, keeping both output collections aligned.
                            objResultingCandidateTables_MatchObjs.InsertMatchObject(objTableCandidates_MatchObjs.ItemByExtCollectionIndex(x, 0), objResultingCandidateTables.Count)
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "*** -> Parent Table Element (SourceIndex=" & objParentTable_high.Table.sourceIndex & ") has Child Table with MATCHING ROW POSITION (" & intChildTablePos_Row & ") for Parent Table Level " & intParentLev & " -> ADD Candidate Table (SourceIndex=" & objTableCandidate.Table.sourceIndex & ") to the collection!", 2, GalvoTra.genmTraceStatus.TraceIteration, False, GalvoTra.genmTraceLineColor.Major, True, False)
                                End If
                            End If
                        Else
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                          "Parent Table Element (SourceIndex=" & _
                                            objParentTable_high.Table.sourceIndex & _
                                            ", RowPos=" & intChildTablePos_Row & ") has Child Table but does NOT match ROW POSITION (" & _
                                            .ParentTables.Item(intParentLev).ChildTableRowPos & ") for Parent Table Level " & _
                                            intParentLev, 1, GalvoTra.genmTraceStatus.TraceIteration, False, GalvoTra.genmTraceLineColor.Major, True, False)
                                End If
                            End If
                        End If

                    Else
                        'this parent table does not have an immediate child table (eliminate this Candidate Table)
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Failed to find Parent Table's (SourceIndex=" & objTableCandidate.Table.sourceIndex & ") immediate Child Table.", 1, GalvoTra.genmTraceStatus.TraceIteration, False, GalvoTra.genmTraceLineColor.Major, True, False)
                            End If
                        End If

                    End If
                Else
                    'a parent table at the parent level above this candidate table was NOT found - this solution is wrong
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Candidate Table (SourceIndex=" & objTableCandidate.Table.sourceIndex & ") does NOT have a Parent Table at Parent Table Level " & intParentLev, 1, GalvoTra.genmTraceStatus.TraceIteration, False, GalvoTra.genmTraceLineColor.Major, True, False)
                        End If
                    End If
                End If
            Next
        End With


CleanUp:
        On Error Resume Next
        ' Only local references are dropped; the output collections stay filled for the caller.
        objTableCandidate = Nothing
        objParentTable_high = Nothing
        objParentTable_low = Nothing

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Major)
            End If
        End If
        Exit Sub

ErrHandler:
        intErrNum = Err.Number
        strErrDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End If
        ' Resuming after an error on one candidate lets the loop continue with the next one.
        Resume Next

    End Sub


#End Region


End Class
