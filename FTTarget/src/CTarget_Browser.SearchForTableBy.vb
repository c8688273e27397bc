Option Strict Off
Option Explicit On

Partial Public Class CTarget_Browser
	
	''' <summary>
	''' Two-pass search. Pass one keeps tables whose column count equals the target's, or every
	''' table when IgnoreColCount is set. Pass two keeps only those candidates whose captions pass
	''' TableCaptionMatches. Survivors are appended to the caller's two collections, and entries
	''' already in them are left in place. If any argument is Nothing, nothing is added.
	''' </summary>
	Private Sub SearchForTableBy_ColCount_ColCaptions(ByRef objDoc As FTBrowser.CHTMLDoc, ByRef objAction As FTScriptProject.CAction, ByRef objTableCandidates As FTBrowser.CSearchCandidates, ByRef objTableCandidates_MatchObjs As JalriRel.CMatchCollection)
		Dim objSearchCandidates As FTBrowser.CSearchCandidates = Nothing
		Dim objMatchObjs As JalriRel.CMatchCollection = Nothing
		Dim lngTotalColumns As Integer
		Dim objHTMLTable As FTScriptProject.CHTMLTable = Nothing
		
		On Error GoTo ErrorHandler
		
		If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
		
		' Any missing argument skips the search, but the enter and exit trace lines are still
		' written.
		If (objDoc Is Nothing) Or (objAction Is Nothing) Or (objTableCandidates Is Nothing) Or (objTableCandidates_MatchObjs Is Nothing) Then
			
			'Do nothing - invalid argument!
			
		Else
			
			If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Search Document's collection of Tables for matching COLUMN COUNT / COLUMN CAPTIONS -> There are " & objDoc.Tables.Count & " Tables in the Document.")
			
			'We use a LOCAL Search Candidates object, to INTERROGATE Candidate Tables that match the first test; ie. COLUMN COUNT!
			'(Note: Here we assume that if Column Captions required than Column Count Test MUST be done!)
			objSearchCandidates = New FTBrowser.CSearchCandidates(mobjDiagnostics, GalvoTra.genmSearchCandidateType.HTMLTable)
			
			'For convenience we also build a LOCAL collection of Match Objects that point ONLY TO THE CANDIDATE TABLES
			'OBJECTIVE: Maintain a Map of the RETURN Match Objects - which we will pass back to the calling function!
			objMatchObjs = New JalriRel.CMatchCollection
			objMatchObjs.Diagnostics = mobjDiagnostics
			
			For Each objHTMLTable In objDoc.Tables
				
				' ParentTables(1) is the first table spec of the action. All checks here read only
				' that spec.
				If objAction.ParentTables(1).IgnoreColCount Then
					
					objSearchCandidates.AddTableCandidate(objHTMLTable.ParentBrowserKey, objHTMLTable.ParentDocKey, objHTMLTable.Key)
					objMatchObjs.InsertMatchObject(Nothing, objSearchCandidates.Count)
					
					If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "** --->> IGNORE Table's COLUMN COUNT -> Table (SourceIndex=" & CType(objHTMLTable.Table, mshtml.IHTMLElement).sourceIndex & ") has " & CStr(objHTMLTable.GetTotalColumns(0)) & " Columns -> ADD it to the Collection of 'INTERIM' MATCHING Table Candidates!", 1)
					
				Else
					
					' The helper's count decides the match. The count shown in the IGNORE trace
					' line above comes from GetTotalColumns(0) and only goes to the trace.
					lngTotalColumns = mobjTargetBrowserHelper.GetTotalTableColumns(objHTMLTable.Table, 0)
					
					If lngTotalColumns = objAction.ParentTables(1).TotalColCount Then
						
						objSearchCandidates.AddTableCandidate(objHTMLTable.ParentBrowserKey, objHTMLTable.ParentDocKey, objHTMLTable.Key)
						objMatchObjs.InsertMatchObject(Nothing, objSearchCandidates.Count)
						
						If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "** --->> The Table (SourceIndex=" & CType(objHTMLTable.Table, mshtml.IHTMLElement).sourceIndex & ") MATCHES the REQUIRED Number of Columns (" & CStr(objAction.ParentTables(1).TotalColCount) & ") -> ADD it to the Collection of 'INTERIM' MATCHING Table Candidates!", 1)
						
					Else
						
						If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Table (SourceIndex=" & CType(objHTMLTable.Table, mshtml.IHTMLElement).sourceIndex & ") does NOT match the REQUIRED Number of Columns -> CandidateTotColumns=" & CStr(lngTotalColumns) & " -> TargetTotColumns= " & CStr(objAction.ParentTables(1).TotalColCount), 1)
						
					End If
					
				End If
				
			Next objHTMLTable
			
			' A zero count skips pass two, so nothing is added to the caller's collections.
			If CInt(objSearchCandidates.Count) >= 1 Then
				
				For lngIndex As Integer = 1 To CInt(objSearchCandidates.Count)
					
					objHTMLTable = GetSearchCandidate_Table(objSearchCandidates.Item(lngIndex))
					
					If TableCaptionMatches(objHTMLTable, objAction, 1) Then
						
						objTableCandidates.AddTableCandidate(objHTMLTable.ParentBrowserKey, objHTMLTable.ParentDocKey, objHTMLTable.Key)
						
						' The match object is inserted at objTableCandidates.Count, which is the
						' position of the candidate just added. This keeps the caller's pair
						' aligned. For example, if local candidates 1..3 pass the count test and
						' only candidate 2 matches captions, local match object 2 lands at the
						' caller's next position.
						objTableCandidates_MatchObjs.InsertMatchObject(objMatchObjs.ItemByExtCollectionIndex(lngIndex, 0), objTableCandidates.Count)
						
						If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "** --->> The Table (SourceIndex=" & CType(objHTMLTable.Table, mshtml.IHTMLElement).sourceIndex & ") Column Captions MATCH -> ADD it to the RETURNED Collection of MATCHING Table Candidates!", 1)
						
					End If
					
				Next lngIndex
				
			End If
			
		End If
