Option Strict Off
Option Explicit On

Imports JalriRel.CMatchDescriptions
Imports MiraRex.CErrors
Imports EvlaRo.CDiag
Imports GalvoTra
Imports GalvoTra.CEnums
Imports FTScriptProject.CActions
Imports FTScriptProject.CAction
Imports FTTech.CTechnologies
Imports FTTechBrowser.CTargetHelpers
Imports FTBrowser.CSearchCandidates
Imports JalriRel.CMatchCollection
Imports FTBrowser.CBrowsers

Imports mshtml
Imports VB = Microsoft.VisualBasic

Partial Public Class CTarget_Browser
    Implements IDisposable

#Region "ElementFiltering"

    ''' <summary>
    ''' Unlike the other refine methods, this one filters objElemCandidates and
    ''' objElemCandidates_MatchObjs in place. A candidate survives only if all four ITI values (main
    ''' section, subsection, left label text, left label position) equal those stored in
    ''' objAction.ExtProp.
    ''' </summary>
    Private Sub RefineElemSearch_ITI_Elems(ByRef objElemCandidates As FTBrowser.CSearchCandidates,
                                           ByRef objElemCandidates_MatchObjs As JalriRel.CMatchCollection,
                                           ByRef objAction As FTScriptProject.CAction
                                           )
        '********************************************************************************************************************
        'DESCRIPTION:   Looks thru the list of 'objElemCandidates' and returns ONLY those Elements that matched the target 
        '               element's Info to Interact (ITI) properties. These ITI Properties are:
        '               - LeftLabel (decoded label that goes before the Elem)
        '               - LeftLabelPos (0-based occurance #, if LeftLabel repeats in Section/SubSection)
        '               - MainSection (decoded UPPERCASE MainSection text (i.e. 'GIS', 'FEATURE MANAGER'))
        '               - SubSection (decoded UPPERCASE MainSection text (i.e. 'ROLES', 'SERVER SETTINGS'))
        '
        '               NOTE: Only ONE Elem meets the above criteria. However, as a preliminary step, this function
        '               will return the Elem Leading/Tailing SPACE variations of the target element
        '
        'RETURNS:       1. Modified objElemCandidates is returned as an array of matching elements after the ITI Search
        '               2. Modified objElemCandidates_MatchObjs is returned as an array of corresponding MatchObjects after the ITI Search
        'CREATED:       Nov. 19, 2020
        ' MODIFIED:     01/24/21
        '********************************************************************************************************************
        Dim i As Integer
        Dim intLeftLabelPos As Integer
        Dim objElem As mshtml.IHTMLElement = Nothing
        Dim objMatchingElems As FTBrowser.CSearchCandidates = Nothing
        Dim objMatchingElems_MatchObjs As JalriRel.CMatchCollection = Nothing
        Dim objMatchObject As JalriRel.CMatchObject = Nothing
        Dim strLeftLabel_Elem As String = ""
        Dim strSubSection_Elem As String = ""
        Dim strMainSection_Elem As String = ""

        Const THIS_PROC_NAME As String = "RefineElemSearch_ITI_Elems"

        On Error GoTo ErrorHandler

        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
            ' Don't need to do anything unless Tracing is turned on
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, _TRACE_LEVEL1, genmTraceLineColor.DEFAULT_COLOR)
        End If

        If (objAction Is Nothing) Or (objElemCandidates Is Nothing) Or (objElemCandidates_MatchObjs Is Nothing) Then

        ElseIf IsActionTargetAnITIElemWithLeftLabel(objAction) = False Then

            'Elem is NOT an ITI element wit som meaningfull text in its 'LEFT LABEL'. NO POINT in 
            'going any further for THIS VERSION of the comparison algorithim

        Else
            ' STEP 1: Create List of candidates with EXACT MATCH to Target's ITI Elem Properties

            ' Save each Elem as a matching item in objElemCandidate_MatchObjs!
            objMatchingElems = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.CT_ELEM)
            objMatchingElems_MatchObjs = New CMatchCollection
            objMatchingElems_MatchObjs.Diagnostics = mobjDiagnostics

            If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                mobjDiagnostics.AddTraceDivider("-", _TRACE_LEVEL2)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                "Find Target ITI Elem with a Left Label -> " & "MainSection='" & objAction.ExtProp.Value("ITI_MAINSECTION_TEXT") & "' -> " &
                                                               "SubSection='" & objAction.ExtProp.Value("ITI_SUBSECTION_TEXT") & "' -> " &
                                                               "LeftLabel='" & objAction.ExtProp.Value("ITI_LEFT_LABEL_TEXT") & "' -> " &
                                                               "LeftLabelPos='" & objAction.ExtProp.Value("ITI_LEFT_LABEL_POS_INDEX") & "'",
                        _TRACE_LEVEL2,,,, True)
                mobjDiagnostics.AddTraceDivider("-", _TRACE_LEVEL2)
            End If

            For i = 1 To objElemCandidates_MatchObjs.Count
                objMatchObject = objElemCandidates_MatchObjs.Item(i)       ' <- SPECIFIC Objects Candidate that we're testing!
                ' The candidate is picked through the match object's ExtCollectionIndex, not
                ' through i, because position i in the match collection need not equal the
                ' candidate's position in objElemCandidates.
                objElem = GetSearchCandidate_Elem(objElemCandidates(objMatchObject.ExtCollectionIndex)) ' <- This is the Elem that we need to test for Content matching!

                If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                    AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                     "Examine Elem(" & i & ")",
                                     objElem,
                                     _TRACE_LEVEL2)
                End If

                ' strLeftLabel_Elem, strSubSection_Elem, strMainSection_Elem and intLeftLabelPos
                ' are filled by this call. They are compared only when it returns True, and the
                ' same variables are reused for every candidate.
                If IsITIElemWithLeftLabel(objElem, strLeftLabel_Elem, strSubSection_Elem, strMainSection_Elem, intLeftLabelPos) = True Then
                    ' All four must be equal. A difference in any one, including the position
                    ' index alone, rejects the candidate.
                    If (objAction.ExtProp.Value("ITI_MAINSECTION_TEXT") = strMainSection_Elem) And
                               (objAction.ExtProp.Value("ITI_SUBSECTION_TEXT") = strSubSection_Elem) And
                               (objAction.ExtProp.Value("ITI_LEFT_LABEL_TEXT") = strLeftLabel_Elem) And
                               (objAction.ExtProp.Value("ITI_LEFT_LABEL_POS_INDEX") = intLeftLabelPos) Then
                        ' YES! We MATCH!!! Make it so!!!
                        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                            mobjDiagnostics.AddTraceDivider("+", _TRACE_LEVEL3)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                            "Elem(" & i & ") IS an ITI Elem with a Left Label -> " & "MainSection='" & strMainSection_Elem & "' -> " &
                                                          "SubSection='" & strSubSection_Elem & "' -> " &
                                                          "LeftLabel='" & strLeftLabel_Elem & "' -> " &
                                                          "LeftLabelPos='" & intLeftLabelPos & "'",
                            _TRACE_LEVEL3,,,, True)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                         "Elem(" & i & ") -> MATCHES the Target ITI Elem -> ADD it to the Collection!",
                                                         _TRACE_LEVEL3,,,, True)
                            mobjDiagnostics.AddTraceDivider("+", _TRACE_LEVEL3)
                        End If
                        ' The order here is fixed: append the candidate, set ExtCollectionIndex to
                        ' the new Count, then store the match object. For example, the third match
                        ' found gets ExtCollectionIndex 3, pointing at entry 3 of
                        ' objMatchingElems, whatever its index was in objElemCandidates.
                        objMatchingElems.AddElemCandidate(objElemCandidates(objMatchObject.ExtCollectionIndex).ParentBrowserKey,
                                                          objElemCandidates(objMatchObject.ExtCollectionIndex).HTMLDocKey,
                                                          objElemCandidates(objMatchObject.ExtCollectionIndex).ElemSourceIndex)
                        ' Re-syncronize MatchObject's 'ExtCollectionIndex' to point to the NEW CSearchCandidate Entry!
                        objMatchObject.ExtCollectionIndex = objMatchingElems.Count
                        objMatchingElems_MatchObjs.AddMatchObject(objMatchObject, True)
                    Else
                        ' NOPe!!! This is the WRONG ITI Elem!
                        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                        "Elem(" & i & ") IS an ITI Elem with a Left Label " & "(but does NOT match Target Elem) -> " & "MainSection='" & strMainSection_Elem & "' -> " &
                                                      "SubSection='" & strSubSection_Elem & "' -> " &
                                                      "LeftLabel='" & strLeftLabel_Elem & "' -> " &
                                                      "LeftLabelPos='" & intLeftLabelPos & "'",
                            _TRACE_LEVEL2,,,, True)
                        End If
                    End If
                Else
                    ' NOT an ITI Elem with a Left Label -> SKIP IT!
                    If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Elem(" & i & ") is NOT an ITI Elem with a Left Label",
                                                     _TRACE_LEVEL2,,,, True)
                    End If
                End If

                ' Prepare  for next loop
                objElem = Nothing
                objMatchObject = Nothing
            Next
        End If

