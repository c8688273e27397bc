Imports JalriRel
Imports EvlaRo
Imports GalvoTra
Imports FTScriptProject
Imports LansaVik
Imports FenreBex
Imports FTWin32
Imports System.ComponentModel
Imports MiraRex

Partial Public Class CEngine_Tokens

    '...........................................................................................................
    ' ENGINE 3.0 Special functions
    '...........................................................................................................
    ''' <summary>
    ''' Processes all special or data functions defined in the FTprojectSettings IniFile.
    ''' Can also be use to Evaluate special Functions as Parameters.
    ''' </summary>
    ''' <param name="strFormula">Function to process (data function)</param>
    ''' <param name="strResult">Result of the function</param>
    Private Function EvaluateAllFunctions(ByVal strFormula As String, ByRef strResult As String) As Boolean

        On Error GoTo errHandler
        Dim objFunctionDef As CFunctionDef = Nothing
        Dim intOpenParenthesisPos As Integer
        Dim intClosedParenthesisPos As Integer
        Dim strFunctionName As String = ""
        Dim strFormulaworkstr As String = ""
        Dim strFunctionParamStr As String = ""
        Dim strFunctionParams() As String
        Dim strFuncEvaluationtStr As String = ""
        Dim strParameter As String = ""

        ' Every exit path reports failure unless it is explicitly set to True later.
        EvaluateAllFunctions = False
        strFormulaworkstr = Trim(strFormula)
        ' we could have a formula that start with the [? tag ]
        If InStr(strFormulaworkstr, "[?") = 1 And InStrRev(strFormulaworkstr, "]") = Len(strFormulaworkstr) Then
            ' Strips the leading "[?" and the trailing "]". For example, "[?F(x)]" has length 7,
            ' so Mid from position 3 for 4 characters gives "F(x)".
            strFormulaworkstr = Mid(strFormulaworkstr, 3, Len(strFormulaworkstr) - 3) ' we evaluate what is between the [? ]
        End If

        intOpenParenthesisPos = InStr(strFormulaworkstr, "(")
        ' The last ")" is used so that nested calls stay inside the parameter string. For example,
        ' "A(B(1),2)" gives the name "A" and the parameters "B(1),2".
        intClosedParenthesisPos = InStrRev(strFormulaworkstr, ")")
        ' If either parenthesis is missing, the whole text is taken as the name and the parameter
        ' string stays empty.
        If intOpenParenthesisPos = 0 Or intClosedParenthesisPos = 0 Then
            ' this is a function with no parameter
            strFunctionName = strFormulaworkstr
        Else
            strFunctionName = Trim(Left(strFormulaworkstr, intOpenParenthesisPos - 1))
            strFunctionParamStr = Trim(Mid(strFormulaworkstr, intOpenParenthesisPos + 1, intClosedParenthesisPos - intOpenParenthesisPos - 1))
        End If

        objFunctionDef = mobjFunctionDefs.GetFunctionDefByName(strFunctionName)
        If Not objFunctionDef Is Nothing Then
            Dim intParamCount As Integer
            intParamCount = objFunctionDef.ParamCount
            strFunctionParams = ParseParameters(strFunctionParamStr, intParamCount)  ' this will parse the function parameter into an array
            ' Check if we need to add default value for the parameters. This may happen only if the FUNCT has been changed from the Project Settings
            ' or, if there is a need to change a parameter type for a specific FUNCT.
            Select Case UCase(objFunctionDef.FunctionName)
                ' Only these names get default values for their optional parameters. The match
                ' ignores case because of UCase.
                Case "AND", "OR", "NONE"
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Entering The case for " & objFunctionDef.FunctionName & " to fill in the default values for the optional parameters", 0, 0, False, genmTraceLineColor.Black, True, False)
                        End If
                    End If
                    ' Check for any new OPTIONAL parameters and replace FunctionParams() value with default value
                    Call UpdateDefaultParameters(strFunctionParams, objFunctionDef)
            End Select

            If intParamCount > 0 Then
                ' we update the parameters that could be function to their evaluated values 
                Dim intCounter As Integer
                Dim strEvaParam As String
                ' This reads exactly intParamCount entries, so ParseParameters must return at
                ' least that many.
                For intCounter = 0 To intParamCount - 1
                    strParameter = strFunctionParams(intCounter)
                    If IsFunction(strParameter) = True Then
                        strEvaParam = ""
                        ' This recursive call resolves the innermost functions first. One failure
                        ' makes the whole formula fail with an empty result.
                        If EvaluateAllFunctions(strParameter, strEvaParam) = True Then
                            strFunctionParams(intCounter) = strEvaParam
                        Else
                            ' if one of the parameter function could not be evaluated we return ""
                            strResult = ""
                            ' This leaves while the return value is still False, and it skips the
                            ' cleanup at Exit_Function.
                            Exit Function
                        End If
                    End If
                Next
            End If

            If objFunctionDef.Category = genmFunctionCategory.Special Then
                ' Parameter Type must be re-assessed because it was a Function and it is now evaluated 
                ' we assume the value returned is a text.
                Dim intCounter As Integer
                For intCounter = 0 To intParamCount - 1
                    If IsFunction(strFunctionParams(intCounter)) = True Then
                        ' ParamName and ParamType are 1-based, while strFunctionParams is 0-based,
                        ' hence intCounter + 1.
                        strFunctionParams(intCounter) = EvaluateParameter(strFunctionParams(intCounter), objFunctionDef.ParamName(intCounter + 1), objFunctionDef.FunctionName, objFunctionDef.ParamType(intCounter + 1))
                    End If
                Next
                If EvaluateSpecialFunction(objFunctionDef, strFunctionParams, strResult) = True Then
                    If objFunctionDef.ReturnType = genmParameterType.Text Then
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn = True Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "objFunctionDef.ReturnType = genmParameterType.Text -> BEF ConvertLiteralStringToFormulaStringParam() -> strResult='" & strResult & "'", 0, 0, False, genmTraceLineColor.Black, True, False)
                            End If
                        End If
                        ' Text results are turned back into formula string parameter form so the
                        ' caller can embed them in a formula.
                        strResult = ConvertLiteralStringToFormulaStringParam(strResult, True, True)
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn = True Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "objFunctionDef.ReturnType = genmParameterType.Text -> AFT ConvertLiteralStringToFormulaStringParam() -> strResult='" & strResult & "'", 0, 0, False, genmTraceLineColor.Black, True, False)
                            End If
                        End If
                    End If
                    EvaluateAllFunctions = True
                Else
                    ' The result is cleared and the return value stays False when the special
                    ' function fails.
                    strResult = ""
                End If

            Else
                ' Regular command
                strFuncEvaluationtStr = ""
                EvaluateAllFunctions = ReconstructFormulaFromFunctParams(strFunctionParams, objFunctionDef, strFuncEvaluationtStr)
                ' For regular functions the result is the name followed by the rebuilt parameter
                ' text, not an evaluated value.
                strResult = strFunctionName & strFuncEvaluationtStr

            End If

        Else
            ' the function name was not recognized
            strResult = ""
        End If

Exit_Function:
        ' Cleanup must never raise, because the handler would then loop back here.
        On Error Resume Next
        objFunctionDef = Nothing
        Exit Function

errHandler:
        Dim errNumber As Integer
        Dim errDescription As String
        errNumber = Err.Number
        errDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, errNumber, errDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        ' Execution continues at the cleanup and the function reports failure with an empty
        ' result. The error is only visible when tracing is on.
        EvaluateAllFunctions = False
        strResult = ""
        Resume Exit_Function

    End Function

End Class
