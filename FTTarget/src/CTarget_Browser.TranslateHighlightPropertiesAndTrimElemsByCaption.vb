Option Strict Off
Option Explicit On

Imports mshtml
Imports FTBrowser
Imports EvlaRo
Imports JalriRel
Imports FTEncryption
Imports FTTimer
Imports MiraRex
Imports GalvoTra
Imports FenreBex
Imports FTScriptProject
Imports MeltaRia
Imports System.Reflection



Partial Public Class CTarget_Browser
    Implements System.IDisposable

    'Class used for handling string tokens

#Region "Translate Highlight/CutCopyPaste Properties (and Verify they are Valid) for use by the GoToAndHighlightText/CutCopyPasteText Functions"
    'To Be used by the NAVIGATE functions ONLY.
    Private Function TranslateHighlightProperties(ByRef objAction As CAction, ByRef objTable As CHTMLTable, ByRef intRowCoordinate As Integer, ByRef intColumnCoordinate As Integer, ByRef strError As String, ByRef strErrMsgType As String, ByVal blnMoveIsRow As Boolean, Optional ByVal blnIsStartHighlight As Boolean = False) As Boolean
        ' Reads the row and column values of the action, checks their tokens, translates them to
        ' numbers and checks them against the table. The values come from ROWPOS/COLPOS for a
        ' start highlight and from ROWNUM/COLNUM otherwise. Returns False with strError and
        ' strErrMsgType set when any step fails.
        On Error GoTo ErrHandler
        If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.gintTraceLineColorBlack)

        Dim blnReturn As Boolean

        Dim lngRowPosition As Integer
        Dim lngColumnPosition As Integer
        Dim lngTotalColumnsInRow As Integer
        Dim lngTotalRows As Integer
        Dim strRowCoord As String
        Dim strColCoord As String
        Dim strTokenList As String
        Dim intTokenType As genmTokenType
        Dim strTokenString As String
        Dim strFieldName As String
        Dim strVariableName As String
        Dim strLookUpListName As String
        Dim strLoopName As String

        lngRowPosition = -1
        lngColumnPosition = -1
        lngTotalColumnsInRow = 0
        lngTotalRows = 0
        strFieldName = ""
        strVariableName = ""
        strLookUpListName = ""
        strLoopName = ""
        strError = ""
        strErrMsgType = ""

        strTokenString = ""
        strRowCoord = ""
        strColCoord = ""
        intTokenType = -1

        blnReturn = False

        ' A missing action returns False with the type "No Action". Because intTokenType is still
        ' -1, the message is not reworded.
        If objAction Is Nothing Then
            strErrMsgType = "No Action"
            strError = "No Action object"
            If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), strError, 0, 0, False, genmTraceLineColor.gintTraceLineColorBlack, True, False)
            GoTo Exit_Function
        End If

        'get the values
        If blnIsStartHighlight Then
            With objAction
                'GET THE Row/Column Values
                strRowCoord = CType(.ExtProp.Value("ROWPOS"), String)  'needs translated below
                strColCoord = CType(.ExtProp.Value("COLPOS"), String)  'needs translated below
            End With
        Else
            With objAction
                'GET THE Row/Column Values
                strRowCoord = CType(.ExtProp.Value("ROWNUM"), String)  'needs translated below
                strColCoord = CType(.ExtProp.Value("COLNUM"), String)  'needs translated below
            End With
        End If

        'Positive or Negative MOVEMENT
        'When the MOVEMENT is POSITIVE (i.e. movement to the RIGHT or DOWN), the value is a ROW/ColNum
        'When the MOVEMENT is NEGATIVE (i.e. movement to the LEFT or UP): 
        'blnIsIsStartHighlight (called by GoToAndHighlightText) = -1
        'blnIsIsStartHighlight (Called by InternalCutCopy/PasteText) = value is entered as Row/Col and changed to RowPos/ColPos by the IF below

        'VERIFY DATA
        If strRowCoord = "" Then
            ' Row is checked before column, so when both are empty only the row warning is given.
            strErrMsgType = "Warning"
            strError = "No Row information was provided."
            If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), strError, 0, 0, False, genmTraceLineColor.gintTraceLineColorBlack, True, False)
            GoTo Exit_Function
        ElseIf strColCoord = "" Then
            strErrMsgType = "Warning"
            strError = "No Column information was provided."
            If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), strError, 0, 0, False, genmTraceLineColor.gintTraceLineColorBlack, True, False)
            GoTo Exit_Function
        End If

        'VERIFY ALL TOKENS FOR THE ROW/ COLUMN KEYS
        'Verify the Token names
        strTokenList = strColCoord
        ' The loop ends only when GetStringToken has emptied strTokenList, so each pass must take
        ' one token from it. The column list is checked before the row list, so a bad column token
        ' is reported first.
        Do While Not strTokenList = ""
            strTokenString = mobjEngine_Tokens.GetStringToken(strTokenList)
            If mobjEngine_Tokens.StringContainsTokens(strTokenString) Then
                intTokenType = mobjEngine_Tokens.GetTokenType(strTokenString)
                'Get token type as COLOOKUP = Field Token - 
                If intTokenType = genmTokenType.gintTokenNone And InStr(UCase(strTokenString), "[?LOOKUP(") = 1 Then intTokenType = genmTokenType.gintTokenFieldLookup
                If intTokenType = -1 Then
                    strErrMsgType = "Token"
                    strError = "Unknown token type"
                    If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), strError, 0, 0, False, genmTraceLineColor.gintTraceLineColorBlack, True, False)
                    GoTo Exit_Function
                End If
                ' Variable tokens skip the existence check; every other token type must pass
                ' TokenExists, which fills strError on failure.
                If intTokenType = genmTokenType.gintTokenVariable Then GoTo Next_Token
                If Not mobjEngine_Tokens.TokenExists(strTokenString, strError) Then GoTo Exit_Function
            End If