TidyUpAndExit: 
		' From here on, errors are ignored instead of jumping back to ErrorHandler, so cleanup
		' cannot loop into the handler.
		On Error Resume Next
		'UPGRADE_NOTE: Object objHTMLTable may not be destroyed until it is garbage collected.
		objHTMLTable = Nothing
		If Not objSearchCandidates Is Nothing Then
			' The local collections are disposed on every exit path. The caller keeps only what
			' was added to its own collections.
			objSearchCandidates.Dispose()
			objSearchCandidates = Nothing
		End If
		If Not objMatchObjs Is Nothing Then
			objMatchObjs.Dispose()
			objMatchObjs = Nothing
		End If
		
		If mobjDiagnostics Is Nothing Then Exit Sub
		If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
		
		Exit Sub
ErrorHandler: 
		Dim lngErrNumber As Integer = Err.Number
		Dim strErrDesc As String = Err.Description
		If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc)
		' Execution resumes at the statement after the one that failed. A failure on one table
		' does not end the loop, and the caller receives whatever was added before and after it.
		Resume Next
	End Sub
	
	''' <summary>
	''' Same two passes, but only the first table whose PositionIndex equals the target is examined,
	''' so at most one candidate results.
	''' </summary>
	Private Sub SearchForTableBy_Pos_ColCount_ColCaptions(ByRef objDoc As FTBrowser.CHTMLDoc, ByRef objAction As FTScriptProject.CAction, ByRef objTableCandidates As FTBrowser.CSearchCandidates, ByRef objTableCandidates_MatchObjs As JalriRel.CMatchCollection)
		Dim objSearchCandidates As FTBrowser.CSearchCandidates = Nothing
		Dim objMatchObjs As JalriRel.CMatchCollection = Nothing
		Dim lngTotalColumns As Integer
		Dim objHTMLTable As FTScriptProject.CHTMLTable = Nothing
		
		On Error GoTo ErrorHandler
		
		If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
		
		If (objDoc Is Nothing) Or (objAction Is Nothing) Or (objTableCandidates Is Nothing) Or (objTableCandidates_MatchObjs Is Nothing) Then
			
			'Do nothing - invalid argument!
			
		Else
			
			'IMPORTANT: For INTERIM versions -> This test is only applicable to Actions specified with ANY of the following CRITERIA:
			'   (i) AlwaysUsePosIndex = TRUE -> to force the creation of a Target Table Object that is IDENTIFIED by the CONVENTIONAL POSITION INDEX!
			'   (ii) Any Col Specifier that IGNORES ALL COLUMN CAPTIONS! (To avoid this conflict, the AUTHOR can take 2 actions:
			'      (ii.a) Select a different Col Specifier symbol that DOES NOT IGNORE CAPTIONS
			' OR
			'      (ii.b) If the Col Captions do NOT vary, then TYPE the column captions in the Script grid.)
			If objAction.CompareVersion(GalvoTra.genmActionVersion.V4_54, 5, 4, 3, False) Then
				
				' AlwaysUsePosIndex lets the position search run even when captions are ignored or
				' the column count is dynamic.
				If objAction.ParentTables(1).AlwaysUsePosIndex Then
					
					If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AlwaysUsePosIndex=TRUE -> AVOID thorough but time-consuming Table Search -> INSTEAD, apply QUICK SEARCH using POSITION INDEX / COLUMN COUNT / COLUMN CAPTIONS")
					
				ElseIf (TableColSpecifierIgnoresAllCaptions(objAction.ParentTables(1).ColSpecifier)) Or (objAction.ParentTables(1).IgnoreColCount) Then 
					
					If Not (mobjDiagnostics Is Nothing) Then
						
						If mobjDiagnostics.IsTraceOn Then
							
							If TableColSpecifierIgnoresAllCaptions(objAction.ParentTables(1).ColSpecifier) Then 
								
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Table Col Specifier='" & objAction.ParentTables(1).ColSpecifier & "'")
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Table Col Specifier Effectively IGNORES ALL Captions! -> Do NOT apply Position Index search -> Apply more THOROUGH (but time-consuming) search -> EXIT Function!")
								
							ElseIf objAction.ParentTables(1).IgnoreColCount Then 
								
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "IgnoreColCount = TRUE -> to detect a Table that has DYNAMIC COLUMN COUNT -> Do NOT apply Position Index search -> Apply more THOROUGH (but time-consuming) search -> EXIT Function!")
								
							End If
							
						End If
						
					End If
					
					' Leaves without adding anything, so the caller's collections are unchanged.
					' objSearchCandidates and objMatchObjs are still Nothing here, so cleanup
					' skips their Dispose calls. The exit trace is still written.
					GoTo TidyUpAndExit
					
				End If
				
			End If
			
			'Case: AUTHOR has NOT specified SPECIAL conditions [eg. COLUMN CAPTIONS are HIGHLY VARIABLE / "Ignore Column Count" (eg. to detect a Table that has DYNAMIC COLUMN COUNT) etc]
			
			If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Search Document's collection of Tables for Target Table's POSITION INDEX (" & CStr(objAction.ParentTables(1).PositionIndex) & "). There are " & objDoc.Tables.Count & " Tables in the Document.")
			
			'We use a LOCAL Search Candidates object, to INTERROGATE Candidate Tables that match the first test; ie. COLUMN COUNT!
			'(Note: Here we assume that if Column Captions required than Column Count Test MUST be done!)
			objSearchCandidates = New FTBrowser.CSearchCandidates(mobjDiagnostics, GalvoTra.genmSearchCandidateType.HTMLTable)
			'For convenience we also build a LOCAL collection of Match Objects that point ONLY TO THE CANDIDATE TABLES
			'OBJECTIVE: Maintain a Map of the RETURN Match Objects - which we will pass back to the calling function!
			objMatchObjs = New JalriRel.CMatchCollection
			objMatchObjs.Diagnostics = mobjDiagnostics
			
			For Each objHTMLTable In objDoc.Tables
				' Every branch below ends with Exit For. The search therefore stops at the first
				' table with this PositionIndex, even when its column count fails. For example, if
				' the table at the target index has 5 columns and the target is 6, no candidate is
				' added and later tables are never looked at.
				If objHTMLTable.PositionIndex = objAction.ParentTables(1).PositionIndex Then 
					
					If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FOUND the Table with the MATCHING POSITION INDEX (" & CStr(objAction.ParentTables(1).PositionIndex) & ") -> SourceIndex=" & CType(objHTMLTable.Table, mshtml.IHTMLElement).sourceIndex & " -> Add it to the collection of Candidate Tables.")
					
					' When CompareVersion returns False, IgnoreColCount does not exit early. The
					' table at the target index is then accepted whatever its column count.
					If objAction.ParentTables(1).IgnoreColCount Then 
						
						objSearchCandidates.AddTableCandidate(objHTMLTable.ParentBrowserKey, objHTMLTable.ParentDocKey, objHTMLTable.Key)
						objMatchObjs.InsertMatchObject(Nothing, objSearchCandidates.Count)
						
						If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "** --->> Table (SourceIndex=" & CType(objHTMLTable.Table, mshtml.IHTMLElement).sourceIndex & ") -> Number of Columns =" & CStr(objHTMLTable.GetTotalColumns(0)) & " -> IGNORE COLUMN COUNT for validation! -> ADD it to the Collection of 'INTERIM' MATCHING Table Candidates!", 1)
						Exit For 'Also EXIT Loop (has 1 + 1 = 2 purposes!)
						
					Else
						
						lngTotalColumns = mobjTargetBrowserHelper.GetTotalTableColumns(objHTMLTable.Table, 0)
						
						If lngTotalColumns = objAction.ParentTables(1).TotalColCount Then
							
							objSearchCandidates.AddTableCandidate(objHTMLTable.ParentBrowserKey, objHTMLTable.ParentDocKey, objHTMLTable.Key)
							objMatchObjs.InsertMatchObject(Nothing, objSearchCandidates.Count)
							
							If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "** --->> The Table (SourceIndex=" & CType(objHTMLTable.Table, mshtml.IHTMLElement).sourceIndex & ") MATCHES the REQUIRED Number of Columns (" & CStr(objAction.ParentTables(1).TotalColCount) & ") -> ADD it to the Collection of 'INTERIM' MATCHING Table Candidates!", 1)
							Exit For 'Also EXIT Loop (has 1 + 1 = 2 purposes!)
							
						Else
							
							If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Table (SourceIndex=" & CType(objHTMLTable.Table, mshtml.IHTMLElement).sourceIndex & ") does NOT match the REQUIRED Number of Columns -> CandidateTotColumns=" & CStr(lngTotalColumns) & " -> TargetTotColumns= " & CStr(objAction.ParentTables(1).TotalColCount), 1)
							Exit For 'Also EXIT Loop (has 1 + 1 = 2 purposes!)
							
						End If
						
					End If
					
				End If
				
			Next objHTMLTable
			
			If CInt(objSearchCandidates.Count) >= 1 Then
				
				' Runs at most once, since the loop above adds no more than one candidate.
				For lngIndex As Integer = 1 To CInt(objSearchCandidates.Count)
					
					objHTMLTable = GetSearchCandidate_Table(objSearchCandidates.Item(lngIndex))
					
					If TableCaptionMatches(objHTMLTable, objAction, 1) Then
						
						objTableCandidates.AddTableCandidate(objHTMLTable.ParentBrowserKey, objHTMLTable.ParentDocKey, objHTMLTable.Key)
						
						' Inserted at the position of the candidate just added, keeping the
						' caller's two collections aligned.
						objTableCandidates_MatchObjs.InsertMatchObject(objMatchObjs.ItemByExtCollectionIndex(lngIndex, 0), objTableCandidates.Count)
						
						If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "** --->> The Table (SourceIndex=" & CType(objHTMLTable.Table, mshtml.IHTMLElement).sourceIndex & ") Column Captions MATCH -> ADD it to the RETURNED Collection of MATCHING Table Candidates!", 1)
						
					End If
					
					'UPGRADE_NOTE: Object objHTMLTable may not be destroyed until it is garbage collected.
					objHTMLTable = Nothing
					
				Next lngIndex
				
			End If
			
		End If
