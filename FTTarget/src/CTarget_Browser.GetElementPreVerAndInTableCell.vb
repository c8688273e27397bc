' Finds HTML elements that fit the target described by a CAction, either in a whole mshtml
' document or inside the current cell of a table. Each element that matches is recorded in a
' CSearchCandidates collection by browser key, document key and sourceIndex, not by the element
' itself. GetElement_PreVer6_7 narrows the document first by element name and then by tag name,
' and tests each remaining element with IsHTMLElem_PreVer6_7. When no element has the target's
' name, it falls back to GetElement_DynamicElemName. GetElementInTableCell narrows the cell's
' elements with IsHTMLElemInTableCell at levels 1, 2 and 3, then with TrimElems_ByElemID, and
' copies the narrowest surviving set back into the caller's collections. Both methods write to the
' shared mobjDiagnostics trace only when it exists and IsTraceOn is set, and both log errors and
' continue with the next statement instead of stopping.
Option Strict Off
Option Explicit On

Imports FTBrowser
Imports JalriRel
Imports EvlaRo
Imports GalvoTra
Imports FTScriptProject
Imports FTTimer
Imports FTWin32
Imports FenreBex
Imports mshtml



Partial Public Class CTarget_Browser


#Region "Properties: Diagnostics"

#End Region

    ''' <summary>
    '''  Search the HTML Doc for Elems that match the Target Elem
    '''   and add each matching Elem to the collection of Candidates.
    ''' </summary>
    ''' <param name="objAction"></param>
    ''' <param name="objHTMLDoc"></param>
    ''' <param name="objElemCandidates"></param>
    ''' <remarks>
    '''   When no Elem matches the Target's Element NAME, the
    '''     search falls back to DYNAMIC Elem Names and IDs.
    ''' </remarks>
    Private Sub GetElement_PreVer6_7(ByRef objAction As CAction, _
                                     ByRef objHTMLDoc As FTBrowser.CHTMLDoc, _
                                     ByRef objElemCandidates As FTBrowser.CSearchCandidates)

        '~~~~ Specifiy a value for each "Status DIM" below. 
        On Error GoTo vbErrHandler
        '~~ Local variables.
        Dim oHTMLElems As mshtml.IHTMLElementCollection
        ' Holds the name matches that also share the target's tag name. It is filled only when
        ' more than one element matched by name.
        Dim oHTMLElems_TempMatch1 As mshtml.IHTMLElementCollection
        Dim oHTMLElem As mshtml.IHTMLElement
        ' Serves as the 0-based index in the trace dump loops and as the 1-based label in the For
        ' Each loops. In the For Each loops it is reset and advanced only while tracing is on, so
        ' it never affects which elements are matched.
        Dim lngElemCnt As Integer
        Dim blnFound As Boolean
        ' Holds the result of the per-element test. A candidate is added only when this is True.
        Dim blnIsMatch As Boolean

        '~~~~ If Verbose Diagnostics is on -> Add Method Enter marker.
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                ' The trailing 1 or 2 passed to every trace call is the indent level for the trace
                ' output. Items nested under a divider use 2.
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 1)
            End If
        End If

        '~~ Validate that Calling procedure provided needed arguments.
        If (objHTMLDoc Is Nothing) Or (objAction Is Nothing) Then
        Else
            ' When the document or the action is Nothing, the empty Then branch skips every search
            ' and the method only writes its exit trace. objElemCandidates is not checked. Any
            ' error raised when it is used goes to vbErrHandler, which resumes at the next
            ' statement.
            With objAction
                '~~ We had ELEM Name => Get Matching Elems (SHOULD be only one) ->
                '~~   See if the "matching" Elem passes all the tests.
                If .ElemName <> "" Then
                    '~~ Get matching Elems -> SHOULD be only one, but could be 0 or >1.
                    If Not mobjDiagnostics Is Nothing Then
                        ' A divider is written before each search phase so that the trace shows
                        ' which strategy, name or tag, produced the candidates listed after it.
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("-", 1)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Search for candidates that match Target's Element NAME => '" & .ElemName & "'", 1)
                        End If
                    End If
                    ' Searches the whole document by name. An element with no name attribute never
                    ' appears in this result, however well its other properties match.
                    oHTMLElems = objHTMLDoc.HTMLDoc.getElementsByName(.ElemName)
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("*", 1)
                            If oHTMLElems Is Nothing Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Did NOT find any Candidate Elems based on 'Matching Element NAME' => ('" & .ElemName & "').", 2)
                            Else
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FOUND " & oHTMLElems.length & " Candidate Elems based on 'Matching Element NAME' => ('" & .ElemName & "').", 2)
                                ' Dumps every name match before any filtering, so the trace shows
                                ' what the later tests had to choose from.
                                For lngElemCnt = 0 To oHTMLElems.length - 1
                                    oHTMLElem = oHTMLElems.item(lngElemCnt)
                                    mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Elem(" & CStr(lngElemCnt + 1) & ")", oHTMLElem, 2)
                                Next
                            End If
                            mobjDiagnostics.AddTraceDivider("*", 1)
                        End If
                    End If

                    ' A Nothing collection and an empty collection are treated the same way, so
                    ' either one leads to the dynamic-name fallback below.
                    If oHTMLElems Is Nothing Then
                        blnFound = False
                    Else
                        If oHTMLElems.length = 0 Then
                            blnFound = False
                        Else
                            blnFound = True
                        End If
                    End If
                    If Not blnFound Then
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceDivider("-", 1)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Search for candidates with DYNAMIC Elem Names and IDs.", 1)
                            End If
                        End If
                        ' The fallback receives the same candidate collection. The count traced
                        ' after it comes from that collection, which is never cleared in this
                        ' method and may already hold earlier entries.
                        Call GetElement_DynamicElemName(objAction, objHTMLDoc, objElemCandidates)
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                Call DiagnosticDump_MatchingElems(objElemCandidates, Nothing, System.Reflection.MethodBase.GetCurrentMethod, "FOUND " & objElemCandidates.Count & " Candidate Elems based on 'DYNAMIC Element NAME'.", 1, False)
                            End If
                        End If
                    Else
                        ' With exactly one name match there is no tag filtering. The element goes
                        ' straight to IsHTMLElem_PreVer6_7.
                        If oHTMLElems.length = 1 Then
                            oHTMLElem = oHTMLElems.item(0)
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceDivider("-", 1)
                                    mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Examine Elem(1)", oHTMLElem)
                                End If
                            End If
                            blnIsMatch = False
                            ' This is the only call in the method that passes True as the third
                            ' argument. Every other path passes False, so changing it alters how a
                            ' lone name match is judged compared with all other cases.
                            blnIsMatch = IsHTMLElem_PreVer6_7(oHTMLElem, objAction, True, False)
                            If blnIsMatch Then
                                ' The candidate is stored as the document's ParentBrowserKey and
                                ' Key plus sourceIndex, which is the element's position in the
                                ' document's source order. The element is found again later from
                                ' these values.
                                objElemCandidates.AddElemCandidate(objHTMLDoc.ParentBrowserKey, objHTMLDoc.Key, oHTMLElem.sourceIndex)
                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceDivider("*", 1)
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Elem(1) -> (SourceIndex=" & CStr(oHTMLElem.sourceIndex) & ") MATCHES Target Elem > ADD Element to collection of Candidates!!", 2)
                                        mobjDiagnostics.AddTraceDivider("*", 1)
                                    End If
                                End If
                            Else
                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Elem(1) -> (SourceIndex=" & CStr(oHTMLElem.sourceIndex) & ") FAILED to match Target Elem.", 1)
                                    End If
                                End If
                            End If
                        Else
                            '~~ MULTIPLE Matching Elements Based on ELEM NAME => Now add Elem TAG.
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceDivider("-", 1)
                                    ' This branch runs when two or more elements share the
                                    ' target's name. Tag name is used next to reduce them before
                                    ' the full property test.
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Found MULTIPLE (" & oHTMLElems.length & ") candidates that matched Target's Element NAME => '" & .ElemName & "'", 1)
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Trim candidates by matching Target's Element TAGNAME => '" & .ElemTagName & "'", 1)
                                End If
                            End If
                            ' The tags method filters the name matches by tag. For example, if
                            ' three elements are named "q" and two are INPUT and one is SELECT,
                            ' tags("INPUT") keeps the two inputs.
                            oHTMLElems_TempMatch1 = oHTMLElems.tags(.ElemTagName)
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceDivider("*", 1)
                                    If oHTMLElems_TempMatch1 Is Nothing Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Did NOT find any Candidate Elems that matched Target's Element NAME('" & .ElemName & "') and TAGNAME('" & .ElemTagName & "')", 2)
                                    Else
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FOUND " & oHTMLElems_TempMatch1.length & " Candidate Elems that matched Target's Element NAME('" & .ElemName & "') and TAGNAME('" & .ElemTagName & "')", 2)
                                        For lngElemCnt = 0 To oHTMLElems_TempMatch1.length - 1
                                            oHTMLElem = oHTMLElems_TempMatch1.item(lngElemCnt)
                                            mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Elem(" & CStr(lngElemCnt + 1) & ")", oHTMLElem, 2)
                                        Next
                                    End If
                                    mobjDiagnostics.AddTraceDivider("*", 1)
                                End If
                            End If

                            '~~ Now TEST all the OTHER HTML Element Properties.
                            If Not oHTMLElems_TempMatch1 Is Nothing Then
                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceDivider("-", 1)
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Found MULTIPLE (" & oHTMLElems_TempMatch1.length & ") candidates that matched Targets Element's NAME('" & .ElemName & "') and TAGNAME('" & .ElemTagName & "') -> See if ALL OTHER Elem Properties also match.", 1)
                                        ' The label counter starts at 1 only when tracing, because
                                        ' it is used only in trace text.
                                        lngElemCnt = 1
                                    End If
                                End If
                                ' Every element in the subset is tested on its own, and each one
                                ' that passes is added. Several candidates can therefore come out
                                ' of this loop, and this method does not choose among them.
                                For Each oHTMLElem In oHTMLElems_TempMatch1
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Examine Elem(" & CStr(lngElemCnt) & ")", oHTMLElem)
                                        End If
                                    End If
                                    blnIsMatch = False
                                    ' The third argument is False here even though the elements
                                    ' already matched by name. This differs from the single-match
                                    ' call above.
                                    blnIsMatch = IsHTMLElem_PreVer6_7(oHTMLElem, objAction, False, False)
                                    If blnIsMatch Then
                                        objElemCandidates.AddElemCandidate(objHTMLDoc.ParentBrowserKey, objHTMLDoc.Key, oHTMLElem.sourceIndex)
                                        If Not mobjDiagnostics Is Nothing Then
                                            If mobjDiagnostics.IsTraceOn Then
                                                mobjDiagnostics.AddTraceDivider("*", 1)
                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Elem(" & CStr(lngElemCnt) & ") -> (SourceIndex=" & CStr(oHTMLElem.sourceIndex) & ") MATCHES Target Elem > ADD Element to collection of Candidates!!", 2)
                                                mobjDiagnostics.AddTraceDivider("*", 1)
                                                ' The counter is advanced inside the trace guard on
                                                ' both the match and the no-match branch, so each
                                                ' examined element gets the next label.
                                                lngElemCnt = lngElemCnt + 1
                                            End If
                                        End If
                                    Else
                                        If Not mobjDiagnostics Is Nothing Then
                                            If mobjDiagnostics.IsTraceOn Then
                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Elem(" & CStr(lngElemCnt) & ") -> (SourceIndex=" & CStr(oHTMLElem.sourceIndex) & ") FAILED to match Target Elem.", 1)
                                                lngElemCnt = lngElemCnt + 1
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If

                Else
                    '~~ Target "Element Name" is BLANK => Look for Elements that match "Element tag" (Should find a bunch),
                    '~~   apply other tests, to find the appropriate element.
                    If Not mobjDiagnostics Is Nothing Then
                        ' This branch runs when the target has no element name. There is no
                        ' dynamic-name fallback on this path, so a tag search that finds nothing
                        ' leaves the candidates unchanged.
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("-", 1)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Elem NAME is BLANK -> Search for candidates that match Target's Element TAGNAME => '" & .ElemTagName & "'", 1)
                        End If
                    End If
                    ' Searches the whole document by tag name. For example, an ElemTagName of "A"
                    ' returns every anchor, so this collection is usually large and every element
                    ' in it is tested below.
                    oHTMLElems = objHTMLDoc.HTMLDoc.getElementsByTagName(.ElemTagName)
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("*", 1)
                            If oHTMLElems Is Nothing Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Did NOT find any Candidate Elems based on 'Matching Element TAGNAME' => ('" & .ElemTagName & "').", 2)
                            Else
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FOUND " & oHTMLElems.length & " Candidate Elems based on 'Matching Element TAGNAME' => ('" & .ElemTagName & "').", 2)
                                ' Dumps every tag match before testing. On large pages this makes
                                ' the trace long, but it runs only when tracing is on.
                                For lngElemCnt = 0 To oHTMLElems.length - 1
                                    oHTMLElem = oHTMLElems.item(lngElemCnt)
                                    mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Elem(" & CStr(lngElemCnt + 1) & ")", oHTMLElem, 2)
                                Next
                            End If
                            mobjDiagnostics.AddTraceDivider("*", 1)
                        End If
                    End If

                    ' When the tag search returns Nothing or an empty collection, no candidate is
                    ' added and the method goes straight to cleanup.
                    If Not oHTMLElems Is Nothing Then
                        If oHTMLElems.length > 0 Then

                            '~~ Since a SINGLE Elem matches the Target Elem's tag name,
                            '~~  evaluate its properties to see if it should be selected to be the final result.
                            If oHTMLElems.length = 1 Then
                                '~~ Make sure that the element matches the HTMLElem's other HTML props.
                                oHTMLElem = oHTMLElems.item(0)
                                ' A single tag match is not accepted automatically. It must still
                                ' pass IsHTMLElem_PreVer6_7.
                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceDivider("-", 1)
                                        mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Examine Elem(1)", oHTMLElem)
                                    End If
                                End If
                                blnIsMatch = False
                                ' Unlike the single name match above, this call passes False as
                                ' the third argument.
                                blnIsMatch = IsHTMLElem_PreVer6_7(oHTMLElem, objAction, False, False)
                                If blnIsMatch Then
                                    objElemCandidates.AddElemCandidate(objHTMLDoc.ParentBrowserKey, objHTMLDoc.Key, oHTMLElem.sourceIndex)
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceDivider("*", 1)
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Elem(1) -> (SourceIndex=" & CStr(oHTMLElem.sourceIndex) & ") MATCHES Target Elem > ADD Element to collection of Candidates!!", 2)
                                            mobjDiagnostics.AddTraceDivider("*", 1)
                                        End If
                                    End If
                                Else
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Elem(1) -> (SourceIndex=" & CStr(oHTMLElem.sourceIndex) & ") FAILED to match Target Elem.", 1)
                                        End If
                                    End If
                                End If

                            Else
                                '~~ MULTIPLE Matching Elements
                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceDivider("-", 1)
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Found MULTIPLE (" & oHTMLElems.length & ") candidates that matched Targets Element's TAGNAME('" & .ElemTagName & "') -> See if ALL OTHER Elem Properties also match.", 1)
                                        ' The label counter is reset only under tracing, as in the
                                        ' name branch.
                                        lngElemCnt = 1
                                    End If
                                End If
                                ' Each element that passes is added in document order. With two
                                ' matching anchors, for example, both are added, and choosing
                                ' between them is left to whatever reads objElemCandidates.
                                For Each oHTMLElem In oHTMLElems
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Examine Elem(" & CStr(lngElemCnt) & ")", oHTMLElem)
                                        End If
                                    End If
                                    blnIsMatch = False
                                    ' The test here uses the same arguments as the multi-name
                                    ' loop, so name-based and tag-based multiple matches are
                                    ' judged alike.
                                    blnIsMatch = IsHTMLElem_PreVer6_7(oHTMLElem, objAction, False, False)
                                    If blnIsMatch Then
                                        objElemCandidates.AddElemCandidate(objHTMLDoc.ParentBrowserKey, objHTMLDoc.Key, oHTMLElem.sourceIndex)
                                        If Not mobjDiagnostics Is Nothing Then
                                            If mobjDiagnostics.IsTraceOn Then
                                                mobjDiagnostics.AddTraceDivider("*", 1)
                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Elem(" & CStr(lngElemCnt) & ") -> (SourceIndex=" & CStr(oHTMLElem.sourceIndex) & ") MATCHES Target Elem > ADD Element to collection of Candidates!!", 2)
                                                mobjDiagnostics.AddTraceDivider("*", 1)
                                                lngElemCnt = lngElemCnt + 1
                                            End If
                                        End If
                                    Else
                                        If Not mobjDiagnostics Is Nothing Then
                                            If mobjDiagnostics.IsTraceOn Then
                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Elem(" & CStr(lngElemCnt) & ") -> (SourceIndex=" & CStr(oHTMLElem.sourceIndex) & ") FAILED to match Target Elem.", 1)
                                                lngElemCnt = lngElemCnt + 1
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End With
        End If

        ' From here on errors are ignored, so the release steps and the exit trace always run.
        ' This holds both on the normal path and after vbErrHandler has resumed execution.
        On Error Resume Next
        '~~ Release the local HTML Element objects.
        oHTMLElems = Nothing
        ' Clearing the locals drops the references to the COM collections and elements, whichever
        ' branch set them.
        oHTMLElems_TempMatch1 = Nothing
        oHTMLElem = Nothing
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                ' The exit marker pairs with the enter marker written at the start of the method,
                ' so the trace stays balanced even after errors.
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 1)
            End If
        End If
        Exit Sub

' Any error in the search body jumps here. The error is traced and then execution resumes at the
' statement after the failing one. For example, if getElementsByName raises, oHTMLElems stays
' Nothing, so blnFound is False and the dynamic-name fallback runs.
vbErrHandler:
        Dim lngErrNum As Integer
        Dim strErrDesc As String
        ' Err is copied into locals before any other call can reset it.
        lngErrNum = Err.Number
        strErrDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc)
            End If
        End If
        ' Resume Next continues the search instead of leaving the method, so a failure on one
        ' element does not stop the others from being examined.
        Resume Next

    End Sub



    ''' <summary>
    '''  Find the Target Elem in the Cell of the Table that
    '''   is current for the passed HTMLTable Object (Element).
    '''   Choose the highest quality element to evaluate if more than one
    '''   element is found to match the Target Criteria.
    ''' </summary>
    ''' <param name="objAction"></param>
    ''' <param name="objTable"></param>
    ''' <param name="objElemCandidates"></param>
    ''' <param name="objElemCandidates_MatchObjs"></param>
    ''' <remarks>
    ''' 1.6.5.0
    ''' </remarks>
    Private Sub GetElementInTableCell(ByRef objAction As FTScriptProject.CAction, _
                                      ByRef objTable As FTScriptProject.CHTMLTable, _
                                      ByRef objElemCandidates As FTBrowser.CSearchCandidates, _
                                      ByRef objElemCandidates_MatchObjs As JalriRel.CMatchCollection)

        '~~~~ Specifiy a value for each "Status DIM" below. 
        On Error GoTo vbErrHandler
        ' These are the elements found under the current table cell. They are searched by tag name
        ' only.
        Dim oHTMLElems As mshtml.IHTMLElementCollection
        Dim oHTMLElem As mshtml.IHTMLElement
        ' The cell is held as IHTMLElement2 because that interface provides getElementsByTagName
        ' scoped to one element.
        Dim oHTMLCell As mshtml.IHTMLElement2
        ' The filter collections start as Nothing so that cleanup disposes only the ones actually
        ' created.
        Dim objAC1 As FTBrowser.CSearchCandidates = Nothing
        Dim objAC1_MatchObjs As JalriRel.CMatchCollection = Nothing
        Dim objAC2 As FTBrowser.CSearchCandidates = Nothing
        Dim objAC2_MatchObjs As JalriRel.CMatchCollection = Nothing
        ' Used as a 0-based index over the mshtml collection and as a 1-based index over the
        ' candidate collections, which are read with Item(1) to Item(Count).
        Dim lngTempCnt As Integer
        Dim blnIsMatch As Boolean

        '~~ Validate that Calling procedure provided needed arguments.
        If Not (objTable Is Nothing) And _
           Not (objAction Is Nothing) And _
           Not (objElemCandidates Is Nothing) And _
           Not (objElemCandidates_MatchObjs Is Nothing) Then

            '~~ Get the GRID/CELL Element object.
            oHTMLCell = objTable.CurCell
            ' When the table has no current cell, the method jumps straight to cleanup and adds
            ' nothing.
            If oHTMLCell Is Nothing Then
                GoTo vbFunctionExit
            End If

            With objAction
                '~~ We DO have a TagName to use to match the IHTMLElement objects =>
                '~~  Search the table cell for Elements with that TagName.
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Search Table Cell for Target Element.", 0)
                    End If
                End If
                ' The search is limited to descendants of the current cell, not the whole
                ' document. For example, a TD holding two INPUT elements yields a collection of
                ' length 2.
                oHTMLElems = oHTMLCell.getElementsByTagName(.ElemTagName)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Search for candidates by matching ElemTagName='" & .ElemTagName & "'; Resulting collection has " & CStr(IIf(oHTMLElems Is Nothing, 0, oHTMLElems.length)) & " matches.", 0)
                    End If
                End If

                If Not oHTMLElems Is Nothing Then
                    If oHTMLElems.length > 0 Then

                        '~~ Drill down thru the SUB-ELEMENTS collection 
                        '~~  (objTableCell.HTMLGridElem.children) 
                        '~~  and add ALL Elements that "match" the Target Elem props to
                        '~~  the Matching Elements Collection.
                        If oHTMLElems.length = 1 Then
                            ' A single tag match needs only the level-1 test. It is added and no
                            ' further narrowing passes run.
                            oHTMLElem = oHTMLElems.item(0)
                            blnIsMatch = False
                            ' The third argument selects the level of the test. This method uses 1
                            ' for the first pass, 2 for the second and 3 for the third.
                            blnIsMatch = IsHTMLElemInTableCell(oHTMLElem, objAction, 1)
                            If blnIsMatch Then

                                ' The keys come from the table object, ParentBrowserKey and
                                ' ParentDocKey, not from a document object.
                                objElemCandidates.AddElemCandidate(objTable.ParentBrowserKey, objTable.ParentDocKey, oHTMLElem.sourceIndex)
                                ' A Nothing match object is stored at the candidate's 1-based
                                ' position, Count just after the add. This keeps the match
                                ' collection aligned index for index with the candidates, so the
                                ' later passes can look up by position.
                                objElemCandidates_MatchObjs.InsertMatchObject(Nothing, objElemCandidates.Count)
                            End If

                        Else
                            ' Every tag match is tested at level 1, and all that pass are appended
                            ' to the caller's collections.
                            For lngTempCnt = 0 To oHTMLElems.length - 1
                                blnIsMatch = False
                                oHTMLElem = Nothing
                                oHTMLElem = oHTMLElems.item(lngTempCnt)
                                blnIsMatch = IsHTMLElemInTableCell(oHTMLElem, objAction, 1)
                                If blnIsMatch Then
                                    objElemCandidates.AddElemCandidate(objTable.ParentBrowserKey, objTable.ParentDocKey, oHTMLElem.sourceIndex)
                                    objElemCandidates_MatchObjs.InsertMatchObject(Nothing, objElemCandidates.Count)

                                End If
                            Next

                            '~~ If more than one element was added, evaluate these elements
                            '~~  so that only "the best of the bunch" is passed to the next level.
                            If objElemCandidates.Count > 0 Then
                                '~~ If ONLY one Elem was added -> treat it as the result.
                                If objElemCandidates.Count = 1 Then
                                    ' The count checks here use the caller's whole collection,
                                    ' including any entries present before this call. When exactly
                                    ' one entry remains, the list is left as it is and the method
                                    ' ends.
                                    GoTo vbFunctionExit
                                Else
                                    '~~ If MANY elems added, evaluate by ALL props verified.
                                    If objElemCandidates.Count > 1 Then
                                        ' objAC1 is a new list for level-2 survivors. It uses the
                                        ' same diagnostics and the enmAC_MatchHTMLElems type.
                                        objAC1 = New FTBrowser.CSearchCandidates(mobjDiagnostics, _
                                                                                 genmSearchCandidateType.enmAC_MatchHTMLElems)
                                        objAC1_MatchObjs = New JalriRel.CMatchCollection
                                        objAC1_MatchObjs.Diagnostics = mobjDiagnostics
                                        For lngTempCnt = 1 To objElemCandidates.Count
                                            '~~ Test HTML Elem to see which truly matches.
                                            blnIsMatch = False
                                            oHTMLElem = Nothing
                                            ' The stored keys and sourceIndex are turned back into
                                            ' a live element, so each candidate can be tested
                                            ' again at a stricter level.
                                            oHTMLElem = GetSearchCandidate_Elem(objElemCandidates.Item(lngTempCnt))
                                            blnIsMatch = IsHTMLElemInTableCell(oHTMLElem, objAction, 2)
                                            If blnIsMatch Then
                                                objAC1.AddElemCandidate(objTable.ParentBrowserKey, objTable.ParentDocKey, oHTMLElem.sourceIndex)
                                                ' The match object paired with candidate lngTempCnt
                                                ' moves to the survivor's new position. For example,
                                                ' if candidates 2 and 4 of 4 pass, they become 1 and
                                                ' 2 in objAC1 and their match objects follow them.
                                                objAC1_MatchObjs.InsertMatchObject(objElemCandidates_MatchObjs.ItemByExtCollectionIndex(lngTempCnt), objAC1.Count)
                                            End If
                                        Next

                                        ' When nothing passes level 2, the caller's collections
                                        ' keep the full level-1 list, because no copy takes place.
                                        If objAC1.Count > 0 Then
                                            If objAC1.Count = 1 Then
                                                ' When exactly one element passes, objAC1 and its
                                                ' match objects are copied into the caller's
                                                ' collections, so that element becomes the result.
                                                ' The method then exits.
                                                Call CopyMatchCollection_IHTMLElems(objAC1, objAC1_MatchObjs, objElemCandidates, objElemCandidates_MatchObjs, True)
                                                GoTo vbFunctionExit
                                            Else
                                                If objAC1.Count > 1 Then
                                                    ' A second new list is built for the level-3 pass
                                                    ' over the level-2 survivors. Match objects are
                                                    ' carried over in the same way as before.
                                                    objAC2 = New FTBrowser.CSearchCandidates(mobjDiagnostics, _
                                                                                             genmSearchCandidateType.enmAC_MatchHTMLElems)
                                                    objAC2_MatchObjs = New JalriRel.CMatchCollection
                                                    objAC2_MatchObjs.Diagnostics = mobjDiagnostics
                                                    For lngTempCnt = 1 To objAC1.Count
                                                        '~~ Test HTML Elem to see which truly matches.
                                                        blnIsMatch = False
                                                        oHTMLElem = Nothing
                                                        oHTMLElem = GetSearchCandidate_Elem(objAC1.Item(lngTempCnt))
                                                        ' Level 3 is applied only to elements that already
                                                        ' passed level 2, so each pass can only keep or
                                                        ' remove elements, never add new ones.
                                                        blnIsMatch = IsHTMLElemInTableCell(oHTMLElem, objAction, 3)
                                                        If blnIsMatch Then
                                                            objAC2.AddElemCandidate(objTable.ParentBrowserKey, objTable.ParentDocKey, oHTMLElem.sourceIndex)
                                                            ' The match object is looked up in objAC1_MatchObjs
                                                            ' by its position in objAC1, which keeps the pairing
                                                            ' through both passes.
                                                            objAC2_MatchObjs.InsertMatchObject(objAC1_MatchObjs.ItemByExtCollectionIndex(lngTempCnt), objAC2.Count)
                                                        End If

                                                    Next

                                                    '~~ If 1 -> copy objAC2 as the result,
                                                    '~~   if >1 trim the Elems by Elem ID first.
                                                    If objAC2.Count > 0 Then
                                                        ' When no element passes level 3, nothing is copied.
                                                        ' The caller then keeps the level-1 list, not the
                                                        ' level-2 survivors in objAC1.
                                                        If objAC2.Count = 1 Then
                                                            Call CopyMatchCollection_IHTMLElems(objAC2, objAC2_MatchObjs, objElemCandidates, objElemCandidates_MatchObjs, True)
                                                            GoTo vbFunctionExit
                                                        Else
                                                            If objAC2.Count > 1 Then
                                                                '~~ NOW treat as the FINAL elem list and do an ELEM.ID
                                                                '~~   comparison before returning the result.
                                                                If TrimElems_ByElemID(objAction, objAC2, objAC2_MatchObjs, False) Then
                                                                    ' objAC2 is copied only when TrimElems_ByElemID
                                                                    ' returns True. Otherwise the caller again keeps the
                                                                    ' level-1 list, even though two or more elements
                                                                    ' passed level 3.
                                                                    Call CopyMatchCollection_IHTMLElems(objAC2, objAC2_MatchObjs, objElemCandidates, objElemCandidates_MatchObjs, True)
                                                                    GoTo vbFunctionExit
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If

                                    End If
                                End If
                            End If

                        End If


                    End If
                End If
            End With
        End If