Next_Token:
        Loop
        strTokenList = strRowCoord
        Do While Not strTokenList = ""
            strTokenString = mobjEngine_Tokens.GetStringToken(strTokenList)
            If mobjEngine_Tokens.StringContainsTokens(strTokenString) Then
                intTokenType = mobjEngine_Tokens.GetTokenType(strTokenString)
                'Get token type as COLOOKUP = Field Token - 
                If intTokenType = genmTokenType.gintTokenNone And InStr(UCase(strTokenString), "[?LOOKUP(") = 1 Then intTokenType = genmTokenType.gintTokenFieldLookup
                If intTokenType = -1 Then
                    strErrMsgType = "Token"
                    strError = "Unknown token type"
                    If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), strError, 0, 0, False, genmTraceLineColor.gintTraceLineColorBlack, True, False)
                    GoTo Exit_Function
                End If
                If intTokenType = genmTokenType.gintTokenVariable Then GoTo Next_RowToken
                If Not mobjEngine_Tokens.TokenExists(strTokenString, strError) Then GoTo Exit_Function
            End If
Next_RowToken:
        Loop

        'COLUMN - NumOnly
        strRowCoord = mobjEngine_Tokens.TranslateEntireString(strRowCoord, False)
        strColCoord = mobjEngine_Tokens.TranslateEntireString(strColCoord, False)

        'We have to check if the value is numeric
        '   Fix for BUG 02056
        If Not IsNumeric(strRowCoord) Then
            strError = "The row value must be a number."
            strErrMsgType = "Warning"
            If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), strError, 0, 0, False, genmTraceLineColor.gintTraceLineColorBlack, True, False)
            GoTo Exit_Function
        End If
        lngRowPosition = CType(strRowCoord, Integer)
        ' ROWPOS and COLPOS are entered 1-based and made 0-based here. ROWNUM and COLNUM values
        ' are passed unchanged to IsMoveInTable together with the current cell.
        If blnIsStartHighlight Then lngRowPosition = lngRowPosition - 1

        If Not IsNumeric(strColCoord) Then
            strError = "The column value must be a number."
            strErrMsgType = "Warning"
            If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), strError, 0, 0, False, genmTraceLineColor.gintTraceLineColorBlack, True, False)
            GoTo Exit_Function
        End If
        lngColumnPosition = CType(strColCoord, Integer)
        If blnIsStartHighlight Then lngColumnPosition = lngColumnPosition - 1

        'Total Rows
        'Total # of Columns in the MOVE ROW
        If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Before executing TranslateHighlighPropertys -> Total number of Rows=" & CType(objTable.GetTotalRows(), String) & ", the total number of Columns=" & CType(objTable.GetTotalColumns(0), String), 0, 0, False, genmTraceLineColor.gintTraceLineColorBlack, True, False)

        lngTotalRows = objTable.GetTotalRows()
        If Not blnIsStartHighlight Then
            'Set lngTotalColumnsInRow to the # of columns in the Row you are CurrentlyTo
            Dim lngCurCellCol As Integer
            Dim lngCurCellRow As Integer

            lngCurCellCol = objTable.CurCellPos.Col
            lngCurCellRow = objTable.CurCellPos.Row
            lngTotalColumnsInRow = objTable.GetTotalColumns(lngCurCellRow)
            ' Non-start moves are checked against the current cell's row and the table size. When
            ' IsMoveInTable fails, the message is whatever it left in strError.
            If Not IsMoveInTable(objAction, lngTotalColumnsInRow, lngTotalRows, lngCurCellCol, lngCurCellRow, lngRowPosition, lngColumnPosition, blnMoveIsRow, strError) Then GoTo Exit_Function
        Else
            'Set lngTotalColumnsInRow to the # of columns in the MOVETO Row (as part of StartHighlight Row/Col)
            lngTotalColumnsInRow = objTable.GetTotalColumns(lngRowPosition)
        End If
        ' Each output coordinate is written only after its own range check passes. On failure,
        ' intRowCoordinate and intColumnCoordinate keep the caller's values.
        If lngRowPosition < 0 Or lngRowPosition > lngTotalRows Then
            If lngRowPosition < 0 Then
                ' Adds 1 back so the message shows what was entered. For example, a ROWPOS of 0
                ' became -1 above and is reported as "0 is Less than 1".
                lngRowPosition = lngRowPosition + 1  'To show the value that generated the ERROR (originally entered)
                strError = "The row value " & CType(lngRowPosition, String) & " is Less than 1."
                strErrMsgType = "Warning"
            Else
                lngRowPosition = lngRowPosition + 1  'To show the value that generated the ERROR (originally entered)
                lngTotalRows = lngTotalRows + 1        'Show correct TetalRow
                'The row value 5  is greater than 4, the last row in the table.
                strError = "The row value " & CType(lngRowPosition, String) & " is greater than " & CType(lngTotalRows, String) & ", the last row in the table."
                strErrMsgType = "Warning"
            End If
            If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), strError, 0, 0, False, genmTraceLineColor.gintTraceLineColorBlack, True, False)
            GoTo Exit_Function
        End If
        'Set the Return RowCoordinate (Updated if TOKEN Translated - or just default the original value)
        intRowCoordinate = lngRowPosition

        'COLUMN
        If lngColumnPosition < 0 Or lngColumnPosition > lngTotalColumnsInRow Then
            If lngColumnPosition < 0 Then
                lngColumnPosition = lngColumnPosition + 1  'To show the value that generated the ERROR (originally entered)
                strError = "The column value " & CType(lngColumnPosition, String) & " is Less than 1."
                strErrMsgType = "Warning"
            Else
                lngColumnPosition = lngColumnPosition + 1  'To show the value that generated the ERROR (originally entered)
                lngTotalColumnsInRow = lngTotalColumnsInRow + 1  'Show correct Total Columns in Row
                strError = "The column value " & CType(lngColumnPosition, String) & " is greater than " & CType(lngTotalColumnsInRow, String) & ", the last column in the table."
                strErrMsgType = "Warning"
            End If
            If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), strError, 0, 0, False, genmTraceLineColor.gintTraceLineColorBlack, True, False)
            GoTo Exit_Function
        End If
        'Set Return Column Coordinate 
        intColumnCoordinate = lngColumnPosition

        'Completed Translation and Verification of Row/ColNum Properties for use by the GoToAndHighlightText/Cut_CopyPasteText Function
        blnReturn = True

