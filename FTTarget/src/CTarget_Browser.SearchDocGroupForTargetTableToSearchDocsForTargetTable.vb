Option Strict Off
Option Explicit On

Imports System.Reflection
Imports FTBrowser
Imports JalriRel
Imports EvlaRo
Imports GalvoTra
Imports FTScriptProject
Imports mshtml

Partial Public Class CTarget_Browser
    Implements IDisposable

										'  NOTE: If this global variable is set to NULL, then Trace logging will NOT occur.

	Private Function SearchDocGroupForTargetTable(ByRef objDocCandidates As CSearchCandidates, ByRef objDocCandidates_MatchObjs As CMatchCollection, ByRef objAction As CAction, ByRef objTargetTable_MatchObj As CMatchObject) As CHTMLTable
		'----------------------------------------------------------------------
		'Purpose:   Search through the passed Group of Candidate HTML Docs for a Table Element (among all of the Table Elements 
		'               contained in the Candidate Docs) that matches the Target Table's Properties.
		'
		'Variables: objDocCandidates
		'               This group of HTML Doc Elem Candidates that we will search through look for the
		'               Target HTML Table Candidate Elem. 
		'           objDocCandidates_MatchObjs
		'               Each element of this collection contains the best Match on the Candidate Docs.
		'           objAction
		'               The Current User Action that we are Playing back. We find the Target Table Element
		'               that best matches the Target Elem Properties recorded for this Command Step (when
		'               recorded) in the Action.
		'           objTargetTable_MatchObj
		'               Will contain the Match Estimate that best represents this found Table Candidate matches
		'               the Target Elem.
		'
		'Returns:   CHTMLTable
		'               If successful a CHTMLTable object reference is returned. Otherwise returns NOTHING.
		'----------------------------------------------------------------------

		Dim intError As Integer
		Dim strErrDesc As String

		Dim objHTMLDoc As CHTMLDoc = Nothing
		Dim objTableCandidates As CSearchCandidates = Nothing
		Dim objTableCandidates_MatchObjs As CMatchCollection = Nothing
		Dim objTableCandidates_NarrowedList As CSearchCandidates = Nothing
		Dim objTableCandidates_MatchObjs_NarrowedList As CMatchCollection = Nothing

		Dim objTableCandidates_MatchObj As CMatchObject = Nothing
		Dim objTargetTable As CHTMLTable = Nothing

		On Error GoTo ErrorHandler

		SearchDocGroupForTargetTable = Nothing

		'Set this to NOTHING to start...
		objTargetTable = Nothing

		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod, 0, genmTraceLineColor.genmTrace_Black)

		' Any missing argument skips the search and returns Nothing. Or evaluates all four tests,
		' which is harmless here because Is Nothing never throws.
		If objAction Is Nothing Or objDocCandidates Is Nothing Or objDocCandidates_MatchObjs Is Nothing Or objTargetTable_MatchObj Is Nothing Then
			'Missing parameter(s)... nothing to search.
		Else
			'Initialize these variables/objects...
			objTableCandidates = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.genmHTMLTableElemCandidate)
			objTableCandidates_MatchObjs = New CMatchCollection
			With objTableCandidates_MatchObjs
				' The new collection traces through the same diagnostics object as this class.
				.Diagnostics = mobjDiagnostics
			End With

			If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceDivider("-", 0, 100, genmTraceLineColor.genmTrace_Black)
				mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Search through Candidate Docs for Table Candidates.", 0, 0, False, genmTraceLineColor.genmTrace_Black, True, False)
			End If

			'Get EACH of the CHTMLTables contained within each Doc Candidate...
			For intDocIndex As Integer = 1 To objDocCandidates_MatchObjs.Count
				objTableCandidates_MatchObj = objDocCandidates_MatchObjs.Item(intDocIndex)
				' Match objects point at their doc through ExtCollectionIndex, a position in
				' objDocCandidates, so the two collections must stay in step. Only the docs named
				' in this match group are searched here, not every doc in objDocCandidates.
				objHTMLDoc = GetSearchCandidate_Doc(objDocCandidates(objTableCandidates_MatchObj.ExtCollectionIndex))

				'REFRESH the List of Tables in the Doc, since we could have a NEW Table, which would become our Target!
				'WARNING: This could be a problem when PLAYING BACK a User Action... Adding a Table IF PLAYBACK RECORDED Target IS ST_None!!!
				If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
					'TRACE: Dump the Candidate Doc...
					With objHTMLDoc
						.AddHTMLDocTraceItem(MethodBase.GetCurrentMethod, "Search 'Candidate HTMLDocument' (" & intDocIndex & ")", 0, genmTraceLineColor.genmTrace_Black)
					End With
					mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "BEFORE calling RefreshTables() to update Tables Collection with CURRENT List of Tables.", 0, 0, False, genmTraceLineColor.genmTrace_Black, True, False)
				End If
				' The table list is re-read from the live document before each search, so a table
				' added after the doc was captured can still be chosen. Matching runs against the
				' current page, not the recorded one.
				objHTMLDoc.Tables.RefreshTables(objHTMLDoc.HTMLDoc)
				If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "AFTER calling RefreshTables() to update Tables Collection with CURRENT List of Tables.", 0, 0, False, genmTraceLineColor.genmTrace_Black, True, False)

				' The action's version decides the test. Actions at 3.0.4 or later always take
				' this first branch, even when their first parent table has position index 0.
				' Otherwise, actions at 1.0.5 or earlier, or with ParentTables(1).PositionIndex =
				' 0, match on column count alone, and all others match on position index. The
				' ElseIf joins its tests with Or, so ParentTables(1) is read even for actions at
				' 1.0.5 or earlier.
				If objAction.CompareVersion(genmActionVersion.genmVersion_GreaterOrEqual, 3, 0, 4, False) Then
					'TRACE: Dump the list of ITEMS that we are starting with...
					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Action was ORIGINALLY created in v3.0.4 or later (" & objAction.Version & "." & objAction.VersionMinor & "." & objAction.VersionRevision & ") > Find Tables that match Target Table's Position Index / Tot Number of Columns / Column Captions.", 0, 0, False, genmTraceLineColor.genmTrace_Black, True, False)
					End If

					'Find Tables that match Position Index / Column Count / Column Captions...
					SearchForTableBy_Pos_ColCount_ColCaptions(objHTMLDoc, objAction, objTableCandidates, objTableCandidates_MatchObjs)
					' Every doc adds its tables to the same objTableCandidates, so the counts
					' traced in this loop are running totals across docs, not per doc.
					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
						DiagnosticDump_MatchingTables(objTableCandidates, objTableCandidates_MatchObjs, MethodBase.GetCurrentMethod, "FOUND " & objTableCandidates.Count & " Candidate Tables based on POSITION INDEX / COLUMN COUNT / COLUMN CAPTIONS.", 2, False)
					End If
				ElseIf objAction.CompareVersion(genmActionVersion.genmVersion_LessOrEqual, 1, 0, 5, False) Or objAction.ParentTables(1).PositionIndex = 0 Then
					'TRACE: Dump the list of ITEMS that we are starting with...
					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Action was ORIGINALLY created in v1.0.5 or earlier (" & objAction.Version & "." & objAction.VersionMinor & "." & objAction.VersionRevision & ") > objAction.Table_PositionIndex = 0 > Find Tables that match Target Table's TOTAL NUMBER of COLUMNS.", 0, 0, False, genmTraceLineColor.genmTrace_Black, True, False)
					End If

					'Find Tables that match the Column Count...
					SearchForTableByColCount(objHTMLDoc, objAction, objTableCandidates, objTableCandidates_MatchObjs)
					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
						DiagnosticDump_MatchingTables(objTableCandidates, objTableCandidates_MatchObjs, MethodBase.GetCurrentMethod, "FOUND " & objTableCandidates.Count & " Candidate Tables based on COLUMN COUNT.", 2, False)
					End If
				Else
					'TRACE: Dump the list of ITEMS that we are starting with...
					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Action was created in v2.0 or LATER (" & objAction.Version & "." & objAction.VersionMinor & "." & objAction.VersionRevision & ") > Find Tables that match Target Table's POSITION INDEX.", 0, 0, False, genmTraceLineColor.genmTrace_Black, True, False)
					End If

					'Find Tables that match the Position Index...
					SearchForTableByPositionIndex(objHTMLDoc, objAction, objTableCandidates, objTableCandidates_MatchObjs)
					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
						DiagnosticDump_MatchingTables(objTableCandidates, objTableCandidates_MatchObjs, MethodBase.GetCurrentMethod, "FOUND " & objTableCandidates.Count & " Candidate Tables based on POSITION INDEX.", 2, False)
					End If
				End If
			Next

			'No Candidates were found during this round...
			If objTableCandidates.Count = 0 Then
				'If this is a version 3.0.4 action, then try looking by Column Count / Column Captions instead...
				If objAction.CompareVersion(genmActionVersion.genmVersion_GreaterOrEqual, 3, 0, 4, False) Then
					'TRACE: Log an error if we are doing tracing...
					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Search for Tables by Table Position Index / Col Count / Column Captions FAILED. Retry search by Col Count / Column Captions.", 0, 0, False, genmTraceLineColor.genmTrace_Black, True, False)
					End If

					' This fallback walks every doc in objDocCandidates, not only those listed in
					' objDocCandidates_MatchObjs, and drops the position index from the test.
					' Actions older than 3.0.4 get no fallback and end with no candidate.
					For i As Integer = 1 To objDocCandidates.Count
						objHTMLDoc = GetSearchCandidate_Doc(objDocCandidates(i))
						If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
							' GetSearchCandidate_Doc can yield Nothing here. This check only
							' decides which trace line is written; the search below is still
							' called with that value.
							If Not (objHTMLDoc Is Nothing) Then
								objHTMLDoc.AddHTMLDocTraceItem(MethodBase.GetCurrentMethod, "Search 'Candidate HTMLDocument' (" & i & ")", 0, genmTraceLineColor.genmTrace_Black)
							Else
								'TRACE: Error CHTMLDoc object is Nothing... for some reason.
								mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "objDocCandidates(" & i & ") -> Returned NO CHTMLDoc object!", 0, 0, False, genmTraceLineColor.genmTrace_Black, True, False)
							End If
						End If

						'Find Tables with matching Col Count / Column Captions search will be performed on ALL the Tables in this Doc...
						SearchForTableBy_ColCount_ColCaptions(objHTMLDoc, objAction, objTableCandidates, objTableCandidates_MatchObjs)
					Next

					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
						DiagnosticDump_MatchingTables(objTableCandidates, objTableCandidates_MatchObjs, MethodBase.GetCurrentMethod, "FOUND " & objTableCandidates.Count & " Candidate Tables based on COLUMN COUNT / COLUMN CAPTIONS.", 2, False)
					End If
				End If
			End If

			' One candidate in total, across all docs, is taken as the target without any
			' parent-table test. The caller's match object is filled through Copy rather than
			' reassigned, so the caller's reference stays the same object.
			If objTableCandidates.Count = 1 Then
				'TRACE: Log if we are doing tracing...
				If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "FOUND ONE HTML Table Candidate!", 0, 0, False, genmTraceLineColor.genmTrace_Black, True, False)
				End If
				objTargetTable = GetSearchCandidate_Table(objTableCandidates.Item(1))

				'Pass back the Match results of the SINGLE Match on this Elem/Page that is displayed...
				objTargetTable_MatchObj.Copy(objTableCandidates_MatchObjs.ItemByExtCollectionIndex(1, 0))
			ElseIf objTableCandidates.Count > 1 Then
				' Narrowing writes into separate collections so the full list survives. When
				' parent tables rule out every candidate, the full list is refined instead.
				objTableCandidates_NarrowedList = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.genmHTMLTableElemCandidate)
				objTableCandidates_MatchObjs_NarrowedList = New CMatchCollection
				objTableCandidates_MatchObjs_NarrowedList.Diagnostics = mobjDiagnostics
				RefineTableSearchByParentTables(objTableCandidates, objTableCandidates_MatchObjs, objTableCandidates_NarrowedList, objTableCandidates_MatchObjs_NarrowedList, objAction, 2)

				'We now make our best guess on the Target Table HTML Candidate...
				If objTableCandidates_NarrowedList.Count = 1 Then
					' Parent tables left exactly one candidate. Its match result comes from the
					' narrowed collection, not the original one.
					objTargetTable = GetSearchCandidate_Table(objTableCandidates_NarrowedList.Item(1))

					'Pass back the Match results of the SINGLE Match on this Elem/Page that is displayed...
					objTargetTable_MatchObj.Copy(objTableCandidates_MatchObjs_NarrowedList.ItemByExtCollectionIndex(1, 0))
				ElseIf objTableCandidates_NarrowedList.Count = 0 Then
					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Found 0 Table Candidates based on Parent Table relationships.", 0, 0, False, genmTraceLineColor.genmTrace_Black, True, False)
					End If
					' Parent tables matched nothing, so the full, unnarrowed list is refined.
					' RefineTableSearch receives objTargetTable_MatchObj to report its own match.
					objTargetTable = RefineTableSearch(objTableCandidates, objTableCandidates_MatchObjs, objAction, objTargetTable_MatchObj)
				ElseIf objTableCandidates_NarrowedList.Count > 1 Then
					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Found " & objTableCandidates_NarrowedList.Count & " Table Candidates based on Parent Table relationships.", 0, 0, False, genmTraceLineColor.genmTrace_Black, True, False)
					End If
					' Several candidates survive the parent-table test. Only these are passed on,
					' so RefineTableSearch never sees the ones already ruled out.
					objTargetTable = RefineTableSearch(objTableCandidates_NarrowedList, objTableCandidates_MatchObjs_NarrowedList, objAction, objTargetTable_MatchObj)
				End If
			End If
		End If

		'Pass back the Table Candidate that we have ended up with...
		'---------------------------------------------------------------------
		' RETURN RESULTS!
		'   NOTE: This logic could have to be MODIFIED! The PROBLEM is that if
		'   we do refine the search MORE, then the resulting Best Match
		'   Estimate will NOT indicate the more narrowed estimates from the
		'   refined search...
		'---------------------------------------------------------------------
		On Error Resume Next

		' Errors are ignored from here on, so the result is always assigned and every collection
		' below is released, even if tracing or Dispose fails.
		SearchDocGroupForTargetTable = objTargetTable

		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			If objTargetTable Is Nothing Then
				mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Target HTML Table NOT Found.", 0, 0, False, genmTraceLineColor.genmTrace_Black, True, False)
			Else
				mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.genmTrace_Black)

				AddHTMLTableTraceItem(MethodBase.GetCurrentMethod, "Target HTML Table FOUND:", objTargetTable, 1, genmTraceLineColor.genmTrace_Black)
				mobjTargetBrowserHelper.LogElemDetails(objTargetTable.Table, MethodBase.GetCurrentMethod(), "Target Elem:", 2)

				mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.genmTrace_Black)
			End If
		End If

		'Release RESOURCES...
		objHTMLDoc = Nothing
		' Only the local reference is cleared. The function's return value was already set above
		' and still holds the table.
		objTargetTable = Nothing
		objTableCandidates_MatchObj = Nothing

		' Each collection is disposed only if it was created. They stay Nothing when an argument
		' was missing or when fewer than two candidates were found.
		If Not (objTableCandidates Is Nothing) Then
			objTableCandidates.Dispose()
			objTableCandidates = Nothing
		End If

		If Not (objTableCandidates_MatchObjs Is Nothing) Then
			objTableCandidates_MatchObjs.Dispose()
			objTableCandidates_MatchObjs = Nothing
		End If

		If Not (objTableCandidates_NarrowedList Is Nothing) Then
			objTableCandidates_NarrowedList.Dispose()
			objTableCandidates_NarrowedList = Nothing
		End If

		If Not (objTableCandidates_MatchObjs_NarrowedList Is Nothing) Then
			objTableCandidates_MatchObjs_NarrowedList.Dispose()
			objTableCandidates_MatchObjs_NarrowedList = Nothing
		End If

		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod, 0, genmTraceLineColor.genmTrace_Black)

		' Exit Function keeps normal flow from falling into the handler below.
		Exit Function

