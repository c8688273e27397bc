' Provides the part of CTarget_Browser that locates a script action's target HTML element and
' writes trace dumps of the search along the way. FindTargetElement ranks documents with
' SortDocsByBestMatch and passes the ranked candidates to SearchDocsForTargetElem. The
' DiagnosticDump_* methods print candidate documents, elements and tables, using each match
' object's ExtCollectionIndex to find its candidate through GetSearchCandidate_*. Every method
' shares one error pattern: the handler logs to mobjDiagnostics only when it exists and tracing is
' on, then resumes at the next statement, so a failing statement is skipped rather than raised to
' the caller. The shared state is mobjDiagnostics, which may be Nothing, the browser and document
' tree in mobjBrowsers, and mobjSessionSettings.
Option Strict Off
Option Explicit On

Imports GalvoTra

Partial Public Class CTarget_Browser
    Implements IDisposable


    ''' <summary>
    ''' Writes two trace lines for one table: its position and size, then its column captions.
    ''' Nothing is written when mobjDiagnostics is Nothing, tracing is off or objTable is Nothing.
    ''' DiagnosticDump_MatchingTables calls it once per matched table, one indent level below its
    ''' own header.
    ''' </summary>
    Public Sub AddHTMLTableTraceItem(ByRef objMethodBase As System.Reflection.MethodBase, ByVal strLeadDetail As String, ByRef objTable As FTScriptProject.CHTMLTable, Optional ByVal intIndentLev As Integer = 0, Optional ByVal venmColor As genmTraceLineColor = genmTraceLineColor.tlcDefault)
        On Error GoTo ErrorHandler
        Dim strTraceLine As String
        Dim lngErrNumber As Integer
        Dim strErrDescription As String


        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn = True Then
                If Not (objTable Is Nothing) Then
                    With objTable
                        strTraceLine = strLeadDetail & " -> SourceIndex[" & .Table.sourceIndex & "]; PositionIndex[" & .PositionIndex & "]; TotCols[" & .GetTotalColumns() & "]; TotRows[" & .GetTotalRows() & "]"
                        mobjDiagnostics.AddTraceItem(objMethodBase, strTraceLine, intIndentLev, venmColor)
                        ' The caption line includes the captions of nested sub-tables, so it can
                        ' be much longer than the first line.
                        strTraceLine = strLeadDetail & " -> ColCaptions=" & .GetColCaptions_IncludeSubTables()
                        mobjDiagnostics.AddTraceItem(objMethodBase, strTraceLine, intIndentLev, venmColor)
                    End With
                End If
            End If
        End If


StandardExit:
        On Error Resume Next
        Exit Sub

ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription)
            End If
        End If

        ' Execution continues with the statement after the one that raised. If building a trace
        ' line fails, the following AddTraceItem still runs with whatever strTraceLine held at
        ' that point.
        Resume Next

    End Sub


    ''' <summary>
    ''' Clears the target markers on every document of every browser in mobjBrowsers and resets the
    ''' session's FoundTargetElem flag, so no document still reports an earlier target.
    ''' </summary>
    Public Sub ClearCurrentTargetElem()
        On Error GoTo ErrorHandler
        Dim objBrowser As FTBrowser.CBrowser
        Dim objHTMLDoc As FTBrowser.CHTMLDoc
        Dim lngErrNumber As Integer
        Dim strErrDescription As String


        ' Enter is traced here and exit at StandardExit, so the trace shows the reset between a
        ' matching pair of entries.
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        For Each objBrowser In mobjBrowsers
            For Each objHTMLDoc In objBrowser.HTMLDocs
                objHTMLDoc.ContainsTargetElem = False
                ' The source index goes back to 0 together with the flag, so the two values stay
                ' consistent for each document.
                objHTMLDoc.TargetElemSourceIndex = 0
            Next objHTMLDoc
        Next objBrowser
        mobjSessionSettings.FoundTargetElem = False