TidyUpAndExit: 
		On Error Resume Next
		'UPGRADE_NOTE: Object objHTMLTable may not be destroyed until it is garbage collected.
		objHTMLTable = Nothing
		If Not objSearchCandidates Is Nothing Then
			objSearchCandidates.Dispose()
			objSearchCandidates = Nothing
		End If
		If Not objMatchObjs Is Nothing Then
			objMatchObjs.Dispose()
			objMatchObjs = Nothing
		End If
		
		If mobjDiagnostics Is Nothing Then Exit Sub
		If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
		
		Exit Sub
ErrorHandler: 
		Dim lngErrNumber As Integer = Err.Number
		Dim strErrDesc As String = Err.Description
		If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc)
		Resume Next
		
	End Sub
	
	''' <summary>
	''' Column count only, with no caption test. The count here is the number of cells in the first
	''' row, not the GetTotalTableColumns helper used by the other searches, so the same table can
	''' count differently here.
	''' </summary>
	Private Sub SearchForTableByColCount(ByRef objDoc As FTBrowser.CHTMLDoc, ByRef objAction As FTScriptProject.CAction, ByRef objTableCandidates As FTBrowser.CSearchCandidates, ByRef objTableCandidates_MatchObjs As JalriRel.CMatchCollection)
		Dim objSearchCandidates As FTBrowser.CSearchCandidates = Nothing
		Dim objHTMLTable As FTScriptProject.CHTMLTable = Nothing
		Dim objMatchObjs As JalriRel.CMatchCollection = Nothing
		Dim objRows As mshtml.IHTMLElementCollection = Nothing
		Dim objFirstRow As mshtml.IHTMLTableRow = Nothing
		Dim lngActualColCount As Integer
		
		On Error GoTo ErrorHandler
		
		If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
		
		If (objDoc Is Nothing) Or (objAction Is Nothing) Or (objTableCandidates Is Nothing) Or (objTableCandidates_MatchObjs Is Nothing) Then
			
			'Do nothing - invalid argument!
			
		Else
			
			If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Match TOTAL NUMBER OF COLUMNS in the Target Table > " & objAction.ParentTables(1).TotalColCount)
			
			objSearchCandidates = New FTBrowser.CSearchCandidates(mobjDiagnostics, GalvoTra.genmSearchCandidateType.HTMLTable)
			'For convenience we also build a LOCAL collection of Match Objects that point ONLY TO THE CANDIDATE TABLES
			'OBJECTIVE: Maintain a Map of the RETURN Match Objects - which we will pass back to the calling function!
			objMatchObjs = New JalriRel.CMatchCollection
			objMatchObjs.Diagnostics = mobjDiagnostics
			
			For Each objHTMLTable In objDoc.Tables
				
				With objAction
					
					'Extract the ACTUAL NUMBER OF COLUMNS in the TABLE CANDIDATE
					'NOTE: UNLIKE the COLUMN CAPTION extract routine, here we do NOT use the extended collection [ParentBrowser.ParentDoc.HTMLExtTables]
					'NOTE2: We assume that the NUMBER OF COLUMNS will NOT vary between any of these CANDIDATE TABLE ROWS.
					If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE extracting Candidate Table's Number of Columns.")
					' The reset is needed because a table with no rows, or a failed read that
					' resumes past this block, must not keep the previous table's count. Such a
					' table counts as 0 columns and matches only a target of 0.
					lngActualColCount = 0
					objRows = objHTMLTable.Table.rows
					If Not objRows Is Nothing Then
						If objRows.length >= 1 Then
							' Rows are zero-based, so item(0) is the first row. cells.length
							' counts cell elements, so a cell spanning several columns counts
							' once.
							objFirstRow = objRows.item(0)
							lngActualColCount = objFirstRow.cells.length
							If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Table has " & CStr(lngActualColCount) & " Columns.")
							If Not objFirstRow Is Nothing Then objFirstRow = Nothing
						End If
						objRows = Nothing
					End If
					
					If lngActualColCount = .ParentTables(1).TotalColCount Then
						
						objSearchCandidates.AddTableCandidate(objHTMLTable.ParentBrowserKey, objHTMLTable.ParentDocKey, objHTMLTable.Key)
						objMatchObjs.InsertMatchObject(Nothing, objSearchCandidates.Count)
						
						If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "** --->> The Table MATCHES the REQUIRED Number of Columns -> ADD it to the Collection of MATCHING Table Candidates!", 1)
						
					End If
					
				End With
				
			Next objHTMLTable
			
			' Copies the local candidates and their match objects into the caller's collections.
			' This happens before cleanup disposes the locals.
			CopyMatchCollection_HTMLTables(objSearchCandidates, objMatchObjs, objTableCandidates, objTableCandidates_MatchObjs, True)
			
		End If
TidyUpAndExit: 
		On Error Resume Next
		' Released again here because an error may have skipped the releases inside the loop.
		objFirstRow = Nothing
		objRows = Nothing
		If Not objSearchCandidates Is Nothing Then
			objSearchCandidates.Dispose()
			objSearchCandidates = Nothing
		End If
		If Not objMatchObjs Is Nothing Then
			objMatchObjs.Dispose()
			objMatchObjs = Nothing
		End If
		
		
		If mobjDiagnostics Is Nothing Then Exit Sub
		If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
		
		Exit Sub
ErrorHandler: 
		Dim lngErrNumber As Integer = Err.Number
		Dim strErrDesc As String = Err.Description
		If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc)
		Resume Next
		
	End Sub
	
	''' <summary>
	''' Position index only. The first table with the target PositionIndex is added directly to the
	''' caller's collections. No local collections are built, so there is nothing to dispose.
	''' </summary>
	Private Sub SearchForTableByPositionIndex(ByRef objDoc As FTBrowser.CHTMLDoc, ByRef objAction As FTScriptProject.CAction, ByRef objTableCandidates As FTBrowser.CSearchCandidates, ByRef objTableCandidates_MatchObjs As JalriRel.CMatchCollection)
		
		On Error GoTo ErrorHandler
		
		If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
		
		If (objDoc Is Nothing) Or (objAction Is Nothing) Or (objTableCandidates Is Nothing) Or (objTableCandidates_MatchObjs Is Nothing) Then
			
			'Do nothing - invalid argument!
			
		Else
			
			If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Search Document's collection of Tables for Target Table's POSITION INDEX (" & CStr(objAction.ParentTables(1).PositionIndex) & "). There are " & objDoc.Tables.Count & " Tables in the Document.")
			
			For Each objHTMLTable As FTScriptProject.CHTMLTable In objDoc.Tables
				
				If objHTMLTable.PositionIndex = objAction.ParentTables(1).PositionIndex Then 
					
					objTableCandidates.AddTableCandidate(objHTMLTable.ParentBrowserKey, objHTMLTable.ParentDocKey, objHTMLTable.Key)
					' A Nothing match object at the caller's new candidate position keeps the two
					' collections aligned.
					objTableCandidates_MatchObjs.InsertMatchObject(Nothing, objTableCandidates.Count)
					
					If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FOUND the Table with the MATCHING POSITION INDEX > Add it to the collection of Candidate Tables.")
					' Any later table with the same PositionIndex is never added.
					Exit For 'Also EXIT Loop (has 1 + 1 = 2 purposes!)
					
				End If
				
			Next objHTMLTable
			
		End If
TidyUpAndExit: 
		' Cleanup errors are ignored rather than sent back to ErrorHandler.
		On Error Resume Next
		If mobjDiagnostics Is Nothing Then Exit Sub
		If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
		
		Exit Sub
ErrorHandler: 
		Dim lngErrNumber As Integer = Err.Number
		Dim strErrDesc As String = Err.Description
		If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc)
		Resume Next
		
	End Sub
	
End Class
