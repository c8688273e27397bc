' Keeps the form's current search result in step with where the user stands in the view being
' searched, and reports the program's version as text. GetCurrentSelectedItem reads the kind of
' item being searched from mvenmItemsToSearch and brings the matching center view forward. It then
' reads a position from that view and walks the results in mobjCurrentSearchResults in pairs,
' storing the one that brackets that position in mobjCurrentSearchResult. The position is an
' action line, a data record pointer, an email account's Letter, or a grid row. Both methods send
' runtime errors to a local handler that traces them, passes them to MyPrintErr and resumes at the
' next statement, so neither raises an error to its caller.
Imports FOXEnum
Imports FOXControls
Imports FOXDiag
Imports FOXCore
Imports FOXTechEmail

Partial Public Class frmMain
    Inherits Form

#Region "Search Functionality"

    '/// This sub selects the search result that matches the current position
    '/// of the view that is being searched
    Private Sub GetCurrentSelectedItem(ByVal venmSearchOption As FOXEnum.genmSearchOptions)

        ' objObject holds the result being examined and objSearchResultTemp the result after it;
        ' each pass of the scan loops treats the two as the lower and upper bound of a range of
        ' positions.
        Dim objObject As CSearchResult = Nothing
        Dim objSearchResultTemp As CSearchResult = Nothing

        ' Any runtime error jumps to ErrorHandler, which ends with Resume Next, so the method goes
        ' on at the statement after the one that failed instead of returning to the caller.
        On Error GoTo ErrorHandler

        ' mobjDiag may be Nothing, so it is tested before IsTraceOn; this entry trace is paired
        ' with AddTraceExit on the normal exit path near the end.
        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.TRACE)
            End If
        End If

        ' Each case reads the current position in its own way and turns every result into a
        ' comparable position: ActionLineNo for tasks and data table fields, the account Letter
        ' for emails, and a grid row for functions and object-like items.
        Select Case mvenmItemsToSearch

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Search For Tasks or long Actions descriptions
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Case FOXEnum.genmItemsToSearch.gintTASKS, FOXEnum.genmItemsToSearch.gintCURRENT_TASK

                ' For tasks the position is the editor's active action, compared with each
                ' result's ActionLineNo.
                Dim intLine As Integer

                intLine = 0

                ' Any earlier value is overwritten here; intLine holds whatever ActiveAction
                ' returns.
                intLine = ucTaskEditor1.ActiveAction

                ' No result is chosen yet. FIND_NEXT and START_SEARCHING pick the result whose
                ' line is at or before the position while the next result is after it. FIND_PREV
                ' picks the following result when the position is after this result and at or
                ' before the next one.
                If mobjCurrentSearchResult Is Nothing Then
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' Save Result
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    For intIndex As Integer = 1 To mobjCurrentSearchResults.Count

                        ' The collection is read with 1-based indexes, from 1 to Count; with Count
                        ' 0 neither loop runs and the stored result is left as it was.
                        objObject = mobjCurrentSearchResults.Item(intIndex)

                        ' Only results that have a successor are tested as a range here; the last
                        ' result has no upper bound and is handled by the Else part below.
                        If intIndex < mobjCurrentSearchResults.Count Then
                            objSearchResultTemp = mobjCurrentSearchResults.Item(intIndex + 1)
                            If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_NEXT) OrElse (venmSearchOption = genmSearchOptions.gintSTART_SEARCHING) Then
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line found between this result and the one after
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                If (intLine >= objObject.ActionLineNo) AndAlso
                                   (intLine < objSearchResultTemp.ActionLineNo) Then
                                    ' Exit For keeps the first matching pair. A position before
                                    ' the first result or at or after the last one matches no
                                    ' pair, so FIND_NEXT then leaves the selection Nothing.
                                    mobjCurrentSearchResult = objObject
                                    Exit For
                                End If
                            ElseIf (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) Then
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line has been found on this result
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                If (intLine > objObject.ActionLineNo) AndAlso
                                   (intLine <= objSearchResultTemp.ActionLineNo) Then
                                    mobjCurrentSearchResult = objSearchResultTemp
                                End If
                            End If
                        Else
                            ' The last result is picked only by FIND_PREV and only when the
                            ' position lies exactly on its line; in every other case this step
                            ' leaves the selection unchanged.
                            If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) Then
                                If objObject.ActionLineNo = intLine Then
                                    mobjCurrentSearchResult = objObject
                                End If
                            End If
                        End If
                    Next
                Else
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' The Search result is not changed yet
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' Check if the Active Action is the selected
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    If (mobjCurrentSearchResult.ActionLineNo = intLine) Then Exit Select

                    ' This point is reached only when a result is already stored but does not lie
                    ' on the active line, because an exact match leaves it in place through Exit
                    ' Select. The same range rules are applied again, except that FIND_PREV here
                    ' also stops at its first match.
                    For intIndex As Integer = 1 To mobjCurrentSearchResults.Count

                        objObject = mobjCurrentSearchResults.Item(intIndex)

                        If intIndex < mobjCurrentSearchResults.Count Then
                            objSearchResultTemp = mobjCurrentSearchResults.Item(intIndex + 1)

                            If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_NEXT OrElse venmSearchOption = FOXEnum.genmSearchOptions.gintSTART_SEARCHING) Then
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line found between this result and the one after
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                If (intLine >= objObject.ActionLineNo) AndAlso
                                   (intLine < objSearchResultTemp.ActionLineNo) Then
                                    ' The newly bracketing result replaces the stored one, and the
                                    ' scan ends.
                                    mobjCurrentSearchResult = objObject
                                    Exit For
                                End If

                            ElseIf (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) Then
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line has been found on this result
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                If (intLine > objObject.ActionLineNo) AndAlso
                                   (intLine <= objSearchResultTemp.ActionLineNo) Then
                                    ' FIND_PREV moves to the upper bound of the matching range and
                                    ' stops there, so at most one replacement happens in this
                                    ' branch.
                                    mobjCurrentSearchResult = objSearchResultTemp
                                    Exit For
                                End If
                            End If
                        Else
                            ' At the last result the old selection is kept unless FIND_PREV lands
                            ' exactly on its line; unlike the email and grid branches below, this
                            ' branch never clears it.
                            If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) Then
                                If objObject.ActionLineNo = intLine Then
                                    mobjCurrentSearchResult = objObject
                                End If
                            End If
                        End If
                    Next
                End If

                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' Search For Data Table Fields
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Case FOXEnum.genmItemsToSearch.gintDATA_TABLE_FIELDS

                ' The data table view is brought forward before its record pointer is read.
                SwitchViewCenterView(genmViewCenterView.DataTable)

                ' The position is the data engine's current record pointer, compared with each
                ' result's ActionLineNo under the same rules as the task branch.
                Dim intLine As Integer
                '//Get current position of the Data Table Window
                intLine = mobjSession.DataEng.CurRecPtr

                ' First-time selection: FIND_NEXT and START_SEARCHING keep the lower bound of the
                ' range that holds the record pointer, and FIND_PREV takes the upper bound.
                If mobjCurrentSearchResult Is Nothing Then
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' Save Result
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    For intIndex As Integer = 1 To mobjCurrentSearchResults.Count

                        objObject = mobjCurrentSearchResults.Item(intIndex)

                        If intIndex < mobjCurrentSearchResults.Count Then
                            objSearchResultTemp = mobjCurrentSearchResults.Item(intIndex + 1)
                            If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_NEXT) OrElse (venmSearchOption = genmSearchOptions.gintSTART_SEARCHING) Then
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line found between this result and the one after
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                If (intLine >= objObject.ActionLineNo) AndAlso
                                   (intLine < objSearchResultTemp.ActionLineNo) Then
                                    ' With results on records 2 and 5 and the pointer on 4,
                                    ' FIND_NEXT chooses the result on record 2 here.
                                    mobjCurrentSearchResult = objObject
                                    Exit For
                                End If
                            ElseIf (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) Then
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line has been found on this result
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                If (intLine > objObject.ActionLineNo) AndAlso
                                   (intLine <= objSearchResultTemp.ActionLineNo) Then
                                    ' For the same records and pointer, FIND_PREV chooses the
                                    ' result on record 5. The loop does not stop here, so a later
                                    ' matching pair would replace it.
                                    mobjCurrentSearchResult = objSearchResultTemp
                                End If
                            End If
                        Else
                            If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) Then
                                If objObject.ActionLineNo = intLine Then
                                    ' The last result is selected only by FIND_PREV with the
                                    ' pointer exactly on its record.
                                    mobjCurrentSearchResult = objObject
                                End If
                            End If
                        End If
                    Next
                Else
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' The Search result is not changed yet
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' Check if the Active Action is the selected
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    If (mobjCurrentSearchResult.ActionLineNo = intLine) Then Exit Select

                    ' A result is already stored but is not on the current record, so the range
                    ' scan runs again; here both directions stop at their first match.
                    For intIndex As Integer = 1 To mobjCurrentSearchResults.Count

                        objObject = mobjCurrentSearchResults.Item(intIndex)

                        If intIndex < mobjCurrentSearchResults.Count Then
                            objSearchResultTemp = mobjCurrentSearchResults.Item(intIndex + 1)

                            If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_NEXT OrElse venmSearchOption = FOXEnum.genmSearchOptions.gintSTART_SEARCHING) Then
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line found between this result and the one after
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                If (intLine >= objObject.ActionLineNo) AndAlso
                                   (intLine < objSearchResultTemp.ActionLineNo) Then
                                    mobjCurrentSearchResult = objObject
                                    Exit For
                                End If

                            ElseIf (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) Then
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line has been found on this result
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                If (intLine > objObject.ActionLineNo) AndAlso
                                   (intLine <= objSearchResultTemp.ActionLineNo) Then
                                    ' Both bounds are inclusive on the upper side only, so a
                                    ' pointer on record 5 with a range of 2 to 5 selects the
                                    ' result on 5.
                                    mobjCurrentSearchResult = objSearchResultTemp
                                    Exit For
                                End If
                            End If
                        Else
                            If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) Then
                                If objObject.ActionLineNo = intLine Then
                                    ' If no range matched, the earlier selection survives unless
                                    ' this last-result equality test replaces it.
                                    mobjCurrentSearchResult = objObject
                                End If
                            End If
                        End If
                    Next
                End If

                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' Search For Emails
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Case FOXEnum.genmItemsToSearch.gintEMAIL

                ' For emails the position is an account rather than a number; results are ordered
                ' by comparing account Letters.
                Dim objEmailAccount As CEmailAccount

                ' This inner Select has one case, which the outer case guarantees, so the Emails
                ' view is always shown before the panel is read.
                Select Case mvenmItemsToSearch
                    Case FOXEnum.genmItemsToSearch.gintEMAIL
                        SwitchViewCenterView(genmViewCenterView.Emails)

                End Select

                objEmailAccount = Nothing

                With ucItemsView1.EmailPanel
                    ' The account shown in the email panel is the position; every result is
                    ' compared with it through the account looked up by that result's ItemGUID.
                    objEmailAccount = .EmailAccountToDisplay
                End With

                ' First-time selection for emails follows the same range rules as above, with
                ' CompareTo results in place of numeric comparisons.
                If mobjCurrentSearchResult Is Nothing Then
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' Save Result
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    For intIndex As Integer = 1 To mobjCurrentSearchResults.Count

                        objObject = mobjCurrentSearchResults.Item(intIndex)

                        If intIndex < mobjCurrentSearchResults.Count Then
                            objSearchResultTemp = mobjCurrentSearchResults.Item(intIndex + 1)

                            If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_NEXT) OrElse (venmSearchOption = genmSearchOptions.gintSTART_SEARCHING) Then
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line found between this result and the one after
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                With mobjSession.Project.EmailAccounts
                                    ' Each bound's account is fetched with ItemByStrKey using the
                                    ' result's ItemGUID. Example, if Letters compare
                                    ' alphabetically: results for accounts B, D and F with E
                                    ' displayed fail the pair (B, D) and match (D, F), so the
                                    ' result for D is chosen.
                                    If ((objEmailAccount.Letter.CompareTo(.ItemByStrKey(objObject.ItemGUID).Letter) >= 0) AndAlso
                                        (objEmailAccount.Letter.CompareTo(.ItemByStrKey(objSearchResultTemp.ItemGUID).Letter) < 0)) Then
                                        mobjCurrentSearchResult = objObject
                                        Exit For
                                    End If
                                End With

                            ElseIf (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) Then
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line has been found on this result
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                With mobjSession.Project.EmailAccounts

                                    ' Under FIND_PREV the displayed Letter must be after the lower
                                    ' account and at or before the upper one; with E displayed and
                                    ' results for D and F, the result for F is chosen, and the
                                    ' loop continues without stopping.
                                    If ((objEmailAccount.Letter.CompareTo(.ItemByStrKey(objObject.ItemGUID).Letter) > 0) AndAlso
                                        (objEmailAccount.Letter.CompareTo(.ItemByStrKey(objSearchResultTemp.ItemGUID).Letter) <= 0)) Then
                                        mobjCurrentSearchResult = objSearchResultTemp
                                    End If
                                End With
                            End If
                        Else
                            With mobjSession.Project.EmailAccounts
                                If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) Then
                                    ' The last result is chosen only for FIND_PREV and only when
                                    ' its account equals the displayed account, which compares the
                                    ' account objects themselves rather than their Letters.
                                    If .ItemByStrKey(objObject.ItemGUID).Equals(objEmailAccount) Then
                                        mobjCurrentSearchResult = objObject
                                    End If
                                End If
                            End With
                        End If
                    Next
                Else
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' Search Result has a value but might not be the selected one
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    With mobjSession.Project.EmailAccounts
                        ' If the stored result already belongs to the displayed account, the
                        ' selection is kept and the rest of this case is skipped.
                        If .ItemByStrKey(mobjCurrentSearchResult.ItemGUID).Equals(objEmailAccount) Then Exit Select

                        ' The scan is rerun because the displayed account no longer matches the
                        ' stored result; both directions stop at their first matching pair.
                        For intIndex As Integer = 1 To mobjCurrentSearchResults.Count

                            objObject = mobjCurrentSearchResults.Item(intIndex)

                            If intIndex < mobjCurrentSearchResults.Count Then
                                objSearchResultTemp = mobjCurrentSearchResults.Item(intIndex + 1)

                                If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_NEXT OrElse venmSearchOption = FOXEnum.genmSearchOptions.gintSTART_SEARCHING) Then
                                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                    ' Action Line found between this result and the one after
                                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                    If ((objEmailAccount.Letter.CompareTo(.ItemByStrKey(objObject.ItemGUID).Letter) >= 0) AndAlso
                                        (objEmailAccount.Letter.CompareTo(.ItemByStrKey(objSearchResultTemp.ItemGUID).Letter) < 0)) Then
                                        ' Lower bound chosen for FIND_NEXT or START_SEARCHING.
                                        mobjCurrentSearchResult = objObject
                                        Exit For
                                    End If

                                ElseIf (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) Then
                                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                    ' Action Line has been found on this result
                                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                    If ((objEmailAccount.Letter.CompareTo(.ItemByStrKey(objObject.ItemGUID).Letter) > 0) AndAlso
                                        (objEmailAccount.Letter.CompareTo(.ItemByStrKey(objSearchResultTemp.ItemGUID).Letter) <= 0)) Then
                                        ' Upper bound chosen for FIND_PREV.
                                        mobjCurrentSearchResult = objSearchResultTemp
                                        Exit For
                                    End If
                                End If
                            Else
                                ' Reaching the last result means no earlier pair matched. The
                                ' selection is then set to that last result only for a FIND_PREV
                                ' exact account match, and is cleared otherwise, so a later call
                                ' starts again through the first-time branch.
                                If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) AndAlso .ItemByStrKey(objObject.ItemGUID).Equals(objEmailAccount) Then
                                    mobjCurrentSearchResult = objObject
                                Else
                                    mobjCurrentSearchResult = Nothing
                                End If
                            End If
                        Next
                    End With
                End If

                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' Search For Functions
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Case FOXEnum.genmItemsToSearch.gintNUNIT_FUNCTIONS,
                 FOXEnum.genmItemsToSearch.gintFUNCTIONS_FOR_EMAILS,
                 FOXEnum.genmItemsToSearch.gintPS_LIBRARY_FUNCTIONS,
                 FOXEnum.genmItemsToSearch.gintUSER_FUNCTIONS

                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' Select the proper sheet and the proper
                ' Function nNdx
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Dim intLine As Integer

                ' Each of the four function kinds brings its own sheet forward, so that the grid
                ' read below is the one holding those functions.
                Select Case mvenmItemsToSearch
                    Case FOXEnum.genmItemsToSearch.gintFUNCTIONS_FOR_EMAILS
                        SwitchViewCenterView(genmViewCenterView.gintFUNCTIONS_FOR_EMAIL)

                    Case FOXEnum.genmItemsToSearch.gintUSER_FUNCTIONS
                        SwitchViewCenterView(genmViewCenterView.gintUSER_FUNCTIONS)

                    Case FOXEnum.genmItemsToSearch.gintPS_LIBRARY_FUNCTIONS
                        SwitchViewCenterView(genmViewCenterView.gintPS_TASK_LIBRARY_FUNCTIONS)

                    Case FOXEnum.genmItemsToSearch.gintNUNIT_FUNCTIONS
                        SwitchViewCenterView(genmViewCenterView.gintNUNIT_FUNCTIONS)

                End Select

                intLine = 0

                ' The position is the grid's active row. Each result's position is the row whose
                ' column 1 text matches its ItemGUID, as found by GetRowIndexByCellText.
                intLine = ucItemsView1.Grid.ActiveRow

                ' First-time selection works on row numbers; two row lookups are made for every
                ' pair tested.
                If mobjCurrentSearchResult Is Nothing Then
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' Save Result
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    For intIndex As Integer = 1 To mobjCurrentSearchResults.Count

                        objObject = mobjCurrentSearchResults.Item(intIndex)

                        If intIndex < mobjCurrentSearchResults.Count Then
                            objSearchResultTemp = mobjCurrentSearchResults.Item(intIndex + 1)

                            ' Example with result rows 4 and 9 and the active row 6: FIND_NEXT or
                            ' START_SEARCHING picks the result on row 4, and FIND_PREV picks the
                            ' one on row 9.
                            If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_NEXT) OrElse (venmSearchOption = genmSearchOptions.gintSTART_SEARCHING) Then
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line found between this result and the one after
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                If (intLine >= ucItemsView1.Grid.GetRowIndexByCellText(objObject.ItemGUID, 1)) AndAlso
                                   (intLine < ucItemsView1.Grid.GetRowIndexByCellText(objSearchResultTemp.ItemGUID, 1)) Then

                                    mobjCurrentSearchResult = objObject
                                    Exit For
                                End If

                            ElseIf (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) Then
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line has been found on this result
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                If (intLine > ucItemsView1.Grid.GetRowIndexByCellText(objObject.ItemGUID, 1)) AndAlso
                                   (intLine <= ucItemsView1.Grid.GetRowIndexByCellText(objSearchResultTemp.ItemGUID, 1)) Then
                                    ' Without an Exit For, a later pair whose rows also bracket
                                    ' the active row would replace this choice.
                                    mobjCurrentSearchResult = objSearchResultTemp
                                End If
                            End If
                        Else
                            If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) Then
                                ' The last result is chosen only by FIND_PREV when its row is
                                ' exactly the active row.
                                If (ucItemsView1.Grid.GetRowIndexByCellText(objObject.ItemGUID, 1) = intLine) Then
                                    mobjCurrentSearchResult = objObject
                                End If
                            End If
                        End If
                    Next
                Else
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' The Search result is not changed yet
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    If (ucItemsView1.Grid.GetRowIndexByCellText(mobjCurrentSearchResult.ItemGUID, 1) = intLine) Then Exit Select

                    ' A result is already stored but its row is not the active row, so the pairs
                    ' are scanned again and both directions stop at their first match.
                    For intIndex As Integer = 1 To mobjCurrentSearchResults.Count

                        objObject = mobjCurrentSearchResults.Item(intIndex)

                        If intIndex < mobjCurrentSearchResults.Count Then
                            objSearchResultTemp = mobjCurrentSearchResults.Item(intIndex + 1)

                            If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_NEXT OrElse venmSearchOption = FOXEnum.genmSearchOptions.gintSTART_SEARCHING) Then
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line found between this result and the one after
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                If (intLine >= ucItemsView1.Grid.GetRowIndexByCellText(objObject.ItemGUID, 1)) AndAlso
                                   (intLine < ucItemsView1.Grid.GetRowIndexByCellText(objSearchResultTemp.ItemGUID, 1)) Then

                                    mobjCurrentSearchResult = objObject
                                    Exit For
                                End If

                            ElseIf (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) Then
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line has been found on this result
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                If (intLine > ucItemsView1.Grid.GetRowIndexByCellText(objObject.ItemGUID, 1)) AndAlso
                                   (intLine <= ucItemsView1.Grid.GetRowIndexByCellText(objSearchResultTemp.ItemGUID, 1)) Then
                                    mobjCurrentSearchResult = objSearchResultTemp
                                    Exit For
                                End If
                            End If
                        Else
                            ' At the last result, a FIND_PREV exact row match selects it; any
                            ' other outcome clears the selection, including FIND_NEXT with the
                            ' active row at or past the last result.
                            If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) AndAlso (ucItemsView1.Grid.GetRowIndexByCellText(objObject.ItemGUID, 1) = intLine) Then
                                mobjCurrentSearchResult = objObject
                            Else
                                mobjCurrentSearchResult = Nothing
                            End If
                        End If
                    Next
                End If
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' Search For Objects Window Pages
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Case FOXEnum.genmItemsToSearch.gintOBJECTS_WINDOW_PAGES,
                 FOXEnum.genmItemsToSearch.gintUNITS,
                 FOXEnum.genmItemsToSearch.gintSAP_CONNECTIONS,
                 FOXEnum.genmItemsToSearch.Objects,
                 FOXEnum.genmItemsToSearch.gintVARIABLES

                ' Object-like kinds share one grid-based search. Unlike the function branch, each
                ' result is located by its ItemName in column 1 rather than by its GUID.
                Dim intLine As Integer

                ' Brings forward the view for the kind being searched so that ucItemsView1.Grid
                ' shows those items before its active row is read.
                Select Case mvenmItemsToSearch

                    Case FOXEnum.genmItemsToSearch.gintUNITS
                        SwitchViewCenterView(FOXEnum.genmViewCenterView.Units)

                    Case FOXEnum.genmItemsToSearch.gintOBJECTS_WINDOW_PAGES
                        SwitchViewCenterView(FOXEnum.genmViewCenterView.Objects)

                    Case FOXEnum.genmItemsToSearch.gintSAP_CONNECTIONS
                        SwitchViewCenterView(FOXEnum.genmViewCenterView.SAPConnections)

                    Case FOXEnum.genmItemsToSearch.Objects
                        SwitchViewCenterView(FOXEnum.genmViewCenterView.ObjectsTree)

                    Case FOXEnum.genmItemsToSearch.gintVARIABLES
                        SwitchViewCenterView(FOXEnum.genmViewCenterView.Variables)

                    Case FOXEnum.genmItemsToSearch.gintTASKS

                    Case FOXEnum.genmItemsToSearch.gintDATA_TABLE_FIELDS

                End Select

                intLine = 0

                ' Active grid row used as the position for every comparison in this case.
                intLine = ucItemsView1.Grid.ActiveRow

                ' First-time selection: the same range rules apply, with each result's row looked
                ' up by name.
                If mobjCurrentSearchResult Is Nothing Then
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' Save Result
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    For intIndex As Integer = 1 To mobjCurrentSearchResults.Count

                        objObject = mobjCurrentSearchResults.Item(intIndex)

                        If intIndex < mobjCurrentSearchResults.Count Then
                            objSearchResultTemp = mobjCurrentSearchResults.Item(intIndex + 1)

                            If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_NEXT) OrElse (venmSearchOption = genmSearchOptions.gintSTART_SEARCHING) Then
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line found between this result and the one after
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                If (intLine >= ucItemsView1.Grid.GetRowIndexByCellText(objObject.ItemName, 1)) AndAlso
                                   (intLine < ucItemsView1.Grid.GetRowIndexByCellText(objSearchResultTemp.ItemName, 1)) Then

                                    ' Lower bound of the range holding the active row; the scan
                                    ' stops here.
                                    mobjCurrentSearchResult = objObject
                                    Exit For
                                End If

                            ElseIf (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) Then
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line has been found on this result
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                If (intLine > ucItemsView1.Grid.GetRowIndexByCellText(objObject.ItemName, 1)) AndAlso
                                   (intLine <= ucItemsView1.Grid.GetRowIndexByCellText(objSearchResultTemp.ItemName, 1)) Then
                                    ' Upper bound for FIND_PREV; the scan is not stopped, so a
                                    ' later matching pair can overwrite it.
                                    mobjCurrentSearchResult = objSearchResultTemp
                                End If
                            End If
                        Else
                            ' The last result is chosen only when FIND_PREV finds its named row
                            ' exactly on the active row; otherwise the selection stays Nothing.
                            If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) AndAlso (ucItemsView1.Grid.GetRowIndexByCellText(objObject.ItemName, 1) = intLine) Then
                                mobjCurrentSearchResult = objObject
                            End If
                        End If
                    Next
                Else
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' The Search result is not changed yet
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    If (ucItemsView1.Grid.GetRowIndexByCellText(mobjCurrentSearchResult.ItemName, 1) = intLine) Then Exit Select

                    ' The stored result's named row differs from the active row, so the pairs are
                    ' scanned again and the first match in either direction wins.
                    For intIndex As Integer = 1 To mobjCurrentSearchResults.Count

                        objObject = mobjCurrentSearchResults.Item(intIndex)

                        If intIndex < mobjCurrentSearchResults.Count Then
                            objSearchResultTemp = mobjCurrentSearchResults.Item(intIndex + 1)

                            If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_NEXT OrElse venmSearchOption = FOXEnum.genmSearchOptions.gintSTART_SEARCHING) Then
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line found between this result and the one after
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                If (intLine >= ucItemsView1.Grid.GetRowIndexByCellText(objObject.ItemName, 1)) AndAlso
                                   (intLine < ucItemsView1.Grid.GetRowIndexByCellText(objSearchResultTemp.ItemName, 1)) Then

                                    mobjCurrentSearchResult = objObject
                                    Exit For
                                End If

                            ElseIf (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) Then
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ' Action Line has been found on this result
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                If (intLine > ucItemsView1.Grid.GetRowIndexByCellText(objObject.ItemName, 1)) AndAlso
                                   (intLine <= ucItemsView1.Grid.GetRowIndexByCellText(objSearchResultTemp.ItemName, 1)) Then
                                    ' FIND_PREV with result rows 2 and 8 and the active row 5
                                    ' selects the result on row 8 and stops.
                                    mobjCurrentSearchResult = objSearchResultTemp
                                    Exit For
                                End If
                            End If
                        Else
                            If (venmSearchOption = FOXEnum.genmSearchOptions.gintFIND_PREV) AndAlso (ucItemsView1.Grid.GetRowIndexByCellText(objObject.ItemName, 1) = intLine) Then
                                mobjCurrentSearchResult = objObject
                            Else
                                ' When no pair matched and the last result is not an exact
                                ' FIND_PREV hit, the stored selection is cleared.
                                mobjCurrentSearchResult = Nothing
                            End If
                        End If
                    Next
                End If

            ' An unrecognised kind only leaves a trace line; the stored selection is not touched.
            Case FOXEnum.genmItemsToSearch.gintUNKNOWN_ITEM_TO_SEARCH
                If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
                    mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Unknown Item to Search ->" & mvenmItemsToSearch.ToString())
                End If

            ' With nothing to search, no view is switched and the selection is left as it was.
            Case FOXEnum.genmItemsToSearch.gintNONE

        End Select

        ' From here on errors are ignored, so a failure while releasing references or writing the
        ' exit trace cannot jump back into ErrorHandler.
        On Error Resume Next

        ' Both working references are released; mobjCurrentSearchResult still holds the chosen
        ' result.
        If objObject IsNot Nothing Then objObject = Nothing
        If objSearchResultTemp IsNot Nothing Then objSearchResultTemp = Nothing
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' TRACE
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If mobjDiag Is Nothing Then Exit Sub
        ' The exit trace is written only when tracing is on, matching the entry trace written at
        ' the start.
        If mobjDiag.IsTraceOn Then
            mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.TRACE)
        End If
        ' Exit Sub keeps the normal path from falling through into the error handler below.
        Exit Sub

