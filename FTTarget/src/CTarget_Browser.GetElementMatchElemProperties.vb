' Finds candidate HTML elements in a loaded document for a recorded action, choosing how strictly
' to compare each element's name attribute with the action's ElemName. The comparison mode comes
' from the action's ELEM_NAME_VALIDATION extended property, except that names flagged by
' IsDynamicNameOrID_ITI are forced into best-match mode. The complete-name, leading-character,
' trailing-character and ignore modes each build a local candidate list, narrow it with
' TrimElems_ByElemID, and copy what remains into the caller's two collections. When a
' complete-name lookup or a leading/trailing scan finds nothing by name, a best-match pass runs
' instead. That pass re-reads the elements by tag name, trims them by ID, and then applies
' TrimElems_ByElemName_BestMatch. All exits go through one CleanUp label that disposes the local
' collections, and runtime errors are traced before execution resumes at the next statement.
Option Strict Off
Option Explicit On

Imports FTBrowser.CBrowserHelper
Imports FTBrowser.CHTMLDoc
Imports FTBrowser.CSearchCandidates
Imports FTBrowser.HTMLDocWrapper
Imports FTCollection.CGeneric_Collection
Imports JalriRel.CMatchCollection
Imports JalriRel.CMatchObject
Imports EvlaRo.CDiag
Imports FTEncryption.CEncrypt_AES
Imports GalvoTra
Imports FTScriptProject.CAction
Imports FTScriptProject.CTarget
Imports FTTechBrowser.CTargetBrowserHelper
Imports FTWin32.CMSHTML
Imports mshtml
Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public Class CTarget_Browser


    '===================================================================================================================================================================================================================================================================================================================================================================
    '===================================================================================================================================================================================================================================================================================================================================================================
    '------------------------------------------------------------------------------------
    'DESCRIPTION: How to handle ELEM NAME validation when searching for Target ELEM

    '(like "_eventId_submit_NO-TRANSLATE_DO-NOT-TRANSLATE") is variable,
    '      but the leading string is always consistent, then instruct the Project to search for Best Matches first, then apply the consistent LEADING or TRAILING Target Element Name portion when evaluating each candidate Match.
    '------------------------------------------------------------------------------------
    Private Function GetElement_MatchElemProperties(ByRef objAction As FTScriptProject.CAction, ByRef objHTMLDoc As FTBrowser.CHTMLDoc, ByRef objElemCandidates As FTBrowser.CSearchCandidates, ByRef objElemCandidates_MatchObjs As JalriRel.CMatchCollection) As Boolean
        ' Returns True only after a trim step reports success and its result has been passed to
        ' CopyMatchCollection_IHTMLElems for objElemCandidates and objElemCandidates_MatchObjs.
        ' Those two collections belong to the caller and are not disposed here. All intermediate
        ' work happens in the local collections declared below, which CleanUp releases.
        Dim intIdx As Integer
        Dim objElemColl As mshtml.IHTMLElementCollection = Nothing
        Dim objSearchCandidates As FTBrowser.CSearchCandidates = Nothing
        Dim objMatchObjs As JalriRel.CMatchCollection = Nothing
        Dim objBestMatchCandidates As FTBrowser.CSearchCandidates = Nothing
        Dim objBestMatchObjs As JalriRel.CMatchCollection = Nothing
        Dim objMatchObj As JalriRel.CMatchObject = Nothing
        Dim objElem As mshtml.IHTMLElement = Nothing
        ' Set by the BestMatch case, or by the CompleteMatch and Leading/Trailing cases when no
        ' element matches by name, so that the tag-name best-match block after End Select runs.
        Dim blnTryBestMatch As Boolean
        Dim strTargetElemName As String
        Dim strElemName As String
        Dim strElemNameFull As String
        ' This default decides the path if the read of ELEM_NAME_VALIDATION raises. ErrHandler
        ' resumes at the Select with the value still Ignore, so the Ignore case runs.
        Dim enmElemNameValidation As genmElemNameValidation = genmElemNameValidation.enmElemNameValidation_Ignore
        Dim intErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo ErrHandler

        ' Preset to False, so any exit without a successful copy reports no match. This covers the
        ' skipped null-argument case, the failed trims and recovery from an error.
        GetElement_MatchElemProperties = False
        blnTryBestMatch = False

        ' The trace entry written here is paired with AddTraceExit in CleanUp, which every path
        ' through the body reaches.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 2, genmTraceLineColor.enmTraceLineColor_Default)
        End If

        ' Or evaluates all four tests. If any argument is Nothing, the whole search is skipped and
        ' control falls through to CleanUp with the result False.
        If Not (objHTMLDoc Is Nothing Or objAction Is Nothing Or objElemCandidates Is Nothing Or objElemCandidates_MatchObjs Is Nothing) Then
            ' Working candidate list and its match-object collection. In the CompleteMatch and
            ' Leading/Trailing cases, match object N describes candidate N. In the Ignore case and
            ' the best-match pass, objMatchObjs is still empty when it is handed to the trim.
            objSearchCandidates = New FTBrowser.CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.enmSearchCandidateType_HTMLElem)
            objMatchObjs = New JalriRel.CMatchCollection()
            objMatchObjs.Diagnostics = mobjDiagnostics

            ' When IsDynamicNameOrID_ITI returns True, the configured ELEM_NAME_VALIDATION value
            ' is never read and BestMatch is used regardless.
            If IsDynamicNameOrID_ITI(objAction.ElemName) Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "IsDynamicNameOrID_ITI(objAction.ElemName='" & objAction.ElemName & "') = True -> FORCE comparison to be -> genmElemNameValidation.BestMatch", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                End If
                enmElemNameValidation = genmElemNameValidation.enmElemNameValidation_BestMatch
            Else
                enmElemNameValidation = DirectCast(objAction.ExtProp.Value("ELEM_NAME_VALIDATION"), genmElemNameValidation)
            End If

            ' Apart from BestMatch, each case either ends the search itself with GoTo CleanUp or
            ' sets blnTryBestMatch. A value that matches no case leaves blnTryBestMatch False, so
            ' the function returns False.
            Select Case enmElemNameValidation
                Case genmElemNameValidation.enmElemNameValidation_BestMatch
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("+", 2, 100, genmTraceLineColor.enmTraceLineColor_Default)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "enmElemNameValidation_BestMatch -> Search for candidates that 'Best Match' Target's Element Name => '" & objAction.ElemName & "'", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                        mobjDiagnostics.AddTraceDivider("+", 2, 100, genmTraceLineColor.enmTraceLineColor_Default)
                    End If
                    ' Nothing is searched here. The block after End Select does all the work for
                    ' this mode.
                    blnTryBestMatch = True

                Case genmElemNameValidation.enmElemNameValidation_CompleteMatch
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("+", 2, 100, genmTraceLineColor.enmTraceLineColor_Default)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "enmElemNameValidation_CompleteMatch -> Search for candidates that match Target's Element NAME => '" & objAction.ElemName & "'", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                        mobjDiagnostics.AddTraceDivider("+", 2, 100, genmTraceLineColor.enmTraceLineColor_Default)
                    End If

                    ' Looks up elements by the action's full name. Only an empty result leads to
                    ' the best-match pass.
                    objElemColl = objHTMLDoc.HTMLDoc.getElementsByName(objAction.ElemName)

                    ' A non-empty lookup whose ID trim later fails returns False without trying
                    ' best match. Only this empty branch falls back.
                    If mobjTargetBrowserHelper.IsEmptyHTMLElemCollection(objElemColl) Then
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "-> NO Candidate Elems based on 'Complete Match' for Target 'Element NAME' => ('" & objAction.ElemName & "') -> Try Best Match for Elem Name", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                        End If
                        blnTryBestMatch = True
                    Else
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.enmTraceLineColor_Default)
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "FOUND " & objElemColl.length & " Candidate Elems based on 'Complete Match' for 'Element NAME' => ('" & objAction.ElemName & "').", 3, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                            ' The COM collection is 0-based, so trace labels add 1 to match the
                            ' 1-based candidate numbering used below.
                            For intIdx = 0 To objElemColl.length - 1
                                objElem = CType(objElemColl.item(intIdx), mshtml.IHTMLElement)
                                AddElemTraceItem(MethodBase.GetCurrentMethod(), "Elem(" & intIdx + 1 & ")", objElem, 3, genmTraceLineColor.enmTraceLineColor_Default)
                            Next
                            mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.enmTraceLineColor_Default)
                        End If

                        ' Copies every element found by name into the local candidate list, tagged
                        ' with this document's browser key and document key.
                        objSearchCandidates.CopyIHTMLElementCollection(objElemColl, objHTMLDoc.ParentBrowserKey, objHTMLDoc.Key, True)

                        ' Builds one match object per candidate and inserts it at the same 1-based
                        ' index, keeping match N aligned with candidate N for the trim step.
                        For intIdx = 1 To objSearchCandidates.Count
                            objElem = GetSearchCandidate_Elem(objSearchCandidates(intIdx))
                            objMatchObj = New JalriRel.CMatchObject()
                            objMatchObj.Diagnostics = mobjDiagnostics
                            ' Both strings are the target name, because getElementsByName has
                            ' already selected these elements by that name. The record marks the
                            ' ElemName as an exact match for later steps.
                            objMatchObj.AddComparisonString(objAction.ElemName, objAction.ElemName, 0, genmMatchComparisonMethod.enmMatchComparisonMethod_Exact, "ElemName")
                            objMatchObjs.InsertMatchObject(objMatchObj, intIdx)
                            If objMatchObj IsNot Nothing Then
                                ' The local reference is disposed and cleared right after
                                ' insertion, so each iteration starts from a newly created object.
                                objMatchObj.Dispose()
                                objMatchObj = Nothing
                            End If
                        Next

                        ' TrimElems_ByElemID narrows objSearchCandidates and objMatchObjs together
                        ' using the properties named in the trace text. This is the only call in
                        ' the method that passes True as its last argument.
                        If TrimElems_ByElemID(objAction, objSearchCandidates, objMatchObjs, True) Then
                            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "FOUND " & objSearchCandidates.Count & " Elems based on -> TagName, Elem ID, Elem Caption, Elem Type -> Exit Funct ", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                            End If
                            CopyMatchCollection_IHTMLElems(objSearchCandidates, objMatchObjs, objElemCandidates, objElemCandidates_MatchObjs, True)
                            GetElement_MatchElemProperties = True
                            GoTo CleanUp
                        Else
                            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Did NOT find any Elems based on -> TagName, Elem ID, Elem Caption, Elem Type -> Exit Funct ", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                            End If
                            ' Name matches existed, but none survived the trim. Best match is not
                            ' attempted in this case, and the result stays False.
                            GoTo CleanUp
                        End If
                    End If

                Case genmElemNameValidation.enmElemNameValidation_LeadingCharMatch, genmElemNameValidation.enmElemNameValidation_TrailingCharMatch
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("+", 2, 100, genmTraceLineColor.enmTraceLineColor_Default)
                        If enmElemNameValidation = genmElemNameValidation.enmElemNameValidation_LeadingCharMatch Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "enmElemNameValidation_LeadingCharMatch -> Start by searching for Elems with Matching TAGNAME('" & objAction.ElemTagName & "')", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                        ElseIf enmElemNameValidation = genmElemNameValidation.enmElemNameValidation_TrailingCharMatch Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "enmElemNameValidation_TrailingCharMatch -> Start by searching for Elems with Matching TAGNAME('" & objAction.ElemTagName & "')", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                        End If
                        mobjDiagnostics.AddTraceDivider("+", 2, 100, genmTraceLineColor.enmTraceLineColor_Default)
                    End If

                    ' Leading/Trailing modes do their own name comparison, so every element with
                    ' the target's tag name is scanned instead of using a name lookup.
                    objElemColl = objHTMLDoc.HTMLDoc.getElementsByTagName(objAction.ElemTagName)

                    ' Without any element of this tag there is nothing to compare. The best-match
                    ' pass would query the same tag, so the function returns False directly.
                    If mobjTargetBrowserHelper.IsEmptyHTMLElemCollection(objElemColl) Then
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Found NO Elems that Match the Target Elems TAGNAME('" & objAction.ElemTagName & "') -> Return FALSE", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                        End If
                        GoTo CleanUp
                    End If

                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Found " & objElemColl.length & " Elems that Match the Target Elems TAGNAME('" & objAction.ElemTagName & "')", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                        ' intIdx only numbers trace lines. It is set and advanced only while
                        ' tracing is on and has no effect on the search.
                        intIdx = 1
                    End If

                    ' The target name is cut to the configured portion. With
                    ' ELEM_NAME_LEADING_CHARS = 6 and ElemName "orderForm_item_12", it becomes
                    ' "orderF". With ELEM_NAME_TRAILING_CHARS = 4 and "btn_x91_save", it becomes
                    ' "save". A count longer than the name leaves the whole name.
                    strTargetElemName = objAction.ElemName
                    If enmElemNameValidation = genmElemNameValidation.enmElemNameValidation_LeadingCharMatch Then
                        strTargetElemName = Left(strTargetElemName, CInt(objAction.ExtProp.Value("ELEM_NAME_LEADING_CHARS")))
                    ElseIf enmElemNameValidation = genmElemNameValidation.enmElemNameValidation_TrailingCharMatch Then
                        strTargetElemName = Right(strTargetElemName, CInt(objAction.ExtProp.Value("ELEM_NAME_TRAILING_CHARS")))
                    End If

                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("+", 2, 100, genmTraceLineColor.enmTraceLineColor_Default)
                        If enmElemNameValidation = genmElemNameValidation.enmElemNameValidation_LeadingCharMatch Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "enmElemNameValidation_LeadingCharMatch -> Search for candidates that match Target's Leading " & CStr(objAction.ExtProp.Value("ELEM_NAME_LEADING_CHARS")) & " Chars for the Target Elem Name('" & objAction.ElemName & "') => Elem Name to validate='" & Left(objAction.ElemName, CInt(objAction.ExtProp.Value("ELEM_NAME_LEADING_CHARS"))) & "'", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                        ElseIf enmElemNameValidation = genmElemNameValidation.enmElemNameValidation_TrailingCharMatch Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "enmElemNameValidation_TrailingCharMatch -> Search for candidates that match Target's Trailing " & CStr(objAction.ExtProp.Value("ELEM_NAME_TRAILING_CHARS")) & " Chars for the Target Elem Name('" & objAction.ElemName & "') => Elem Name to validate='" & Right(objAction.ElemName, CInt(objAction.ExtProp.Value("ELEM_NAME_TRAILING_CHARS"))) & "'", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                        End If
                        mobjDiagnostics.AddTraceDivider("+", 2, 100, genmTraceLineColor.enmTraceLineColor_Default)
                    End If

                    ' Each element's name attribute is cut by the same count from the same end as
                    ' the target, so only the stable portion of the two names is compared.
                    For Each objElem In objElemColl
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            AddElemTraceItem(MethodBase.GetCurrentMethod(), "Examine Elem(" & intIdx & ")", objElem, 2, genmTraceLineColor.enmTraceLineColor_Default)
                        End If

                        strElemNameFull = mobjTargetBrowserHelper.GetElemAttribute(objElem, genmElemAttribute.enmElemAttribute_Name, Nothing)
                        strElemName = strElemNameFull

                        ' Cuts the element's name exactly as the target was cut. For example, with
                        ' 4 trailing chars, "Btn_77_SAVE" becomes "SAVE". A name shorter than the
                        ' count is kept whole, so it can only equal an equally short target
                        ' portion.
                        If enmElemNameValidation = genmElemNameValidation.enmElemNameValidation_LeadingCharMatch Then
                            strElemName = Left(strElemName, CInt(objAction.ExtProp.Value("ELEM_NAME_LEADING_CHARS")))
                        ElseIf enmElemNameValidation = genmElemNameValidation.enmElemNameValidation_TrailingCharMatch Then
                            strElemName = Right(strElemName, CInt(objAction.ExtProp.Value("ELEM_NAME_TRAILING_CHARS")))
                        End If

                        ' UCase on both sides makes the comparison case-insensitive, so "SAVE"
                        ' equals "save" and the element is accepted.
                        If UCase(strElemName) = UCase(strTargetElemName) Then
                            objMatchObj = New JalriRel.CMatchObject()
                            With objMatchObj
                                .Diagnostics = mobjDiagnostics
                                If enmElemNameValidation = genmElemNameValidation.enmElemNameValidation_LeadingCharMatch Then
                                    ' The match object stores the full element name and the full
                                    ' target name together with the leading/trailing method, not
                                    ' the cut portions.
                                    objMatchObj.AddComparisonString(strElemNameFull, objAction.ElemName, 0, genmMatchComparisonMethod.enmMatchComparisonMethod_LeadingChars, "ElemName")
                                ElseIf enmElemNameValidation = genmElemNameValidation.enmElemNameValidation_TrailingCharMatch Then
                                    objMatchObj.AddComparisonString(strElemNameFull, objAction.ElemName, 0, genmMatchComparisonMethod.enmMatchComparisonMethod_TrailingChars, "ElemName")
                                End If
                            End With

                            ' The candidate is recorded by browser key, document key and the
                            ' element's sourceIndex.
                            objSearchCandidates.AddElemCandidate(objHTMLDoc.ParentBrowserKey, objHTMLDoc.Key, objElem.sourceIndex)
                            ' Inserting at the new Count keeps this match object at the same index
                            ' as the candidate just added.
                            objMatchObjs.InsertMatchObject(objMatchObj, objSearchCandidates.Count)
                            If objMatchObj IsNot Nothing Then
                                objMatchObj.Dispose()
                                objMatchObj = Nothing
                            End If

                            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.enmTraceLineColor_Default)
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Elem(" & intIdx & ") -> (SourceIndex=" & objElem.sourceIndex & ") MATCHES Target Elem Name -> ADD Element to collection of Candidates!!", 3, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                                mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.enmTraceLineColor_Default)
                                ' Advanced in both branches while tracing, so the label tracks
                                ' each examined element and not only the matches.
                                intIdx = intIdx + 1
                            End If
                        Else
                            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                                intIdx = intIdx + 1
                            End If
                        End If
                    Next

                    ' An empty list here means no element's name portion matched the target's
                    ' portion.
                    If DirectCast(objSearchCandidates, FTCollection.CGeneric_Collection).IsEmpty() Then
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            If enmElemNameValidation = genmElemNameValidation.enmElemNameValidation_LeadingCharMatch Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "-> Did NOT find any Candidate Elems based on Target's Leading " & CStr(objAction.ExtProp.Value("ELEM_NAME_LEADING_CHARS")) & " Chars for the Target Elem Name('" & objAction.ElemName & "')", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                            ElseIf enmElemNameValidation = genmElemNameValidation.enmElemNameValidation_TrailingCharMatch Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "-> Did NOT find any Candidate Elems based on Target's Trailing " & CStr(objAction.ExtProp.Value("ELEM_NAME_TRAILING_CHARS")) & " Chars for the Target Elem Name('" & objAction.ElemName & "')", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                            End If
                        End If
                        ' The candidate list is still empty at this point, so the best-match pass
                        ' below starts from a clean list.
                        blnTryBestMatch = True
                    Else
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            If enmElemNameValidation = genmElemNameValidation.enmElemNameValidation_LeadingCharMatch Then
                                DiagnosticDump_MatchingElems(objSearchCandidates, objMatchObjs, MethodBase.GetCurrentMethod(), "enmElemNameValidation_LeadingCharMatch -> FOUND " & objSearchCandidates.Count & " Candidate Elems based on Target's Leading " & CStr(objAction.ExtProp.Value("ELEM_NAME_LEADING_CHARS")) & " Chars for the Target Elem Name('" & objAction.ElemName & "')", 2, False)
                            ElseIf enmElemNameValidation = genmElemNameValidation.enmElemNameValidation_TrailingCharMatch Then
                                DiagnosticDump_MatchingElems(objSearchCandidates, objMatchObjs, MethodBase.GetCurrentMethod(), "enmElemNameValidation_TrailingCharMatch -> FOUND " & objSearchCandidates.Count & " Candidate Elems based on Target's Trailing " & CStr(objAction.ExtProp.Value("ELEM_NAME_TRAILING_CHARS")) & " Chars for the Target Elem Name('" & objAction.ElemName & "')", 2, False)
                            End If
                        End If

                        ' Only elements that matched by name portion reach this trim. If it fails,
                        ' the function returns False without trying best match.
                        If TrimElems_ByElemID(objAction, objSearchCandidates, objMatchObjs, False) Then
                            CopyMatchCollection_IHTMLElems(objSearchCandidates, objMatchObjs, objElemCandidates, objElemCandidates_MatchObjs, True)
                            GetElement_MatchElemProperties = True
                            GoTo CleanUp
                        Else
                            GoTo CleanUp
                        End If
                    End If

                Case genmElemNameValidation.enmElemNameValidation_Ignore
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("+", 2, 100, genmTraceLineColor.enmTraceLineColor_Default)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "enmElemNameValidation_Ignore -> Search for candidates that match Target's Element NAME => '" & objAction.ElemName & "'", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                        mobjDiagnostics.AddTraceDivider("+", 2, 100, genmTraceLineColor.enmTraceLineColor_Default)
                    End If

                    ' Ignore mode does no name comparison. Every element with the target tag
                    ' becomes a candidate, and only TrimElems_ByElemID decides which remain.
                    objElemColl = objHTMLDoc.HTMLDoc.getElementsByTagName(objAction.ElemTagName)

                    If mobjTargetBrowserHelper.IsEmptyHTMLElemCollection(objElemColl) Then
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Found NO Elems that Match the Target Elems TAGNAME('" & objAction.ElemTagName & "')", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                        End If
                        GoTo CleanUp
                    End If

                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Found " & objElemColl.length & " Elems that Match the Target Elems TAGNAME('" & objAction.ElemTagName & "')", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                    End If

                    ' Copies every tag match into the still-empty candidate list before trimming.
                    objSearchCandidates.CopyIHTMLElementCollection(objElemColl, objHTMLDoc.ParentBrowserKey, objHTMLDoc.Key, True)

                    If TrimElems_ByElemID(objAction, objSearchCandidates, objMatchObjs, False) Then
                        CopyMatchCollection_IHTMLElems(objSearchCandidates, objMatchObjs, objElemCandidates, objElemCandidates_MatchObjs, True)
                        GetElement_MatchElemProperties = True
                        GoTo CleanUp
                    Else
                        GoTo CleanUp
                    End If
            End Select

            ' Reached only from BestMatch, an empty CompleteMatch lookup or an empty
            ' Leading/Trailing scan. In each of these, no candidate was added, so
            ' objSearchCandidates and objMatchObjs are empty here.
            If blnTryBestMatch Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    ' The "Resort" message is written whenever the configured setting is not
                    ' BestMatch. That covers both a fallback from another mode and BestMatch
                    ' forced by a dynamic name.
                    If DirectCast(objAction.ExtProp.Value("ELEM_NAME_VALIDATION"), genmElemNameValidation) <> genmElemNameValidation.enmElemNameValidation_BestMatch Then
                        mobjDiagnostics.AddTraceDivider("+", 2, 100, genmTraceLineColor.enmTraceLineColor_Default)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Resort to Search for candidates that 'Best Match' Target's Element Name => '" & objAction.ElemName & "' -> Start by searching for Elems with Matching TAGNAME('" & objAction.ElemTagName & "')", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                        mobjDiagnostics.AddTraceDivider("+", 2, 100, genmTraceLineColor.enmTraceLineColor_Default)
                    End If
                End If

                ' A fresh tag-name query for this pass. An empty result leaves the return value
                ' False.
                objElemColl = objHTMLDoc.HTMLDoc.getElementsByTagName(objAction.ElemTagName)

                If mobjTargetBrowserHelper.IsEmptyHTMLElemCollection(objElemColl) Then
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Found NO Elems that Match the Target Elems TAGNAME('" & objAction.ElemTagName & "')", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                    End If
                Else
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Found " & objElemColl.length & " Elems that Match the Target Elems TAGNAME('" & objAction.ElemTagName & "') -> Search for candidates that 'Best Match' Targets Element Name('" & objAction.ElemName & "')", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                    End If

                    ' Every element with the target's tag becomes a candidate before any name
                    ' check is applied.
                    objSearchCandidates.CopyIHTMLElementCollection(objElemColl, objHTMLDoc.ParentBrowserKey, objHTMLDoc.Key, True)

                    ' Best-match ranking runs only on candidates that first pass the ID trim. If
                    ' that trim fails, the function returns False.
                    If Not TrimElems_ByElemID(objAction, objSearchCandidates, objMatchObjs, False) Then
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Found NO Elems that Match the Target Element ID ('" & objAction.ElemID & "') -> Return False", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                        End If
                    Else
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Found " & objSearchCandidates.Count & " Elems that Match Target Elem ID ('" & objAction.ElemID & "'), Elem Caption ('" & objAction.Caption & "') and Elem Type ('" & objAction.ElemType & "')", 2, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                        End If

                        ' Separate collections receive the result of
                        ' TrimElems_ByElemName_BestMatch, while objSearchCandidates and
                        ' objMatchObjs serve as its input. Both are disposed in CleanUp after
                        ' their contents are copied out.
                        objBestMatchCandidates = New FTBrowser.CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.enmSearchCandidateType_HTMLElem)
                        objBestMatchObjs = New JalriRel.CMatchCollection()
                        objBestMatchObjs.Diagnostics = mobjDiagnostics

                        ' Compares the remaining candidates against the full ElemName. Success is
                        ' the only way this pass returns True.
                        If TrimElems_ByElemName_BestMatch(objSearchCandidates, objMatchObjs, objAction.ElemName, objBestMatchCandidates, objBestMatchObjs, True) Then
                            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                                DiagnosticDump_MatchingElems(objBestMatchCandidates, objBestMatchObjs, MethodBase.GetCurrentMethod(), "Found " & objBestMatchCandidates.Count & " Elems that 'Best Match' -> Target's Elem Name ('" & objAction.ElemName & "')", 1, False)
                            End If
                            ' The caller receives the best-match selection, not the wider
                            ' ID-trimmed list.
                            CopyMatchCollection_IHTMLElems(objBestMatchCandidates, objBestMatchObjs, objElemCandidates, objElemCandidates_MatchObjs, True)
                            GetElement_MatchElemProperties = True
                        Else
                            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Found NO 'Best Match' Elems for -> Target Elem Name ('" & objAction.ElemName & "') -> Return FALSE", 1, 0, False, genmTraceLineColor.enmTraceLineColor_Default, True, False)
                            End If
                        End If
                    End If
                End If
            End If
        End If