ErrorHandler:
		'EXIT POINT... log an error if we are doing tracing...
		intError = Err.Number
		strErrDesc = Err.Description

		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, intError, strErrDesc, 0, genmTraceLineColor.genmTrace_Red)
		' Resume Next carries on with the statement after the one that failed and leaves this
		' handler armed. One failing doc therefore does not stop the loop, and the result can be
		' Nothing or come only from the docs that did not fail.
		Resume Next
	End Function

	Private Function SearchDocGroupsForTargetElem(ByRef objDocCandidates As CSearchCandidates, ByRef objDocCandidates_MatchObjs As CMatchCollection, ByRef objAction As CAction, ByRef objTargetElem_MatchObj As CMatchObject) As IHTMLElement
		'---------------------------------------------------------------------
		'Purpose:   If MULTIPLE Docs TIE for our Best Match, then we 
		'               try to find an Elem that exists with the same Properties 
		'               (and interRelationships to other Elem candidates) BEFORE,
		'               when the Target Elem was recorded.
		'
		'           IMPORTANT TO NOTE: We should NEVER find a SINGLE Doc Candidate
		'               that IS NOT the Target Doc. This routine, SearchDocGroupsForTargetElem() should
		'               NEVER encounter ONE Doc when we search it and do not
		'               find a Target Elem!
		'
		'Parameters:        objDocCandidates
		'                       MULTIPLE Doc Candidates that share the SAME BEST MATCH rating. In this routine we 
		'                       be EXCLUDING every Web page (i.e. CHTMLDoc Object) in this array that does NOT contain
		'                       an Elem that satisfies the Target Elem Properties and Relationships (to 
		'                       OTHER Elements within the Document).
		'
		'                   objDocCandidates_MatchObjs
		'                       Passed in Matching RESULTS for a BEST Match Group array of MULTIPLE Elements (Doc Candidates) 
		'                       and the Single Target Elem.
		'                       NOTE: In no circumstance should their be ONE Act Element CANDIDATE in this array, since it 
		'                       should only be called when there are MULTIPLE TIES of the Best Match results.
		'
		'                   objAction
		'                       Passed in copy of the Current User Action Object Reference. 
		'
		'                   objTargetElem_MatchObj
		'                       Passed in and will EXCLUDE ALL Elem Candidates that dont satisfy the Elem Properties
		'                       and Relationships to OTHER Elements within the same Document as the Target Elem.
		'
		'Returns:           IHTMLElement
		'                       Target HTML Elem Candidate if FOUND. Otherwise Nothing is returned (failure to Find 
		'                       the Elem or an ERROR occurred).
		'---------------------------------------------------------------------

		Dim intError As Integer
		Dim strErrDesc As String

		Dim objDocCandidates_MatchObjs_BestMatches As CMatchCollection = Nothing
		Dim objTargetElem As IHTMLElement = Nothing

		On Error GoTo ErrorHandler

		SearchDocGroupsForTargetElem = Nothing

		'TRACE: Push onto the stack... if we are doing tracing...
		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod, 0, genmTraceLineColor.genmTrace_Black)

		If objAction Is Nothing Or objDocCandidates Is Nothing Or objDocCandidates_MatchObjs Is Nothing Or objTargetElem_MatchObj Is Nothing Then
			'Missing parameter(s)... nothing to search.
		Else
			'Get the "CMatchObject" for the FIRST 1 or MORE Doc Candidates that tie
			'for the BEST MATCH!
			Dim i As Integer = 0
			objDocCandidates_MatchObjs_BestMatches = New CMatchCollection()
			objDocCandidates_MatchObjs_BestMatches.Diagnostics = mobjDiagnostics
			' Tie groups are tried one at a time. The first group in which a target is found ends
			' the loop, and later groups are never searched. Otherwise the loop stops only when
			' ExtractFirstMatchGroup returns False.
			While objDocCandidates_MatchObjs.ExtractFirstMatchGroup(objDocCandidates_MatchObjs_BestMatches)
				i += 1

				'TRACE: Dump Target Doc Candidates results...
				If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
					DiagnosticDump_MatchingHTMLDocs(objDocCandidates, objDocCandidates_MatchObjs_BestMatches, MethodBase.GetCurrentMethod, "Aft ExtractFirstMatchGroup -> Best Match Group #" & i & " for -> Candidate Docs", 1)
				End If

				'Search to find the Elem that represents our Target Elem!
				objTargetElem = SearchDocGroupForTargetElem(objDocCandidates, objDocCandidates_MatchObjs_BestMatches, objAction, objTargetElem_MatchObj)

				'We FOUND the Target Elem! Exit!
				If Not (objTargetElem Is Nothing) Then
					'Set this Function's Return Value...
					SearchDocGroupsForTargetElem = objTargetElem

					'If Target was Found, then exit!
					Exit While
				End If

				'Release this GROUP of Matching RESULTS objects before getting the NEXT Group of Elem Candidates...
				If Not (objDocCandidates_MatchObjs_BestMatches Is Nothing) Then
					objDocCandidates_MatchObjs_BestMatches.Dispose()
					objDocCandidates_MatchObjs_BestMatches = Nothing
				End If
			End While
		End If

		'Release RESOURCES...
		On Error Resume Next

		' Clearing the local does not affect the value already assigned to the function result.
		objTargetElem = Nothing
		' The last group is released here, including the group that held the found target. The
		' returned element was already assigned to the function result.
		If Not (objDocCandidates_MatchObjs_BestMatches Is Nothing) Then
			objDocCandidates_MatchObjs_BestMatches.Dispose()
			objDocCandidates_MatchObjs_BestMatches = Nothing
		End If

		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod, 0, genmTraceLineColor.genmTrace_Black)

		Exit Function