ErrorHandler:
        ' The error number and description are copied first, before any other call can change Err.
        Dim lngErrorNo As Integer
        Dim strErrorDescr As String

        lngErrorNo = Err.Number
        strErrorDescr = Err.Description

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' TRACE
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
            ' The error is traced only when a diagnostics object exists and tracing is on.
            mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNo, strErrorDescr)
        End If

        ' Every error is handed to MyPrintErr with the failing method, its number and its
        ' description, whether or not tracing is on.
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNo, strErrorDescr)

        ' Execution resumes after the failing statement inside GetCurrentSelectedItem, so the scan
        ' or the cleanup goes on with whatever selection had been made.
        Resume Next
    End Sub

#End Region

    '/// Returns the Exe Version of this exe
    Private Function GetExeVersionAsString() As String

        ' Any error during the build below jumps to ErrorHandler, which resumes after the failing
        ' statement, so the function still returns a value.
        On Error GoTo ErrorHandler

        ' A default is set first; if building the version text fails, the assignment below is
        ' skipped and this default is what the caller receives.
        GetExeVersionAsString = "0.0.0.0"

        ' The four parts of the application's assembly version are converted to text and joined
        ' with dots in the order Major, Minor, Build, Revision.
        GetExeVersionAsString = CStr(My.Application.Info.Version.Major) & "." &
                CStr(My.Application.Info.Version.Minor) & "." &
                CStr(My.Application.Info.Version.Build) & "." &
                CStr(My.Application.Info.Version.Revision)

        ' Errors are ignored from here, so leaving the function cannot enter the handler.
        On Error Resume Next

        ' Exit Function keeps the normal path out of the error handler that follows.
        Exit Function

ErrorHandler:
        ' The error number and description are copied before tracing or reporting, so the values
        ' passed on are those of the original failure.
        Dim lngErrorNo As Integer
        Dim strErrorDescr As String

        lngErrorNo = Err.Number
        strErrorDescr = Err.Description

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' TRACE
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
            ' The error is traced only when diagnostics exist and tracing is on.
            mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNo, strErrorDescr)
        End If

        ' The error is always passed to MyPrintErr, whether or not it was traced.
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNo, strErrorDescr)

        ' Resume Next returns to the statement after the failed one, so the function ends with
        ' whichever value was assigned last, normally the default.
        Resume Next

    End Function

End Class
