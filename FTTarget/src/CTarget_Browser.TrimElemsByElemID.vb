' Narrows a set of candidate page elements to those whose element ID fits a target action, using
' the ID-validation mode stored in the action's extended properties. TrimElems_ByElemID first
' filters candidates with IsHTMLElem for the Complete, Leading, Trailing and Ignore modes. A
' second pass grades candidates by ID similarity through TrimElems_ByElemID_BestMatch; it runs
' when the ID is dynamic, when the mode is BestMatch, or when a Complete, Leading or Trailing
' filter keeps nothing. Candidates and their match objects travel as two parallel 1-based
' collections, so entry n of one belongs to entry n of the other. Optional caption best-match
' trimming sits between filtering and grading, and the caller's collections are overwritten only
' on a True result.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports EvlaRo
Imports EvlaRo.CEvlaRo
Imports MeltaRia.CFTToken
Imports System.Text.RegularExpressions
Imports mshtml
Imports SHDocVw
Imports FTBrowser.CFTBrowser
Imports JalriRel
Imports JalriRel.CFTCore
Imports FTWin32.CFTWin32
Imports FTTechBrowser.CFTTechBrowser
Imports GalvoTra
Imports GalvoTra.CFTEnum
Imports MiraRex.CMiraRex
Imports QuaneRio.CQuaneRio
Imports FenreBex.CFenreBex
Imports FTBrowser
Imports FTScriptProject
Imports FTScriptProject.CFTScriptProject
Imports FTEncryption.CFTEncryption
Imports FTTimer.CFTTimer

Partial Public Class CTarget_Browser

#Region " CLASS DECLARATIONS "

#End Region


#Region " REGION [ FIND ELEMENTS ] "