StandardExit:
        On Error Resume Next
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If
        Exit Sub

ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription)
            End If
        End If

        Resume Next

    End Sub


    ''' <summary>
    ''' Dumps one document's match result. The document writes its own line with the matched and
    ''' unmatched character counts at intIndentLevel + 1. Its window handles and every diagnostic
    ''' entry of the match object then follow at intIndentLevel + 2. It returns silently if either
    ''' object is Nothing or tracing is off.
    ''' </summary>
    Public Sub DiagnosticDump_MatchingHTMLDoc(ByRef objMatchObject As JalriRel.CMatchObject, ByRef objHTMLDoc As FTBrowser.CHTMLDoc, ByVal intDocIndex As Integer, ByRef objMethodBase As System.Reflection.MethodBase, Optional ByVal intIndentLevel As Integer = 0)
        On Error GoTo ErrorHandler
        Dim intIdx As Integer
        Dim lngErrNumber As Integer
        Dim strErrDescription As String


        If (objMatchObject Is Nothing) Or (objHTMLDoc Is Nothing) Then GoTo StandardExit
        If mobjDiagnostics Is Nothing Then GoTo StandardExit
        If mobjDiagnostics.IsTraceOn = False Then GoTo StandardExit

        With mobjDiagnostics
            objHTMLDoc.AddHTMLDocTraceItem(objMethodBase, "HTMLDoc(" & intDocIndex & ") -> TotalMatchedCharCount=" & objMatchObject.TotalMatchedCharCount & ", TotalUnmatchedCharCount=" & objMatchObject.TotalUnmatchedCharCount, intIndentLevel + 1)
            ' Each handle is printed as hexadecimal without a prefix. For example, a handle whose
            ' ToInt32 is 6699 appears as "1A2B".
            .AddTraceItem(objMethodBase, "-> HwndIEServer(" & Hex(objHTMLDoc.HwndIEServer.ToInt32) & ") -> hwndIEFrameTab(" & Hex(objHTMLDoc.HwndIEFrameTab.ToInt32) & ") -> HwndMainIEFrame(" & Hex(objHTMLDoc.HwndMainIEFrame.ToInt32) & ") -> HwndTopParentWindow(" & Hex(objHTMLDoc.HwndTopParentWindow.ToInt32) & ")", intIndentLevel + 2)
            ' Match object entries are 1-based. An ArraySize of 0 writes no detail lines.
            For intIdx = 1 To objMatchObject.ArraySize
                .AddTraceItem(objMethodBase, objMatchObject.GetDiagInfoStr(intIdx), intIndentLevel + 2)
            Next intIdx

        End With


StandardExit:
        On Error Resume Next
        Exit Sub

ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription)
            End If
        End If

        Resume Next

    End Sub


    ''' <summary>
    ''' Dumps every matched document between two "*" dividers. Documents are listed in the order of
    ''' the match collection, not the order of the candidate collection.
    ''' </summary>
    Public Sub DiagnosticDump_MatchingHTMLDocs(ByRef objDocCandidates As FTBrowser.CSearchCandidates, ByRef objDocCandidates_MatchObjs As JalriRel.CMatchCollection, ByRef objMethodBase As System.Reflection.MethodBase, ByVal strIntroDescriptionLine As String, ByVal intIndentLevel As Integer)
        On Error GoTo ErrorHandler
        Dim objHTMLDoc As FTBrowser.CHTMLDoc
        Dim objMatchObject As JalriRel.CMatchObject
        Dim intIdx As Integer
        Dim lngErrNumber As Integer
        Dim strErrDescription As String


        If (objDocCandidates_MatchObjs Is Nothing) Or (objDocCandidates Is Nothing) Then GoTo StandardExit
        If mobjDiagnostics Is Nothing Then GoTo StandardExit

        If mobjDiagnostics.IsTraceOn = True Then
            With mobjDiagnostics
                .AddTraceDivider("*", intIndentLevel)
                mobjDiagnostics.AddTraceItem(objMethodBase, strIntroDescriptionLine, intIndentLevel)
                For intIdx = 1 To objDocCandidates_MatchObjs.Count
                    objMatchObject = objDocCandidates_MatchObjs.MatchObject(intIdx)
                    ' ExtCollectionIndex is the match object's position in objDocCandidates. It is
                    ' the only link from a match result back to its document.
                    objHTMLDoc = GetSearchCandidate_Doc(objDocCandidates.Item(objMatchObject.ExtCollectionIndex))

                    ' intIdx is the position in the match collection. So "HTMLDoc(1)" is the first
                    ' match object, which can refer to any candidate.
                    DiagnosticDump_MatchingHTMLDoc(objMatchObject, objHTMLDoc, intIdx, objMethodBase, intIndentLevel)

                Next intIdx

                .AddTraceDivider("*", intIndentLevel)

            End With
        End If

