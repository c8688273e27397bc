Option Strict Off
Option Explicit On

Imports JalriRel
Imports MiraRex
Imports GalvoTra
Imports FTScriptProject
Imports FTWin32
Imports EvlaRo

Partial Public Class CEngine_Tokens

#Region " Features "

#Region " Member Variables "

#End Region

#End Region

#Region " Methods "

#Region " Tokens "

    ''' ----------------------------------------------------------------------------------------
    ''' <summary>
    ''' Gets the next complete token from the string passed in.
    ''' </summary>
    ''' <param name="strExp">The expression containing one or more tokens to be returned. Will
    ''' be modified as a result of the call.</param>
    ''' <returns>The first complete token from the specified string.</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------------------
    Public Function GetStringToken(ByRef strExp As String) As String

        Dim strToken As String
        Dim strCurrentToken As String = String.Empty
        Dim i As Integer
        Dim iBracketLocation As Integer

        On Error GoTo Err_Renamed

        strToken = ""
        strCurrentToken = ""

        With Me

            ' The upper bound is read once, from the starting length. Example: "abc[%X]def"
            ' returns "abc" and leaves "[%X]def", so the token is found on the next call. Once
            ' strExp is empty the loop does not run and "" is returned, which ends the callers'
            ' loops.
            For i = 1 To Len(strExp)

                ' Fewer than three characters cannot hold a prefix plus "]", so they are copied as
                ' text.
                If Len(strExp) <= 2 Then
                    GoTo Continue_Renamed
                End If

                If Left(strExp, 2) = "[!" _
                    Or Left(strExp, 2) = "[%" _
                    Or Left(strExp, 2) = "[*" _
                    Or Left(strExp, 2) = "[^" _
                    Or Left(strExp, 2) = "[#" _
                    Or Left(strExp, 2) = "[@" _
                    Or Left(strExp, 2) = "[?" _
                    Or Left(strExp, 3) = "[T@" Then

                    ' The token ends at the first "]" after the prefix, so a token body cannot
                    ' itself contain "]". A nested token is cut at its inner bracket.
                    iBracketLocation = InStr(1, strExp, "]")

                    ' A "]" at position 3 means an empty body such as "[%]". It is kept as plain
                    ' text rather than returned as a token.
                    If iBracketLocation = 3 Then
                        GoTo Continue_Renamed
                    ElseIf iBracketLocation > 0 Then
                        'Found valid token.
                        If strCurrentToken <> "" Then
                            'We already have a token. We've come to the beginning
                            'of the next one, so we're done.
                            Exit For
                        Else
                            ' A token found at the start is returned whole and removed from
                            ' strExp. Example: "[%X]def" returns "[%X]" and leaves "def".
                            strCurrentToken = Mid(strExp, 1, iBracketLocation)
                            strExp = Mid(strExp, iBracketLocation + 1)
                            Exit For
                        End If
                    Else
                        ' Without a closing bracket the prefix is plain text. It is consumed as
                        ' one piece so the next pass does not test it again, and Continue For
                        ' skips the one-character copy below.
                        If Left(strExp, 3) = "[T@" Then
                            strCurrentToken = strCurrentToken & Left(strExp, 3)
                            strExp = Mid(strExp, 4, Len(strExp) - 3)
                            Continue For
                        Else
                            strCurrentToken = strCurrentToken & Left(strExp, 2)
                            strExp = Mid(strExp, 3, Len(strExp) - 2)
                            Continue For
                        End If
                    End If
                End If

Continue_Renamed:

                'Keep adding to the token until we encounter another '['.
                strCurrentToken = strCurrentToken & Mid(strExp, 1, 1)
                strExp = Mid(strExp, 2, Len(strExp) - 1)

            Next i

        End With

        strToken = strCurrentToken

Exit_Function:
        On Error Resume Next

        'Return the next complete token from the string.
        GetStringToken = strToken

        Exit Function

' Any error skips the failing statement and parsing continues; no error reaches the caller.
Err_Renamed:

        Resume Next

    End Function

    ''' <summary>
    ''' Classifies a token by its prefix. "[?" is not recognised here and yields NONE, as does a
    ''' token with no "]" or with an empty body. The "]" may appear anywhere, not only at the end.
    ''' </summary>
    Public Function GetTokenType(ByRef strToken As String) As genmTokenType

        Dim iBracketLocation As Int32

        On Error GoTo Err_Renamed

        GetTokenType = genmTokenType.gintTOKEN_TYPE_NONE

        If Left(strToken, 2) = "[!" _
                Or Left(strToken, 2) = "[%" _
                Or Left(strToken, 2) = "[*" _
                Or Left(strToken, 2) = "[^" _
                Or Left(strToken, 2) = "[#" _
                Or Left(strToken, 2) = "[@" _
                Or Left(strToken, 3) = "[T@" Then

            iBracketLocation = InStr(1, strToken, "]")

            If iBracketLocation = 3 Then
                GetTokenType = genmTokenType.gintTOKEN_TYPE_NONE
                Exit Function
            ElseIf iBracketLocation > 0 Then

                Select Case Left(strToken, 2)
                    Case "[!"
                        GetTokenType = genmTokenType.gintTOKEN_TYPE_DATABASE
                        Exit Function
                    Case "[%"
                        GetTokenType = genmTokenType.gintTOKEN_TYPE_VARIABLE
                        Exit Function
                    Case "[*"
                        GetTokenType = genmTokenType.gintTOKEN_TYPE_SPECIAL_ITEM
                        Exit Function
                    Case "[^"
                        GetTokenType = genmTokenType.gintTOKEN_TYPE_VIRTUAL_KEY
                        Exit Function
                    Case "[#"
                        GetTokenType = genmTokenType.gintTOKEN_TYPE_LOOPTRACER
                        Exit Function
                    Case "[@"
                        GetTokenType = genmTokenType.gintTOKEN_TYPE_EMULATOR_KEY
                        Exit Function
                    Case Else
                        ' "[T@" starts with "[T", so it can only match here, after every
                        ' two-character prefix has failed.
                        Select Case Left(strToken, 3)
                            Case "[T@"
                                GetTokenType = genmTokenType.gintTOKEN_TYPE_TIME_VARIABLE
                                Exit Function
                            Case Else
                                Exit Function
                        End Select
                End Select
            Else
                GetTokenType = genmTokenType.gintTOKEN_TYPE_NONE
                Exit Function
            End If
        Else
            GetTokenType = genmTokenType.gintTOKEN_TYPE_NONE
            Exit Function
        End If

Exit_Function:

        Exit Function

Err_Renamed:

        Resume Next

    End Function

    ''' <summary>
    ''' Returns the value of field, emulator-key, time, variable and special tokens. Loop tracer,
    ''' virtual key and unrecognised tokens come back unchanged.
    ''' </summary>
    Public Function GetTokenValue(ByRef strToken As String) As String

        'Declarations
        Dim strValue As String = strToken

        On Error GoTo Err_Renamed

        With Me
            'Determine the token type
            Select Case .GetTokenType(strToken)

                Case genmTokenType.gintTOKEN_TYPE_DATABASE
                    'Ok - database token
                    strValue = .GetFieldTokenValue(strToken)
                    Return strValue

                Case genmTokenType.gintTOKEN_TYPE_EMULATOR_KEY, genmTokenType.gintTOKEN_TYPE_TIME_VARIABLE
                    'EmulatorKeys
                    strValue = .GetEmulatorKeyTokenValue(strToken)
                    Return strValue

                Case genmTokenType.gintTOKEN_TYPE_VARIABLE
                    'Variable - use its current value in the expression
                    strValue = .GetVariableTokenValue(strToken)
                    Return strValue

                Case genmTokenType.gintTOKEN_TYPE_SPECIAL_ITEM
                    'Special Item
                    strValue = .GetSpecialTokenValue(strToken)
                    Return strValue

                Case genmTokenType.gintTOKEN_TYPE_NONE
                    Return strToken

                Case Else
                    Return strToken

            End Select
        End With

' Every Select branch returns, so this label is reached only through an error. The error is raised
' again with this method as its source.
Err_Renamed:
        Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod().ToString, Err.Description)

    End Function

    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Returns a variable's current value from the specified variable token.
    ''' </summary>
    ''' <param name="strVariableToken">The name of the variable token whose current value will be
    ''' retrieved.</param>
    ''' <returns>The current value of the variable.</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------------------------
    Public Function GetVariableTokenValue(ByRef strVariableToken As String) As String

        'Declarations

        Dim strVariableName As String = String.Empty
        Dim strValue As String = ""

        On Error GoTo Err_Renamed

        ' The name is the text between the two-character prefix and the last character: "[%Count]"
        ' gives "Count". The result stays "" when there is no variable collection, when the
        ' variable is missing, or after an unexpected error.
        GetVariableTokenValue = ""

        If mobjVariables Is Nothing Then

        Else

            'Get the variable name from the specified token
            strVariableName = Mid(strVariableToken, 3, Len(strVariableToken) - 3)

            'If the variable exists
            If mobjVariables.VariableExists(strVariableName) Then
                'Get its value.
                strValue = mobjVariables.RetrieveVariableValue(strVariableName, False)
                'If the variable is a numeric or date type
                If (mobjVariables.Variable(strVariableName).DataType = genmVariableDataType.intDATATYPE_NUMERICVAR) _
                        Or (mobjVariables.Variable(strVariableName).DataType = genmVariableDataType.intDATATYPE_DATEVAR) Then
                    'Convert value back to US format in order to recalculate the expression
                    mobjFTWin32.ConvertNumericToUSFormat(strValue)
                End If
                'Return the variable's value.
                GetVariableTokenValue = strValue
            Else

                'Throw an error.
                If mobjRunSettings Is Nothing Then
                Else
                    ' A missing variable is reported as an action error instead of being raised,
                    ' and the caller receives "".
                    mobjRunSettings.Error_Action.SetError(genmActionErrorType.MissingVariable, System.Reflection.MethodBase.GetCurrentMethod, strVariableName)
                End If

            End If

        End If

Exit_Function:
        On Error Resume Next

        Exit Function


Err_Renamed:
        Dim lngErrNbr As Integer
        Dim strErrDesc As String
        lngErrNbr = Err.Number
        strErrDesc = Err.Description
        If Not (mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & CStr(lngErrNbr) & ": '" & strErrDesc, 0, 0, False, genmTraceLineColor.gintCOLOR_BLACK, True, False)
        End If
        If (Not mobjRunSettings Is Nothing) Then
            mobjRunSettings.Error_Action.SetUnexpectedError(lngErrNbr, strErrDesc, System.Reflection.MethodBase.GetCurrentMethod)
        End If
        ' After tracing and reporting, the method returns the value already set, which is "".
        Resume Exit_Function

    End Function

    Public Function ExpandRepeatedEmulatorKeyTokens(ByVal strTokens As String) As String

        Dim iParens As Int32
        Dim i As Int32
        Dim intLen As Int32
        Dim intrepeat As Int32
        Dim strToken As String
        Dim strResult As String = ""
        Dim strBaseToken As String = ""
        Dim strrepeat As String = ""
        Dim c As String
        Dim lngErrNbr As Integer
        Dim strErrDesc As String

        On Error GoTo Err_Renamed

        ExpandRepeatedEmulatorKeyTokens = ""

        strToken = GetStringToken(strTokens)
        Do While strToken <> ""
            strrepeat = ""
            intrepeat = 0
            If Left(strToken, 2) = "[@" Then
                If Right(strToken, 2) = ")]" Then
                    'Search from the right for the open parenthesis to extract the repeat number
                    iParens = InStrRev(strToken, "(")
                    ' The count is the text between the last "(" and the closing ")]". For
                    ' "[@E(3)]", iParens is 4 and the length is 7 - 2 - 4 = 1, giving "3". Because
                    ' the search runs from the right, the name part may itself contain "(".
                    If iParens > 0 Then
                        'The repeated number of characters is in between the parentheses
                        intrepeat = CType(Mid(strToken, iParens + 1, Len(strToken) - 2 - iParens), Int32)
                        'Create the base token to repeat
                        strBaseToken = Mid(strToken, 1, iParens - 1) & "]"
                        'Repeat the base token
                        For i = 1 To intrepeat
                            strrepeat = strrepeat & strBaseToken
                        Next
                    End If
                End If
            ElseIf Left(strToken, 3) = "[T@" Then
                If Right(strToken, 2) = ")]" Then
                    'Search from the right for the open parenthesis to extract the wait time
                    iParens = InStrRev(strToken, "(")
                    If iParens > 0 Then
                        'The wait is in between the parentheses
                        intrepeat = CType(Mid(strToken, iParens + 1, Len(strToken) - 2 - iParens), Int32)
                        'Create the base token to repeat
                        strBaseToken = Mid(strToken, 1, iParens - 1) & "]"
                        'Repeat the base token
                        For i = 1 To intrepeat
                            strrepeat = strrepeat & strBaseToken
                        Next
                    End If
                End If
            End If


            ' A count of zero or less leaves strrepeat empty, so the original token is kept
            ' unchanged.
            If strrepeat <> "" Then
                strResult = strResult & strrepeat
            Else
                'Add the token to the result string
                strResult = strResult & strToken
            End If

            strToken = GetStringToken(strTokens)
        Loop

        ExpandRepeatedEmulatorKeyTokens = strResult

Exit_Function:
        On Error Resume Next

        Exit Function

Err_Renamed:
        lngErrNbr = Err.Number
        strErrDesc = Err.Description
        If Not (mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & CStr(lngErrNbr) & ": '" & strErrDesc, 0, 0, False, genmTraceLineColor.gintCOLOR_BLACK, True, False)
        End If
        ' The error is traced when tracing is on, and execution resumes at the statement after the
        ' one that failed.
        Resume Next

    End Function

    ''' <summary>
    ''' Performs the same expansion as ExpandRepeatedEmulatorKeyTokens, but only for "[^name(n)]"
    ''' tokens. Example: "[^T(2)]" becomes "[^T][^T]". Errors are skipped without tracing.
    ''' </summary>
    Public Function ExpandRepeatedVirtualKeyTokens(ByVal strTokens As String) As String

        Dim iParens As Int32
        Dim i As Int32
        Dim intLen As Int32
        Dim intrepeat As Int32
        Dim strToken As String
        Dim strResult As String = ""
        Dim strBaseToken As String = ""
        Dim strrepeat As String = ""
        Dim c As String

        On Error GoTo Err_Renamed

        ExpandRepeatedVirtualKeyTokens = ""

        strToken = GetStringToken(strTokens)
        Do While strToken <> ""
            strrepeat = ""
            intrepeat = 0
            If Left(strToken, 2) = "[^" Then
                If Right(strToken, 2) = ")]" Then
                    'Search from the right for the open parenthesis to extract the repeat number
                    iParens = InStrRev(strToken, "(")
                    If iParens > 0 Then
                        'The repeated number of characters is in between the parentheses
                        intrepeat = CType(Mid(strToken, iParens + 1, Len(strToken) - 2 - iParens), Int32)
                        'Create the base token to repeat
                        strBaseToken = Mid(strToken, 1, iParens - 1) & "]"
                        'Repeat the base token
                        For i = 1 To intrepeat
                            strrepeat = strrepeat & strBaseToken
                        Next
                    End If
                End If
            End If

            If strrepeat <> "" Then
                strResult = strResult & strrepeat
            Else
                'Add the token to the result string
                strResult = strResult & strToken
            End If

            strToken = GetStringToken(strTokens)
        Loop

        ExpandRepeatedVirtualKeyTokens = strResult

Exit_Function:

        Exit Function

Err_Renamed:

        Resume Next

    End Function

    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Tests the string to see if it contains a function.
    ''' </summary>
    ''' <param name="strFunction">The string to be tested.</param>
    ''' <returns>True if it contains a function.</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------------------------
    Public Function IsFunction(strFunction As String) As Boolean

        Dim objFunctionDef As CFunctionDef = Nothing
        Dim strFuncName As String = String.Empty
        Dim blnDoubleQuote = False
        Dim c As Char
        Dim strParseFunction As String = String.Empty
        Dim strParseArguments As String = String.Empty
        Dim numLeftParen As Integer = 0
        Dim numRightParen As Integer = 0

        On Error GoTo Err_Renamed

        IsFunction = False

        'Trim function.
        strFunction = Trim(strFunction)

        'If square brackets surround the formula, remove those.
        If InStr(strFunction, "[?") = 1 And
                InStrRev(strFunction, "]") = Len(strFunction) Then
            ' Removes the "[?" and the final "]", so "[?Now()]" becomes "Now()". strFunction is
            ' ByVal, so the trimming does not reach the caller.
            strFunction = Mid(strFunction, 3, Len(strFunction) - 3)
        End If

        ' Double quotes toggle a flag so that parentheses inside string literals are not counted.
        ' The name is every character before the first unquoted "(". Example: Left("(a",1) gives
        ' the name "Left" with one "(" and one ")".
        For Each c In strFunction
            If c = """" Then
                If blnDoubleQuote = False Then
                    blnDoubleQuote = True
                Else
                    blnDoubleQuote = False
                End If
            End If
            If Not blnDoubleQuote Then
                If c = "(" Then numLeftParen += 1
                If c = ")" Then numRightParen += 1
            End If
            If numLeftParen < 1 Then
                strFuncName += c
            End If
        Next

        'Attempt to look up function.
        objFunctionDef = mobjFunctionDefs.GetFunctionDefByName(strFuncName)

        'If the function exists, return true if is a legit function.
        If Not objFunctionDef Is Nothing Then
            ' A function with no parameters is accepted with or without parentheses. One with
            ' parameters needs equal, non-zero counts of parentheses; their order is not checked.
            If (objFunctionDef.ParamCount = 0) Or
                    (objFunctionDef.ParamCount > 0 And numLeftParen = numRightParen And numLeftParen > 0) Then
                IsFunction = True
            End If
        End If

Exit_Function:
        On Error Resume Next

        Exit Function

Err_Renamed:
        Dim lngErrNbr As Integer
        Dim strErrDesc As String
        lngErrNbr = Err.Number
        strErrDesc = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso
                mobjDiagnostics.IsTraceOn Then

            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod,
                                        lngErrNbr, strErrDesc, 0, genmTraceLineColor.gintCOLOR_RED)
        End If
        ' Errors are traced and the method returns False. This includes the case where the
        ' function definitions object is Nothing.
        Resume Exit_Function

    End Function

    ''' <summary>
    ''' Rebuilds "(p1,p2,...)" from the parameter array. Entries are trimmed and converted in place,
    ''' so the caller's array changes as well. The method returns False when a numeric
    ''' parameter is not numeric, in which case the text is still built, or when an error occurs.
    ''' </summary>
    Public Function ReconstructFormulaFromFunctParams(ByRef aryFunctionParams() As String,
                                                      ByRef objFunctionDefinition As CFunctionDef,
                                                      ByRef strResult As String) As Boolean

        Dim strReformed As String = String.Empty
        Dim intParamType As genmParameterType = Nothing
        Dim i As Integer = 0
        Dim lngLastParam As Integer = 0

        On Error GoTo Err_Renamed
        ReconstructFormulaFromFunctParams = True

        'Search for last array param with a value so we don't over or under
        'construct the formula with or without commas.
        If FindLastArrayParamWithAValue(aryFunctionParams, lngLastParam) = True Then

            For i = 0 To aryFunctionParams.Length - 1

                If aryFunctionParams(i) IsNot Nothing Then
                    aryFunctionParams(i) = Trim(aryFunctionParams(i))

                    ' ParamType is 1-based, so array entry i maps to parameter i + 1.
                    intParamType = objFunctionDefinition.ParamType(i + 1)

                    If i > 0 Then
                        'Starting with the 2nd parameter, we add commas between params.
                        strReformed = strReformed & ","
                    End If

                    'Handle the special case of functions.
                    If IsFunction(aryFunctionParams(i)) Then
                        'Leave as is.
                        strReformed = strReformed & aryFunctionParams(i)
                        'Otherwise, check param type to determine how to reconstruct.
                    Else
                        ' Reached only for parameters that are not functions; nested calls are
                        ' appended exactly as written.
                        Select Case intParamType
                            Case genmParameterType.intPARAM_BOOLEAN
                                ' CType accepts "True", "False" and numeric text, and the result
                                ' is appended as "True" or "False". Any other text raises an
                                ' error, which ends the method.
                                strReformed = strReformed & CType(aryFunctionParams(i),
                                                            Boolean)
                            Case genmParameterType.intPARAM_NUMERIC
                                aryFunctionParams(i) = Trim(aryFunctionParams(i))
                                If IsNumeric(aryFunctionParams(i)) Then
                                    ' Passing the value through Double normalises the text; for
                                    ' example, "007" becomes "7".
                                    aryFunctionParams(i) = CType(aryFunctionParams(i), Double)
                                Else
                                    ReconstructFormulaFromFunctParams = False
                                End If
                                strReformed = strReformed & aryFunctionParams(i)
                            Case genmParameterType.intPARAM_STRING
                                strReformed = strReformed & mobjFTWin32.QuoteWrap(aryFunctionParams(i), False)
                            Case Else
                                strReformed = strReformed & aryFunctionParams(i)
                        End Select
                    End If
                Else
                    ' A Nothing entry adds a placeholder comma only before the last parameter with
                    ' a value, so empty trailing entries add no commas. Example: {"a", Nothing,
                    ' "c"} with lngLastParam 2 gives "a,,c".
                    If i > 0 And i < lngLastParam Then
                        strReformed = strReformed & ","
                    End If
                End If

            Next
        End If
        ' When no parameter has a value, the result is "()".
        strReformed = "(" & strReformed & ")"

        'Set result.
        strResult = strReformed

Exit_Function:
        On Error Resume Next

        Exit Function

Err_Renamed:
        Dim lngErrNbr As Integer
        Dim strErrDesc As String
        lngErrNbr = Err.Number
        strErrDesc = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso
               mobjDiagnostics.IsTraceOn Then

            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod,
                                        lngErrNbr, strErrDesc, 0, genmTraceLineColor.gintCOLOR_RED)
        End If
        ' The method ends here after an error. strResult keeps the value the caller passed in, and
        ' the return value is False.
        ReconstructFormulaFromFunctParams = False
        Resume Exit_Function

    End Function

    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Replaces all the open and close braces in the string submitted, that do not occur
    ''' between double quotes, with an open bracket and a close bracket, respectively.
    ''' </summary>
    ''' <param name="strFunction">The string containing a function.</param>
    ''' <returns>A string with the open and close braces replaced with an open and close
    ''' bracket, respectively, or an empty string, if the braces do not match or it
    ''' encountered errors.</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------------------------
    Public Function ReturnFormulaTokens(ByVal strFunction As String) As String

        Dim s As String = String.Empty
        Dim idx As Char
        Dim brcLeft As Char = "{"c
        Dim brcRight As Char = "}"c
        Dim bktLeft As Char = "["c
        Dim bktRight As Char = "]"c
        Dim dblQuote As Char = """"c
        Dim blnDoubleQuote = False
        Dim strParseFunction As String = String.Empty
        Dim strParseArguments As String = String.Empty
        Dim c As Char
        Dim numLeftBrace As Integer = 0
        Dim numRightBrace As Integer = 0

        On Error GoTo Err_Renamed

        ReturnFormulaTokens = String.Empty

        'Replace all braces with square brackets.

        'Trim function.
        strFunction = Trim(strFunction)

        'Find and replace occurrences of open and close brace that do not
        'occur between double quotes.
        For Each c In strFunction
            If c = dblQuote Then
                If blnDoubleQuote = False Then
                    blnDoubleQuote = True
                Else
                    blnDoubleQuote = False
                End If
            End If
            ' Braces inside double quotes are copied unchanged. Example: {%X}="{a}" becomes
            ' [%X]="{a}".
            If Not blnDoubleQuote Then
                If c = brcLeft Then
                    c = bktLeft
                    numLeftBrace += 1
                End If
                If c = brcRight Then
                    c = bktRight
                    numRightBrace += 1
                End If
            End If
            s += c
        Next

        ' Only the counts of braces are compared, so "}{" still passes. Unequal counts return "".
        If numLeftBrace = numRightBrace Then
            ReturnFormulaTokens = s
        End If

