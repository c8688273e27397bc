' Narrows a list of HTML element candidates to one element for a browser action. It runs a cascade
' of refinement passes and stops at the first pass that leaves exactly one candidate. Each pass
' gets the previous candidate list with its parallel match collection, plus a freshly created
' empty pair, through a RefineElemSearchBy method, then branches on the new pair's Count. An
' optional caption, href and offset chain runs first. If that does not settle on one element, a
' second chain starts over from the original candidates with parent-table, href, offset and
' source-index passes, and all stage pairs are disposed at one shared exit.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Reflection
Imports FTBrowser.CBrowserAction
Imports JalriRel
Imports JalriRel.CConstants
Imports JalriRel.CEnum
Imports FTTechBrowser.CEnum_Browser
Imports EvlaRo.CEnum_Diagnostics
Imports EvlaRo
Imports FTEncryption.CEnum_FTEncrypt
Imports FTScriptProject.CScriptProject
Imports FTScriptProject.CEnum_FTScript
Imports mshtml
Imports MeltaRia.CToken_Browser
Imports FTTechBrowser.CCustTechBrowser
Imports CyleNo
Imports FTBrowser
Imports FTCollection
Imports FTSendInput.CSendInput
Imports FTSendInput.CEnum_SendInput
Imports FTBrowser.CEnum_Browser
Imports FTBrowser.CConst_Browser
Imports FTSendInput
Imports FTScriptProject
Imports ZenviZa
Imports ZenviZa.CEnum_TechFtp
Imports GalvoTra.CEnum_Base
Imports GalvoTra
Imports FTWin32.CEnum_Win32
Imports FTWin32.CConst_Win32API
Imports JalriRel.CConstants_Base

Partial Public Class CTarget_Browser


#Region "Execute Action Support Methods"