ErrorHandler_Exit: 
        ' Cleanup runs under On Error Resume Next so a failure here cannot jump back to
        ' ErrorHandler, and the trace-exit line is still reached.
        On Error Resume Next

        ' STEP 2: Return filtered candidate parent CBrowser BrowserKeys and ElementSourceIndexes 
        If (objMatchingElems IsNot Nothing) AndAlso (Not objMatchingElems.IsEmpty) Then
            If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                DiagnosticDump_MatchingElems(objMatchingElems, objMatchingElems_MatchObjs,
                        System.Reflection.MethodBase.GetCurrentMethod(),
                        "FOUND " & objMatchingElems.Count & " MATCHING Candidate Elems based " &
                                                "on 'ITI Element With Left Label' Properties",
                        _TRACE_LEVEL2)
            End If
            objElemCandidates.Copy(objMatchingElems, True)
            objElemCandidates_MatchObjs.Copy(objMatchingElems_MatchObjs, True)
        End If

        If objMatchObject IsNot Nothing Then objMatchObject = Nothing
        If objElem IsNot Nothing Then objElem = Nothing
        If objMatchingElems IsNot Nothing Then objMatchingElems = Nothing
        If objMatchingElems_MatchObjs IsNot Nothing Then
            ' Dispose runs only after the Copy calls above have read this collection.
            objMatchingElems_MatchObjs.Dispose()
            objMatchingElems_MatchObjs = Nothing
        End If

        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
            ' Don't need to do anything unless Tracing is turned on
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, _TRACE_LEVEL1, genmTraceLineColor.DEFAULT_COLOR)
        End If

        Exit Sub