' Every exit path, including the early GoTo jumps, runs this cleanup. Errors are ignored here so
' that one failed Dispose does not stop the others.
vbFunctionExit:
        On Error Resume Next
        '~~ Release the local HTML Element objects.
        oHTMLCell = Nothing
        oHTMLElems = Nothing
        oHTMLElem = Nothing
        If Not objAC1 Is Nothing Then
            ' The temporary lists are disposed only after any copy into the caller's collections
            ' has finished. The caller's objElemCandidates and objElemCandidates_MatchObjs are
            ' never disposed here.
            objAC1.Dispose()
            objAC1 = Nothing
        End If
        If Not objAC1_MatchObjs Is Nothing Then
            objAC1_MatchObjs.Dispose()
            objAC1_MatchObjs = Nothing
        End If
        If Not objAC2 Is Nothing Then
            objAC2.Dispose()
            objAC2 = Nothing
        End If
        If Not objAC2_MatchObjs Is Nothing Then
            objAC2_MatchObjs.Dispose()
            objAC2_MatchObjs = Nothing
        End If
        Exit Sub

' Errors raised before cleanup are traced here and execution resumes at the next statement. A
' failed level test, for example, leaves blnIsMatch False, so that element is skipped.
vbErrHandler:
        Dim lngErrNum As Integer
        Dim strErrDesc As String
        lngErrNum = Err.Number
        ' Err is copied into locals before the trace call can overwrite it.
        strErrDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc)
            End If
        End If
        ' Execution continues with the statement after the failing one rather than jumping to
        ' vbFunctionExit. The cleanup still runs because every path eventually reaches it.
        Resume Next

    End Sub

End Class