StandardExit:
        On Error Resume Next
        ' Releases the local references on every exit path, including after an error.
        objMatchObject = Nothing
        objHTMLDoc = Nothing
        Exit Sub

ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription)
            End If
        End If

        Resume Next

    End Sub


    ''' <summary>
    ''' Dumps candidate elements in one of three ways. If the candidate collection is Nothing, it
    ''' writes an "EMPTY" note. If there are no match objects, it lists the candidates in their own
    ''' order. Otherwise it lists them in match order, with match counts and each match object's
    ''' diagnostic entries. blnAddHTMLDocTrace adds a line for each element's parent document.
    ''' </summary>
    Public Sub DiagnosticDump_MatchingElems(ByRef objMatchingElems As FTBrowser.CSearchCandidates, ByRef objMatchingElems_MatchObjs As JalriRel.CMatchCollection, ByRef objMethodBase As System.Reflection.MethodBase, ByVal strIntroDescriptionLine As String, Optional ByVal intIndentLevel As Integer = 0, Optional ByVal blnAddHTMLDocTrace As Boolean = False)
        Dim objMatchObject As JalriRel.CMatchObject = Nothing
        Dim objElem As mshtml.IHTMLElement = Nothing
        Dim objHTMLDoc As FTBrowser.CHTMLDoc = Nothing

        On Error GoTo ErrorHandler
        Dim intIdx As Integer
        Dim intIdx2 As Integer
        Dim lngErrNumber As Integer
        Dim strErrDescription As String


        If mobjDiagnostics Is Nothing Then GoTo StandardExit
        If mobjDiagnostics.IsTraceOn = True Then
            With mobjDiagnostics
                .AddTraceDivider("*", intIndentLevel)
                .AddTraceItem(objMethodBase, strIntroDescriptionLine, intIndentLevel)

                If objMatchingElems Is Nothing Then
                    .AddTraceItem(objMethodBase, "Elems Collection is EMPTY", intIndentLevel)

                ElseIf objMatchingElems_MatchObjs Is Nothing Then
                    'has not been matched
                    For intIdx = 1 To objMatchingElems.Count
                        ' In the unmatched branch intIdx is the candidate index itself, so the
                        ' "Elem(n)" labels follow the candidate collection.
                        objElem = GetSearchCandidate_Elem(objMatchingElems.Item(intIdx))
                        If Not (objElem Is Nothing) Then

                            ' The parent document line is written before the element line, so each
                            ' element's detail directly follows its document.
                            If blnAddHTMLDocTrace Then
                                objHTMLDoc = GetSearchCandidate_Doc(objMatchingElems.Item(intIdx))
                                If Not (objHTMLDoc Is Nothing) Then
                                    objHTMLDoc.AddHTMLDocTraceItem(objMethodBase, "Elem(" & intIdx & ")", intIndentLevel + 1)
                                Else
                                    .AddTraceItem(objMethodBase, "Elem(" & intIdx & ") -> Could NOT locate Parent CHTMLObj!", intIndentLevel + 1)
                                End If
                            End If

                            .AddElemTraceItem(objMethodBase, "Elem(" & intIdx & ")", objElem, intIndentLevel + 1)
                        Else
                            .AddTraceItem(objMethodBase, "Elem(" & intIdx & ") -> IHTMLElement Object does NOT exist!", intIndentLevel + 1)

                        End If

                    Next intIdx

                Else
                    'has been matched
                    For intIdx = 1 To objMatchingElems_MatchObjs.Count
                        ' In the matched branch the loop runs over match objects, and
                        ' ExtCollectionIndex selects the candidate. "Elem(n)" then numbers match
                        ' positions, not candidate positions.
                        objMatchObject = objMatchingElems_MatchObjs.MatchObject(intIdx)

                        objElem = GetSearchCandidate_Elem(objMatchingElems.Item(objMatchObject.ExtCollectionIndex))
                        If Not (objElem Is Nothing) Then

                            If blnAddHTMLDocTrace Then
                                objHTMLDoc = GetSearchCandidate_Doc(objMatchingElems.Item(objMatchObject.ExtCollectionIndex))
                                If Not (objHTMLDoc Is Nothing) Then
                                    objHTMLDoc.AddHTMLDocTraceItem(objMethodBase, "Elem(" & intIdx & ")", intIndentLevel + 1)
                                Else
                                    .AddTraceItem(objMethodBase, "Elem(" & intIdx & ") -> Could NOT locate Parent CHTMLDoc!", intIndentLevel + 1)
                                End If
                            End If

                            ' The label carries the matched and unmatched character counts, so the
                            ' ranking can be read from the trace without the detail lines below
                            ' it.
                            .AddElemTraceItem(objMethodBase, "MatchCount(" & objMatchObject.TotalMatchedCharCount & ") UnmatchedCount(" & objMatchObject.TotalUnmatchedCharCount & ") -> Elem(" & intIdx & ")", objElem, intIndentLevel + 1)
                            For intIdx2 = 1 To objMatchObject.ArraySize
                                .AddTraceItem(objMethodBase, objMatchObject.GetDiagInfoStr(intIdx2), intIndentLevel + 2)
                            Next intIdx2

                        Else
                            .AddTraceItem(objMethodBase, "Elem(" & intIdx & ") -> IHTMLElement Object does NOT exist!", intIndentLevel + 1)
                        End If
                    Next intIdx
                End If

                ' From here on, errors are ignored rather than logged, so releasing the references
                ' and writing the closing divider cannot enter the handler.
                On Error Resume Next
                objMatchObject = Nothing
                objHTMLDoc = Nothing
                objElem = Nothing

                .AddTraceDivider("*", intIndentLevel)

            End With
        End If