ErrorHandler: 
        ' Err.Number and Err.Description are read first, because the trace calls that follow could
        ' reset Err.
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, genmTraceLineColor.ERROR_COLOR)
        End If
        ' Resume Next continues at the statement after the one that failed, so an error on one
        ' candidate does not stop the loop over the rest. The error is recorded only when tracing
        ' is on.
        Resume Next

    End Sub

    ''' <summary>
    ''' Results go to objResultingCandidateElems and its match collection, which are cleared on
    ''' entry. objElemCandidates itself is not modified. With CaptionCheckMode 0 or 1, both outputs
    ''' come back empty.
    ''' </summary>
    Private Sub RefineElemSearchByCaption(ByRef objElemCandidates As FTBrowser.CSearchCandidates,
                                          ByRef objElemCandidates_MatchObjs As JalriRel.CMatchCollection,
                                          ByRef objResultingCandidateElems As FTBrowser.CSearchCandidates,
                                          ByRef objResultingCandidateElems_MatchObjs As JalriRel.CMatchCollection,
                                          ByRef objAction As FTScriptProject.CAction,
                                          ByVal blnReturnBestMatchGroupOnly As Boolean
                                          )
        '********************************************************************************************************************
        'DESCRIPTION:   Return CSearchCandidates for TargetElem that have the 'closest match' to TargetElem's Caption
        '               - Grade each Element by how CLOSE it matches the Target Element's CAPTION (exact match better than partial)
        '               - Return 'blnReturnBestMatchGroupOnly' to control: Returns ONLY ONE ORDERED LIST based on ABSOLUTE BEST MATCH 
        '                 with TOP GRADE. Otherwise, returns complete GRADED list of candidates thru the 'objResultingCandidateElems'
        'RETURNS:       1. Modified objResultingCandidateElems is returned as an array of matching elements after the Caption Search
        '               2. Modified objResultingCandidateElems_MatchingObjs is returned as an array of corresponding MatchObjects after the Caption Search
        'CREATED:       June 23, 2021
        'MODIFIED:      12/15/21
        '********************************************************************************************************************
        Dim strElemCaption As String
        Dim strTargetCaption As String
        Dim lngElemIndex As Integer
        Dim objMatchObject As JalriRel.CMatchObject = Nothing
        Dim lngMaxChars_TargetCaption As Integer
        Dim lngTotalElems As Integer
        Dim objElem As mshtml.IHTMLElement = Nothing

        Const THIS_PROC_NAME As String = "RefineElemSearchByCaption"

        On Error GoTo ErrorHandler

        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
            ' Don't need to do anything unless Tracing is turned on
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, _TRACE_LEVEL2, genmTraceLineColor.DEFAULT_COLOR)
        End If

        If (objAction Is Nothing) Or
            (objElemCandidates Is Nothing) Or
            (objElemCandidates_MatchObjs Is Nothing) Or
            (objResultingCandidateElems Is Nothing) Or
            (objResultingCandidateElems_MatchObjs Is Nothing) Then
        Else

            ' Reset the Collections to Empty!
            objResultingCandidateElems.ClearCollection()
            objResultingCandidateElems_MatchObjs.ClearCollection(True)

            If (objAction.CaptionCheckMode = 0) Or
                (objAction.CaptionCheckMode = 1) Then
                ' ====================================================================================
                ' NOTE: EXACT Caption Match is treated thru the old mechanism. No need to handle it
                ' again here'
                ' ====================================================================================
            Else
                'Save each Elem as a matching item in objMatchingElements_MatchObjs!
                strTargetCaption = UCase(Left(objAction.Caption, objAction.CaptionCheckLen))

                ' strTargetCaption holds only the first CaptionCheckLen characters of the recorded
                ' caption, upper-cased. For example, a caption of "Save Changes" with
                ' CaptionCheckLen 4 gives "SAVE". A CaptionCheckLen longer than the caption uses
                ' the whole caption.
                If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                 "Search Candidate Elems for -> " & "Best '" & "Leading " & objAction.CaptionCheckLen & " Chars' Caption Match -> " &
                                                 "Target Caption='" & strTargetCaption & "' -> " & "There are " & objElemCandidates.Count & "candidates.",
                                                 _TRACE_LEVEL2,,,, True)
                End If

                lngTotalElems = objElemCandidates.Count
                ' Every candidate is copied to the results whatever its comparison outcome. This
                ' loop removes nothing; only the TrimToFirstMatchGroup step below drops
                ' candidates.
                For lngElemIndex = 1 To lngTotalElems
                    objElem = GetSearchCandidate_Elem(objElemCandidates(lngElemIndex))
                    strElemCaption = mobjTargetBrowserHelper.GetElemCaption(objElem)
                    ' The match object is found by the candidate's position in objElemCandidates.
                    ' Each candidate therefore needs a match object whose ExtCollectionIndex
                    ' equals that position.
                    objMatchObject = objElemCandidates_MatchObjs.ItemByExtCollectionIndex(lngElemIndex) ' <- SPECIFIC Objects Candidate that we're testing!
                    objMatchObject.AddComparisonString(strElemCaption, strTargetCaption, 0, genmMatchComparisonMethod.CONTAINS, "ElemCaption")

                    objResultingCandidateElems.AddElemCandidate(objElemCandidates(lngElemIndex).ParentBrowserKey,
                                                                objElemCandidates(lngElemIndex).HTMLDocKey,
                                                                objElemCandidates(lngElemIndex).ElemSourceIndex)
                    ' The position passed is that of the candidate just added, so entry k of the
                    ' match results belongs to entry k of the candidate results.
                    objResultingCandidateElems_MatchObjs.InsertMatchObject(objMatchObject, objResultingCandidateElems.Count)

                Next

                If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                    DiagnosticDump_MatchingElems(objResultingCandidateElems, objResultingCandidateElems_MatchObjs,
                                                 System.Reflection.MethodBase.GetCurrentMethod(),
                                                 "Elems GRADED based on " & "'" & "Best Match' for -> " & "Target's Caption ('" & strTargetCaption & "')",
                                                 _TRACE_LEVEL1)
                End If

                ' When False, every graded candidate is returned, including those whose caption
                ' comparison scored lowest.
                If blnReturnBestMatchGroupOnly Then

                    If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                     "blnReturnBestMatchGroupOnly = True -> ONLY RETURN the FIRST (and BEST) Match Group in objResultingCandidateElems",
                                                     _TRACE_LEVEL2,,,, True)

                    End If

                    ' The sync must follow the trim, so the candidate list matches the trimmed
                    ' match collection. Swapping the two calls would leave candidates from outside
                    ' the best group.
                    objResultingCandidateElems_MatchObjs.TrimToFirstMatchGroup()
                    objResultingCandidateElems.SyncCollectionWithMatchCollection(objResultingCandidateElems_MatchObjs)

                    If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                        DiagnosticDump_MatchingElems(objResultingCandidateElems, objResultingCandidateElems_MatchObjs,
                                                 System.Reflection.MethodBase.GetCurrentMethod(),
                                                 "Aft TrimToFirstMatchGroup -> Best Match Group for -> Target's Caption ('" & strTargetCaption & "')",
                                                 _TRACE_LEVEL1)
                    End If

                Else
                    If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                     "blnReturnBestMatchGroupOnly = False -> RETURN ALL Match Groups in objResultingCandidateElems",
                                                     _TRACE_LEVEL2,,,, True)
                    End If
                End If
            End If
        End If

ErrorHandler_Exit: 
        On Error Resume Next

        If objElem IsNot Nothing Then objElem = Nothing

        If objMatchObject IsNot Nothing Then objMatchObject = Nothing

        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
            ' Don't need to do anything unless Tracing is turned on
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, _TRACE_LEVEL2, genmTraceLineColor.DEFAULT_COLOR)
        End If

        Exit Sub

ErrorHandler: 
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, genmTraceLineColor.ERROR_COLOR)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Same flow as RefineElemSearchByCaption, except the whole href is compared, with no
    ''' leading-character limit. One extra pass drops candidates whose href match string is only a
    ''' bare scheme.
    ''' </summary>
    Private Sub RefineElemSearchByHref(ByRef objElemCandidates As FTBrowser.CSearchCandidates,
                                       ByRef objElemCandidates_MatchObjs As JalriRel.CMatchCollection,
                                       ByRef objResultingCandidateElems As FTBrowser.CSearchCandidates,
                                       ByRef objResultingCandidateElems_MatchObjs As JalriRel.CMatchCollection,
                                       ByRef objAction As FTScriptProject.CAction,
                                       ByVal blnReturnBestMatchGroupOnly As Boolean
                                       )
        '********************************************************************************************************************
        'DESCRIPTION:   Return CSearchCandidates for TargetElem that have the 'closest match' to TargetElem's Href
        '               - Grade each Element by how CLOSE it matches the Target Element's Href (exact match better than partial)
        '               - Return 'blnReturnBestMatchGroupOnly' to control: Returns ONLY ONE ORDERED LIST based on ABSOLUTE BEST MATCH 
        '                 with TOP GRADE. Otherwise, returns complete GRADED list of candidates thru the 'objResultingCandidateElems'
        'RETURNS:       1. Modified objResultingCandidateElems is returned as an array of matching elements after the Href Search
        '               2. Modified objResultingCandidateElems_MatchingObjs is returned as an array of corresponding MatchObjects after the Href Search
        'CREATED:       December 14, 2021
        'MODIFIED:      12/23/21
        '********************************************************************************************************************
        Dim strCandidateElemHref As String
        Dim strTargetHref As String
        Dim i As Integer
        Dim objElem As mshtml.IHTMLElement = Nothing
        Dim x As Integer
        Dim objMatchObject As JalriRel.CMatchObject = Nothing
        Dim strMatchString As String
        Dim lngColCandidatesCount As Integer
        Dim intElemIndex As Integer

        Const THIS_PROC_NAME As String = "RefineElemSearchByHref"

        On Error GoTo ErrorHandler

        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
            ' Don't need to do anything unless Tracing is turned on
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, _TRACE_LEVEL2, genmTraceLineColor.DEFAULT_COLOR)
        End If

        If (objAction Is Nothing) Or
            (objElemCandidates Is Nothing) Or
            (objElemCandidates_MatchObjs Is Nothing) Or
            (objResultingCandidateElems Is Nothing) Or
            (objResultingCandidateElems_MatchObjs Is Nothing) Then
        Else

            ' Reset the Collections to Empty!
            objResultingCandidateElems.ClearCollection()
            objResultingCandidateElems_MatchObjs.ClearCollection(True)

            'Save each Elem as a matching item in objMatchingElements_MatchObjs!
            strTargetHref = UCase(objAction.ElemHref)

            If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                             "Search Candidate Elems for -> " & "Best " & "HREF Match -> " &
                                             "Target HREF='" & objAction.ElemHref & "' -> " & "There are " & objElemCandidates.Count & "candidates.",
                                             _TRACE_LEVEL2,,,, True)
            End If

            lngColCandidatesCount = objElemCandidates.Count
            For intElemIndex = 1 To lngColCandidatesCount
                objElem = GetSearchCandidate_Elem(objElemCandidates(intElemIndex))
                strCandidateElemHref = mobjTargetBrowserHelper.GetElemAttribute(objElem, genmElemAttribute.ELEM_ATTRIBUTE_HREF)
                objMatchObject = objElemCandidates_MatchObjs.ItemByExtCollectionIndex(intElemIndex)
                objMatchObject.AddComparisonString(strCandidateElemHref, strTargetHref, 0, genmMatchComparisonMethod.CONTAINS, "Href")

                objResultingCandidateElems.AddElemCandidate(objElemCandidates(intElemIndex).ParentBrowserKey,
                                                            objElemCandidates(intElemIndex).HTMLDocKey,
                                                            objElemCandidates(intElemIndex).ElemSourceIndex)
                objResultingCandidateElems_MatchObjs.InsertMatchObject(objMatchObject, objResultingCandidateElems.Count)
            Next

            'case14950-a section is added to remove "HTTP" or "FTP" or their combination with   HTTP:// ,HTTPS://,FTP://,FTPS:// as a match because it's too generic.
            'This has to be done here becasue CStrings.CharConvertCaptionComparison uses enmMatchType MatchAllStrings for Href and this enum doesn't have a none option for generic removal.
            'This algorithm is adapted from weight adjusted loop RefineElemSearchByCaption.
            'Note that objResultingCandidateElems_MatchObjs is an one way arrow that starts big at first matched item and filtered down to the last matched item.
            'Here we'll just use CMatchCollection.RemoveMatchObject to eliminate the bad elem from it.

            Dim m As Integer
            Dim n As Integer
            m = 1  'this marks the starting Elem to check
            ' This Do loop rescans after each removal. m remembers where the last pass stopped.
            ' After a removal, m still holds the removed item's slot, which now holds the
            ' following item, so the next pass starts there and skips nothing. When a pass finds
            ' nothing generic, m ends past the last index and the loop stops.
            Do While m <= objResultingCandidateElems_MatchObjs.Count 'we how many elems to check until we run out of match obj, if this matchTarget is end of the array then the loop ends.
                For n = m To objResultingCandidateElems_MatchObjs.Count 'we'll loop through tha match obj array
                    objMatchObject = objResultingCandidateElems_MatchObjs.Item(n)      ' <- SPECIFIC Objects Candidate that we're testing!
                    strMatchString = objMatchObject.GetMatchStringByDescription("Href")  'this is the beginning of the loop, we get it to check this particular elem and make sure it's not a generic name like "HTTP" or "HTTPS" or its combination with "HTTP://" or "HTTPS://' or 'FTP" and so on.
                    m = n  'we'll set the next starting cell after this cycle just in case we need to remove this element for being too generic.
                    If UCase(strMatchString) = "HTTP" Or UCase(strMatchString) = "HTTP://" Or UCase(strMatchString) = "HTTPS" Or UCase(strMatchString) = "HTTPS://" Or UCase(strMatchString) = "FTP" Or UCase(strMatchString) = "FTP://" Or UCase(strMatchString) = "FTPS" Or UCase(strMatchString) = "FTPS://" Then 'if it's too generic then
                        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                            mobjDiagnostics.AddTraceDivider("*", _TRACE_LEVEL2)
                            ' objElem is looked up only inside the trace block and is used only
                            ' for trace output. It is found through ExtCollectionIndex into
                            ' objResultingCandidateElems, not through n.
                            objElem = GetSearchCandidate_Elem(objResultingCandidateElems(objMatchObject.ExtCollectionIndex))
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                         "Element's Matching String(" & "'" & strMatchString & "'" & ") is too GENERIC to accept as a match -> REMOVE candidate from Collection!",
                                                         _TRACE_LEVEL3,,,, True)
                            AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                             "Elem(" & n & ")",
                                             objElem,
                                             _TRACE_LEVEL3)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                         "Elem(" & n & ") -> " & "href=" & "'" & mobjTargetBrowserHelper.GetElemAttribute(objElem, genmElemAttribute.ELEM_ATTRIBUTE_HREF) & "'",
                                                         _TRACE_LEVEL3,,,, True)
                            mobjDiagnostics.AddTraceDivider("*", _TRACE_LEVEL2)
                        End If
                        objResultingCandidateElems_MatchObjs.RemoveAt(n)  'so we will remove the match object for this element
                        ' The candidate collection is resynchronised right after each RemoveAt, so
                        ' it holds the same entries as the match collection before the next pass
                        ' reads them.
                        objResultingCandidateElems.SyncCollectionWithMatchCollection(objResultingCandidateElems_MatchObjs) 'we make sure everything is consistant
                        ' Exit For is required after RemoveAt. A For loop evaluates its upper
                        ' bound only once, so carrying on would step past the shortened collection
                        ' and read shifted entries.
                        Exit For  'we then get out
                    Else  'otherwise
                        m = n + 1
                        If objMatchObject IsNot Nothing Then objMatchObject = Nothing 'we release this object and go on
                        Continue For
                    End If
                Next
                If objMatchObject IsNot Nothing Then objMatchObject = Nothing
            Loop

            If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                DiagnosticDump_MatchingElems(objResultingCandidateElems, objResultingCandidateElems_MatchObjs,
                                             System.Reflection.MethodBase.GetCurrentMethod(),
                                             "Elems GRADED based on " & "'" & "Best Match' for -> " & "Target's Href ('" & objAction.ElemHref & "')",
                                             _TRACE_LEVEL1)
            End If

            If blnReturnBestMatchGroupOnly Then

                If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                     "blnReturnBestMatchGroupOnly = True -> ONLY RETURN the FIRST (and BEST) Match Group in objResultingCandidateElems",
                                                     _TRACE_LEVEL2,,,, True)
                End If

                ' As in the caption search, trim first and then sync, so both result collections
                ' hold the same best group.
                objResultingCandidateElems_MatchObjs.TrimToFirstMatchGroup()
                objResultingCandidateElems.SyncCollectionWithMatchCollection(objResultingCandidateElems_MatchObjs)

                If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                    DiagnosticDump_MatchingElems(objResultingCandidateElems, objResultingCandidateElems_MatchObjs,
                                             System.Reflection.MethodBase.GetCurrentMethod(),
                                             "Aft TrimToFirstMatchGroup -> Best Match Group for -> Target's Caption ('" & objAction.ElemHref & "')",
                                             _TRACE_LEVEL1)
                End If
            Else
                If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                             "blnReturnBestMatchGroupOnly = False -> RETURN ALL Match Groups in objResultingCandidateElems",
                                             _TRACE_LEVEL2,,,, True)
                End If
            End If
        End If