#Region "    Elem Search Support"

    ''' <summary>
    ''' Returns the chosen element, or Nothing when an argument is Nothing or no pass narrows the
    ''' list to exactly one candidate. objTargetElem_MatchObj acts as an output: it is never
    ''' reassigned here but filled through its Copy method, so the caller must pass an existing
    ''' instance. It is written only on the paths that pick an element. Runtime errors are traced
    ''' and skipped through Resume Next instead of being raised, so the caller sees a failure inside
    ''' the cascade only as a Nothing result or a different choice.
    ''' </summary>
    Private Function RefineElemSearch(ByRef objElemCandidates As CSearchCandidates, ByRef objElemCandidates_MatchObjs As CMatchCollection, ByRef objAction As CAction, ByRef objTargetElem_MatchObj As CMatchObject) As IHTMLElement
        '***************************************************************
        '* Purpose: Analyze list of candidates for best match to Name/Value pair.
        '*          Assumes that the candidate elements have already been evaluated for:
        '*           1) Element attributes (e.g. caption, href)
        '*           2) Element type (e.g. a, input, span)
        '*           3) Comments
        '*           4) Visibility
        '**************************************************************
        On Error GoTo ErrHandler

        ' Every stage keeps a candidate list and a match collection side by side. All start as
        ' Nothing so the cleanup block can tell which pairs the current path actually created and
        ' dispose only those.
        Dim objElemCandidates_BestCaptionMatch As CSearchCandidates = Nothing
        Dim objElemCandidates_BestCaptionMatch_MatchObjs As CMatchCollection = Nothing
        Dim objElemCandidates_BestHrefMatchWithCaption As CSearchCandidates = Nothing
        Dim objElemCandidates_BestHrefMatchWithCaption_MatchObjs As CMatchCollection = Nothing
        Dim objElemCandidates_OffsetMatchWithCaptionAndHref As CSearchCandidates = Nothing
        Dim objElemCandidates_OffsetMatchWithCaptionAndHref_MatchObjs As CMatchCollection = Nothing
        Dim objElemCandidates_SourceIndexMatch As CSearchCandidates = Nothing
        Dim objElemCandidates_SourceIndexMatch_MatchObjs As CMatchCollection = Nothing
        Dim objElemCandidates_ParentTableMatch As CSearchCandidates = Nothing
        Dim objElemCandidates_ParentTableMatch_MatchObjs As CMatchCollection = Nothing
        ' objCandidateElem is scratch space for trace output only, while objTargetElem carries the
        ' single winner, if any, to ExitProc.
        Dim objCandidateElem As IHTMLElement = Nothing
        Dim objTargetElem As IHTMLElement = Nothing

        ' Both the function result and objTargetElem start as Nothing, and ExitProc copies
        ' objTargetElem into the result, so any path that never assigns a winner returns Nothing.
        RefineElemSearch = Nothing
        objTargetElem = Nothing
        ' Trace calls here and throughout are guarded on mobjDiagnostics being set and tracing
        ' being on, so with tracing off no log text is built. This enter entry is paired with the
        ' exit entry written at the end of the cleanup block.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod, 1, genmTraceLineColor.TraceLineColor_Black)

        ' A missing argument skips every pass and goes straight to ExitProc, returning Nothing and
        ' leaving the caller's match object untouched. Or evaluates all four tests rather than
        ' short-circuiting, which costs nothing here because each test is only a Nothing check.
        If objElemCandidates Is Nothing Or
            objElemCandidates_MatchObjs Is Nothing Or
            objAction Is Nothing Or objTargetElem_MatchObj Is Nothing Then GoTo ExitProc

        ' The caption-led chain runs only in best-match caption mode. In any other mode none of
        ' its pairs is created, and control goes straight to the parent-table pass over the
        ' original candidates.
        If objAction.CaptionCheckMode = genmCaptionCheckMode.CaptionCheckMode_IsBestMatch Then
            '-------------
            '1.  CAPTION
            '-------------
            '**** FIND CANDIDATES WITH BEST CAPTION MATCH
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                      "Search through candidate elements to find 'Best CAPTION Match'.", _
                                      1, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
            End If

            ' The output pair for the caption pass is created empty here and handed to
            ' RefineElemSearchByCaption together with the original pair. The Count and Item reads
            ' that follow see whatever that call placed into it.
            objElemCandidates_BestCaptionMatch = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.CandidateType_SearchResult_List)
            objElemCandidates_BestCaptionMatch_MatchObjs = New CMatchCollection
            ' The new match collection is given this class's diagnostics object, as is done for
            ' every match collection created in this method.
            objElemCandidates_BestCaptionMatch_MatchObjs.Diagnostics = mobjDiagnostics
            ' The caption pass reads the full original list. Its Count alone decides whether the
            ' search ends here, moves on to href, or drops through to the parent-table pass.
            RefineElemSearchByCaption(objElemCandidates, _
                                        objElemCandidates_MatchObjs, _
                                        objElemCandidates_BestCaptionMatch, _
                                        objElemCandidates_BestCaptionMatch_MatchObjs, _
                                        objAction, _
                                        True)


            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                            "FOUND " & objElemCandidates_BestCaptionMatch.Count & " Candidate Elements based on 'Best CAPTION Match'.", _
                                            2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                    ' Items are addressed from 1 to Count here and picked with Item(1) below, so
                    ' candidate lists in this method are 1-based. The loop only feeds the trace
                    ' and does not change the lists.
                    For i As Integer = 1 To objElemCandidates_BestCaptionMatch.Count
                        objCandidateElem = GetSearchCandidate_Elem(objElemCandidates_BestCaptionMatch.Item(i))
                        AddElemTraceItem(MethodBase.GetCurrentMethod, "Elem(" & i & ")", objCandidateElem, 2, genmTraceLineColor.TraceLineColor_Black)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                              "Elem(" & i & ") -> Caption='" & mobjTargetBrowserHelper.GetElemCaption(objCandidateElem) & "'", _
                                              2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                    Next
                    mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                End If
            End If

            ' Exactly one caption survivor decides the search: its element becomes the result and
            ' its stored match object is copied into the caller's object. The same pair of calls,
            ' Item(1) for the element and ItemByExtCollectionIndex(1, 0) for the match object, is
            ' used at every pick in this method.
            If objElemCandidates_BestCaptionMatch.Count = 1 Then
                objTargetElem = GetSearchCandidate_Elem(objElemCandidates_BestCaptionMatch.Item(1))
                objTargetElem_MatchObj.Copy(objElemCandidates_BestCaptionMatch_MatchObjs.ItemByExtCollectionIndex(1, 0))

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                              "FOUND ONE Candidate Elem based on 'Best CAPTION Match' -> Exit Function", _
                                              2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                        mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                    End If
                End If
                ' Jumping straight to ExitProc skips the parent-table pass and the second chain
                ' entirely. The caption pair built so far is still disposed in the cleanup block.
                GoTo ExitProc

            ElseIf objElemCandidates_BestCaptionMatch.Count > 1 Then
                '-----------
                '2.  HREF
                '-----------
                '**** FROM CANDIDATES WITH BEST CAPTION MATCH, FIND CANDIDATES WITH BEST HREF MATCH
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                          "Search through candidate elements (with 'Best CAPTION Match') and refine search to find 'Best HREF Match'.", _
                                          1, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                End If

                ' The href pass reads the caption survivors, not the original list, so only
                ' elements that tied on caption are compared by href. Example: 6 originals give 3
                ' best caption matches; if 2 of those 3 share the best href match, those 2 go on
                ' to the offset pass.
                objElemCandidates_BestHrefMatchWithCaption = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.CandidateType_SearchResult_List)
                objElemCandidates_BestHrefMatchWithCaption_MatchObjs = New CMatchCollection
                objElemCandidates_BestHrefMatchWithCaption_MatchObjs.Diagnostics = mobjDiagnostics
                RefineElemSearchByHref(objElemCandidates_BestCaptionMatch, _
                                        objElemCandidates_BestCaptionMatch_MatchObjs, _
                                        objElemCandidates_BestHrefMatchWithCaption, _
                                        objElemCandidates_BestHrefMatchWithCaption_MatchObjs, _
                                        objAction, _
                                        True)

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                "FOUND " & objElemCandidates_BestHrefMatchWithCaption.Count & " Candidate Elements based on 'Best HREF Match'.", _
                                                2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                        For i As Integer = 1 To objElemCandidates_BestHrefMatchWithCaption.Count
                            objCandidateElem = GetSearchCandidate_Elem(objElemCandidates_BestHrefMatchWithCaption.Item(i))
                            AddElemTraceItem(MethodBase.GetCurrentMethod, "Elem(" & i & ")", objCandidateElem, 2, genmTraceLineColor.TraceLineColor_Black)
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                  "Elem(" & i & ") -> Href='" & mobjTargetBrowserHelper.GetElemAttribute(objCandidateElem, genmElemAttribute.genfElemAttribute_href, vbNullString) & "'", _
                                                  2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                        Next
                        mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                    End If
                End If

                ' One href survivor among the caption ties is the result. With the numbers above,
                ' 3 caption matches narrowed to 1 href match end the search here.
                If objElemCandidates_BestHrefMatchWithCaption.Count = 1 Then
                    objTargetElem = GetSearchCandidate_Elem(objElemCandidates_BestHrefMatchWithCaption.Item(1))
                    objTargetElem_MatchObj.Copy(objElemCandidates_BestHrefMatchWithCaption_MatchObjs.ItemByExtCollectionIndex(1, 0))

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                  "FOUND ONE Candidate Elem based on 'Best CAPTION and HREF Match' -> Exit Function", _
                                                  2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                            mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                        End If
                    End If
                    ' This is the same early exit as the caption case; the href pair joins the
                    ' caption pair in the cleanup block.
                    GoTo ExitProc

                ElseIf objElemCandidates_BestHrefMatchWithCaption.Count > 1 Then
                    '-------------
                    '3.  OFFSET
                    '--------------
                    '**** FROM CANDIDATES WITH BEST CAPTION MATCH, FIND CANDIDATES WITH BEST HREF MATCH, SCREEN BEST OFFSET MATCH
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                              "Search through candidate elements (with 'Best CAPTION' and 'Best HREF' Match) and refine search to find 'EXACT OFFSET Match'.", _
                                              1, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                    End If
                    ' The offset pass takes the survivors of both caption and href, so it only has
                    ' to separate elements that already agree on those two.
                    objElemCandidates_OffsetMatchWithCaptionAndHref = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.CandidateType_SearchResult_List)
                    objElemCandidates_OffsetMatchWithCaptionAndHref_MatchObjs = New CMatchCollection
                    objElemCandidates_OffsetMatchWithCaptionAndHref_MatchObjs.Diagnostics = mobjDiagnostics
                    RefineElemSearchByOffset(objElemCandidates_BestHrefMatchWithCaption, _
                                            objElemCandidates_BestHrefMatchWithCaption_MatchObjs, _
                                            objElemCandidates_OffsetMatchWithCaptionAndHref, _
                                            objElemCandidates_OffsetMatchWithCaptionAndHref_MatchObjs, _
                                            objAction)

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                    "FOUND " & objElemCandidates_OffsetMatchWithCaptionAndHref.Count & " Candidate Elements based on 'EXACT Element OFFSET Match'.", _
                                                    2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                            For i As Integer = 1 To objElemCandidates_OffsetMatchWithCaptionAndHref.Count
                                objCandidateElem = GetSearchCandidate_Elem(objElemCandidates_OffsetMatchWithCaptionAndHref.Item(i))
                                AddElemTraceItem(MethodBase.GetCurrentMethod, "Elem(" & i & ")", objCandidateElem, 2, genmTraceLineColor.TraceLineColor_Black)
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                      "Elem(" & i & "): Offset (L, T, W, H)=(" & objCandidateElem.offsetLeft _
                                                      & "," & objCandidateElem.offsetTop _
                                                      & "," & objCandidateElem.offsetWidth _
                                                      & "," & objCandidateElem.offsetHeight & ")", _
                                                      2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                            Next
                            mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                        End If
                    End If

                    ' Only an exact offset match that leaves one element ends this chain. Two or
                    ' more, or none, only log and drop out of the caption chain, because this
                    ' chain has no source-index step. Example: 2 href ties that also share
                    ' identical offsets fall through with 2 still left.
                    If objElemCandidates_OffsetMatchWithCaptionAndHref.Count = 1 Then
                        objTargetElem = GetSearchCandidate_Elem(objElemCandidates_OffsetMatchWithCaptionAndHref.Item(1))
                        objTargetElem_MatchObj.Copy(objElemCandidates_OffsetMatchWithCaptionAndHref_MatchObjs.ItemByExtCollectionIndex(1, 0))

                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                      "FOUND ONE Candidate Elem based on 'Best CAPTION, HREF, and Offset Match' -> Exit Function", _
                                                      2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                                mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                            End If
                        End If
                        GoTo ExitProc

                    ElseIf objElemCandidates_OffsetMatchWithCaptionAndHref.Count > 1 Then
                        ' The remaining tie is not broken here. After this log, control leaves the
                        ' caption chain and the following passes start again from the original
                        ' candidates, so these survivors are discarded.
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                          "FAILED to trim list to ONE Element based on 'Best CAPTION', 'Best HREF', and 'Exact OFFSET' Match.", _
                                          1, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                            End If
                        End If

                    ElseIf objElemCandidates_OffsetMatchWithCaptionAndHref.Count = 0 Then
                        ' No exact offset match also falls through to the parent-table pass. The
                        ' caption and href survivors gathered so far are not reused by any later
                        ' pass.
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                          "FAILED to find ONE Element based on 'Best CAPTION', 'Best HREF', and 'Exact OFFSET' Match.", _
                                          1, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                            End If
                        End If

                    End If
                ElseIf objElemCandidates_BestHrefMatchWithCaption.Count = 0 Then
                    ' With caption ties but no href match, the search still continues with the
                    ' parent-table pass on the full original list.
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                      "FAILED to find ANY Element based on 'Best CAPTION' and 'Best HREF' Match.", _
                                      1, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                        End If
                    End If

                End If
            ElseIf objElemCandidates_BestCaptionMatch.Count = 0 Then
                ' No caption survivors does not end the search either; the parent-table pass below
                ' runs on all original candidates regardless.
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                  "FAILED to find ANY Element based on 'Best CAPTION' Match.", _
                                  1, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                    End If
                End If

            End If
        End If


        '-------------
        '3.  Parents Table
        '-------------
        '**** REVERT TO ORIG SEARCH AND TRY TO EVALUATE PARENT TABLES COUNT
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            ' Control reaches this point whenever the caption chain was skipped or did not leave
            ' exactly one element. That is why the trace lists the full original list again before
            ' the fresh start.
            mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.TraceLineColor_Black)
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                  "Did NOT find Target Element -> Start a FRESH search of ORIG Candidate Elems", _
                                  1, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
            DiagnosticDump_MatchingElems(objElemCandidates, _
                                    objElemCandidates_MatchObjs, _
                                    MethodBase.GetCurrentMethod, _
                                    "List of ORIG Candidate Elems", _
                                    1, False)
        End If

        ' The parent-table pass starts from the original candidates and ignores any caption-chain
        ' result. Example: in a mode other than best-match caption, 5 originals and 1 parent-table
        ' match return that element without any href, offset or source-index work.
        objElemCandidates_ParentTableMatch = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.CandidateType_SearchResult_List)
        objElemCandidates_ParentTableMatch_MatchObjs = New CMatchCollection
        objElemCandidates_ParentTableMatch_MatchObjs.Diagnostics = mobjDiagnostics
        RefineElemSearchByParentTables(objElemCandidates, _
                                    objElemCandidates_MatchObjs, _
                                    objElemCandidates_ParentTableMatch, _
                                    objElemCandidates_ParentTableMatch_MatchObjs, _
                                    objAction)

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                DiagnosticDump_MatchingElems(objElemCandidates_ParentTableMatch, _
                                        objElemCandidates_ParentTableMatch_MatchObjs, _
                                        MethodBase.GetCurrentMethod, _
                                        "FOUND " & objElemCandidates_ParentTableMatch.Count & " Candidate Elems based on 'Parent Table Match'", _
                                        1, False)
            End If
        End If

        ' One parent-table match is the result, and it is copied out the same way as at every
        ' other pick.
        If objElemCandidates_ParentTableMatch.Count = 1 Then
            objTargetElem = GetSearchCandidate_Elem(objElemCandidates_ParentTableMatch.Item(1))
            objTargetElem_MatchObj.Copy(objElemCandidates_ParentTableMatch_MatchObjs.ItemByExtCollectionIndex(1, 0))

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                          "FOUND ONE Candidate Elem based on 'Table Parentage Match' -> Exit Function", _
                                          2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                    mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                End If
            End If
            ' This early exit means the second href chain below is never built on this path.
            GoTo ExitProc
        Else

            ' Zero or several parent-table matches both lead here. The parent-table survivors are
            ' not used further, and the second chain starts over from the original candidates.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                            "Did NOT find Target Elem based on Parent Tables -> Start FRESH search of ORIG Candidate Elems", _
                                            1, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                    DiagnosticDump_MatchingElems(objElemCandidates, _
                                            objElemCandidates_MatchObjs, _
                                            MethodBase.GetCurrentMethod, _
                                            "List of ORIG Candidate Elems", _
                                            1, False)
                End If
            End If

            '-----------
            '2     Use the Href to Screen the matches which may not have visible Caption
            '-----------
            If objElemCandidates_BestHrefMatchWithCaption IsNot Nothing Then objElemCandidates_BestHrefMatchWithCaption.Dispose()
            ' Together with the check above, this disposes an href pair left by the caption chain
            ' before its variables are reused. Without it, the earlier pair would be replaced
            ' undisposed, and the cleanup block would reach only the new one.
            If objElemCandidates_BestHrefMatchWithCaption_MatchObjs IsNot Nothing Then objElemCandidates_BestHrefMatchWithCaption_MatchObjs.Dispose()
            objElemCandidates_BestHrefMatchWithCaption = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.CandidateType_SearchResult_List)
            objElemCandidates_BestHrefMatchWithCaption_MatchObjs = New CMatchCollection
            objElemCandidates_BestHrefMatchWithCaption_MatchObjs.Diagnostics = mobjDiagnostics
            ' Unlike the first href pass, this one reads every original candidate rather than only
            ' caption survivors. It writes into the reused href variables, so the cleanup block
            ' disposes the result as usual.
            RefineElemSearchByHref(objElemCandidates, _
                                    objElemCandidates_MatchObjs, _
                                    objElemCandidates_BestHrefMatchWithCaption, _
                                    objElemCandidates_BestHrefMatchWithCaption_MatchObjs, _
                                    objAction, _
                                    True)

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                            "FOUND " & objElemCandidates_BestHrefMatchWithCaption.Count & " Candidate Elements based on 'Best HREF Match'.", _
                                            2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                    For i As Integer = 1 To objElemCandidates_BestHrefMatchWithCaption.Count
                        objCandidateElem = GetSearchCandidate_Elem(objElemCandidates_BestHrefMatchWithCaption.Item(i))
                        AddElemTraceItem(MethodBase.GetCurrentMethod, "Elem(" & i & ")", objCandidateElem, 2, genmTraceLineColor.TraceLineColor_Black)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                              "Elem(" & i & ") -> Href='" & mobjTargetBrowserHelper.GetElemAttribute(objCandidateElem, genmElemAttribute.genfElemAttribute_href, vbNullString) & "'", _
                                              2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                    Next
                    mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                End If
            End If

            ' Zero href matches over the full list end the search with Nothing; no fallback
            ' remains in this method after this point.
            If objElemCandidates_BestHrefMatchWithCaption.Count = 0 Then
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                "Failed to find Candidate Elems (with 'Best HREF Match') -> Exit Function", _
                                                1, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                    End If
                End If
                GoTo ExitProc

            ElseIf objElemCandidates_BestHrefMatchWithCaption.Count = 1 Then
                ' A single href match among all originals is the result. Example: 5 originals, 2
                ' parent-table matches and 1 href match return that href match.
                objTargetElem = GetSearchCandidate_Elem(objElemCandidates_BestHrefMatchWithCaption.Item(1))
                objTargetElem_MatchObj.Copy(objElemCandidates_BestHrefMatchWithCaption_MatchObjs.ItemByExtCollectionIndex(1, 0))

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                              "FOUND ONE Candidate Elem based on 'Best HREF Match' -> Exit Function", _
                                              2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                        mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                    End If
                End If
                GoTo ExitProc

            ElseIf objElemCandidates_BestHrefMatchWithCaption.Count > 1 Then
                ' Several href matches go on to the offset pass. From here on, the source-index
                ' pass is the last tie-breaker left.
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                          "Search through candidate elements (with 'Best HREF Match') and refine search to find 'EXACT Element OFFSET Match'.", _
                                          1, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                End If
                ' This disposes an offset pair left by the caption chain before reuse, for the
                ' same reason as the href pair above. The source-index pair is created at most
                ' once on any path, in one of two exclusive branches, so it needs no such step.
                If objElemCandidates_OffsetMatchWithCaptionAndHref IsNot Nothing Then objElemCandidates_OffsetMatchWithCaptionAndHref.Dispose()
                If objElemCandidates_OffsetMatchWithCaptionAndHref_MatchObjs IsNot Nothing Then objElemCandidates_OffsetMatchWithCaptionAndHref_MatchObjs.Dispose()
                objElemCandidates_OffsetMatchWithCaptionAndHref = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.CandidateType_SearchResult_List)
                objElemCandidates_OffsetMatchWithCaptionAndHref_MatchObjs = New CMatchCollection
                objElemCandidates_OffsetMatchWithCaptionAndHref_MatchObjs.Diagnostics = mobjDiagnostics
                ' The offset pass runs over the href survivors from the full list, not over
                ' caption survivors.
                RefineElemSearchByOffset(objElemCandidates_BestHrefMatchWithCaption, _
                                        objElemCandidates_BestHrefMatchWithCaption_MatchObjs, _
                                        objElemCandidates_OffsetMatchWithCaptionAndHref, _
                                        objElemCandidates_OffsetMatchWithCaptionAndHref_MatchObjs, _
                                        objAction)

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                "FOUND " & objElemCandidates_OffsetMatchWithCaptionAndHref.Count & " Candidate Elements based on 'EXACT Element OFFSET Match'.", _
                                                2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                        For i As Integer = 1 To objElemCandidates_OffsetMatchWithCaptionAndHref.Count
                            objCandidateElem = GetSearchCandidate_Elem(objElemCandidates_OffsetMatchWithCaptionAndHref.Item(i))
                            AddElemTraceItem(MethodBase.GetCurrentMethod, "Elem(" & i & ")", objCandidateElem, 2, genmTraceLineColor.TraceLineColor_Black)
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                  "Elem(" & i & "): Offset (L, T, W, H)=(" & objCandidateElem.offsetLeft _
                                                  & "," & objCandidateElem.offsetTop _
                                                  & "," & objCandidateElem.offsetWidth _
                                                  & "," & objCandidateElem.offsetHeight & ")", _
                                                  2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                        Next
                        mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                    End If
                End If

                '--------------------
                '   Case 1:  One Best Match
                '--------------------
                If objElemCandidates_OffsetMatchWithCaptionAndHref.Count = 1 Then
                    ' One exact offset match among the href survivors is the result.
                    objTargetElem = GetSearchCandidate_Elem(objElemCandidates_OffsetMatchWithCaptionAndHref.Item(1))
                    objTargetElem_MatchObj.Copy(objElemCandidates_OffsetMatchWithCaptionAndHref_MatchObjs.ItemByExtCollectionIndex(1, 0))

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                  "FOUND ONE Candidate Elem based on 'Best HREF and Offset Match' -> Exit Function", _
                                                  2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                            mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                        End If
                    End If
                    GoTo ExitProc
                    '--------------------
                    '   Case 2:  MORE THAN ONE
                    '--------------------
                ElseIf objElemCandidates_OffsetMatchWithCaptionAndHref.Count > 1 Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                      "Search through candidate elements (with 'Best HREF' and 'Exact Offset' Matches) and refine search to find 'SOURCE INDEX' Match.", _
                                                      1, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                        End If
                    End If
                    ' Source index is used only in this second chain, here to separate href
                    ' survivors that also tie on exact offset. Example: 3 href matches, 2 of them
                    ' sharing an exact offset, and 1 of those 2 matching on source index return
                    ' that one.
                    objElemCandidates_SourceIndexMatch = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.CandidateType_SearchResult_List)
                    objElemCandidates_SourceIndexMatch_MatchObjs = New CMatchCollection
                    objElemCandidates_SourceIndexMatch_MatchObjs.Diagnostics = mobjDiagnostics
                    RefineElemSearchBySourceIndex(objElemCandidates_OffsetMatchWithCaptionAndHref, _
                                        objElemCandidates_OffsetMatchWithCaptionAndHref_MatchObjs, _
                                        objElemCandidates_SourceIndexMatch, _
                                        objElemCandidates_SourceIndexMatch_MatchObjs, _
                                        objAction)

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            DiagnosticDump_MatchingElems(objElemCandidates_SourceIndexMatch, _
                                                objElemCandidates_SourceIndexMatch_MatchObjs, _
                                                MethodBase.GetCurrentMethod, _
                                                "FOUND " & objElemCandidates_SourceIndexMatch.Count & " Candidate Elems based on 'SOURCE INDEX' Match", _
                                                1, False)
                        End If
                    End If
                    ' Only one source-index match is taken. Several or none leave objTargetElem as
                    ' Nothing, so the method returns Nothing after logging.
                    If objElemCandidates_SourceIndexMatch.Count = 1 Then
                        objTargetElem = GetSearchCandidate_Elem(objElemCandidates_SourceIndexMatch.Item(1))
                        objTargetElem_MatchObj.Copy(objElemCandidates_SourceIndexMatch_MatchObjs.ItemByExtCollectionIndex(1, 0))

                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                      "FOUND ONE Candidate Elem based on 'Best HREF, OFFSET and Source Index Match' -> Exit Function", _
                                                      2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                                mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                            End If
                        End If
                        GoTo ExitProc
                    ElseIf objElemCandidates_SourceIndexMatch.Count > 1 Then
                        ' Several source-index matches are left unresolved. The first of them is
                        ' not taken, so the result stays Nothing.
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                      "FOUND > 1 Candidate Elem based on 'Best HREF, OFFSET and Source Index Match' -> Cannot Trim list any further -> Exit Function", _
                                                      2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                            End If
                        End If

                    ElseIf objElemCandidates_SourceIndexMatch.Count = 0 Then
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                      "FAILED to find ONE Element based on 'Best HREF, OFFSET and Source Index Match' -> Exit Function", _
                                                      1, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                            End If
                        End If
                    End If

                ElseIf objElemCandidates_OffsetMatchWithCaptionAndHref.Count = 0 Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                    "Offset search FAILED to find ANY Elements (with 'Best HREF' and 'Exact Offset' Matches) -> RESTART search (starting with HREF Candidates) to find 'SOURCE INDEX' Match.", _
                                                    1, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                        End If
                    End If
                    ' With no exact offset match, the source-index pass falls back to all href
                    ' survivors, so a failed offset screen does not end the search. Example: 3
                    ' href matches, 0 offset matches and 1 source-index match among the 3 return
                    ' that element.
                    objElemCandidates_SourceIndexMatch = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.CandidateType_SearchResult_List)
                    objElemCandidates_SourceIndexMatch_MatchObjs = New CMatchCollection
                    objElemCandidates_SourceIndexMatch_MatchObjs.Diagnostics = mobjDiagnostics
                    RefineElemSearchBySourceIndex(objElemCandidates_BestHrefMatchWithCaption, _
                                        objElemCandidates_BestHrefMatchWithCaption_MatchObjs, _
                                        objElemCandidates_SourceIndexMatch, _
                                        objElemCandidates_SourceIndexMatch_MatchObjs, _
                                        objAction)

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            DiagnosticDump_MatchingElems(objElemCandidates_SourceIndexMatch, _
                                                objElemCandidates_SourceIndexMatch_MatchObjs, _
                                                MethodBase.GetCurrentMethod, _
                                                "FOUND " & objElemCandidates_SourceIndexMatch.Count & " Candidate Elems based on 'SOURCE INDEX' Match", _
                                                1, False)
                        End If
                    End If
                    ' As in the branch above, only a single source-index match becomes the result.
                    If objElemCandidates_SourceIndexMatch.Count = 1 Then
                        objTargetElem = GetSearchCandidate_Elem(objElemCandidates_SourceIndexMatch.Item(1))
                        objTargetElem_MatchObj.Copy(objElemCandidates_SourceIndexMatch_MatchObjs.ItemByExtCollectionIndex(1, 0))

                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                      "FOUND ONE Candidate Elem based on 'Best HREF and Source Index Match' -> Exit Function", _
                                                      2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                                mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.TraceLineColor_Black)
                            End If
                        End If
                        GoTo ExitProc
                    ElseIf objElemCandidates_SourceIndexMatch.Count > 1 Then
                        ' Several or no source-index matches here are the end of the cascade. No
                        ' pass is left to try, so the result stays Nothing.
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                      "FOUND > 1 Candidate Elem based on 'Best HREF and Source Index Match' -> Failed to Trim list any further -> Exit Function", _
                                                      2, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                            End If
                        End If
                    ElseIf objElemCandidates_SourceIndexMatch.Count = 0 Then
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, _
                                                      "FAILED to find ONE Element based on 'Best HREF and Source Index Match' -> Exit Function", _
                                                      1, 0, False, genmTraceLineColor.TraceLineColor_Black, True, False)
                            End If
                        End If
                    End If


                End If


            End If


        End If