StandardExit:
        Exit Sub

ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription)
            End If
        End If

        Resume Next

    End Sub


    ''' <summary>
    ''' Walks the match objects and resolves each one's element through ExtCollectionIndex, the same
    ''' lookup the other dumps use. Only errors reach mobjDiagnostics.
    ''' </summary>
    Public Sub DiagnosticDump_MatchingElems_ImmediateWindow(ByRef objMatchingElems_MatchObjects As JalriRel.CMatchCollection, ByRef objMatchingElems As FTBrowser.CSearchCandidates, ByVal strIntroDescriptionLine As String)
        Dim objMatchObject As JalriRel.CMatchObject = Nothing
        Dim objElem As mshtml.IHTMLElement = Nothing

        On Error GoTo ErrorHandler
        Dim intIdx As Integer
        Dim intIdx2 As Integer
        Dim lngErrNumber As Integer
        Dim strErrDescription As String


        ' Returns at once when either collection is Nothing, because each lookup needs both
        ' collections.
        If (objMatchingElems_MatchObjects Is Nothing) Or (objMatchingElems Is Nothing) Then GoTo StandardExit


        For intIdx = 1 To objMatchingElems_MatchObjects.Count
            objMatchObject = objMatchingElems_MatchObjects.Item(intIdx)

            objElem = GetSearchCandidate_Elem(objMatchingElems.Item(objMatchObject.ExtCollectionIndex))
            If Not (objElem Is Nothing) Then

                For intIdx2 = 1 To objMatchObject.ArraySize
                Next intIdx2

            End If
        Next intIdx