CleanUp:
        ' Errors during cleanup are ignored, so one failed Dispose neither stops the others nor
        ' re-enters ErrHandler.
        On Error Resume Next
        ' These hold COM element references or an already disposed match object, so they are only
        ' cleared, not disposed.
        objMatchObj = Nothing
        objElemColl = Nothing
        objElem = Nothing

        ' Only the method's own collections are disposed here. The caller's objElemCandidates and
        ' objElemCandidates_MatchObjs are left untouched.
        If objBestMatchCandidates IsNot Nothing Then
            objBestMatchCandidates.Dispose()
            objBestMatchCandidates = Nothing
        End If
        If objBestMatchObjs IsNot Nothing Then
            objBestMatchObjs.Dispose()
            objBestMatchObjs = Nothing
        End If
        If objSearchCandidates IsNot Nothing Then
            objSearchCandidates.Dispose()
            objSearchCandidates = Nothing
        End If
        If objMatchObjs IsNot Nothing Then
            objMatchObjs.Dispose()
            objMatchObjs = Nothing
        End If

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 2, genmTraceLineColor.enmTraceLineColor_Default)
        End If
        Exit Function

ErrHandler:
        ' The error number and description are saved before tracing. They are reported only when
        ' tracing is on; otherwise the error leaves no record.
        intErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.enmTraceLineColor_Error)
        End If
        ' Resume Next continues at the statement after the one that failed, with whatever state
        ' the search had. The return value changes only if a later assignment to True runs, and
        ' execution still ends through CleanUp.
        Resume Next
    End Function

End Class
