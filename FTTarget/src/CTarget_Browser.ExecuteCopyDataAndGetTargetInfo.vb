' Two browser-target actions of CTarget_Browser read data from a located page element or HTML
' table and store it in a script variable or a database field. Execute_CopyData finds the element,
' switches to its tab and reads the item named by ITEMTOCOPY. It then formats the text and writes
' it to the destination in DESTINATION, whose two-character prefix ([% or [!) and final character
' are stripped to get the name. Execute_GetTargetInfo maps INFOITEM to an info type and
' SENDRESULTSTO to a token type, finds the table, and writes its current row or column, its
' highlight state or its totals. Both share mobjDiagnostics, mobjRunSettings, mobjVariables and
' mobjEngine_Database, and every exit of each passes through a cleanup label that writes the trace
' exit record.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports mshtml
Imports JalriRel
Imports GalvoTra
Imports FTWin32
Imports FenreBex
Imports EvlaRo
Imports FTScriptProject
Imports MeltaRia
Imports FTBrowser
Imports CyleNo
Imports ZenviZa
Imports QuaneRio


Partial Public Class CTarget_Browser
    Implements IDisposable



    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '                           ACTIONS 
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function Execute_CopyData(ByRef objAction As FTScriptProject.CAction) As Integer

        ' objElem is the element the data is read from; when no lookup finds one, the copy block
        ' is skipped and the method returns -1000.
        Dim objElem As IHTMLElement
        Dim strPropertyValue As String
        Dim strDBField As String = ""
        Dim strDestination As String
        Dim strVariable As String = ""
        Dim bIsVariable As Boolean
        Dim intFieldSize As Integer
        Dim bSuccess As Boolean
        ' strMatchTable starts empty, is handed to the cell lookups, and is then passed to SetSLI
        ' along with the element.
        Dim strMatchTable As String = ""

        ' Initialize variables
        On Error GoTo ErrHandler
        ' -1000 is the failure result, kept on every path except a successful write, which sets 1.
        Execute_CopyData = -1000

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        '--- Trace Output: High -> Display the entering parameters of the action
        If (Not mobjDiagnostics Is Nothing) Then
            With mobjDiagnostics
                If .IsTraceOn Then
                    Call .AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 3, 0)
                    Call .AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Action's Target Elem > Name:[" & objAction.ElemName & "]" _
                                   & ";TagName:[" & objAction.ElemTagName & "]" _
                                   & ";Type:[" & objAction.ElemType & "]" _
                                   & ";Id:[" & objAction.ElemID & "]" _
                                   & ";Alt:[" & objAction.ElemAlt & "]" _
                                   & ";InnerText:[" & objAction.ElemInnerText & "]" _
                                   & ";Value:[" & objAction.ElemValue & "]", 1, 0, False, 0, True, False)
                End If
            End With
        End If

        ' The database, variables and lookup-list objects must all be set, even though a given
        ' destination only uses one of them; if any is missing, FTError is raised and -1000 is
        ' returned.
        If objAction Is Nothing Or mobjEngine_Database Is Nothing Or mobjVariables Is Nothing Or mobjLookupLists Is Nothing Then
            RaiseEvent FTError("Function argument has a value of NOTHING.", System.Reflection.MethodInfo.GetCurrentMethod().ToString, 0, 48)
            GoTo Cleanup_Exit
        End If

        ' With TreatAsTable each cell counts as an element: a TD, TH or TABLE tag is resolved
        ' through FindTargetHighlight, and any other tag is searched inside the highlighted cell.
        ' Otherwise the element is fetched through RetryGetElement.
        If objAction.TreatAsTable Then
            'WHERE EACH CELL IS AN ELEMENT
            If objAction.ElemTagName = "TD" Or objAction.ElemTagName = "TH" Or objAction.ElemTagName = "TABLE" Then
                objElem = FindTargetHighlight(objAction, True, strMatchTable, Nothing)
            Else
                objElem = FindTargetElemInHighlightedCell(objAction, True, strMatchTable, Nothing)
            End If
        Else
            'A TABLE IS AN ELEMENT
            objElem = RetryGetElement(objAction, True)
        End If

        ' SetSLI runs even when objElem is Nothing; a False result ends the action with -1000
        ' before any tab switch.
        If Not SetSLI(objElem, strMatchTable) Then GoTo Cleanup_Exit

        ' If have element switch to the containing tab (*EH?*)
        If Not objElem Is Nothing Then
            ' If the tab switch fails, the action aborts before anything is read from the element.
            If Not SwitchToTargetIEServerTab(objElem, False, IntPtr.Zero, Nothing) Then GoTo Cleanup_Exit

            With objAction

                ' strDestination is reused: it first holds the ITEMTOCOPY name and only later the
                ' DESTINATION token.
                strDestination = .ExtProp.Value("ITEMTOCOPY")

                strPropertyValue = ""

                ' The item name is matched case-insensitively through UCase. Items that no case
                ' assigns leave strPropertyValue empty, and that empty text is still formatted and
                ' written.
                Select Case UCase(strDestination)

                    Case "CAPTION", "TEXT", "SELECTED_ITEM_TEXT"
                        strPropertyValue = mobjTargetBrowserHelper.GetElemCaption(objElem)

                    Case "SELECTED_ITEM_CAPTION"

                    Case "SELECTED_ITEM_NUMBER"
                        ' The helper's number is raised by one before storage, so 0 is stored as
                        ' "1"; Option Strict Off lets the sum go into the string implicitly.
                        strPropertyValue = mobjTargetBrowserHelper.GetHTMLSelect_SelectedOptionNumber(objElem) + 1

                    Case "TOTAL_COUNT"
                        strPropertyValue = mobjTargetBrowserHelper.GetHTMLSelectTotalCount(objElem)

                    Case "VALUE"
                        strPropertyValue = mobjTargetBrowserHelper.GetElemAttribute(objElem, genmElemAttribute.ELEMENT_ATTRIBUTE_VALUE, Nothing)
                End Select

                ' Trimming and capitalization follow the TRIM and CAPITALIZE extended properties
                ' and apply to every item, numeric ones included.
                strPropertyValue = mobjFTWin32.FormatText(strPropertyValue, .ExtProp.Value("TRIM"), .ExtProp.Value("CAPITALIZE"))

                strDestination = .ExtProp.Value("DESTINATION")

                ' The first two characters of DESTINATION choose between a variable and a database
                ' field.
                Select Case Mid(strDestination, 1, 2)

                    Case "[%" ' Variable
                        bIsVariable = True
                        ' The name runs from character 3 and drops the last character: for the
                        ' 8-character [%Total], Mid takes 8 - 3 = 5 characters, giving Total.
                        strVariable = Mid(strDestination, 3, Len(strDestination) - 3)

                    Case "[!" ' Database
                        bIsVariable = False
                        strDBField = Mid(strDestination, 3, Len(strDestination) - 3)

                    ' Any other prefix, including an empty DESTINATION (Mid of "" is ""), raises
                    ' FTError and returns -1000.
                    Case Else
                        RaiseEvent FTError("Invalid Destination", System.Reflection.MethodInfo.GetCurrentMethod().ToString, 0, 48)
                        GoTo Cleanup_Exit
                End Select


                If bIsVariable Then 'V2.13.00
                    If mobjVariables Is Nothing Then
                        GoTo Cleanup_Exit
                    ElseIf Not mobjVariables.VariableExists(strVariable) Then
                        mobjRunSettings.Error_Action.SetError(genmActionErrorType.ftaErrType_UndefinedVariable, System.Reflection.MethodInfo.GetCurrentMethod(), strVariable)
                        Call HandleErrorCondition("")
                        GoTo Cleanup_Exit
                    Else
                        ' A False result from SetVariableValue leaves the result at -1000 without
                        ' recording an error.
                        If mobjVariables.SetVariableValue(strVariable, strPropertyValue, True) Then Execute_CopyData = 1
                    End If
                Else
                    ' If no record is loaded or the field is unknown, the error goes to
                    ' Error_Action and HandleErrorCondition and the action returns -1000.
                    If mobjEngine_Database.RecIsNothing Then
                        mobjRunSettings.Error_Action.SetError(genmActionErrorType.ftaErrType_NoDatabase, System.Reflection.MethodInfo.GetCurrentMethod(), "")
                        Call HandleErrorCondition("")
                        GoTo Cleanup_Exit
                    ElseIf Not mobjEngine_Database.FieldExists(strDBField) Then
                        mobjRunSettings.Error_Action.SetError(genmActionErrorType.ftaErrType_NoField, System.Reflection.MethodInfo.GetCurrentMethod(), strDBField)
                        Call HandleErrorCondition("")
                        GoTo Cleanup_Exit
                    Else
                        ' The text is cut to the field size before writing. With a size of 10, a
                        ' 14-character value keeps its first 10 characters; Len and Left count
                        ' characters, not bytes.
                        intFieldSize = mobjEngine_Database.FieldSize(strDBField)
                        If Len(strPropertyValue) > intFieldSize Then strPropertyValue = Left(strPropertyValue, intFieldSize)
                        bSuccess = mobjEngine_Database.SetFieldVal(strDBField, strPropertyValue, True)
                        If bSuccess Then
                            Execute_CopyData = 1
                        Else
                            GoTo Cleanup_Exit
                        End If
                    End If
                End If

            End With
        End If