ErrorHandler:
		'EXIT POINT... log an error if we are doing tracing...
		intError = Err.Number
		strErrDesc = Err.Description

		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, intError, strErrDesc, 0, genmTraceLineColor.genmTrace_Red)
		Resume Next
	End Function

	Private Function SearchDocGroupsForTargetTable(ByRef objDocCandidates As CSearchCandidates, ByRef objDocCandidates_MatchObjs As CMatchCollection, ByRef objAction As CAction, ByRef objTargetTable_MatchObj As CMatchObject) As CHTMLTable

		'---------------------------------------------------------------------
		'Purpose:   If MULTIPLE Docs TIE for our Best Match, then we 
		'               try to find a Table that exists with the same Properties 
		'               (and interRelationships to other Table candidates) BEFORE,
		'               when the Target Table was recorded.
		'
		'           IMPORTANT TO NOTE: We should NEVER find a SINGLE Doc Candidate
		'               that IS NOT the Target Doc. This routine, SearchDocGroupsForTargetTable() should
		'               NEVER encounter ONE Doc when we search it and do not
		'               find a Target Table!
		'
		'Parameters:        objDocCandidates
		'                       MULTIPLE Doc Candidates that share the SAME BEST MATCH rating. In this routine we 
		'                       be EXCLUDING every Web page (i.e. CHTMLDoc Object) in this array that does NOT contain
		'                       a Table element that satisfies the Target Table Properties and Relationships (to 
		'                       OTHER Elements within the Document).
		'
		'                   objDocCandidates_MatchObjs
		'                       Passed in Matching RESULTS for a BEST Match Group array of MULTIPLE Elements (Doc Candidates) 
		'                       and the Single Target Table.
		'                       NOTE: In no circumstance should their be ONE Act Element CANDIDATE in this array, since it 
		'                       should only be called when there are MULTIPLE TIES of the Best Match results.
		'
		'                   objAction
		'                       Passed in copy of the Current User Action Object Reference. 
		'
		'                   objTargetTable_MatchObj
		'                       Passed in and will EXCLUDE ALL Table Candidates that dont satisfy the Table Properties
		'                       and Relationships to OTHER Tables within the same Document as the Target Table.
		'
		'Returns:           CHTMLTable object reference.
		'                          If a CHTMLTable object reference is returned, then we will have isolated ONE and ONLY ONE Table Candidate
		'                       that matches the Table Properties in objAction.
		'                          This object reference will be a reference to the Target Table LOCATED WITHIN one of the Candidate
		'                       Docs... Or NOTHING if no Target Table was found.
		'----------------------------------------------------------------------

		Dim intError As Integer
		Dim strErrDesc As String

		' i only numbers the tie groups in trace output.
		Dim i As Integer

		Dim objDocCandidates_MatchObjs_BestMatches As CMatchCollection = Nothing
		Dim objTargetTable As CHTMLTable = Nothing

		On Error GoTo ErrorHandler

		SearchDocGroupsForTargetTable = Nothing

		'TRACE: Push onto the stack... if we are doing tracing...
		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod, 0, genmTraceLineColor.genmTrace_Black)

		If objAction Is Nothing Or objDocCandidates Is Nothing Or objDocCandidates_MatchObjs Is Nothing Or objTargetTable_MatchObj Is Nothing Then
			'Missing parameter(s)... nothing to search.
		Else
			'Get the "CMatchObject" for the FIRST 1 or MORE Doc Candidates that tie
			'for the BEST MATCH!
			i = 0
			objDocCandidates_MatchObjs_BestMatches = New CMatchCollection()
			objDocCandidates_MatchObjs_BestMatches.Diagnostics = mobjDiagnostics
			' This is the same tie-group loop as in SearchDocGroupsForTargetElem, but one
			' collection is cleared and reused for every group instead of being disposed after
			' each failed group.
			Do While objDocCandidates_MatchObjs.ExtractFirstMatchGroup(objDocCandidates_MatchObjs_BestMatches)
				i = i + 1

				'TRACE: Dump Target Doc Candidates results...
				If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
					DiagnosticDump_MatchingHTMLDocs(objDocCandidates, objDocCandidates_MatchObjs_BestMatches, MethodBase.GetCurrentMethod, "Aft ExtractFirstMatchGroup -> Best Match Group #" & i & " for -> Candidate Docs", 1)
				End If

				'Search to find the Table Element that represents our Target Table...
				objTargetTable = SearchDocGroupForTargetTable(objDocCandidates, objDocCandidates_MatchObjs_BestMatches, objAction, objTargetTable_MatchObj)

				'We FOUND the Target Table! Exit!
				If Not (objTargetTable Is Nothing) Then
					'Set this Function's Return Value...
					SearchDocGroupsForTargetTable = objTargetTable

					'If Target was Found, then exit!
					Exit Do
				End If

				'Clear this GROUP of Matching RESULTS objects before getting the NEXT Group of Table Candidates...
				If Not (objDocCandidates_MatchObjs_BestMatches Is Nothing) Then objDocCandidates_MatchObjs_BestMatches.ClearCollection(True)
			Loop
		End If

		'Release RESOURCES...
		On Error Resume Next

		objTargetTable = Nothing
		If Not (objDocCandidates_MatchObjs_BestMatches Is Nothing) Then
			objDocCandidates_MatchObjs_BestMatches.Dispose()
			objDocCandidates_MatchObjs_BestMatches = Nothing
		End If

		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod, 0, genmTraceLineColor.genmTrace_Black)

		Exit Function