#Region " FUNCTION [ Element Matching - Identifying Element ] "

	''' <summary>
	''' Returns False, leaving objElemCandidates and objElemCandidates_MatchObjs untouched, for
	''' several reasons: an argument is Nothing, the candidate list is empty, nothing passes the
	''' element test, caption best-match finds nothing, or ID grading fails. Every True path ends by
	''' copying a working collection back over the caller's pair with
	''' CopyMatchCollection_IHTMLElems.
	''' </summary>
	Private Function TrimElems_ByElemID(ByRef objAction As CAction, _
																		  ByRef objElemCandidates As CSearchCandidates, _
																		  ByRef objElemCandidates_MatchObjs As CMatchCollection, _
																		  ByVal blnRequireTagName As Boolean) As Boolean
		' Any runtime error jumps to ErrorHandler, which logs it and resumes at HandlerExit, so
		' the function still disposes its working collections and returns whatever result was
		' already set (False unless a success branch had completed).
		On Error GoTo ErrorHandler
		'####################################################################################################
		'#
		'# FUNCTION:			Private TrimElems_ByElemID()
		'#
		'# SORT DESCR:					Based on enmElemIDValidation + Elem ID - Exclude Elems (from objElemCandidates collection)
		'#		                       that DO NOT match the 'pattern' of objAction.ElemID 
		'#
		'# DETAILED DESCR:Assess each Elem in objElemCandidates to determine if it matches objAction.ElemID in 'leading chars',
		'#		"ending chars", or as an 'absolute match' (based on objAction.enmElemIDValidation value).  Those Elements in
		'#		objElemCandidates that MATCH the objAction.ElemID pattern are then copied to objElemCandidates.  Elements that
		'#		are disqualified are removed from the objElemCandidates collection.
		'#
		'# OUTPUT:					MATCH:			TRUE	->	1 or more Elements have been added to objElemCandidates
		'#						FALSE	->	NO Elements in objElemCandidates that match the ID specified by objAction
		'#										objElemCandidates is UNCHANGED
		'# PARAMETERS:	objAction								- IN - Targed Action (from CActions collection defining "finding" properties)
		'#				objElemCandidates						- IN/OUT - Elems matching the 'Search Process Parameters' - May be trimmed based on Target ElementName
		'#				objElemCandidates_MatchObjs	- IN/OUT - addtn'l collection of 'match obj' for comparisong of Target elem and objElemCandidates
		'#				blnRequireTagName						- IN - TRUE = Target ELEMENT's "TagName" MUST match the Elem's "Tag Name" (typ of 1st param of TrimElements)
		'#
		'####################################################################################################

		If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then _
		   Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 1)

		' enmElemIDValidation is the mode actually used, which may differ from the stored
		' ELEM_ID_VALIDATION when the ID is dynamic; blnExactIDMatch, despite its name, only flags
		' that the second, grading pass must run.
		Dim enmElemIDValidation As genmElemIDValidation
		Dim blnElemID_IsDynamic As Boolean
		Dim blnExactIDMatch As Boolean

		' All of these are working objects owned by this call and disposed at HandlerExit; none of
		' them is handed back to the caller, only copied into the caller's collections.
		Dim colElem_MatchObjs As CMatchCollection = Nothing
		Dim objElems As CSearchCandidates = Nothing
		Dim objBestMatchElems As CSearchCandidates = Nothing
		Dim colBestMatchElem_MatchObjs As CMatchCollection = Nothing
		Dim objElemMatchObj As CMatchObject = Nothing
		Dim objElemtoExamine As IHTMLElement = Nothing

		' The Or operators evaluate all three tests, which is harmless here because each is only a
		' Nothing check.
		If objAction Is Nothing Or objElemCandidates Is Nothing Or objElemCandidates_MatchObjs Is Nothing Then GoTo HandlerExit
		' An empty candidate list skips all work and falls through to HandlerExit with the default
		' False result.
		If Not objElemCandidates.IsEmpty Then

			' objElems and colElem_MatchObjs form the parallel pair of survivors; both passes
			' below append to them, and they are empty whenever the second pass starts.
			objElems = New CSearchCandidates(Me.mobjDiagnostics, genmSearchCandidateType.IHTMLElementCollection)
			colElem_MatchObjs = New CMatchCollection
			colElem_MatchObjs.Diagnostics = Me.mobjDiagnostics

			' A dynamic ID cannot be matched literally, so the configured mode is overridden and
			' the code goes straight to the grading pass, which compares IDs after
			' AdjustDynamicNameOrID on both sides.
			blnElemID_IsDynamic = IsDynamicNameOrID_ITI(objAction.ElemID)

			If blnElemID_IsDynamic Then

				If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then _
				   Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "IsDynamicNameOrID_ITI(objAction.ElemID='" & objAction.ElemID & "') = True -> FORCE comparison to be -> genmElemIDValidation.BestMatch")

				enmElemIDValidation = genmElemIDValidation.BestMatch_CompareElemID

			Else

				' Read from the action's extended properties only when the ID is static.
				enmElemIDValidation = objAction.ExtProp.Value("ELEM_ID_VALIDATION")
			End If

			Select Case enmElemIDValidation

				' BestMatch does no filtering here; it only flags the grading pass that follows
				' the Select.
				Case genmElemIDValidation.BestMatch_CompareElemID

					If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then

						Me.mobjDiagnostics.AddTraceDivider("+")
						Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "enmElemIDValidation_BestMatch -> Search for candidates that 'Best Match' Target's Element ID => '" & objAction.ElemID & "'")
						Me.mobjDiagnostics.AddTraceDivider("+")
					End If

					blnExactIDMatch = True

				' These four modes share one filtering loop; how each mode judges an element is
				' left to IsHTMLElem, which receives the whole action.
				Case genmElemIDValidation.CompleteMatch_CompareElemID,
						genmElemIDValidation.LeadingCharMatch_CompareElemID,
						genmElemIDValidation.TrailingCharMatch_CompareElemID,
						genmElemIDValidation.IgnoreElemID_CompareElemID

					If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then

						Me.mobjDiagnostics.AddTraceDivider("+")

						' Uses the stored property rather than enmElemIDValidation, which is
						' equivalent here because a dynamic ID never reaches this Case.
						Select Case objAction.ExtProp.Value("ELEM_ID_VALIDATION")

							Case genmElemIDValidation.CompleteMatch_CompareElemID

								Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "enmElemIDValidation_CompleteMatch -> Search for candidates that match Target's Element ID => '" & objAction.ElemID & "'")

							Case genmElemIDValidation.LeadingCharMatch_CompareElemID

								Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "enmElemIDValidation_LeadingCharMatch -> Search for candidates that match Target's Leading " & objAction.ExtProp.Value("ELEM_ID_LEADING_CHARS") & " Chars for the Target Elem ID('" & objAction.ElemID & "') => Elem ID to validate='" & Left(objAction.ElemID, objAction.ExtProp.Value("ELEM_ID_LEADING_CHARS")) & "'")

							Case genmElemIDValidation.TrailingCharMatch_CompareElemID

								Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "enmElemIDValidation_TrailingCharMatch -> Search for candidates that match Target's Trailing " & objAction.ExtProp.Value("ELEM_ID_TRAILING_CHARS") & " Chars for the Target Elem ID('" & objAction.ElemID & "') => Elem ID to validate='" & Right(objAction.ElemID, objAction.ExtProp.Value("ELEM_ID_TRAILING_CHARS")) & "'")

							Case genmElemIDValidation.IgnoreElemID_CompareElemID

								Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "enmElemIDValidation_Ignore -> Ignore Target's Element ID => '" & objAction.ElemID & "'")

						End Select

						Me.mobjDiagnostics.AddTraceDivider("+")

					End If

					' The count is captured once, and objElemCandidates is only read inside the
					' loop, so the bound stays valid.
					Dim intRowIDX As Integer = objElemCandidates.Count
					Dim intSrcRowIDX As Integer

					For intSrcRowIDX = 1 To intRowIDX

						' GetSearchCandidate_Elem resolves the stored candidate (browser key,
						' document key, source index) into a live IHTMLElement for testing.
						objElemtoExamine = GetSearchCandidate_Elem(objElemCandidates.Item(intSrcRowIDX))

						If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then

							AddElemTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Examine Elem(" & intSrcRowIDX & ")", objElemtoExamine)

						End If

						objElemMatchObj = New CMatchObject

						objElemMatchObj.Diagnostics = Me.mobjDiagnostics

						' ItemByExtCollectionIndex fetches the match object tied to the candidate
						' at the same 1-based position, and a copy is taken into a fresh object
						' for the survivor list.
						objElemMatchObj.Copy(objElemCandidates_MatchObjs.ItemByExtCollectionIndex(intSrcRowIDX))

						' The three-argument form of IsHTMLElem is the mode-specific test; the
						' second pass calls a four-argument form instead.
						If IsHTMLElem(objElemtoExamine, _
												objAction, _
												blnRequireTagName) Then

							' The candidate is re-added by its keys rather than as a live element,
							' so the survivor list stores the same identity data as the source
							' list.
							objElems.AddElemCandidate(objElemCandidates.Item(intSrcRowIDX).ParentBrowserKey,
																				objElemCandidates.Item(intSrcRowIDX).HTMLDocKey,
																				objElemCandidates.Item(intSrcRowIDX).ElemSourceIndex)

							' Inserting at objElems.Count, the index just taken by the new
							' candidate, keeps the two survivor collections aligned; with three of
							' five candidates kept, the match objects sit at positions 1, 2 and 3.
							colElem_MatchObjs.InsertMatchObject(objElemMatchObj,
																									objElems.Count)

							If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then

								Me.mobjDiagnostics.AddTraceDivider("-", 3)
								Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Elem(" & intSrcRowIDX & ") -> (SourceIndex=" & objElemtoExamine.sourceIndex & ") MATCHES Target Elem -> ADD Elem to collection of Candidates!!", 3)
								Me.mobjDiagnostics.AddTraceDivider("-", 3)

							End If

						End If

						' The per-candidate references are cleared each pass so that HandlerExit
						' has nothing stale to dispose if a later step fails.
						objElemtoExamine = Nothing

						If objElemMatchObj IsNot Nothing Then
							objElemMatchObj.Dispose()
							objElemMatchObj = Nothing
						End If

					Next intSrcRowIDX

					' For example, with LeadingCharMatch and 5 candidates where none passes, this
					' branch is taken and control moves on to the grading pass instead of
					' returning.
					If objElems.IsEmpty Then

						If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then

							Select Case objAction.ExtProp.Value("ELEM_ID_VALIDATION")

								Case genmElemIDValidation.CompleteMatch_CompareElemID

									Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "-> Did NOT find any Candidate Elems based on 'Complete Match' for Target's Element ID => '" & objAction.ElemID & "'")

								Case genmElemIDValidation.LeadingCharMatch_CompareElemID

									Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "-> Did NOT find any Candidate Elems based on Target's Leading " & objAction.ExtProp.Value("ELEM_ID_LEADING_CHARS") & " Chars for the Target Elem ID('" & objAction.ElemID & "')")

								Case genmElemIDValidation.TrailingCharMatch_CompareElemID

									Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "-> Did NOT find any Candidate Elems based on Target's Trailing " & objAction.ExtProp.Value("ELEM_ID_TRAILING_CHARS") & " Chars for the Target Elem ID('" & objAction.ElemID & "')")

								Case genmElemIDValidation.IgnoreElemID_CompareElemID

									Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "-> Did NOT find any Candidate Elems for Target's Element ID => '" & objAction.ElemID & "' -> CANNOT apply a 'Best Match' search to Trim list any further -> Return FALSE")

							End Select

						End If

						' Only Leading, Trailing and Complete fall back to grading; Ignore has no
						' ID to grade by, so an empty result under Ignore ends the call with
						' False.
						If objAction.ExtProp.Value("ELEM_ID_VALIDATION") = genmElemIDValidation.LeadingCharMatch_CompareElemID Or
							 objAction.ExtProp.Value("ELEM_ID_VALIDATION") = genmElemIDValidation.TrailingCharMatch_CompareElemID Or
							 objAction.ExtProp.Value("ELEM_ID_VALIDATION") = genmElemIDValidation.CompleteMatch_CompareElemID Then
							blnExactIDMatch = True
						Else
							GoTo HandlerExit
						End If

					Else

						If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then _
						   Me.DiagnosticDump_MatchingElems(objElems, colElem_MatchObjs, System.Reflection.MethodInfo.GetCurrentMethod(),
																					 "FOUND " & objElems.Count & " Candidate Elems based on 'Element ID' => ('" & objAction.ElemID & "')")

						' When caption best-match is configured, the survivors are trimmed by
						' caption before being returned; otherwise they are returned as filtered.
						If objAction.ExtProp.Value("ELEM_CAPTION_VALIDATION") = genmElemCaptionValidation.BestMatch_CompareElemCaption Then

							Dim blnReturnBestMatchGroupOnly As Boolean
							' Returning only the top caption group is used unless element-name
							' validation is switched off, in which case every graded caption group
							' is kept.
							If objAction.ExtProp.Value("ELEM_NAME_VALIDATION") = genmElemNameValidation.eenmElemNameVal_ElemName_DoNOTUse Then
								blnReturnBestMatchGroupOnly = False
							Else
								blnReturnBestMatchGroupOnly = True
							End If

							objBestMatchElems = New CSearchCandidates(Me.mobjDiagnostics, genmSearchCandidateType.IHTMLElementCollection)
							colBestMatchElem_MatchObjs = New CMatchCollection
							colBestMatchElem_MatchObjs.Diagnostics = Me.mobjDiagnostics

							' TrimElems_ByElemCaption_BestMatch reads objElems and its match
							' collection and fills the two fresh best-match collections; on False
							' nothing is copied, so the caller's candidates stay unchanged.
							If TrimElems_ByElemCaption_BestMatch(objElems,
																					  colElem_MatchObjs,
																					  objAction,
																					  objBestMatchElems,
																					  colBestMatchElem_MatchObjs,
																					  blnReturnBestMatchGroupOnly) Then

								If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then _
								   Me.DiagnosticDump_MatchingElems(objBestMatchElems, colBestMatchElem_MatchObjs, System.Reflection.MethodInfo.GetCurrentMethod(),
																							 "Found " & objBestMatchElems.Count & " Elems that 'Best Match' Target's Elem Caption ('" & objAction.Caption & "')")

								' The trailing True argument is passed on every copy into an
								' existing collection here; the two-collection copy in
								' TrimElems_ByElemID_BestMatch omits it.
								CopyMatchCollection_IHTMLElems(objBestMatchElems,
																				colBestMatchElem_MatchObjs,
																				objElemCandidates,
																				objElemCandidates_MatchObjs,
																				True)

								TrimElems_ByElemID = True

							Else

								If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then _
									 Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Found NO 'Best Match' Elems for -> Target Elem Caption ('" & objAction.Caption & "') -> Return FALSE")

							End If

						Else

							' The filtered survivors replace the caller's candidates, and this is
							' the success path for the filtering modes without caption grading.
							CopyMatchCollection_IHTMLElems(objElems,
																			colElem_MatchObjs,
																			objElemCandidates,
																			objElemCandidates_MatchObjs,
																			True)

							TrimElems_ByElemID = True

						End If

					End If

			End Select

			' By this point objElems is still empty, because both routes that set the flag leave
			' it so, and the second pass can therefore refill it from scratch.
			If blnExactIDMatch Then

				If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then

					' The banner is written only when grading was not the configured mode, that is
					' after a fallback or a forced switch for a dynamic ID.
					If objAction.ExtProp.Value("ELEM_ID_VALIDATION") <> genmElemIDValidation.BestMatch_CompareElemID Then

						Me.mobjDiagnostics.AddTraceDivider("+")
						Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Grade candidates by 'Best Match' for Target's Element ID ('" & objAction.ElemID & "')")
						Me.mobjDiagnostics.AddTraceDivider("+")

					End If

				End If

				Dim intRowIDX As Integer = objElemCandidates.Count
				Dim intSrcRowIDX As Integer

				' This pass re-reads the caller's full, unchanged candidate list, not the result
				' of the first pass.
				For intSrcRowIDX = 1 To intRowIDX

					objElemtoExamine = GetSearchCandidate_Elem(objElemCandidates.Item(intSrcRowIDX))

					If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then

						AddElemTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Examine Elem(" & intSrcRowIDX & ")", objElemtoExamine)

					End If

					' The fourth argument, False, selects a different test from the first pass;
					' the trace messages below describe it as matching on tag name, element type
					' and caption while ignoring the element ID.
					If IsHTMLElem(objElemtoExamine, _
											objAction, _
											blnRequireTagName,
											False) Then

						objElems.AddElemCandidate(objElemCandidates.Item(intSrcRowIDX).ParentBrowserKey,
																				objElemCandidates.Item(intSrcRowIDX).HTMLDocKey,
																			objElemCandidates.Item(intSrcRowIDX).ElemSourceIndex)

						' Unlike the first pass, the caller's match object is inserted directly
						' rather than copied into a new object, at the index of the candidate just
						' added.
						colElem_MatchObjs.InsertMatchObject(objElemCandidates_MatchObjs.ItemByExtCollectionIndex(intSrcRowIDX),
																									objElems.Count)

						If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then

							Me.mobjDiagnostics.AddTraceDivider("-", 3)
							Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Elem(" & intSrcRowIDX & ") -> (SourceIndex=" & objElemtoExamine.sourceIndex & ") MATCHES Target Elem -> ADD Element to collection of Candidates!!", 3)
							Me.mobjDiagnostics.AddTraceDivider("-", 3)

						End If

					End If

					objElemtoExamine = Nothing

				Next intSrcRowIDX

				' With no survivors there is nothing to grade, so the function returns False and
				' leaves the caller's collections as they were.
				If objElems.IsEmpty Then

					If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then _
					   Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Did NOT find any Candidate Elems based on TagName, Elem Type, and Elem 'Caption' (IGNORE 'Element ID') -> Return FALSE")

				Else

					If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then _
					   Me.DiagnosticDump_MatchingElems(objElems, colElem_MatchObjs, System.Reflection.MethodInfo.GetCurrentMethod(),
																				 "FOUND " & objElems.Count & " Candidate Elems based on on TagName, Elem Caption and Elem Type")

					' An optional caption trim runs before ID grading; it keeps every caption
					' group (last argument False) so that ID similarity can still reorder or
					' narrow them.
					If objAction.ExtProp.Value("ELEM_CAPTION_VALIDATION") = genmElemCaptionValidation.BestMatch_CompareElemCaption Then

						objBestMatchElems = New CSearchCandidates(Me.mobjDiagnostics, genmSearchCandidateType.IHTMLElementCollection)
						colBestMatchElem_MatchObjs = New CMatchCollection
						colBestMatchElem_MatchObjs.Diagnostics = Me.mobjDiagnostics

						If TrimElems_ByElemCaption_BestMatch(objElems,
																				  colElem_MatchObjs,
																				  objAction,
																				  objBestMatchElems,
																				  colBestMatchElem_MatchObjs,
																				  False) Then

							If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then _
							   Me.DiagnosticDump_MatchingElems(objBestMatchElems, colBestMatchElem_MatchObjs, System.Reflection.MethodInfo.GetCurrentMethod(),
																						 "Found " & objBestMatchElems.Count & " Elems that 'Best Match' Target's Elem Caption ('" & objAction.Caption & "')")

							' A successful caption trim replaces objElems and colElem_MatchObjs in
							' place, so ID grading then works on the caption survivors; if the
							' trim fails, grading uses the untrimmed survivors.
							CopyMatchCollection_IHTMLElems(objBestMatchElems,
																			colBestMatchElem_MatchObjs,
																			objElems,
																			colElem_MatchObjs,
																			True)

						Else

							If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then _
							   Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Found NO 'Best Match' Elems for -> Target Elem Caption ('" & objAction.Caption & "')")

						End If

						' The best-match pair is disposed here because it is recreated just below
						' for the ID grading step.
						If objBestMatchElems IsNot Nothing Then
							objBestMatchElems.Dispose()
							objBestMatchElems = Nothing
						End If

						If colBestMatchElem_MatchObjs IsNot Nothing Then
							colBestMatchElem_MatchObjs.Dispose()
							colBestMatchElem_MatchObjs = Nothing
						End If

					End If

					' ID grading always runs in the second pass, whether or not the caption step
					' ran or succeeded.
					objBestMatchElems = New CSearchCandidates(Me.mobjDiagnostics, genmSearchCandidateType.IHTMLElementCollection)
					colBestMatchElem_MatchObjs = New CMatchCollection
					colBestMatchElem_MatchObjs.Diagnostics = Me.mobjDiagnostics

					' Only the first (best) ID match group is kept. objAction.ElemID is passed to
					' a ByRef parameter that the callee reassigns with its adjusted form.
					If TrimElems_ByElemID_BestMatch(objElems,
																					colElem_MatchObjs,
																					objAction.ElemID,
																					objBestMatchElems,
																					colBestMatchElem_MatchObjs,
																					True) Then

						If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then _
						   Me.DiagnosticDump_MatchingElems(objBestMatchElems, colBestMatchElem_MatchObjs, System.Reflection.MethodInfo.GetCurrentMethod(),
																					 "Found " & objBestMatchElems.Count & " Elems that 'Best Match' Target's Elem ID ('" & objAction.ElemID & "')")

						' The graded group replaces the caller's candidates, and this is the only
						' success path of the grading pass.
						CopyMatchCollection_IHTMLElems(objBestMatchElems,
																		colBestMatchElem_MatchObjs,
																		objElemCandidates,
																		objElemCandidates_MatchObjs,
																		True)

						TrimElems_ByElemID = True

					Else

						' Reached when TrimElems_ByElemID_BestMatch returns False, which it does
						' only for a missing collection or a trapped error.
						If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then _
						   Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Found NO 'Best Match' Elems for -> Target Elem ID ('" & objAction.ElemID & "') -> Return FALSE")

					End If

				End If

			End If
		End If

HandlerExit:
		' Cleanup must not raise, so errors are ignored from here on, including any from disposing
		' partly built collections.
		On Error Resume Next

		objElemtoExamine = Nothing
		If objElemMatchObj IsNot Nothing Then
			objElemMatchObj.Dispose()
			objElemMatchObj = Nothing
		End If
		If objBestMatchElems IsNot Nothing Then
			objBestMatchElems.Dispose()
			objBestMatchElems = Nothing
		End If
		If colBestMatchElem_MatchObjs IsNot Nothing Then
			colBestMatchElem_MatchObjs.Dispose()
			colBestMatchElem_MatchObjs = Nothing
		End If
		If objElems IsNot Nothing Then
			objElems.Dispose()
			objElems = Nothing
		End If
		If colElem_MatchObjs IsNot Nothing Then
			colElem_MatchObjs.Dispose()
			colElem_MatchObjs = Nothing
		End If

		' Ending with Exit Function stops execution from falling into ErrorHandler.
		If Me.mobjDiagnostics Is Nothing Then Exit Function
		If Me.mobjDiagnostics.IsTraceOn Then _
			 Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 1)
		Exit Function

ErrorHandler:
		Dim lngErrNumber As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then _
			 Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrNumber, strErrDescription)
		' Resume HandlerExit both clears the error state and routes the error path through the
		' same cleanup as the normal path.
		Resume HandlerExit
	End Function

	''' <summary>
	''' Grades every candidate by edit-distance similarity of its adjusted ID to the adjusted target
	''' ID and copies all of them, with their match objects, into the best-match pair. Optionally it
	''' cuts the result to the top match group. It returns True even for an empty input list, so
	''' True does not imply any results, while False means a collection argument was Nothing or an
	''' error was trapped.
	''' </summary>
	Private Function TrimElems_ByElemID_BestMatch(ByRef objElemCandidates As CSearchCandidates,
																							ByRef objElemCandidates_MatchObjs As CMatchCollection,
																							ByRef strTargetElemID As String,
																							ByRef objBestMatchElems As CSearchCandidates,
																							ByRef objBestMatchElems_MatchObjs As CMatchCollection,
																							ByVal blnReturnBestMatchGroupOnly As Boolean) As Boolean
		' Errors are trapped and routed through HandlerExit like the caller, leaving the result
		' False unless it was already set.
		On Error GoTo ErrorHandler
		'####################################################################################################
		'#
		'# FUNCTION:			Private TrimElems_ByElemID_BestMatch()
		'#
		'# DETAILED DESCR:Grade each Elem in objElemCandidates by a 'Best Match' comparison of its (adjusted) Element ID
		'#		against strTargetElemID and copy the graded Elems to objBestMatchElems.  If the adjusted Target Elem ID
		'#		is empty, all candidates are copied ungraded.
		'#
		'# OUTPUT:					TRUE	->	objBestMatchElems holds the graded Elems
		'#						FALSE	->	one of the collections was not supplied
		'# PARAMETERS:	objElemCandidates						- IN - Elems to grade
		'#				objElemCandidates_MatchObjs	- IN - 'match obj' collection matching objElemCandidates
		'#				strTargetElemID							- IN/OUT - Target Elem ID (adjusted for dynamic parts)
		'#				objBestMatchElems						- OUT - graded Elems
		'#				objBestMatchElems_MatchObjs	- OUT - 'match obj' collection matching objBestMatchElems
		'#				blnReturnBestMatchGroupOnly	- IN - TRUE = return only the first (best) match group
		'#
		'####################################################################################################

		If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
			Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 2)
			Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Orig strTargetElemID='" & strTargetElemID & "'", 2)
		End If

		Dim strElemID As String
		Dim intElemIDX As Integer
		Dim objMatchObj As CMatchObject = Nothing
		Dim objElem As IHTMLElement = Nothing

		If objElemCandidates Is Nothing _
		 Or objElemCandidates_MatchObjs Is Nothing _
		 Or objBestMatchElems Is Nothing _
		 Or objBestMatchElems_MatchObjs Is Nothing _
		Then GoTo HandlerExit

		' The output pair is cleared first, so entries from earlier use cannot mix with this
		' call's results.
		objBestMatchElems.ClearCollection()
		objBestMatchElems_MatchObjs.ClearCollection(True)

		' Because strTargetElemID is ByRef, the caller's variable receives the adjusted ID as
		' well; element IDs pass through the same adjustment below so both sides are compared on
		' the same basis.
		strTargetElemID = Me.AdjustDynamicNameOrID(strTargetElemID)
		' An ID that adjusts to an empty string gives nothing to grade against, so every candidate
		' is passed through ungraded and the result is True.
		If strTargetElemID = "" Then

			CopyMatchCollection_IHTMLElems(objElemCandidates,
																			objElemCandidates_MatchObjs,
																			objBestMatchElems,
																			objBestMatchElems_MatchObjs)

			TrimElems_ByElemID_BestMatch = True

		Else

			If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
				Me.mobjDiagnostics.AddTraceDivider("+", 2)
				Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Add 'Best Match' Comparison String to GRADE Elem's ID to -> Target Elem ID ('" & strTargetElemID & "')", 2)
				Me.mobjDiagnostics.AddTraceDivider("+", 2)
			End If

			Dim intRowIDX As Integer = objElemCandidates.Count
			Dim intSrcRowIDX As Integer

			For intSrcRowIDX = 1 To intRowIDX

				objElem = GetSearchCandidate_Elem(objElemCandidates.Item(intSrcRowIDX))

				' Reads the live element's id attribute and adjusts it the same way as the target
				' before comparing.
				strElemID = objElem.id
				strElemID = Me.AdjustDynamicNameOrID(strElemID)

				' The match object is taken from the input collection at the candidate's index,
				' and the comparison added next is recorded on that object.
				objMatchObj = objElemCandidates_MatchObjs.ItemByExtCollectionIndex(intSrcRowIDX)

				' Registers an ID comparison scored with the Levenshtein (edit-distance) method
				' and labelled "ElemID"; the grouping later used by TrimToFirstMatchGroup works
				' from these recorded comparisons.
				objMatchObj.AddComparisonString(strElemID,
																	strTargetElemID,
																	0,
																	genmMatchComparisonMethod.BestMatch_UseLevensteinAlgorithm,
																	"ElemID")

				objBestMatchElems.AddElemCandidate(objElemCandidates.Item(intSrcRowIDX).ParentBrowserKey,
																				objElemCandidates.Item(intSrcRowIDX).HTMLDocKey,
																				objElemCandidates.Item(intSrcRowIDX).ElemSourceIndex)

				' Every candidate is copied, graded or not, and its match object is inserted at
				' the new Count, keeping the output pair aligned index for index.
				objBestMatchElems_MatchObjs.InsertMatchObject(objMatchObj,
																											objBestMatchElems.Count)

				objElem = Nothing
				objMatchObj = Nothing

			Next intSrcRowIDX

			If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then _
			   Me.DiagnosticDump_MatchingElems(objBestMatchElems, objBestMatchElems_MatchObjs, System.Reflection.MethodInfo.GetCurrentMethod(),
																			"Elems GRADED based on 'Best Match' for -> Target's Elem ID ('" & strTargetElemID & "')")

			' Without this flag, all candidates are returned, each carrying its grade.
			If blnReturnBestMatchGroupOnly Then

				If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then _
				   Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "blnReturnBestMatchGroupOnly = True -> ONLY RETURN the FIRST (and BEST) Match Group in objBestMatchElems", 2)

				' The match collection is trimmed first and the candidate list is then synced to
				' it; the reverse order would leave the candidate list unchanged, so the two would
				' no longer line up.
				objBestMatchElems_MatchObjs.TrimToFirstMatchGroup()

				objBestMatchElems.SyncCollectionWithMatchCollection(objBestMatchElems_MatchObjs)

				If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then _
					 Me.DiagnosticDump_MatchingElems(objBestMatchElems, objBestMatchElems_MatchObjs, System.Reflection.MethodInfo.GetCurrentMethod(),
																					 "Aft TrimToFirstMatchGroup -> Best Match Group for -> Target's Elem ID ('" & strTargetElemID & "')")

			Else

				If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then _
				   Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "blnReturnBestMatchGroupOnly = False -> RETURN ALL Match Groups in objBestMatchElems", 2)

			End If

			' Set only after grading, and after trimming when requested, has completed.
			TrimElems_ByElemID_BestMatch = True

		End If

' Only references are cleared here; the collections passed in belong to the caller, which disposes
' them.
HandlerExit:
		On Error Resume Next

		objElem = Nothing
		objMatchObj = Nothing

		If Me.mobjDiagnostics Is Nothing Then Exit Function
		If Me.mobjDiagnostics.IsTraceOn Then _
			 Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 2)
		Exit Function

' The error number and description are captured immediately, before any other call can reset Err.
ErrorHandler:
		Dim lngErrNumber As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then _
			 Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrNumber, strErrDescription)
		Resume HandlerExit
	End Function

#End Region

#End Region

End Class