StandardExit:
        On Error Resume Next
        objMatchObject = Nothing
        objElem = Nothing
        Exit Sub

ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription)
            End If
        End If

        Resume Next

    End Sub


    ''' <summary>
    ''' Dumps matched tables between "*" dividers, in match collection order. Each table's detail
    ''' comes from AddHTMLTableTraceItem one level deeper. When blnAddHTMLDocTrace is set, a parent
    ''' document line comes first.
    ''' </summary>
    Public Sub DiagnosticDump_MatchingTables(ByRef objMatchingTables As FTBrowser.CSearchCandidates, ByRef objMatchingTables_MatchObjs As JalriRel.CMatchCollection, ByRef objMethodBase As System.Reflection.MethodBase, ByVal strIntroDescriptionLine As String, Optional ByVal intIndentLevel As Integer = 0, Optional ByVal blnAddHTMLDocTrace As Boolean = False)
        Dim objMatchObject As JalriRel.CMatchObject = Nothing
        Dim objTable As FTScriptProject.CHTMLTable = Nothing
        Dim objHTMLDoc As FTBrowser.CHTMLDoc = Nothing

        On Error GoTo ErrorHandler
        Dim intIdx As Integer
        Dim objIHTMLTable As mshtml.IHTMLTable
        Dim lngErrNumber As Integer
        Dim strErrDescription As String


        If (objMatchingTables Is Nothing) Then GoTo StandardExit
        If mobjDiagnostics Is Nothing Then GoTo StandardExit

        If mobjDiagnostics.IsTraceOn = True Then
            With mobjDiagnostics
                .AddTraceDivider("*", intIndentLevel)
                .AddTraceItem(objMethodBase, strIntroDescriptionLine, intIndentLevel)

                For intIdx = 1 To objMatchingTables_MatchObjs.Count
                    objMatchObject = objMatchingTables_MatchObjs.Item(intIdx)

                    ' The table is looked up through the match object's ExtCollectionIndex. A
                    ' candidate without a table gets a "does NOT exist" line instead of a detail
                    ' line.
                    objTable = GetSearchCandidate_Table(objMatchingTables.Item(objMatchObject.ExtCollectionIndex))
                    If Not (objTable Is Nothing) Then
                        objIHTMLTable = objTable.Table

                        If blnAddHTMLDocTrace Then
                            objHTMLDoc = GetSearchCandidate_Doc(objMatchingTables.Item(objMatchObject.ExtCollectionIndex))
                            If Not (objHTMLDoc Is Nothing) Then
                                objHTMLDoc.AddHTMLDocTraceItem(objMethodBase, "Table(" & intIdx & ") Parent CHTMLDoc", intIndentLevel + 1)
                            Else
                                .AddTraceItem(objMethodBase, "Table(" & intIdx & ") -> Could NOT locate Parent CHTMLDoc!", intIndentLevel + 1)
                            End If
                        End If

                        AddHTMLTableTraceItem(objMethodBase, "Table(" & intIdx & ")", objTable, intIndentLevel + 1)

                    Else
                        .AddTraceItem(objMethodBase, "Table(" & intIdx & ") -> CHTMLTable Object does NOT exist!", intIndentLevel + 1)

                    End If

                Next intIdx

                .AddTraceDivider("*", intIndentLevel)

            End With
        End If


StandardExit:

        On Error Resume Next
        objMatchObject = Nothing
        objTable = Nothing
        objHTMLDoc = Nothing
        Exit Sub

ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription)
            End If
        End If

        Resume Next

    End Sub


    ''' <summary>
    ''' Returns the first browser in mobjBrowsers that holds a document containing objElem. It
    ''' returns Nothing when objElem is Nothing or no document matches.
    ''' </summary>
    Public Function FindElementsParentBrowser(ByVal objElem As mshtml.IHTMLElement) As FTBrowser.CBrowser
        On Error GoTo ErrorHandler
        Dim objBrowser As FTBrowser.CBrowser
        Dim objHTMLDoc As FTBrowser.CHTMLDoc
        Dim blnIsMatch As Boolean
        Dim lngErrNumber As Integer
        Dim strErrDescription As String


        FindElementsParentBrowser = Nothing
        If objElem Is Nothing Then GoTo StandardExit

        For Each objBrowser In mobjBrowsers
            For Each objHTMLDoc In objBrowser.HTMLDocs

                ' The reset matters on the error path. If the comparison on the next line raises,
                ' Resume Next reaches the If with blnIsMatch still False, and the document is
                ' skipped.
                blnIsMatch = False
                ' VB's Or evaluates both sides. A document matches when it is the element's
                ' document object, or when both share the same firstChild node object, so a
                ' differing document reference with the same first node still counts.
                blnIsMatch = (CType(objElem.document, mshtml.HTMLDocument) Is objHTMLDoc.HTMLDoc) Or (CType(objElem.document, mshtml.HTMLDocument).firstChild Is objHTMLDoc.HTMLDoc.firstChild)
                If blnIsMatch Then
                    ' The search stops at the first match, so browsers and documents earlier in
                    ' iteration order win.
                    FindElementsParentBrowser = objBrowser
                    GoTo StandardExit
                End If
            Next objHTMLDoc
        Next objBrowser

StandardExit:
        On Error Resume Next
        objBrowser = Nothing
        objHTMLDoc = Nothing
        Exit Function

ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription)
            End If
        End If

        Resume Next

    End Function


    ''' <summary>
    ''' Finds the element's document through mobjBrowsers, then asks that document's table list for
    ''' the table containing the element. It returns Nothing when objElem is Nothing, no document is
    ''' found, or the document's table search finds nothing.
    ''' </summary>
    Public Function FindHTMLTableFromElem(ByVal objElem As mshtml.IHTMLElement) As FTScriptProject.CHTMLTable
        On Error GoTo ErrorHandler
        Dim objHTMLDoc As FTBrowser.CHTMLDoc
        Dim lngErrNumber As Integer
        Dim strErrDescription As String


        FindHTMLTableFromElem = Nothing

        If objElem Is Nothing Then GoTo StandardExit
        objHTMLDoc = mobjBrowsers.FindElementsParentDoc(objElem)
        If Not (objHTMLDoc Is Nothing) Then
            FindHTMLTableFromElem = objHTMLDoc.Tables.FindTableFromElem(objElem)
        Else
            ' A trace line with the element's sourceIndex is written only when no owning document
            ' was found. A document that has no matching table is not reported here.
            If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Could NOT locate the CHTMLTable object associated with the Element (SourceIndex=" & objElem.sourceIndex & ")")
        End If