ErrorHandler_Exit: 
        On Error Resume Next

        If objElem IsNot Nothing Then objElem = Nothing

        If objMatchObject IsNot Nothing Then objMatchObject = Nothing

        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
            ' Don't need to do anything unless Tracing is turned on
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, _TRACE_LEVEL2, genmTraceLineColor.DEFAULT_COLOR)
        End If

        Exit Sub

ErrorHandler: 

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, genmTraceLineColor.ERROR_COLOR)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Unlike the caption and href searches, there is no grading here. A candidate is kept only
    ''' when all four offsets equal the recorded ones, and kept candidates stay in their original
    ''' order. With no exact match, both result collections come back empty.
    ''' </summary>
    Private Sub RefineElemSearchByOffset(ByRef objElemCandidates As FTBrowser.CSearchCandidates,
                                         ByRef objElemCandidates_MatchObjs As JalriRel.CMatchCollection,
                                         ByRef objResultingCandidateElems As FTBrowser.CSearchCandidates,
                                         ByRef objResultingCandidateElems_MatchObjs As JalriRel.CMatchCollection,
                                         ByRef objAction As FTScriptProject.CAction
                                         )
        '********************************************************************************************************************
        'DESCRIPTION:   Return CSearchCandidates for TargetElem that have an 'EXACT match' to TargetElem's OFFSET Properties
        '               - Essentially, if an Element does not match the TargetElem's OFFSET, it is removed from the candidates
        '               - Used as a fallback routine so that ELEMENTS with NO CAPTION can still be found. This function actually
        '               does NOT GRADE the elems (based on 'closest OFFSET'/shortest distance)
        'RETURNS:       1. Modified objResultingCandidateElems is returned as an array of matching elements after the OFFSET Search
        '               2. Modified objResultingCandidateElems_MatchingObjs is returned as an array of corresponding MatchObjects after the OFFSET Search
        'CREATED:       July 12, 2021
        'MODIFIED:      12/09/21
        '********************************************************************************************************************
        Dim i As Integer
        Dim x As Integer
        Dim objElem As mshtml.IHTMLElement = Nothing

        Const THIS_PROC_NAME As String = "RefineElemSearchByOffset"

        On Error GoTo ErrorHandler

        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
            ' Don't need to do anything unless Tracing is turned on
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, _TRACE_LEVEL2, genmTraceLineColor.DEFAULT_COLOR)
        End If

        If (objAction Is Nothing) Or
           (objElemCandidates Is Nothing) Or
           (objElemCandidates_MatchObjs Is Nothing) Or
            (objResultingCandidateElems Is Nothing) Or
           (objResultingCandidateElems_MatchObjs Is Nothing) Then
        Else

            ' Reset the Collections to Empty!
            objResultingCandidateElems.ClearCollection()
            objResultingCandidateElems_MatchObjs.ClearCollection(True)


            If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                With objAction
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                 "Search Candidate Elems to find " & "'" & "EXACT Elem OFFSET match " & "(L, T, W, H)=(" &
                                                 .ElemOffsetLeft & "," & .ElemOffsetTop & "," & .ElemOffsetWidth & "," & .ElemOffsetHeight & ")" & " -> " &
                                                 "Total Candidates(" & objElemCandidates.Count & ")",
                                                 _TRACE_LEVEL2,,,, True)
                End With
            End If

            With objAction
                For i = 1 To objElemCandidates.Count
                    objElem = GetSearchCandidate_Elem(objElemCandidates(i)) ' <- This is the Elem that we need to test for Content matching!

                    If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                        mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                         "Examine Elem(" & i & ")",
                                                         objElem,
                                                         _TRACE_LEVEL2)

                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Elem(" & i & "): OFFSET (L, T, W, H)=(" &
                                                     objElem.offsetLeft & "," & objElem.offsetTop & "," & objElem.offsetWidth & "," & objElem.offsetHeight & ")",
                                                     _TRACE_LEVEL2,,,, True)
                    End If

                    ' offsetLeft and offsetTop are measured from the element's offsetParent, so
                    ' this check needs the same layout as at recording time. Any one-pixel shift
                    ' or resize rejects the element. For example, a recorded (10,20,100,24)
                    ' against an element at (10,21,100,24) fails.
                    If .ElemOffsetLeft = objElem.offsetLeft And
                               .ElemOffsetTop = objElem.offsetTop And
                               .ElemOffsetWidth = objElem.offsetWidth And
                               .ElemOffsetHeight = objElem.offsetHeight Then

                        ' We MATCH the OFFSET EXACTLY! Insert the ELEMENT into 'objResultingCandidateElems' at the SAME POSITION as the matchobject in 'objElemCandidates_MatchObjs'
                        objResultingCandidateElems.AddElemCandidate(objElemCandidates(i).ParentBrowserKey,
                                                                    objElemCandidates(i).HTMLDocKey,
                                                                    objElemCandidates(i).ElemSourceIndex)
                        ' The match object is taken from the input collection by the candidate's
                        ' index i. It is inserted at the position just added, keeping the two
                        ' result collections aligned entry for entry.
                        objResultingCandidateElems_MatchObjs.InsertMatchObject(objElemCandidates_MatchObjs.ItemByExtCollectionIndex(i), objResultingCandidateElems.Count)
                        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                            mobjDiagnostics.AddTraceDivider("*", _TRACE_LEVEL2)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                            "Elem(" & i & ") -> (SourceIndex=" & objElem.sourceIndex & ") EXACTLY matches Target Elem's OFFSET values -> ADD Elem to Collection",
                            _TRACE_LEVEL3,,,, True)
                            mobjDiagnostics.AddTraceDivider("*", _TRACE_LEVEL2)
                        End If
                    Else
                        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                        "Elem(" & i & ") -> (SourceIndex=" & objElem.sourceIndex & ") FAILED to match Target Elem's OFFSET values",
                                        _TRACE_LEVEL2,,,, True)
                        End If
                    End If
                Next
            End With
        End If

ErrorHandler_Exit: 
        On Error Resume Next

        If objElem IsNot Nothing Then objElem = Nothing

        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
            ' Don't need to do anything unless Tracing is turned on
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, _TRACE_LEVEL2, genmTraceLineColor.DEFAULT_COLOR)
        End If

        Exit Sub

ErrorHandler: 

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, genmTraceLineColor.ERROR_COLOR)
        End If
        Resume Next

    End Sub

#End Region

End Class