Exit_Function:
        On Error Resume Next
        Exit Function

Err_Renamed:
        Dim lngErrNbr As Integer
        Dim strErrDesc As String
        lngErrNbr = Err.Number
        strErrDesc = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso
               mobjDiagnostics.IsTraceOn Then

            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod,
                                        lngErrNbr,
                                        strErrDesc, 0, genmTraceLineColor.gintCOLOR_RED)
        End If
        Resume Exit_Function

    End Function

    ''' <summary>
    ''' Returns True when any prefix and any "]" appear anywhere in the string; their order is not
    ''' checked, so "]x[%" returns True. "[T@" is not listed, so a string whose only token is a time
    ''' token returns False.
    ''' </summary>
    Public Function StringContainsTokens(ByVal strValueToCheck As String) As Boolean

        'Declarations
        Dim blnIsToken1 As Boolean = False
        Dim blnIsToken2 As Boolean = False
        Dim blnIsToken As Boolean = False

        On Error GoTo Err_Renamed

        'If the string contains a token prefix and a closing bracket then this string
        'may be a valid token; otherwise, it is not
        If InStr(1, strValueToCheck, "[!", CompareMethod.Binary) > 0 Or
                InStr(1, strValueToCheck, "[%", CompareMethod.Binary) > 0 Or
                InStr(1, strValueToCheck, "[*", CompareMethod.Binary) > 0 Or
                InStr(1, strValueToCheck, "[?", CompareMethod.Binary) > 0 Or
                InStr(1, strValueToCheck, "[^", CompareMethod.Binary) > 0 Or
                InStr(1, strValueToCheck, "[#", CompareMethod.Binary) > 0 Or
                InStr(1, strValueToCheck, "[@", CompareMethod.Binary) > 0 Then

            blnIsToken1 = True

        End If

        'If a token prefix and a closing bracket exist in the string, then this string
        'is a valid token.
        If InStr(1, strValueToCheck, "]", CompareMethod.Binary) > 0 Then blnIsToken2 = True

        If blnIsToken1 And blnIsToken2 Then blnIsToken = True

Exit_Function:
        On Error Resume Next

        'Return the boolean value
        StringContainsTokens = blnIsToken

        Exit Function

Err_Renamed:
        ' Errors resume at the next statement, and the result defaults to False.
        Resume Next

    End Function

    ''' <summary>
    ''' Checks that the item a token names is present: a database field, a variable, a special item
    ''' or loop, or a lookup list. A token that does not end in "]" returns False with no message.
    ''' strMessage is set only on failure. Virtual key, loop tracer, emulator key and time tokens
    ''' are reported as invalid.
    ''' </summary>
    Public Function TokenExists(ByVal strToken As String, ByRef strMessage As String) As Boolean

        'Declarations

        Dim objSpecialItems As CSpecialItems
        Dim blnTokenExists As Boolean = False
        Dim strFuncName As String = String.Empty
        Dim strString As String = String.Empty
        Dim enumSpecItem As genmSpecialItems
        Dim intSpecItemType As Integer 'Loop variables
        Dim enumLoopType As genmLoopType
        Dim strLoopingGUID As String = String.Empty
        Dim strFoundGUID As String = String.Empty

        On Error GoTo Err_Renamed

        'Trim the string
        strToken = Trim(strToken)

        'If the token does not end with a ']', then return false.
        If Microsoft.VisualBasic.Right(strToken, 1) <> "]" Then Exit Function

        'Handle the different types of tokens
        Select Case Left(strToken, 2)

            Case "[!"

                'Remove the open and close square brackets from the database field token,
                'and check to see if the field exists.
                With Me.mobjEngine_Database
                    If .RecIsNothing Then
                        strMessage = "No database loaded."
                    Else
                        ' The field name is the text between the two-character prefix and the
                        ' closing "]".
                        If .FieldExists(Mid(strToken, 3, Len(strToken) - 3)) = True Then
                            'It exists
                            blnTokenExists = True
                        Else
                            strMessage = "The database field does not exist."
                        End If
                    End If
                End With

            Case "[%"
                With mobjVariables
                    If .VariableExists(Mid(strToken, 3, Len(strToken) - 3)) = True Then
                        'It exists
                        blnTokenExists = True
                    Else
                        strMessage = "The variable does not exist."
                    End If
                End With

            ' Special items whose type lies from siReportsPath to siSearchText exist only inside a
            ' running loop that has a tracker registered. All other types count as present.
            Case "[*"

                'Get the special item type from the token.
                objSpecialItems = New CSpecialItems

                strString = String.Empty

                'Get the special item type.
                enumSpecItem = objSpecialItems.GetItemTypeFromKey(Mid(strToken, 3, Len(strToken) - 3))

                'If a valid extract token
                If enumSpecItem < genmSpecialItems.siReportsPath Or
                        enumSpecItem > genmSpecialItems.siSearchText Then
                    'It is present
                    blnTokenExists = True
                Else
                    'Search for a valid Loop Tracer token.
                    If mobjScriptProject.CurrentlyInLoop(strFoundGUID, enumLoopType, strLoopingGUID, 0) = True Then
                        ' The tracker must match both the found loop GUID and the current stack
                        ' count, so a loop entered at a different stack depth does not count.
                        Dim intStackLevel As Integer = mobjStack.StackItems.StackCount
                        If Me.mobjLoopTrackers.ItemExistsByGUIDStackLevel(strFoundGUID, intStackLevel) Then
                            'It exists
                            blnTokenExists = True
                        Else
                            strMessage = "The loop does not exist."
                        End If
                    Else
                        strMessage = "The loop does not exist."
                    End If
                End If

            Case "[?"

                'Exception:
                '"[?Lookup(
                If InStr(UCase(strToken), "[?LOOKUP(") = 1 Then

                    ' "[?Lookup(" is 9 characters long. Starting at 11 also skips the character
                    ' that opens the list name, and the length drops the trailing ")]". Example:
                    ' [?Lookup("List",X)] gives List",X).
                    Dim strParseFunction As String = Mid(strToken, 11, Len(strToken) - 11) 'Extract the formula from [?Lookup(FLD,List!,RET,EXT) 
                    Dim intcommaup As Integer = InStr(strParseFunction, ",")
                    ' Without a comma the method returns False and leaves strMessage unchanged.
                    If intcommaup = 0 Then Exit Function
                    ' Keeps the text before the first comma minus its last character, so List",X)
                    ' gives "List".
                    strParseFunction = Mid(strParseFunction, 1, intcommaup - 2)  'returns "List

                    If Me.mobjLookupLists.LookupListExists(strParseFunction) Then
                        blnTokenExists = True
                    Else
                        strMessage = "The lookUp list does Not exist."
                    End If

                Else
                    ' Any other "[?" formula is accepted without checking.
                    blnTokenExists = True

                End If

            Case Else
                strMessage = "The token is invalid."
        End Select

Exit_Function:
        On Error Resume Next

        'Set objects to nothing
        objSpecialItems = Nothing

        'Return the boolean value
        TokenExists = blnTokenExists

        Exit Function

Err_Renamed:
        Dim lngErrNbr As Integer
        Dim strErrDesc As String
        lngErrNbr = Err.Number
        strErrDesc = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNbr,
                                        strErrDesc, 0, genmTraceLineColor.gintCOLOR_RED)
        End If
        ' Errors are traced and the method ends, so the result reflects only the checks that
        ' completed.
        Resume Exit_Function

    End Function


#End Region

#End Region

End Class