Cleanup_Exit:
        ' From here errors are ignored, so the cleanup and the trace exit record still run and the
        ' handler is not entered again.
        On Error Resume Next

        objElem = Nothing

        If (Not mobjDiagnostics Is Nothing) Then
            With mobjDiagnostics
                If .IsTraceOn Then
                    Call .AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 0, 0)
                End If
            End With
        End If

        Exit Function

ErrHandler:
        ' Err is copied first because the trace and error calls below may reset it.
        Dim lngNumber As Integer = Err.Number
        Dim strDescription As String = Err.Description

        If (Not mobjDiagnostics Is Nothing) Then
            With mobjDiagnostics
                If .IsTraceOn Then
                    Call .AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error " & CStr(lngNumber) & ": '" & strDescription, 0, 0, False, 0, True, False)
                End If
            End With
        End If

        ' Notify Run Settings
        If Not mobjRunSettings Is Nothing Then
            ' The error is recorded as unexpected; control then returns through Cleanup_Exit with
            ' the result still at -1000.
            mobjRunSettings.Error_Action.SetUnexpectedError(lngNumber, strDescription, System.Reflection.MethodInfo.GetCurrentMethod())
        End If
        GoTo Cleanup_Exit

    End Function

    ''' <summary>
    ''' Returns True only when the requested table information was written to its destination. Most
    ''' failures set strErrMsg, which the cleanup block reports; a missing table exits without a
    ''' message.
    ''' </summary>
    Public Function Execute_GetTargetInfo(ByRef objAction As FTScriptProject.CAction) As Boolean

        Dim objHTMLTable As CHTMLTable = Nothing ' The HTML table object - new table of current browser (*EH?*)
        ' A new CMatchObject is made for each call and given the diagnostics object. It is passed
        ' to RetryGetTable and disposed in the cleanup block.
        Dim objMatchObjCloned As CMatchObject = Nothing

        On Error GoTo Error_Handler
        ' Init local variables
        Execute_GetTargetInfo = False
        If (Not mobjDiagnostics Is Nothing) Then
            With mobjDiagnostics
                If .IsTraceOn Then
                    Call .AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 0, 0)
                End If
            End With
        End If

        ' Initialize the information that is outputed to the user
        Dim intResult As GalvoTra.genmTargetInfoType = GalvoTra.genmTargetInfoType.ftmNoInfo
        Dim intInfoDestination As GalvoTra.genmTokenType = genmTokenType.ftmUnknown
        ' A row and column of -1 mean no current cell until the table's current cell position
        ' replaces them.
        Dim lngColumn As Integer = -1
        Dim lngRow As Integer = -1
        Dim lngTotalColumns As Integer = 0
        Dim lngTotalRows As Integer = 0
        Dim strInfoKey As String = ""
        Dim bIsHighlighted As Boolean = False
        Dim strFieldName As String = ""
        Dim strVariable As String = ""
        Dim strErrMsg As String = ""
        Dim strDestination As String = ""

        ' A missing action is traced here. Because strErrMsg is now set, the cleanup block traces
        ' it again and shows it through SetSLI_Wnd.
        If objAction Is Nothing Then
            strErrMsg = "No Action object"
            'Show the trace result
            If (Not mobjDiagnostics Is Nothing) Then
                With mobjDiagnostics
                    If .IsTraceOn Then
                        Call .AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), strErrMsg, 0, 0, False, 0, True, False)
                    End If
                End With
            End If
            GoTo Cleanup_Exit
        End If

        ' Determine what information is requested by the current action
        With objAction
            strInfoKey = .ExtProp.Value("INFOITEM")
            strDestination = .ExtProp.Value("SENDRESULTSTO")
        End With

        ' Determine the type of information that will be given to the user based on the Informtion requested
        intResult = mobjTargetInfoDefs.RetrieveTypeFromKey(strInfoKey)

        If intResult = GalvoTra.genmTargetInfoType.ftmNoInfo Then 'No information type was requested
            strErrMsg = "No Informaion definition was provided."
            'Show the trace result
            If (Not mobjDiagnostics Is Nothing) Then
                With mobjDiagnostics
                    If .IsTraceOn Then
                        Call .AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), strErrMsg, 0, 0, False, 0, True, False)
                    End If
                End With
            End If
            GoTo Cleanup_Exit
        End If

        'Determine the destination of the information
        If strDestination = "" Then 'No destination has been provided.
            strErrMsg = "No destination for the information was provided."
            If (Not mobjDiagnostics Is Nothing) Then
                With mobjDiagnostics
                    If .IsTraceOn Then
                        Call .AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), strErrMsg, 0, 0, False, 0, True, False)
                    End If
                End With
            End If
            GoTo Cleanup_Exit
        Else
            intInfoDestination = mobjEngine_Tokens.GetTokenType(strDestination)
            If intInfoDestination = genmTokenType.ftmUnknown Then
                strErrMsg = "Unknown destination type"
                If (Not mobjDiagnostics Is Nothing) Then
                    With mobjDiagnostics
                        If .IsTraceOn Then
                            Call .AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), strErrMsg, 0, 0, False, 0, True, False)
                        End If
                    End With
                End If
                GoTo Cleanup_Exit
            Else
                Select Case intInfoDestination
                    Case genmTokenType.ftmDatabaseField
                        ' As in Execute_CopyData, the name drops the first two characters and the
                        ' last one: the 9-character [!Amount] gives Mid(3, 6) = Amount.
                        strFieldName = Mid(strDestination, 3, Len(strDestination) - 3)
                        If mobjEngine_Database.RecIsNothing Then
                            ' No Database loaded.                               
                            strErrMsg = CStr(40000)
                            GoTo Cleanup_Exit
                        ElseIf Not mobjEngine_Database.FieldExists(strFieldName) Then
                            ' Database and field checks run before the table search, so a bad
                            ' field fails without touching the page.
                            strErrMsg = "The field '" & strFieldName & "' does not exist."
                            GoTo Cleanup_Exit
                        End If
                    Case genmTokenType.ftmVariable
                        ' A variable destination is not checked for existence here; the result of
                        ' SetVariableValue decides the outcome later.
                        strVariable = Mid(strDestination, 3, Len(strDestination) - 3)
                    Case Else
                        strErrMsg = "Unknown destination type"
                        GoTo Cleanup_Exit
                End Select

                ' Get the target table object
                objMatchObjCloned = New CMatchObject
                objMatchObjCloned.Diagnostics = mobjDiagnostics
                ' If no table is found, SetSLI is called with Nothing and the method exits with
                ' strErrMsg still empty, so the cleanup block adds no SetSLI_Wnd message.
                objHTMLTable = RetryGetTable(objAction, True, objMatchObjCloned)
                If objHTMLTable Is Nothing Then
                    ' Set the status line.                                          
                    Call SetSLI(Nothing, "")
                    GoTo Cleanup_Exit
                ElseIf Not SetSLI(objHTMLTable.Table, "") Then
                    GoTo Cleanup_Exit
                End If

                ' Switch to the target's server tab
                If Not SwitchToTargetIEServerTab(objHTMLTable.Table, False, IntPtr.Zero, Nothing) Then
                    ' A failed tab switch is reported through the status line in the cleanup
                    ' block.
                    strErrMsg = "Could not switch to the Internet Explorer tab containing the target."
                    GoTo Cleanup_Exit
                End If

                'Show the trace result
                If (Not mobjDiagnostics Is Nothing) Then
                    With mobjDiagnostics
                        If .IsTraceOn Then
                            Call .AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Before executing target info -> Row=" & CStr(objHTMLTable.CurCellPos.Row) & ", Column=" & CStr(objHTMLTable.CurCellPos.Col) & ", Total number of Rows=" & CStr(objHTMLTable.GetTotalRows()) & ", Total number of Columns=" & CStr(objHTMLTable.GetTotalColumns(0)), 0, 0, False, 0, True, False)
                        End If
                    End With
                End If

                lngColumn = objHTMLTable.CurCellPos.Col
                lngRow = objHTMLTable.CurCellPos.Row

                ' Either coordinate being non-negative counts as highlighted. Row -1 with column 2
                ' gives True; only -1 for both gives False.
                If lngRow >= 0 Or lngColumn >= 0 Then bIsHighlighted = True

                ' Both totals are read before the info type is known, whichever one the action
                ' asks for.
                lngTotalColumns = objHTMLTable.GetTotalColumns(0)
                lngTotalRows = objHTMLTable.GetTotalRows()

                Select Case intResult
                    Case GalvoTra.genmTargetInfoType.ftmCurrentColumn
                        ' With no highlighted cell the column is -1, so the value written is 0;
                        ' column 0 is written as 1.
                        lngColumn += 1 ' make table row start with 1 as the first instead of zero
                        Select Case intInfoDestination
                            Case genmTokenType.ftmDatabaseField
                                ' Set the database value
                                If Not mobjEngine_Database.SetFieldVal(strFieldName, lngColumn, True) Then
                                    strErrMsg = "FAILED to copy the current table column to the Database Field, '" & strFieldName & "'."
                                    GoTo Cleanup_Exit
                                End If
                            Case genmTokenType.ftmVariable
                                If Not mobjVariables.SetVariableValue(strVariable, lngColumn, True) Then
                                    strErrMsg = "FAILED to copy the current table column to the variable, '" & strVariable & "'."
                                    GoTo Cleanup_Exit
                                End If
                            Case Else
                                strErrMsg = "Unknown destination type"
                                GoTo Cleanup_Exit
                        End Select
                    Case GalvoTra.genmTargetInfoType.ftmCurrentRow
                        ' The same shift applies to rows: row -1 becomes 0 and row 4 becomes 5.
                        lngRow += 1 ' make table row start with 1 as the first instead of zero
                        Select Case intInfoDestination
                            Case genmTokenType.ftmDatabaseField
                                ' Set the database value
                                If Not mobjEngine_Database.SetFieldVal(strFieldName, lngRow, True) Then
                                    strErrMsg = "FAILED to copy the current table Row to the Database Field, '" & strFieldName & "'."
                                    GoTo Cleanup_Exit
                                End If
                            Case genmTokenType.ftmVariable
                                If Not mobjVariables.SetVariableValue(strVariable, lngRow, True) Then
                                    strErrMsg = "FAILED to copy the current table Row to the variable, '" & strVariable & "'."
                                    GoTo Cleanup_Exit
                                End If
                            Case Else
                                strErrMsg = "Unknown destination type"
                                GoTo Cleanup_Exit
                        End Select
                    ' The highlight flag from the cell position check is written as a Boolean to
                    ' the chosen destination.
                    Case GalvoTra.genmTargetInfoType.ftmIsHighLighted
                        Select Case intInfoDestination
                            Case genmTokenType.ftmDatabaseField
                                ' Set the database value
                                If Not mobjEngine_Database.SetFieldVal(strFieldName, bIsHighlighted, True) Then
                                    strErrMsg = "FAILED to copy the is highlighted value to the Database Field, '" & strFieldName & "'."
                                    GoTo Cleanup_Exit
                                End If
                            Case genmTokenType.ftmVariable
                                If Not mobjVariables.SetVariableValue(strVariable, bIsHighlighted, True) Then
                                    strErrMsg = "FAILED to copy the is highlighted value to the variable, '" & strVariable & "'."
                                    GoTo Cleanup_Exit
                                End If
                            Case Else
                                strErrMsg = "Unknown destination type"
                                GoTo Cleanup_Exit
                        End Select
                    ' Totals are written as returned by the table, with no one-based shift.
                    Case GalvoTra.genmTargetInfoType.ftmTotalColumns
                        Select Case intInfoDestination
                            Case genmTokenType.ftmDatabaseField
                                ' Set the database value
                                If Not mobjEngine_Database.SetFieldVal(strFieldName, lngTotalColumns, True) Then
                                    strErrMsg = "FAILED to copy the total table columns to the Database Field, '" & strFieldName & "'."
                                    GoTo Cleanup_Exit
                                End If
                            Case genmTokenType.ftmVariable
                                If Not mobjVariables.SetVariableValue(strVariable, lngTotalColumns, True) Then
                                    strErrMsg = "FAILED to copy the total table columns to the variable, '" & strVariable & "'."
                                    GoTo Cleanup_Exit
                                End If
                            Case Else
                                strErrMsg = "Unknown destination type"
                                GoTo Cleanup_Exit
                        End Select
                    Case GalvoTra.genmTargetInfoType.ftmTotalRows
                        Select Case intInfoDestination
                            Case genmTokenType.ftmDatabaseField
                                ' Set the database value
                                If Not mobjEngine_Database.SetFieldVal(strFieldName, lngTotalRows, True) Then
                                    strErrMsg = "FAILED to copy the total table rows to the Database Field, '" & strFieldName & "'."
                                    GoTo Cleanup_Exit
                                End If
                            Case genmTokenType.ftmVariable
                                If Not mobjVariables.SetVariableValue(strVariable, lngTotalRows, True) Then
                                    strErrMsg = "FAILED to copy the total table rows to the variable, '" & strVariable & "'."
                                    GoTo Cleanup_Exit
                                End If
                            Case Else
                                strErrMsg = "Unknown destination type"
                                GoTo Cleanup_Exit
                        End Select
                    ' An info type with no case here fails with a status-line message.
                    Case Else
                        strErrMsg = "Unknown target definition."
                        GoTo Cleanup_Exit
                End Select
                ' True is reached only after one of the writes above succeeded.
                Execute_GetTargetInfo = True
            End If
        End If
Cleanup_Exit:

        On Error Resume Next
        objHTMLTable = Nothing
        ' The match object created for this call is disposed here on every exit, including the
        ' error path.
        If Not objMatchObjCloned Is Nothing Then
            objMatchObjCloned.Dispose()
            objMatchObjCloned = Nothing
        End If

        ' Display the error message if any error message was generated
        If strErrMsg <> "" Then
            ' There are two reporting routes. The 40000 marker goes to Error_Action and
            ' HandleErrorCondition; any other text goes to the trace and to SetSLI_Wnd, without
            ' HandleErrorCondition.
            Select Case strErrMsg
                Case CStr(40000)
                    'Show the trace result
                    If (Not mobjDiagnostics Is Nothing) Then
                        With mobjDiagnostics
                            If .IsTraceOn Then
                                Call .AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "No database loaded.", 0, 0, False, 0, True, False)
                            End If
                        End With
                    End If
                    'Send the No Database loaded error message to the Run Setting object
                    mobjRunSettings.Error_Action.SetError(GalvoTra.genmActionErrorType.ftaErrType_NoDatabase, System.Reflection.MethodInfo.GetCurrentMethod(), "")
                    Call HandleErrorCondition("")
                Case Else
                    'Show the trace result
                    If (Not mobjDiagnostics Is Nothing) Then
                        With mobjDiagnostics
                            If .IsTraceOn Then
                                Call .AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), strErrMsg, 0, 0, False, 0, True, False)
                            End If
                        End With
                    End If
                    'Set the status line error message
                    Call SetSLI_Wnd(IntPtr.Zero, strErrMsg, True)
            End Select
        End If

        If (Not mobjDiagnostics Is Nothing) Then
            With mobjDiagnostics
                If .IsTraceOn Then
                    Call .AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 0, 0)
                End If
            End With
        End If

        Exit Function

Error_Handler:
        ' Err is captured before the trace call so the number and description survive it.
        Dim lErrNum As Integer = Err.Number
        Dim sErrDesc As String = Err.Description

        If (Not mobjDiagnostics Is Nothing) Then
            With mobjDiagnostics
                If .IsTraceOn Then
                    Call .AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), lErrNum, sErrDesc, 0, 1)
                End If
            End With
        End If
        ' An error ends the action through the cleanup block, so the result stays False and the
        ' error text is shown there. Unlike Execute_CopyData, nothing is sent to Error_Action here.
        strErrMsg = sErrDesc
        Resume Cleanup_Exit

    End Function

End Class