StandardExit:
        On Error Resume Next
        objHTMLDoc = Nothing
        Exit Function

ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription)
            End If
        End If

        Resume Next

    End Function


    ''' <summary>
    ''' Returns True with the 1-based positions of the next caption's "[" and closing "]" in
    ''' strFullTableHdrCaptions. Example: for "[{A}][Name];[Age]" the "[" at 1 is skipped because
    ''' "{" follows it. The next "[" is at 6, and the "]" at 11 is accepted because ";[" follows it,
    ''' so the result is True, 6 and 11. When the result is False, the two positions hold whatever
    ''' partial offsets had built up.
    ''' </summary>
    Public Function FindNextColumnCaptionInHdrStr(ByRef strFullTableHdrCaptions As String, ByRef intLeftBracketPos As Integer, ByRef intRightBracketPos As Integer) As Boolean
        'Callde by the the sub- FlagTableColsToMatch, which iterates all table column captions,
        'in the array of full column captions, looking for a match with the text user has specified in the
        'table class - marginally simple, if WinsockServerScript developer has NOT included the optional upper case matching
        'elem characters, ie {}.
        'If user HAS specified optional upper case matching elem chars, find next col caption must
        'space past the upper case text in order to find the next lower case caption, which will be used later to flag a col in a row.
        '{optional upper case leading chars}[lower case captions cannot contain brackets, ie '[' or ']']{optional upper case trailing chars}

        On Error GoTo ErrorHandler
        Dim strWorkString As String
        'String will be decreased in size with each loop.
        Dim intCurrentLeftBracketPos As Integer
        Dim intCurrentRightBracketPos As Integer
        Dim blnRightBracketFound As Boolean
        Dim lngErrNumber As Integer
        Dim strErrDescription As String


        ' Both output positions start at 0 because they are built up by adding offsets found in an
        ' ever-shorter copy of the string.
        FindNextColumnCaptionInHdrStr = False
        intLeftBracketPos = 0
        intRightBracketPos = 0
        strWorkString = strFullTableHdrCaptions


Continue_FindNextBracket:

        Do While Len(strWorkString) > 0

            ' LOOK FOR LEFT JUST BRACKET
            intCurrentLeftBracketPos = InStr(1, strWorkString, "[", CompareMethod.Text)
            ' intCurrentLeftBracketPos is relative to strWorkString. Adding it to the running
            ' total turns it into a position in the full string, because strWorkString was cut
            ' exactly that many characters further on last time.
            intLeftBracketPos = intLeftBracketPos + intCurrentLeftBracketPos
            ' ? and LOOK UP LEFT JUST
            If intCurrentLeftBracketPos = 0 Then Exit Do
            '{upper case}

            If Not (Mid(strWorkString, intCurrentLeftBracketPos + 1, 1) = "{") Then

                ' ELSE IT'S {LOWER CASE}[LOWER CASE] ENCLOSED CAPTION

                ' FIND ITS RIGHT END BRACKET
                blnRightBracketFound = False
                ' The right-bracket search starts from the "[" position, because strWorkString is
                ' cut just after that "[" on the next line.
                intRightBracketPos = intLeftBracketPos
                strWorkString = Mid(strWorkString, intCurrentLeftBracketPos + 1)

                Do While Len(strWorkString) > 0


                    intCurrentRightBracketPos = InStr(1, strWorkString, "]", CompareMethod.Text)
                    ' Same accumulation as for the left bracket. After repeated cuts,
                    ' intRightBracketPos still indexes the full header string.
                    intRightBracketPos = intRightBracketPos + intCurrentRightBracketPos
                    ' Continue_InnerWhile
                    If intCurrentRightBracketPos < 1 Then Exit Do
                    ' A "]" that is the last character of the remaining string ends the header, so
                    ' it closes the caption.
                    If Len(Mid(strWorkString, intCurrentRightBracketPos + 1)) < 1 Then
                        ' FOUND NON-COLUMN CAPTION
                        blnRightBracketFound = True
                        Exit Do
                    End If


                    'If YES, FOUND BRACKET IS NON-COLUMN CAPTION, ELSE IT IS INSIDE CAPTION, ie '[some random [ text]' -
                    ' 2 LETTERS BEYOND RIGHT JUST BRACKET ARE CNTRL CHARS }] - IF NOT, LOOK AGAIN
                    If Mid(strWorkString, intCurrentRightBracketPos + 1, 2) = "}]" Or Mid(strWorkString, intCurrentRightBracketPos + 1, 2) = ";[" Then
                        ' Only "}]" or ";[" after the "]" marks it as the real end. Any other "]"
                        ' is treated as part of the caption text, and the search continues past
                        ' it.
                        blnRightBracketFound = True
                        Exit Do
                    Else
                        ' LOOK FOR ENDING BRACKET
                        strWorkString = Mid(strWorkString, intCurrentRightBracketPos + 1)
                    End If
                Loop
                ' NO RIGHT BRACKET FOUND - DONT INCLUDE IN TBL HEADER LIST
                If Not (blnRightBracketFound) Then

                    ' No closing bracket was found anywhere in the rest of the string, so the
                    ' function returns False.
                    Exit Do

                Else
                    ' CPTN FOUND
                    ' MATCH FOUND
                    FindNextColumnCaptionInHdrStr = True
                End If

                ' After any right-bracket search the outer loop ends. It only repeats when a "[{"
                ' opening was skipped.
                Exit Do
                ' CPTN FOUND
            Else
                ' ELSE A Left brackets, ie '{' or '}', indicates presence of optional characters surrounding beginning of caption text. Ignore it
                strWorkString = Mid(strWorkString, intCurrentLeftBracketPos + 1)

            End If

        Loop


StandardExit:
        On Error Resume Next
        Exit Function

ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription)
            End If
        End If

        Resume Next

    End Function


    ''' <summary>
    ''' Finds the HTML element that objAction targets. SortDocsByBestMatch fills a document
    ''' candidate collection and its match collection. If it returns True, SearchDocsForTargetElem
    ''' searches those ranked documents and receives objTargetElem_MatchObj. It returns Nothing when
    ''' either argument is Nothing or no element is found. The trace state on entry is restored
    ''' before the outcome is logged.
    ''' </summary>
    Public Function FindTargetElement(ByRef objAction As FTScriptProject.CAction, ByRef objTargetElem_MatchObj As JalriRel.CMatchObject, Optional ByVal venmFrameNameMethod As genmFrameNameMethod = GalvoTra.genmFrameNameMethod.nmDefault) As mshtml.IHTMLElement
        Dim blnEndTraceStateOn As Boolean
        Dim objAllSearchCandidates As FTBrowser.CSearchCandidates = Nothing
        Dim objAllSearchCand_MatchObjects As JalriRel.CMatchCollection = Nothing
        On Error GoTo ErrorHandler
        Dim lngErrNumber As Integer
        Dim strErrDescription As String

        ' ##SUMMARY Called by click http action (std use in script generated by DigiMouse) hence deals with CAction object.

        FindTargetElement = Nothing
        blnEndTraceStateOn = False
        ' The trace state on entry is recorded because tracing may be switched off for the search
        ' below and must be switched back on at StandardExit.
        If Not (mobjDiagnostics Is Nothing) Then blnEndTraceStateOn = mobjDiagnostics.IsTraceOn
        ' Enter is logged before tracing can be suppressed, and exit is logged after it is
        ' restored, so the pair stays matched in the trace.
        If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
        If (objAction Is Nothing) Or (objTargetElem_MatchObj Is Nothing) Then GoTo StandardExit

        If Not (mobjDiagnostics Is Nothing) Then
            ' Tracing is turned off only when it is on and target search detail is not requested.
            ' When tracing is already off, nothing changes.
            If mobjDiagnostics.IsTraceOn = True And mobjDiagnostics.IncludeTargetSearchTrace = False Then
                'NOTE THAT WHEN ERROR TRACING IS SWITCHED OFF, TARGET SEARCH TRACE INFO, WHICH CAN BE LARGE,
                'MAY BE EXCLUDED UNLESS EXPLICILTY INCLUDED BY THE USER.
                mobjDiagnostics.IsTraceOn = False
            End If
        End If

        ' The candidate collection is created for HTML documents, and the match collection shares
        ' the same diagnostics, so both trace into the same log as this class.
        objAllSearchCandidates = New FTBrowser.CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.sctHTMLDoc)
        objAllSearchCand_MatchObjects = New JalriRel.CMatchCollection() : objAllSearchCand_MatchObjects.Diagnostics = mobjDiagnostics
        'FLAG DOCS AND TABLES TO MATCH
        If SortDocsByBestMatch(objAction, objAllSearchCandidates, objAllSearchCand_MatchObjects, venmFrameNameMethod) Then
            ' The element search runs only when the document ranking succeeds. Otherwise the
            ' result stays Nothing.
            FindTargetElement = SearchDocsForTargetElem(objAllSearchCandidates, objAllSearchCand_MatchObjects, objAction, objTargetElem_MatchObj)

        End If