Exit_Function:
        ' From here on, errors are ignored so that the message rewording cannot jump back into
        ' ErrHandler.
        On Error Resume Next

        ' With no error text, blnReturn is True only if every check above passed.
        If Len(strError) > 0 Then
            'IF THERE WAS AN ERROR with FIELDS, VARIABLES, LISTS or LOOPS - determine the required Add/Edit 
            ' that would correct the problem
            Select Case intTokenType
                Case genmTokenType.gintTokenField
                    ' Drops the two leading characters and the trailing one. For example,
                    ' "[?Name]" (7 characters) gives Mid(..., 3, 4) = "Name".
                    strFieldName = Mid(strTokenString, 3, Len(strTokenString) - 3)
                    'We need to give better strErrMsgType values
                    If UCase(strError) = UCase("No database loaded.") Then
                        ' The text is replaced by the code 40000 as a string, and strErrMsgType is
                        ' left as it was. Callers must recognise that code rather than a sentence.
                        strError = CStr(40000)
                        Return blnReturn
                    End If
                    If UCase(strError) = UCase("The database field does not exist.") Then
                        strErrMsgType = "Missing Field"
                        strError = "The field '" & strFieldName & "' does not exist."
                    End If
                    Return blnReturn
                Case genmTokenType.gintTokenVariable
                    strVariableName = Mid(strTokenString, 3, Len(strTokenString) - 3)
                    'Give a better type of error message, if you get one
                    If UCase(strError) = UCase("The variable does not exist.") Then
                        strErrMsgType = "Missing Variable"
                        strError = "The variable '" & strVariableName & "' does not exist.  Create the variable and try again."
                    End If
                    Return blnReturn
                Case genmTokenType.gintTokenFieldLookup
                    'First Parm = the LookupList Name
                    strLookUpListName = Mid(strTokenString, 11, Len(strTokenString) - 11)
                    Dim intCommaLoc As Integer
                    'Strip off the rest of the string (beginning with the first comma)
                    intCommaLoc = InStr(strLookUpListName, ",")
                    ' Without a comma the list name cannot be isolated, so the message is returned
                    ' without rewording.
                    If intCommaLoc = 0 Then Return blnReturn
                    ' Keeps the text up to two characters before the first comma, so both the
                    ' comma and the character just before it are dropped from the list name.
                    strLookUpListName = Mid(strLookUpListName, 1, intCommaLoc - 2)
                    'Give a better type of error message, if you get one
                    If UCase(strError) = UCase("The lookUp list does Not exist.") Then
                        strErrMsgType = "Missing List"
                        strError = "The look up list '" & strLookUpListName & "' does not exist.  Create the look up list and try again."
                    End If
                    Return blnReturn
                Case genmTokenType.gintTokenLoop
                    strLoopName = Mid(strTokenString, 3, Len(strTokenString) - 3)
                    'Give a better type of error message, if you get one
                    If UCase(strError) = UCase("The loop does not exist.") Then
                        strErrMsgType = "Missing Loop"
                        strError = "The loop value '" & strLoopName & "' does not exist.  Create the Loop and try again."
                    End If

                    Return blnReturn
                Case Else
                    Return blnReturn
            End Select
        Else
            Return blnReturn
        End If