' Every path converges here: the argument check, each single-match pick and the end of both
' chains. The result is therefore assigned in one place, and every stage pair goes through the
' same disposal.
ExitProc:
        ' From here on, errors are ignored instead of being sent to ErrHandler. A failing Dispose
        ' cannot jump back into the handler, and every remaining disposal and the exit trace are
        ' still attempted.
        On Error Resume Next
        RefineElemSearch = objTargetElem

CleanUp:
        ' Clearing the locals does not change the result already assigned; only this method's
        ' references are dropped.
        objCandidateElem = Nothing
        objTargetElem = Nothing

        ' A pair is disposed only if its path created it, and is then set to Nothing. The original
        ' candidate list and its match collection belong to the caller and are not disposed here.
        If objElemCandidates_BestCaptionMatch IsNot Nothing Then
            objElemCandidates_BestCaptionMatch.Dispose()
            objElemCandidates_BestCaptionMatch = Nothing
        End If
        If objElemCandidates_BestCaptionMatch_MatchObjs IsNot Nothing Then
            objElemCandidates_BestCaptionMatch_MatchObjs.Dispose()
            objElemCandidates_BestCaptionMatch_MatchObjs = Nothing
        End If

        ' The href variables may hold the pair from either chain. The disposal before reuse in the
        ' second chain leaves only the latest pair for this step.
        If objElemCandidates_BestHrefMatchWithCaption IsNot Nothing Then
            objElemCandidates_BestHrefMatchWithCaption.Dispose()
            objElemCandidates_BestHrefMatchWithCaption = Nothing
        End If
        If objElemCandidates_BestHrefMatchWithCaption_MatchObjs IsNot Nothing Then
            objElemCandidates_BestHrefMatchWithCaption_MatchObjs.Dispose()
            objElemCandidates_BestHrefMatchWithCaption_MatchObjs = Nothing
        End If

        ' Likewise for the offset variables, which either chain may have filled last.
        If objElemCandidates_OffsetMatchWithCaptionAndHref IsNot Nothing Then
            objElemCandidates_OffsetMatchWithCaptionAndHref.Dispose()
            objElemCandidates_OffsetMatchWithCaptionAndHref = Nothing
        End If
        If objElemCandidates_OffsetMatchWithCaptionAndHref_MatchObjs IsNot Nothing Then
            objElemCandidates_OffsetMatchWithCaptionAndHref_MatchObjs.Dispose()
            objElemCandidates_OffsetMatchWithCaptionAndHref_MatchObjs = Nothing
        End If

        ' The source-index pair exists only if the second chain reached its offset-tie or
        ' offset-miss branch.
        If objElemCandidates_SourceIndexMatch IsNot Nothing Then
            objElemCandidates_SourceIndexMatch.Dispose()
            objElemCandidates_SourceIndexMatch = Nothing
        End If
        If objElemCandidates_SourceIndexMatch_MatchObjs IsNot Nothing Then
            objElemCandidates_SourceIndexMatch_MatchObjs.Dispose()
            objElemCandidates_SourceIndexMatch_MatchObjs = Nothing
        End If

        ' The parent-table pair is still Nothing when the argument check or a caption-chain pick
        ' exited early.
        If objElemCandidates_ParentTableMatch IsNot Nothing Then
            objElemCandidates_ParentTableMatch.Dispose()
            objElemCandidates_ParentTableMatch = Nothing
        End If
        If objElemCandidates_ParentTableMatch_MatchObjs IsNot Nothing Then
            objElemCandidates_ParentTableMatch_MatchObjs.Dispose()
            objElemCandidates_ParentTableMatch_MatchObjs = Nothing
        End If

        If mobjDiagnostics IsNot Nothing Then
            ' The exit trace pairs with the enter trace written near the top.
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod, 1, genmTraceLineColor.TraceLineColor_Black)
        End If
        ' Exit Function keeps the normal path from running into the error handler below it.
        Exit Function

ErrHandler:
        ' Err is copied into locals first so the trace call cannot overwrite the number and
        ' description before they are logged.
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            ' The error is logged only when tracing is on; otherwise it leaves no record and the
            ' cascade simply carries on.
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.TraceLineColor_Red)
        End If
        ' Resume Next continues at the statement after the one that failed. A failing refinement
        ' call therefore leaves its output list as it stood, and the following Count checks choose
        ' the branch. The method still ends through ExitProc and the cleanup block.
        Resume Next
    End Function


#End Region



#Region "    Perform Touch Action"


#End Region

#End Region

End Class