StandardExit:
        On Error Resume Next

        If Not (mobjDiagnostics Is Nothing) Then
            ' Tracing is restored before the outcome is logged, so the found or not-found line
            ' appears even when search detail was suppressed.
            If mobjDiagnostics.IsTraceOn = False And blnEndTraceStateOn = True Then mobjDiagnostics.IsTraceOn = True
        End If

        If Not (mobjDiagnostics Is Nothing) Then

            If mobjDiagnostics.IsTraceOn = True Then

                If FindTargetElement Is Nothing Then

                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Target HTML Element NOT Found.")
                Else
                    mobjDiagnostics.AddTraceDivider("*", 0)

                    ' IncludeDetailedTargetInfo chooses between the fuller element log from
                    ' mobjTargetBrowserHelper and the short element trace line. Both are written
                    ' between "*" dividers.
                    If mobjDiagnostics.IncludeDetailedTargetInfo = True Then
                        'Call method to log elem details too
                        mobjTargetBrowserHelper.LogElemDetails(FindTargetElement, System.Reflection.MethodBase.GetCurrentMethod, "Target HTML Element FOUND:", 1)
                    Else
                        AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Target HTML Element FOUND:", FindTargetElement, 1)
                    End If

                    mobjDiagnostics.AddTraceDivider("*", 0)
                End If

            End If
        End If
        ' Both collections are disposed on every path through StandardExit, including early exits
        ' where they were never created, which the Nothing checks allow for.
        If Not (objAllSearchCandidates Is Nothing) Then objAllSearchCandidates.Dispose() : objAllSearchCandidates = Nothing
        If Not (objAllSearchCand_MatchObjects Is Nothing) Then objAllSearchCand_MatchObjects.Dispose() : objAllSearchCand_MatchObjects = Nothing

        If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
        Exit Function

ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription)
            End If
        End If

        Resume Next

    End Function


End Class
