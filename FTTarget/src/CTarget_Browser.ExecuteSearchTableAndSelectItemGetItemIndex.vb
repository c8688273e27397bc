' Implements two steps of browser-driven script actions. Execute_Search_Table finds an HTML table
' through RetryGetTable and picks a starting cell, either the first cell or the one just after the
' highlighted cell. It then scans cells row by row with ElemCaptionMatchesString, passes the first
' match to MoveToCell, and writes the found or not-found Boolean into the database field or script
' variable the action names. Execute_SelectItem_GetItemIndex turns an action's item choice (first,
' last, next, previous or a specific item) into a zero-based option index for an HTML select
' element, or returns -1 after reporting through SetSLI. Both methods read their settings from the
' action's ExtProp, share the diagnostics tracer, and send every exit through an ExitProc label
' that writes the trace-exit line.
#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region

#Region " Imports "

Imports JalriRel.modMain
Imports JalriRel.modFunctions

Imports FTWin32.modAPI
Imports FTWin32.modFunctions

Imports mshtml

#End Region

Partial Public Class CTarget_Browser
	Implements IDisposable

#Region " Class Variables - Common "

#End Region


#Region " Locally Declared Objects "

#End Region


#Region " Class Methods "

    ''' <summary>
    ''' Returns True only when a matching cell is found and no destination check forces an early
    ''' exit. A missing action or table, a failed SetSLI or tab switch, a destination error or an
    ''' unexpected runtime error all return False. The table's highlighted cell (CurCellPos) is read
    ''' as the starting point for a Current search, and it is replaced by the match or cleared when
    ''' nothing matches.
    ''' </summary>
    Private Function Execute_Search_Table(ByVal objAction As FTScriptProject.CAction) As Boolean

        ' Any runtime error jumps to ErrorHandler, which records it and continues at ExitProc, so
        ' dtcMatch is still disposed and the return value is still assigned.
        On Error GoTo ErrorHandler

        Dim booSuccess As Boolean
        Dim lngRowIdx As Integer
        Dim lngColIdx As Integer
        Dim lngEndCol As Integer
        Dim objTable As FTScriptProject.CHTMLTable = Nothing
        Dim dtcMatch As JalriRel.CMatchObject = Nothing
        Dim objRow As IHTMLTableRow = Nothing
        Dim colRows As IHTMLElementCollection = Nothing
        Dim nodElem As IHTMLElement = Nothing
        Dim strResultDestination As String
        Dim strFieldName As String
        Dim strVariableName As String
        Dim lngErrNumber As Integer
        Dim strErrDescription As String

        ' False by default, so every GoTo ExitProc taken before the search finishes reports
        ' failure.
        booSuccess = False

        ' Assume that the search string is not found in the table
        Dim booItemFound As Boolean = False

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), , GalvoTra.genmTraceLineColor.Null)
            End If
        End If

        ' A missing action returns False without calling SetSLI and without creating dtcMatch.
        If objAction Is Nothing Then GoTo ExitProc


        ' Created before the table lookup and handed to RetryGetTable; ExitProc disposes it on
        ' every path that passes this point.
        dtcMatch = New JalriRel.CMatchObject()
        dtcMatch.Diagnostics = mobjDiagnostics


        ' When no table is resolved, SetSLI is called with no element and an empty message, and
        ' the method returns False.
        objTable = RetryGetTable(objAction, True, dtcMatch)
        If objTable Is Nothing Then

            SetSLI(Nothing, "")

            GoTo ExitProc
        Else

            ' A False from SetSLI for the table element also ends the action with False before any
            ' cell is examined.
            If Not SetSLI(CType(objTable.Table, IHTMLElement), "") Then GoTo ExitProc

        End If

        With objTable

            If objTable IsNot Nothing Then

                ' The tab holding the table element must be switched to successfully, or the
                ' action ends with False and nothing is searched.
                If Not Me.SwitchToTargetIEServerTab(CType(objTable.Table, IHTMLElement), False, IntPtr.Zero, Nothing) Then GoTo ExitProc


                ''-------------------------------------------------------------------------------
                Dim booIgnoreBegEndSpaces As Boolean
                Dim booIgnoreCase As Boolean
                Dim booPartialMatch As Boolean
                Dim booAllowWildCards As Boolean

                With objAction.ExtProp

                    ' The four match options are read once here and passed unchanged to
                    ' ElemCaptionMatchesString for every cell examined.
                    booIgnoreBegEndSpaces = CBool(.Value("IGNOREBEGENDSPACES"))
                    booIgnoreCase = CBool(.Value("IGNORECASE"))
                    booPartialMatch = CBool(.Value("PARTIALMATCH"))
                    booAllowWildCards = CBool(.Value("ALLOWWILDCARDS"))

                End With


                ''-------------------------------------------------------------------------------

                ' Get the search string
                Dim strSearchString As String = CStr(objAction.ExtProp.Value("SEARCHSTRING"))
                ' Tokens in the stored search string are expanded first; the expanded text is what
                ' is matched, traced and shown in the abort message.
                Dim strParsedSearchString As String = mobjEngine_Tokens.TranslateEntireString(strSearchString, False)

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Searching for String -> '" & strParsedSearchString & "'", , , False, GalvoTra.genmTraceLineColor.Null, True, False)
                    End If
                End If

                ' Row and cell indices used below are zero-based positions in this collection and
                ' in each row's cells collection.
                colRows = .Table.rows

                Dim lngStartRow As Integer
                Dim lngStartCol As Integer

                Dim eScope As GalvoTra.genmSearchScope

                If Not colRows Is Nothing Then


                    ' Set Start Row/Column for the search
                    Select Case DirectCast(objAction.ExtProp.Value("BEGINSAT"), GalvoTra.genmSearchBeginsAt)
                        ' Any BEGINSAT value other than First or Current leaves both start indices
                        ' at their Integer default of 0, so the scan begins at the first cell as
                        ' with First.
                        Case GalvoTra.genmSearchBeginsAt.First  ' "First"

                            lngStartRow = 0
                            lngStartCol = 0 ' Start search with first column in row

                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Search Begins at First Table Cell (Row 0, Col 0)", , , False, GalvoTra.genmTraceLineColor.Null, True, False)
                                End If
                            End If


                        Case GalvoTra.genmSearchBeginsAt.Current ' "Cell Highlighted"

                            ' Only the pair (-1, -1) counts as no highlighted cell; otherwise
                            ' CurCellPos.Row is used directly to index the rows collection.
                            If .CurCellPos.Row = -1 And .CurCellPos.Col = -1 Then ' - NO CELL SELECTED -

                                lngStartRow = 0
                                lngStartCol = 0

                                If mobjDiagnostics IsNot Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "There is NO Highlighted Cell in the Table. Search Begins at First Table Cell (Row 0, Col 0)", , , False, GalvoTra.genmTraceLineColor.Null, True, False)
                                    End If
                                End If


                            Else ' - CELL IS SELECTED -

                                ' Are we at the last column in the currently selected Cell Row?
                                If .CurCellPos.Col = CType(colRows.item(.CurCellPos.Row, System.Reflection.Missing.Value), IHTMLTableRow).cells.length - 1 Then

                                    ' Yes...
                                    ' Are we at the Last Row? 
                                    If .CurCellPos.Row = colRows.length - 1 Then
                                        ' Yes...We are at the end of the table!
                                        GoTo SearchDone
                                    Else


                                        ' We are not at the last row...
                                        lngStartRow = .CurCellPos.Row + 1
                                        ' The highlighted cell was the last in its row, so the
                                        ' scan moves to the start of the following row; if it was
                                        ' also the last row, the loop is skipped and the search
                                        ' reports not found.
                                        lngStartCol = 0
                                    End If

                                Else
                                    ' No...continue search with next column in current row
                                    lngStartRow = .CurCellPos.Row
                                    ' Example: highlighted cell at row 2, column 1 in a row of 4
                                    ' cells starts the scan at (2, 2); highlighted at (2, 3) it
                                    ' starts at (3, 0) instead.
                                    lngStartCol = .CurCellPos.Col + 1

                                End If

                                If mobjDiagnostics IsNot Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Search Begins just AFTER the currently Highlighted Cell. Start at (Row=" & lngStartRow & ", Col=" & lngStartCol & ").", , , False, GalvoTra.genmTraceLineColor.Null, True, False)
                                    End If
                                End If

                            End If

                    End Select


                    ' If the start row is past the last row, or the table has no rows, the loop
                    ' body never runs and booItemFound stays False.
                    For lngRowIdx = lngStartRow To colRows.length - 1
                        objRow = CType(colRows.item(lngRowIdx, System.Reflection.Missing.Value), IHTMLTableRow)
                        ' Loop through each column in the row
                        With objAction.ExtProp

                            ' SEARCHSCOPE is read again for every row. With CurrentColumn it
                            ' overwrites the start column chosen from BEGINSAT, so only the start
                            ' row carries over from that choice.
                            eScope = DirectCast(.Value("SEARCHSCOPE"), GalvoTra.genmSearchScope)

                            Select Case eScope ' Search Scope
                                Case GalvoTra.genmSearchScope.CurrentColumn ' Search in one column only

                                    ' Example: SPECIFICCOLUMN 2 makes the column loop run once per
                                    ' row, examining only cells(2).
                                    lngStartCol = CInt(.Value("SPECIFICCOLUMN")) ' Specific Column #
                                    lngEndCol = lngStartCol

                                    If mobjDiagnostics IsNot Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Search specific column (" & CStr(.Value("SPECIFICCOLUMN")) & ").", , , False, GalvoTra.genmTraceLineColor.Null, True, False)
                                        End If
                                    End If

                                    ' Rows with too few cells, such as a 2-cell row when column 2
                                    ' is requested, are skipped instead of raising an error on the
                                    ' cells lookup.
                                    If lngStartCol > objRow.cells.length - 1 Then

                                        If mobjDiagnostics IsNot Nothing Then
                                            If mobjDiagnostics.IsTraceOn Then
                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The specific column to search (" & CStr(.Value("SPECIFICCOLUMN")) & ") is OUT OF BOUNDS! SKIP the current Row (" & lngRowIdx & ").", , , False, GalvoTra.genmTraceLineColor.Null, True, False)
                                            End If
                                        End If

                                        GoTo NextRow

                                    End If


                                    ' Do not process cell if this is the current selected cell
                                    If DirectCast(objAction.ExtProp.Value("BEGINSAT"), GalvoTra.genmSearchBeginsAt) = GalvoTra.genmSearchBeginsAt.Current Then
                                        ' In a Current search limited to one column, the
                                        ' highlighted cell would otherwise be examined again and
                                        ' return the same match; skipping its row moves the search
                                        ' on to the next row.
                                        If lngRowIdx = objTable.CurCellPos.Row And lngStartCol = objTable.CurCellPos.Col Then GoTo NextRow
                                    End If

                                Case Else ' All Columns

                                    ' The end column comes from this row's own cell count, so rows
                                    ' of different lengths are each scanned to their last cell;
                                    ' the start is lngStartCol, which is nonzero only for the
                                    ' first row scanned.
                                    lngEndCol = objRow.cells.length - 1

                                    If mobjDiagnostics IsNot Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Search ALL Columns. There are " & objRow.cells.length & " Columns in the Table.", , , False, GalvoTra.genmTraceLineColor.Null, True, False)
                                        End If
                                    End If

                            End Select
                        End With


                        ' When the start column exceeds this row's last index, for example a start
                        ' of 3 in a 2-cell row, the loop body does not run and the row is passed
                        ' over.
                        For lngColIdx = lngStartCol To lngEndCol


                            nodElem = CType(objRow.cells.item(lngColIdx, System.Reflection.Missing.Value), IHTMLElement)
                            ' Scanning is row-major, left to right and then top to bottom, and the
                            ' first cell whose caption satisfies the match options ends the
                            ' search.
                            If mobjTargetBrowserHelper.ElemCaptionMatchesString(nodElem, True, strParsedSearchString, booIgnoreBegEndSpaces, booIgnoreCase, booPartialMatch, booAllowWildCards) Then

                                If mobjDiagnostics IsNot Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found MATCHING Table Cell Item -> Row,Col => " & lngRowIdx & ", " & lngColIdx, , , False, GalvoTra.genmTraceLineColor.Null, True, False)
                                    End If
                                End If

                                booItemFound = True
                                ' MoveToCell receives the zero-based row and column of the match,
                                ' which becomes the table's highlighted cell.
                                objTable.MoveToCell(lngRowIdx, lngColIdx)

                                ' Found item. Exit Loop
                                GoTo SearchDone

                            End If
                        Next lngColIdx

' Reached by falling out of the column loop or by GoTo from the two skip checks. Resetting
' lngStartCol makes every row after the first begin at column 0 in all-columns scope.
NextRow:
                        lngStartCol = 0
                    Next lngRowIdx


                End If

' Reached on a match, from the end-of-table case of a Current search, or after the row loop
' finishes; booItemFound alone tells these apart.
SearchDone:
                ' Is Search value found in the Table?
                If Not booItemFound Then

                    ' String Not Found: Clear out any previously highlighted Cell
                    objTable.ClearCurCell()

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "FAILED to find the Target String ('" & strParsedSearchString & "') in the Browser Table. CLEAR currently Highlighted Cell in Table.", , , False, GalvoTra.genmTraceLineColor.Null, True, False)
                        End If
                    End If
                End If



                '----------
                ' Copy the Search Results to the new Target value
                strResultDestination = CStr(objAction.ExtProp.Value("RESULTDESTINATION"))
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Store the search results ('" & booItemFound & "') in strDestination => '" & strResultDestination & "'", , , False, GalvoTra.genmTraceLineColor.Null, True, False)
                    End If
                End If

                ' With no destination nothing is stored; a failed search aborts the project, while
                ' a successful one just returns True.
                If strResultDestination = "" Then

                    ' Only abort the project if the search result was not successful.
                    If Not booItemFound Then
                        AbortProject("No table cells were found matching the search text, '" & strParsedSearchString & "'.", "Search Action", MsgBoxStyle.Exclamation)
                    End If

                Else
                    ' Validate the Destination field/var exists, set the value here
                    Select Case mobjEngine_Tokens.GetTokenType(strResultDestination)
                        Case GalvoTra.genmTokenType.Field ' "FIELD"
                            ' Mid from position 3 with length Len-3 drops the first two characters
                            ' and the last one. For example, an 8-character destination yields
                            ' characters 3 through 7.
                            strFieldName = Mid(strResultDestination, 3, Len(strResultDestination) - 3)

                            ' Writing to a field needs a current database record. A missing record
                            ' or field is recorded as an action error, HandleErrorCondition is
                            ' called, and the method returns False even when a cell matched.
                            If mobjEngine_Database.RecIsNothing Then
                                mobjRunSettings.Error_Action.SetError(GalvoTra.genmActionErrorType.NoCurrentActionDBRec, System.Reflection.MethodBase.GetCurrentMethod(), "")
                                HandleErrorCondition("")
                                GoTo ExitProc
                            End If

                            If Not mobjEngine_Database.FieldExists(strFieldName) Then
                                mobjRunSettings.Error_Action.SetError(GalvoTra.genmActionErrorType.FieldNotExist, System.Reflection.MethodBase.GetCurrentMethod(), strFieldName)
                                HandleErrorCondition("")
                                GoTo ExitProc
                            End If

                            ' The stored value is the Boolean found flag, not the cell's text or
                            ' position.
                            If Not mobjEngine_Database.SetFieldVal(strFieldName, booItemFound, True) Then

                                AbortProject("FAILED to copy the Search Result to the Database Field, '" & strFieldName & "'.", "Search Action", MsgBoxStyle.Exclamation)
                            End If


                        Case GalvoTra.genmTokenType.Variable ' "VARIABLE"

                            ' Uses the same trimming as the field case: the first two characters
                            ' and the last one are dropped.
                            strVariableName = Mid(strResultDestination, 3, Len(strResultDestination) - 3)


                            ' An unknown variable is recorded as an action error and returns
                            ' False, like a missing field.
                            If Not mobjVariables.VariableExists(strVariableName) Then
                                mobjRunSettings.Error_Action.SetError(GalvoTra.genmActionErrorType.VariableNotExist, System.Reflection.MethodBase.GetCurrentMethod(), strVariableName)
                                HandleErrorCondition("")
                                GoTo ExitProc
                            End If

                            ' The variable receives the Boolean found flag.
                            mobjVariables.SetVariableValue(strVariableName, booItemFound, True)


                        Case Else ' UNKNOWN Destination

                            ' Destination text that is neither a field nor a variable token aborts
                            ' the project, yet the return value still follows booItemFound.
                            AbortProject("The 'Destination' for the Search Results is INVALID.", "Search Action", MsgBoxStyle.Exclamation)

                    End Select


                End If

            End If

            ' Reached only when no destination check exited early, so the return value equals the
            ' found flag.
            booSuccess = booItemFound

        End With

ExitProc:
        ' Cleanup runs for normal, early and error exits alike; Resume Next keeps a failure in
        ' Dispose or tracing from stopping it.
        On Error Resume Next

        ' dtcMatch is released here on every path where it was created.
        If dtcMatch IsNot Nothing Then
            dtcMatch.Dispose()
            dtcMatch = Nothing
        End If

        nodElem = Nothing
        objRow = Nothing
        colRows = Nothing
        objTable = Nothing

        ' The return value is assigned here because every path, including the error path, ends at
        ' ExitProc.
        Execute_Search_Table = booSuccess

        If mobjDiagnostics Is Nothing Then
            Exit Function
        Else
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), , GalvoTra.genmTraceLineColor.Null)
            End If
        End If


        Exit Function


ErrorHandler:

        ' Err's number and description are captured before the tracing calls so they can still be
        ' reported afterwards.
        lngErrNumber = Err.Number
        strErrDescription = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & lngErrNumber & ": '" & strErrDescription, , , False, GalvoTra.genmTraceLineColor.Null, True, False)
            End If
        End If

        If mobjRunSettings IsNot Nothing Then
            ' The unexpected error is recorded on the run settings; the function then returns
            ' False through ExitProc.
            mobjRunSettings.Error_Action.SetUnexpectedError(lngErrNumber, strErrDescription, System.Reflection.MethodBase.GetCurrentMethod())
        End If

        GoTo ExitProc

    End Function

#End Region

    ''' <summary>
    ''' Returns the zero-based option index the action asks for, or -1 when no valid index exists;
    ''' it does not change the selection itself. Next and Previous are worked out from the element's
    ''' current selectedIndex.
    ''' </summary>
    Private Function Execute_SelectItem_GetItemIndex(ByRef objAction As FTScriptProject.CAction, objSelectElem As IHTMLSelectElement) As Integer


        On Error GoTo ErrorHandler

        ' -1 is the result for every early exit, including the null-argument and error paths.
        Execute_SelectItem_GetItemIndex = -1


        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 3, GalvoTra.genmTraceLineColor.Null)
            End If
        End If

        ' A missing action or select element returns -1 without a SetSLI message.
        If objAction Is Nothing Or objSelectElem Is Nothing Then Exit Function

        Dim lngIndex As Integer

        ' A list with no options sets a message and returns -1.
        If objSelectElem.length > 0 Then

            Select Case CType(objAction.ExtProp.Value("TYPE"), GalvoTra.genmSelectItem)

                Case GalvoTra.genmSelectItem.First
                    lngIndex = 0

                Case GalvoTra.genmSelectItem.Last
                    lngIndex = objSelectElem.length - 1

                Case GalvoTra.genmSelectItem.Next

                    ' Example: with 5 options and index 4 selected, Next reports the message and
                    ' returns -1. With no option selected (selectedIndex -1), Next yields index 0.
                    If objSelectElem.selectedIndex = objSelectElem.length - 1 Then
                        SetSLI(Nothing, "Unable to select the next item because the last item is currently selected.")
                        GoTo ExitProc
                    End If

                    lngIndex = objSelectElem.selectedIndex + 1

                Case GalvoTra.genmSelectItem.Previous

                    ' With no option selected (selectedIndex -1) this check does not fire; the
                    ' computed -2 is then rejected by the final range check.
                    If objSelectElem.selectedIndex = 0 Then
                        SetSLI(Nothing, "Unable to select the previous item because the first item is currently selected.")
                        GoTo ExitProc
                    End If

                    lngIndex = objSelectElem.selectedIndex - 1

                Case GalvoTra.genmSelectItem.SpecificItem

                    ' Find select element and option object referred to by Action.
                    With objAction.ExtProp

                        ' SelectElem_FindItem receives the action's SPECIFICITEM and
                        ' SPECIFICITEMVALUE along with fixed flag arguments; its result is
                        ' range-checked before use.
                        lngIndex = SelectElem_FindItem(objSelectElem,
                                CStr(.Value("SPECIFICITEM")),
                                True, False, False, False, True, CStr(.Value("SPECIFICITEMVALUE")), False)

                    End With

                    ' Any found index outside 0 to length-1 sets a message and returns -1.
                    If lngIndex < 0 Or lngIndex >= objSelectElem.length Then
                        SetSLI(Nothing, "Unable to select the target item.")
                        GoTo ExitProc
                    End If

                Case Else
                    ' Invalid

            End Select
        Else
            SetSLI(Nothing, "Unable to select the item because there are no items available to select.")
            GoTo ExitProc
        End If

        ' SelectItem Index Determined
        If lngIndex >= 0 And lngIndex < objSelectElem.length Then
            ' The final range check covers every case. For example, Previous with nothing selected
            ' yields -2 and falls to the message branch below.
            Execute_SelectItem_GetItemIndex = lngIndex
        Else
            ' The result stays -1 after this message.
            SetSLI(Nothing, "Unable to select the target item.")
        End If


ExitProc:

        ' Errors while tracing the exit are ignored, so the index already assigned is still
        ' returned.
        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Function
        Else
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.Null)
            End If
        End If

        Exit Function


ErrorHandler:

        With Err()

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), .Number, .Description, , GalvoTra.genmTraceLineColor.Red)
                End If
            End If

            ' After tracing, execution resumes at ExitProc, so the result stays -1 unless a valid
            ' index was already assigned.
            Resume ExitProc

        End With


    End Function

End Class