ErrorHandler:
		'EXIT POINT... log an error if we are doing tracing...
		intError = Err.Number
		strErrDesc = Err.Description

		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, intError, strErrDesc, 0, genmTraceLineColor.genmTrace_Red)
		Resume Next
	End Function

	Private Function SearchDocsForTargetElem(ByRef objDocCandidates As CSearchCandidates, ByRef objDocCandidates_MatchObjs As CMatchCollection, ByRef objAction As CAction, ByRef objTargetElem_MatchObj As CMatchObject) As IHTMLElement
		'---------------------------------------------------------------------
		'Purpose:   Search through the TIED Best Match Docs and return the 
		'               matching Elem that we think should be our Target Elem Match.
		'
		'Parameters:
		'                   objDocCandidates
		'                       Array of subsets of the Document that couldn't be pared down further based on
		'                       the Element/Action Properties available to us through the current User Action.
		'                   objDocCandidates_MatchObjs
		'                       Matching RESULTS for the Doc Candidates.
		'
		'Returns:           IHTMLElement
		'                       The Target HTML Element Candidate, or Nothing if it CANNOT be found.
		'---------------------------------------------------------------------
		On Error GoTo ErrorHandler

		SearchDocsForTargetElem = Nothing

		'TRACE: Push onto the stack... if we are doing tracing...
		If mobjDiagnostics Is Nothing = False Then
			With mobjDiagnostics
				If .IsTraceOn Then .AddTraceEnter(MethodBase.GetCurrentMethod, 1, genmTraceLineColor.genmTrace_Black)
			End With
		End If

		'=========== Parameters Check... =============
		If objAction Is Nothing Or objDocCandidates Is Nothing Or objDocCandidates_MatchObjs Is Nothing Or objTargetElem_MatchObj Is Nothing Then
			'Missing parameter(s)... nothing to search.
		Else
			' Dispatch is on the number of docs, not the number of match results. One doc is
			' searched directly, several go through the tie-group loop, and zero leaves the result
			' Nothing.
			Select Case objDocCandidates.Count
				Case 0
					'Problem: We should NEVER get here with NO HTML Doc Candidates/Matches.
				Case 1
					'If ONLY ONE HTML Doc contains the Target HTML ELEM, then use this action in our target search!
					SearchDocsForTargetElem = SearchDocGroupForTargetElem(objDocCandidates, objDocCandidates_MatchObjs, objAction, objTargetElem_MatchObj)
				Case Else
					'Search through a group of MULTIPLE Docs to find ONE Elem.
					'Problem: No more than ONE Doc should really have an Element threshold within all Docs that
					'is adequate to be a Match to the Target Elem. What should happen if MULTIPLE Match in this
					'Elem?
					SearchDocsForTargetElem = SearchDocGroupsForTargetElem(objDocCandidates, objDocCandidates_MatchObjs, objAction, objTargetElem_MatchObj)
			End Select
		End If

		' Errors are ignored from here so a failure in the exit trace cannot jump back into the
		' handler after the result has been set.
		On Error Resume Next

		'TRACE: Exit
		If mobjDiagnostics Is Nothing = False Then
			With mobjDiagnostics
				If .IsTraceOn Then .AddTraceExit(MethodBase.GetCurrentMethod, 1, genmTraceLineColor.genmTrace_Black)
			End With
		End If

		Exit Function

