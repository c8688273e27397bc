' Resolves script tokens to a name, description and display value, and computes the values of
' loop-related special items for the loop that is currently running. GetInfoFromToken picks a
' lookup table from the token's leading characters (database fields, variables, special items,
' control keys or Tandem control keys) and fills its ByRef outputs from the first entry whose
' rebuilt token text matches. Variable and special-item values come from TranslateStringToken, so
' GetInfoFromToken depends on that method. GetLoopTokenValue asks the script project which loop is
' active and finds its tracker by loop GUID plus current stack depth. It then answers from the
' tracker or from the static lookup list being looped over, returning an empty string whenever no
' value could be made.
Option Explicit On

Imports System.Reflection
Imports EvlaRo
Imports GalvoTra
Imports FTScriptProject
Imports JalriRel
Imports FTCollection
Imports FTWin32
Imports LansaVik

Partial Public Class CEngine_Tokens

    '****************************************************************************
    Public Function GetInfoFromToken(ByVal strToken As String,
                                     ByRef strName As String,
                                     ByRef strDescription As String,
                                     ByRef strValue As String,
                                     Optional ByRef venmTokenType As genmTokenType = CType(-1, genmTokenType),
                                     Optional ByRef venmSpecialTokenCategory As genmSpecialItemsCategory = Nothing,
                                     Optional ByRef strSpecialTokenKey As String = "") As Boolean
        '**
        '** Returns information given a token.
        '**
        On Error GoTo EarlyExit

        GetInfoFromToken = False
        ' Four characters is the shortest possible token, a bracket pair around a two-character
        ' prefix and a one-character name, as in "[!A]"; anything shorter returns False at once.
        If Len(strToken) < 4 Then Exit Function
        If Left(strToken, 1) <> "[" Or Right(strToken, 1) <> "]" Then Exit Function

        ' The two-character prefix selects which collection is searched, and the token type output
        ' is set before the search, so the caller gets a type even when no entry matches and the
        ' function returns False.
        Select Case Left(strToken, 2)
            Case "[!"   'field
                '    [!<FieldName>]
                venmTokenType = genmTokenType.gintTOKEN_FIELD
                Dim lngField As Integer
                With mobjEngine_Database
                    ' Matching rebuilds "[!" & name & "]" for each field and compares the whole
                    ' string, so "[!Amount]" matches only the field named exactly Amount, using
                    ' the default binary comparison.
                    For lngField = 0 To .FieldCount - 1
                        '**Token Name
                        If "[!" & .FieldName(lngField) & "]" = strToken Then
                            strName = .FieldName(lngField)
                            ' The numeric field type maps to a label: 10 gives Text, 2 to 7, 11,
                            ' 16, 17 and 19 to 21 give Number, 8 gives Date, 1 and 9 give
                            ' True/False, and any other code gives the plain label "Field".
                            Select Case .FieldType(strName)
                                Case 10
                                    strDescription = "Field (" & "Text" & ")"
                                Case 2 To 7, 11, 16, 17, 19, 20, 21
                                    strDescription = "Field (" & "Number" & ")"
                                Case 8
                                    strDescription = "Field (" & "Date" & ")"
                                Case 1, 9
                                    strDescription = "Field (" & "True/False" & ")"
                                Case Else
                                    strDescription = "Field"
                            End Select
                            '**Value
                            strValue = mobjFTWin32.QuoteWrap(CStr(.FieldVal(strName)), True)      'The "property value"
                            GetInfoFromToken = True
                            Exit For
                        End If
                    Next lngField
                End With

            Case "[%"   '    variable
                '    [%<VARIABLENAME>]
                venmTokenType = genmTokenType.gintTOKEN_VARIABLE
                Dim objVariable As CVariable
                ' Variables are matched by rebuilding "[%" & name & "]", but the value is taken by
                ' translating the whole token rather than reading the variable object, so it
                ' reflects whatever TranslateStringToken produces for it.
                For Each objVariable In mobjVariables
                    With objVariable
                        '**Token Name
                        If "[%" & .Name & "]" = strToken Then
                            strName = .Name
                            '**Description
                            Select Case .DataType
                                Case genmVariableDataType.gintDATATYPE_YESNO
                                    strDescription = "Variable (" & "Yes/No" & ")"
                                Case genmVariableDataType.gintDATATYPE_DATE
                                    strDescription = "Variable (" & "Date" & ")"
                                Case genmVariableDataType.gintDATATYPE_DECIMAL
                                    strDescription = "Variable (" & "Decimal" & ")"
                                Case genmVariableDataType.gintDATATYPE_STRING
                                    strDescription = "Variable (" & "Text" & ")"
                                Case genmVariableDataType.gintDATATYPE_NUMBER
                                    strDescription = "Variable (" & "Number" & ")"
                                Case Else
                                    strDescription = "Variable"
                            End Select
                            '**Value
                            strValue = mobjFTWin32.QuoteWrap(TranslateStringToken(strToken, False), True)      'The "property value"
                            GetInfoFromToken = True
                            Exit For
                        End If
                    End With
                Next objVariable


            Case "[*"
                '    [*<Special Items>]
                venmTokenType = genmTokenType.gintTOKEN_SPECIALITEM
                Dim objSpecialItem As CSpecialItem
                For Each objSpecialItem In mobjSpecialItems
                    With objSpecialItem
                        ' Special items store their complete token text, so here the comparison is
                        ' against .Token directly instead of a rebuilt string, and the item also
                        ' supplies the category and key outputs.
                        If .Token = strToken Then
                            venmSpecialTokenCategory = .Category
                            strSpecialTokenKey = .Key
                            strName = .Name
                            strDescription = .Description
                            strValue = mobjFTWin32.QuoteWrap(TranslateStringToken(strToken, False), True)      'The "property value"
                            GetInfoFromToken = True
                            Exit For
                        End If
                    End With
                Next objSpecialItem

            Case "[@"   'HOTKEY, etc.
                '    [@<CONTROLKEY>]
                venmTokenType = genmTokenType.gintTOKEN_CONTROLKEY
                Dim objKey As CHllapiCtrlKeyDef
                For Each objKey In mobjCtrlKeyDefs
                    With objKey
                        '**Token Name
                        If "[@" & objKey.CtrlKeyName & "]" = strToken Then
                            strName = .CtrlKeyName
                            '**Description
                            strDescription = .CtrlKeyDescription
                            '**Value
                            strValue = .CtrlKeyMnemonic
                            GetInfoFromToken = True
                            Exit For
                        End If
                    End With
                Next objKey

            ' Tokens starting with "[?" are recognised but nothing is looked up, so they leave
            ' every output unchanged and return False.
            Case "[?"

            Case Else
                ' Only three-character prefixes reach this point; any token whose prefix is
                ' neither a two-character case above nor "[T@" returns False without setting a
                ' token type.
                Select Case Left(strToken, 3)
                    Case "[T@"      'Tandem only HOTKEY, etc.
                        '    [T@<CONTROLKEY>]
                        venmTokenType = genmTokenType.gintTOKEN_TANDEM_CONTROLKEY
                        Dim objKey As CHllapiCtrlKeyDef
                        For Each objKey In mobjTandemCtrlKeyDefs
                            With objKey
                                '**Token Name
                                If "[T@" & objKey.CtrlKeyName & "]" = strToken Then
                                    strName = .CtrlKeyName
                                    '**Description
                                    strDescription = .CtrlKeyDescription
                                    '**Value
                                    strValue = .CtrlKeyMnemonic
                                    GetInfoFromToken = True
                                End If
                            End With
                        Next objKey
                End Select
        End Select

        Exit Function

' Any error ends the search, and the result is False.
EarlyExit:
        '**Something is wrong with the token -- skip it
        GetInfoFromToken = False
        Exit Function

    End Function

    Public Function GetLoopTokenValue(ByVal venmSpecialItem As genmSpecialItems) As String
        '***************************************************************************
        '** Purpose: Given an internal special token, such as #tIteration or
        '**     #tTotalIterations, returns the corresponding value.
        '**
        '***************************************************************************
        Dim intCurrentStackLevel As Integer
        Dim strGUID As String = String.Empty
        Dim strActualStack As String = String.Empty
        Dim strValue As String = String.Empty
        Dim objLookupList As CLookupList = Nothing
        Dim objLoopTracker As CLoopTracker = Nothing
        Dim venmLoopType As genmLoopType = Nothing
        Dim strListName As String = String.Empty
        Dim intCurrentIteration As Integer
        Dim blnMade As Boolean

        On Error GoTo ErrorHandler

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod)
        End If

        strValue = ""

        blnMade = False
        ' CurrentlyInLoop fills the loop's GUID, loop type and list name through its arguments;
        ' when no loop is active nothing is made and the result is an empty string.
        If mobjScriptProject.CurrentlyInLoop(strGUID, venmLoopType, strListName) Then
            ' The stack depth is part of the tracker key, so the same loop GUID running at two
            ' call depths keeps separate iteration counts, and only the tracker at the current
            ' depth is used.
            intCurrentStackLevel = mobjStack.StackItems.StackCount

            If mobjLoopTrackers.ItemExistsByGUIDStackLevel(strGUID, intCurrentStackLevel) Then
                objLoopTracker = mobjLoopTrackers.ItemByGUIDStackLevel(strGUID, intCurrentStackLevel)

                ' Total iterations, start and iteration number come straight from the tracker and
                ' work for any loop type; every other special item needs the list branch below.
                Select Case venmSpecialItem
                    Case genmSpecialItems.gintSPECIAL_LOOPTOTALITERATIONS
                        strValue = objLoopTracker.TotalIterations
                        blnMade = True
                    Case genmSpecialItems.gintSPECIAL_LOOPSTART
                        strValue = objLoopTracker.Start
                        blnMade = True
                    Case genmSpecialItems.gintSPECIAL_LOOPITERATIONNUM
                        strValue = objLoopTracker.Iteration
                        blnMade = True
                End Select

                If Not blnMade Then     'Should be #ListCell, #CurrentListRow or #ListFieldnameTitle (any other #FieldName is not available within loop)

                    ' List-cell values exist only for loops over a list, and further only for
                    ' static lists; for other loop types or list kinds blnMade stays False and the
                    ' method returns an empty string.
                    If venmLoopType = genmLoopType.gintLOOP_LIST Then     '**Loop through a list

                        intCurrentIteration = objLoopTracker.Iteration

                        objLookupList = mobjLookupLists.LookupList(strListName)
                        If objLookupList.ListType = genmListType.gintLIST_STATIC Then
                            Select Case venmSpecialItem
                                ' Two columns are read from the current row, the extended-path
                                ' file name and the full destination file, and the result is
                                ' "True" or "False" by whether the destination file exists; if
                                ' either lookup fails, EarlyExit returns an empty string.
                                Case genmSpecialItems.gintSPECIAL_LOOPCURRENTTRUEFILENAME
                                    Dim strFilePath As String
                                    strFilePath = "" 'not necessary, just for safety

                                    With mobjSpecialItems
                                        ' Rows are looked up by the iteration number converted to
                                        ' text and matched in the column associated with the
                                        ' current-list-row special item, so iteration 3 reads the
                                        ' row whose row column holds "3".
                                        If objLookupList.GetLookupValue(CStr(intCurrentIteration), .GetItemFromType(genmSpecialItems.gintSPECIAL_LOOPCURRENTLISTROW).AssociatedListColName, .GetItemFromType(genmSpecialItems.gintSPECIAL_LOOPFILEWITHEXTENDEDPATH).AssociatedListColName, strValue) Then
                                            If objLookupList.GetLookupValue(CStr(intCurrentIteration), .GetItemFromType(genmSpecialItems.gintSPECIAL_LOOPCURRENTLISTROW).AssociatedListColName, .GetItemFromType(genmSpecialItems.gintSPECIAL_LOOPFULLTRUEDESTFILE).AssociatedListColName, strFilePath) Then
                                                If mobjFTWin32.FileExists(strFilePath, True) Then
                                                    strValue = "True"
                                                Else
                                                    strValue = "False"
                                                End If
                                            Else
                                                GoTo EarlyExit
                                            End If
                                        Else
                                            GoTo EarlyExit
                                        End If
                                    End With

                                Case genmSpecialItems.gintSPECIAL_LOOPISFIRSTITERATION
                                    ' Iterations count from 1 here, so only the first pass reports
                                    ' "True".
                                    If intCurrentIteration = 1 Then
                                        strValue = "True"
                                    Else
                                        strValue = "False"
                                    End If

                                Case genmSpecialItems.gintSPECIAL_LOOPISLASTITERATION
                                    ' The last iteration is found by comparing with the list's row
                                    ' count; with 5 rows, iteration 5 gives "True" and iterations
                                    ' 1 to 4 give "False".
                                    If intCurrentIteration = objLookupList.RowCount Then
                                        strValue = "True"
                                    Else
                                        strValue = "False"
                                    End If

                                Case Else
                                    With mobjSpecialItems
                                        ' Any other special item reads the column associated with
                                        ' that item from the current row; the empty Then branch
                                        ' keeps whatever the lookup placed in strValue, while a
                                        ' failed lookup jumps to EarlyExit so the result is an
                                        ' empty string.
                                        If objLookupList.GetLookupValue(CStr(intCurrentIteration), .GetItemFromType(genmSpecialItems.gintSPECIAL_LOOPCURRENTLISTROW).AssociatedListColName, .GetItemFromType(venmSpecialItem).AssociatedListColName, strValue) Then
                                        Else
                                            GoTo EarlyExit
                                        End If
                                    End With

                            End Select

                            ' Reached after every case of the static-list Select completes without
                            ' a jump, marking the value as made so EarlyExit keeps it.
                            blnMade = True
                        End If
                    End If
                End If

            End If
        End If

EarlyExit:
        ' Cleanup and exit tracing run with errors ignored, so a tracing failure cannot prevent
        ' the value from being returned.
        On Error Resume Next

        objLoopTracker = Nothing
        objLookupList = Nothing

        ' Every path that never set blnMade, including jumps from failed lookups and the error
        ' handler, is forced to return an empty string rather than a partly filled value.
        If Not blnMade Then
            strValue = ""
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Return value -> (strValue='" & strValue & "')")
                mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod)
            End If
        End If

        GetLoopTokenValue = strValue

        Exit Function

' Errors are traced, then execution resumes at EarlyExit with nothing made. The method always returns
' a string and never raises.
ErrorHandler:
        ' The error number and text are copied before any further call so that the tracing calls
        ' cannot overwrite them.
        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngError, strError)
        End If
        blnMade = False
        Resume EarlyExit

    End Function

End Class