ErrHandler:
        Dim ErrLineNumber As Integer = Err.Number
        Dim ErrLineMessage As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), ErrLineNumber, ErrLineMessage, 0, genmTraceLineColor.gintTraceLineColorRed)
        ' Resume Next continues after the failing statement, so a runtime error is only traced.
        ' The result depends on the checks that still run after it.
        Resume Next
    End Function
#End Region

    'SCR 00000124
#Region "HELPER FUNCTIONS - Generic functions used by Set PROPERTY actions."
    Private Function TrimElems_ByElemCaption_BestMatch(ByRef objElemCandidates As CSearchCandidates, ByRef objElemCandidates_MatchObjs As CMatchCollection, ByRef objAction As CAction, ByRef objBestMatchElems As CSearchCandidates, ByRef objBestMatchElems_MatchObjs As CMatchCollection, ByVal blnReturnBestMatchGroupOnly As Boolean) As Boolean
        ' Grades every candidate by how well its caption matches the translated caption of the
        ' action, and fills objBestMatchElems and its match collection with the result. Returns
        ' False without touching the outputs if any argument is Nothing.
        On Error GoTo ErrHandler
        If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 2, genmTraceLineColor.gintTraceLineColorBlack)

        'blnReturnBestMatchGroupOnly
        ' True = ONLY return the Best Match GROUP (where GROUP values = HIGHEST of the qty of key string matches)
        '  If more than ONE GROUP has that value --> ALL those GROUPS are returned
        ' False = Return ALL Match GROUPS (in objBestMatchElems_MatchObjs) ordered from highest to lowest GROUP key string match values

        Dim objMatchObject As CMatchObject = Nothing
        Dim objHTMLElem As IHTMLElement = Nothing
        Dim strCurrentElemCaption As String
        Dim strTargetElemCaption As String

        Dim blnSuccess As Boolean
        blnSuccess = False

        'CREATE/ADDVERIFY - Match OBJECTS (i.e. Add_to object as second CollectionItem)
        If objElemCandidates Is Nothing Or objElemCandidates_MatchObjs Is Nothing Or objBestMatchElems Is Nothing Or objBestMatchElems_MatchObjs Is Nothing Or objAction Is Nothing Then GoTo Exit_Function

        ' The outputs are cleared first, so earlier contents never survive a call that passes the
        ' null check.
        objBestMatchElems.ClearCollection(True)
        objBestMatchElems_MatchObjs.ClearCollection(True)

        'Retrieve the Desired Elem's Caption String separate functions to reuse the code
        'If this is an unnamed property, it shows up as blank
        strTargetElemCaption = mobjEngine_Tokens.TranslateEntireString(objAction.Caption, False)
        'Debug
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                               "objAction.Caption='" & objAction.Caption & "'" & _
                               " -> strTargetElemCaption (after Translating Tokens) = '" & strTargetElemCaption & "'", 2, 0, False, genmTraceLineColor.gintTraceLineColorBlack, True, False)
        End If
        'Determine Degree of Match (Add values to the Match Objects)
        If strTargetElemCaption = "" Then
            'With no caption to compare, all candidates are returned
            Call CopyMatchCollection_IHTMLElems(objElemCandidates, objElemCandidates_MatchObjs, objBestMatchElems, objBestMatchElems_MatchObjs, True)
            ' With an empty target caption, every candidate is returned ungraded and the call
            ' counts as a success.
            blnSuccess = True

        Else
            'Debug
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceDivider("+", 2, 100, genmTraceLineColor.gintTraceLineColorBlack)
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Add 'Best Match' Comparison String to GRADE Elem's Caption to -> Target Elem Caption ('" & strTargetElemCaption & "')", 2, 0, False, genmTraceLineColor.gintTraceLineColorBlack, True, False)
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceDivider("+", 2, 100, genmTraceLineColor.gintTraceLineColorBlack)
            End If
            'ADD the GRADE Values to the Match Object
            Dim intCounter As Integer
            ' An empty candidate collection leaves both outputs empty but still returns True.
            For intCounter = 1 To objElemCandidates.Count
                'retrieve the HTMLElem object
                objHTMLElem = GetSearchCandidate_Elem(objElemCandidates(intCounter))
                'Add the ADDRESS Value (e.g. Caption string) to a normal collection
                strCurrentElemCaption = mobjTargetBrowserHelper.GetElemCaption(objHTMLElem)
                'Add RANKED (Graded) Match Object to a collection
                objMatchObject = objElemCandidates_MatchObjs.ItemByExtCollectionIndex(intCounter, 0)
                Call objMatchObject.AddComparisonString(strCurrentElemCaption, strTargetElemCaption, 0, genmMatchComparisonMethod.gintMatchBestSubString, "ElemCaption")
                objBestMatchElems.AddElemCandidate(objElemCandidates(intCounter).ParentBrowserKey, objElemCandidates(intCounter).HTMLDocKey, objElemCandidates(intCounter).ElemSourceIndex)
                'Update the MatchCollection
                objBestMatchElems_MatchObjs.InsertMatchObject(objMatchObject, objBestMatchElems.Count)
                objHTMLElem = Nothing
                objMatchObject = Nothing
            Next intCounter
            'Debug
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then DiagnosticDump_MatchingElems(objBestMatchElems, objBestMatchElems_MatchObjs, System.Reflection.MethodBase.GetCurrentMethod(), "Elems GRADED based on 'Best Match' for -> Target's Elem Caption ('" & strTargetElemCaption & "')", 1, False)
            End If

            If blnReturnBestMatchGroupOnly Then
                'RETURN ONLY the FIRST (BEST) Match Group
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "blnReturnBestMatchGroupOnly = True -> ONLY RETURN the FIRST (and BEST) Match Group in objBestMatchElems", 2, 0, False, genmTraceLineColor.gintTraceLineColorBlack, True, False)
                End If
                ' The match collection is trimmed first and the element collection is then synced
                ' to it. Reversing the two steps would keep every element.
                objBestMatchElems_MatchObjs.TrimToFirstMatchGroup()
                'SYNC the CollectioWithTheMatchCollection
                objBestMatchElems.SyncCollectionWithMatchCollection(objBestMatchElems_MatchObjs)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then DiagnosticDump_MatchingElems(objBestMatchElems, objBestMatchElems_MatchObjs, System.Reflection.MethodBase.GetCurrentMethod(), "Aft TrimToFirstMatchGroup -> Best Match Group for -> Target's Elem Caption ('" & strTargetElemCaption & "')", 1, False)
                End If
            Else
                'RETURN ALL MATCH GROUPS
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "blnReturnBestMatchGroupOnly = False -> RETURN ALL Match Groups in objBestMatchElems", 2, 0, False, genmTraceLineColor.gintTraceLineColorBlack, True, False)
                End If
            End If

            blnSuccess = True
        End If

Exit_Function:
        'Free resources
        On Error Resume Next
        objHTMLElem = Nothing
        objMatchObject = Nothing

        If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 2, genmTraceLineColor.gintTraceLineColorBlack)

        Return blnSuccess

ErrHandler:
        Dim ErrLineNumber As Integer = Err.Number
        Dim ErrLineMessage As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), ErrLineNumber, ErrLineMessage, 0, genmTraceLineColor.gintTraceLineColorRed)
        ' Resume Next continues with the next statement, so a candidate that fails part way is
        ' traced and the loop carries on. blnSuccess can still end as True.
        Resume Next
    End Function

#End Region

End Class