ErrorHandler:
		Dim intError As Integer
		Dim strErrDesc As String

		'EXIT POINT... log an error if we are doing tracing...
		intError = Err.Number
		strErrDesc = Err.Description

		' With over a Nothing reference does not throw by itself. The If inside is what keeps
		' .IsTraceOn from being read on Nothing.
		With mobjDiagnostics
			If Not (mobjDiagnostics Is Nothing) Then
				If .IsTraceOn Then .AddTraceErr(MethodBase.GetCurrentMethod, intError, strErrDesc, 0, genmTraceLineColor.genmTrace_Red)
			End If
		End With
		Resume Next
	End Function

	Private Function SearchDocsForTargetTable(ByRef objDocCandidates As CSearchCandidates, ByRef objDocCandidates_MatchObjs As CMatchCollection, ByRef objAction As CAction, ByRef objTargetTable_MatchObj As CMatchObject) As CHTMLTable
		'----------------------------------------------------------------------
		'Purpose:   Search through the TIED Best Match Docs and return the matching Table as our Target Table Candidate.
		'
		'Returns:   CHTMLTable
		'               The Target Table, or Nothing if it CANNOT be found.
		'----------------------------------------------------------------------

		On Error GoTo ErrorHandler

		SearchDocsForTargetTable = Nothing

		'TRACE: Push onto the stack... if we are doing tracing...
		If mobjDiagnostics Is Nothing = False Then
			With mobjDiagnostics
				If .IsTraceOn Then .AddTraceEnter(MethodBase.GetCurrentMethod, 1, genmTraceLineColor.genmTrace_Black)
			End With
		End If

		If objAction Is Nothing Or objDocCandidates Is Nothing Or objDocCandidates_MatchObjs Is Nothing Or objTargetTable_MatchObj Is Nothing Then
			'Missing parameter(s)... nothing to search.
		Else
			'Get the Target Table within either a: 1) single Doc Candidate.
			'   OR 2) MULTIPLE TIED BEST MATCH DOC CANDIDATES (via objDocCandidates).
			Select Case objDocCandidates.Count
				' Zero docs leave the result Nothing. One doc skips tie-group extraction and is
				' searched directly; two or more go through SearchDocGroupsForTargetTable.
				Case 0
					'Problem: We should NEVER get here with NO HTML Doc Candidates/Matches.
				Case 1
					'If ONLY ONE HTML Doc contains the Target HTML ELEM, then use this action in our target search!
					SearchDocsForTargetTable = SearchDocGroupForTargetTable(objDocCandidates, objDocCandidates_MatchObjs, objAction, objTargetTable_MatchObj)
				Case Else
					'Search through a group of MULTIPLE Docs to find ONE Table.
					'Problem: No more than ONE Doc should really have a Table threshold within all Docs that
					'is adequate to be a Match to the Target Table. What should happen if MULTIPLE Match in this
					'Table?
					SearchDocsForTargetTable = SearchDocGroupsForTargetTable(objDocCandidates, objDocCandidates_MatchObjs, objAction, objTargetTable_MatchObj)
			End Select
		End If

		' Errors are ignored from here so a failure in the exit trace cannot jump back into the
		' handler after the result has been set.
		On Error Resume Next

		'TRACE: Exit
		If mobjDiagnostics Is Nothing = False Then
			With mobjDiagnostics
				If .IsTraceOn Then .AddTraceExit(MethodBase.GetCurrentMethod, 1, genmTraceLineColor.genmTrace_Black)
			End With
		End If

		Exit Function

ErrorHandler:
		Dim intError As Integer
		Dim strErrDesc As String

		'EXIT POINT... log an error if we are doing tracing...
		intError = Err.Number
		strErrDesc = Err.Description

		With mobjDiagnostics
			If Not (mobjDiagnostics Is Nothing) Then
				If .IsTraceOn Then .AddTraceErr(MethodBase.GetCurrentMethod, intError, strErrDesc, 0, genmTraceLineColor.genmTrace_Red)
			End If
		End With
		Resume Next
	End Function

End Class
