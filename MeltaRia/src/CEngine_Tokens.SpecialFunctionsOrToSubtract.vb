' Evaluates a set of special token functions: a logical OR, Pi, power, proper-casing of text,
' range, remainder and subtraction, plus a helper that finds the last non-Nothing slot of a
' parameter array. Each evaluator receives the function's arguments as an array of strings, writes
' its answer as text into the ByRef result, and returns True only when a result was produced. They
' all share the class's mobjDiagnostics object, checking it for Nothing and for tracing being on
' before each use. Runtime errors are logged through it rather than raised. Option Strict Off lets
' Double results be assigned straight to the String result.
Option Strict Off
Option Explicit On

Imports EvlaRo
Imports GalvoTra

Partial Public Class CEngine_Tokens

#Region " private module variables  "

#End Region
#Region "EvaluateSpecialFunction Functions"

    ''' <summary>
    ''' Evaluates the token with the mathematical OR function.
    ''' </summary>
    ''' <param name="aryFunctionParams">
    ''' Parameters to be calculated (Single value as a string).
    ''' At least 2 are required.
    ''' </param>
    ''' <param name="strResult">
    ''' True or False based on all values as a boolean.
    ''' </param>
    ''' <returns>
    '''true if successful, false otherwise
    ''' </returns>
    ''' <remarks></remarks>
    Private Function EvaluateSpecialFunction_Or(ByRef aryFunctionParams As String(), ByRef strResult As String) As Boolean

        ' Result accumulator. It starts False, so a list whose values are all false, zero or
        ' unrecognised yields "False".
        Dim intIndex As Integer = 0
        Dim bolResult As Boolean = False
        Dim bolBooleanToCheck As Boolean = False
        Dim strTokenResult As String = String.Empty
        Dim intErrorNumber As Integer
        Dim strErrorDescription As String

        ' An error raised before the answer is stored returns False with an empty result to the
        ' caller, not an exception, because the handler logs it and leaves through ExitFunction.
        On Error GoTo ErrorHandler
        ' Every trace call in this file is guarded this way: nothing is logged when
        ' mobjDiagnostics is Nothing or tracing is off, so evaluation does not depend on
        ' diagnostics being present.
        If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.LogicFunction)
        ' Result and return value are reset first, so the early exits (too few parameters, a
        ' Nothing parameter, an error) report False with an empty string.
        strResult = ""
        EvaluateSpecialFunction_Or = False

        ' Fewer than two arguments counts as a call error. Only a trace line is written, and the
        ' method falls through to ExitFunction returning False.
        If aryFunctionParams.Length < 2 Then
            If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The Function MUST have at least 2 Parameters, it is REQUIRED but NOT provided!.", 0, 0, False, genmTraceLineColor.Standard, True, False)
        Else
            ' Every parameter is examined even after a true one is found; there is no
            ' short-circuit. A Nothing parameter later in the list therefore still fails the whole
            ' call: {"0","TRUE"} gives "True", while {"1",Nothing} returns False.
            For intIndex = 0 To aryFunctionParams.Length - 1
                'Examine The param in the ary
                If Not aryFunctionParams(intIndex) Is Nothing Then
                    strTokenResult = CStr(aryFunctionParams(intIndex))
                    'This is ugly but it's quick (simple if)
                    If IsNumeric(strTokenResult) Then
                        ' A numeric string converts through CBool: zero is False, and any other
                        ' number, such as "2" or "-1", is True.
                        bolBooleanToCheck = CBool(strTokenResult)
                        If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The value in parameter (" & CStr(intIndex) & ") is [" & strTokenResult & "] and the boolean for comparison is -> " & CStr(bolBooleanToCheck) & ".", 0, 0, False, genmTraceLineColor.Standard, True, False)
                    Else
                        ' Text is matched case-insensitively after trimming, so " true " and
                        ' "True" both count. Any other text, such as "yes", is logged and counts
                        ' as False rather than failing the call.
                        If Trim(UCase(strTokenResult)) = "TRUE" Then
                            bolBooleanToCheck = True
                        ElseIf Trim(UCase(strTokenResult)) = "FALSE" Then
                            bolBooleanToCheck = False
                        Else
                            If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The value in parameter (" & CStr(intIndex) & ") is [" & strTokenResult & "]. This cannot be evaluated as a boolean.", 0, 0, False, genmTraceLineColor.Standard, True, False)
                            bolBooleanToCheck = False
                        End If
                        If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The value in parameter (" & CStr(intIndex) & ") is [" & strTokenResult & "] and the boolean for comparison is -> " & CStr(bolBooleanToCheck) & ".", 0, 0, False, genmTraceLineColor.Standard, True, False)
                    End If
                    'if any parm is true then the answer is true for OR
                    If bolBooleanToCheck Then
                        ' Once set, bolResult is never cleared, so one true parameter anywhere
                        ' makes the OR true.
                        bolResult = True
                        If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The value in parameter (" & CStr(intIndex) & ") is [" & strTokenResult & "] and the boolean for comparison is -> " & CStr(bolBooleanToCheck) & " strResult is -> " &
                                                                                                                                    CStr(bolResult) & ".", 0, 0, False, genmTraceLineColor.Standard, True, False)
                    End If
                Else
                    ' A Nothing slot aborts the evaluation with False and an empty result.
                    If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The value in parameter (" & CStr(intIndex) & ") is ""NOTHING"", there must values in all parameters to evaluate for a valid OR.", 0, 0, False, genmTraceLineColor.Standard, True, False)
                    GoTo ExitFunction
                End If
            Next intIndex
            ' CStr of a Boolean gives "True" or "False", which is the text handed back to the
            ' caller.
            strResult = CStr(bolResult)
            EvaluateSpecialFunction_Or = True

            If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The return value for EvaluateSpecialFunction_Or is -> " & CStr(EvaluateSpecialFunction_Or) & " and  strResult is -> " & CStr(bolResult) & ".", 0, 0, False, genmTraceLineColor.Standard, True, False)
        End If

ExitFunction:
        ' Errors are suppressed from here so that a failing trace-exit call cannot jump back into
        ' ErrorHandler and loop between the two labels.
        On Error Resume Next
        If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.LogicFunction)
        Exit Function

ErrorHandler:
        ' Error details are captured before any further call can reset the Err object.
        intErrorNumber = Err.Number
        strErrorDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Failure)
        GoTo ExitFunction
    End Function

    ''' <summary>
    ''' Evaluates the token with the mathematical Pi function.
    ''' </summary>
    ''' <param name="strParams">
    ''' Parameters to be calculated (Single value as a string).
    ''' Number of decimal places (0 to 14, default 2).
    ''' </param>
    ''' <param name="strResult">
    ''' Value as string representing Pi rounded to the decimal places.
    ''' </param>
    ''' <returns>
    '''true if successful, false otherwise
    ''' </returns>
    ''' <remarks></remarks>
    Private Function EvaluateSpecialFunction_Pi(ByRef strParams As String(), ByRef strResult As String) As Boolean

        ' Stays False until the rounded value is stored; the cleanup lines use it to substitute
        ' "0".
        Dim bolReturn As Boolean = False
        Dim intDecimalPlaces As Integer = 0
        Dim intErrorNumber As Integer
        Dim strErrorDescription As String

        ' Unlike the OR evaluator, the handler here ends with Resume Next. After logging an error,
        ' execution continues with the statement after the one that failed and still reaches the
        ' normal trace and return code.
        On Error GoTo ErrorHandler

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.MathFunction)
                ' Only the first parameter is read, so the array must have at least one slot. Its
                ' value is logged whether present or Nothing.
                If strParams(0) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(0)=Nothing!)", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(0)='" & strParams(0) & "')", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                End If
            End If
        End If

        ' Decimal places are clamped to 0..14: missing or non-numeric gives 2, negative gives 0,
        ' and 14 or more gives 14. CInt rounds a fractional count to the nearest even integer at
        ' midpoints, so "2.5" gives 2. For example, "3" yields 3.142 and "20" yields
        ' 3.14159265358979.
        If strParams(0) Is Nothing OrElse Not IsNumeric(strParams(0)) Then
            intDecimalPlaces = 2
        Else
            If CInt(strParams(0)) < 0 Then
                intDecimalPlaces = 0
            ElseIf CInt(strParams(0)) >= 14 Then
                intDecimalPlaces = 14
            Else
                intDecimalPlaces = CInt(strParams(0))
            End If
        End If

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Decimal places -> " & intDecimalPlaces.ToString(), 0, 0, False, genmTraceLineColor.MathFunction, True, False)
        End If

        ' ToString formats with the current culture, so the decimal separator in the returned text
        ' follows the running thread's culture.
        strResult = Math.Round(Math.PI, intDecimalPlaces).ToString
        bolReturn = True

        ' From here on errors are ignored, so the closing trace lines cannot trigger the handler.
        On Error Resume Next
        ' Fallback text for an unsuccessful evaluation, the same "0" the power and range
        ' evaluators return.
        If Not bolReturn Then strResult = "0"

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & bolReturn.ToString() & " -> (strResult='" & strResult & "')", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.MathFunction)
            End If
        End If

        ' The function value is assigned last, after tracing, so the trace reports exactly what is
        ' returned.
        EvaluateSpecialFunction_Pi = bolReturn
        Exit Function

ErrorHandler:
        intErrorNumber = Err.Number
        strErrorDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Failure)
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Evaluates the token with the mathematical power function.
    ''' </summary>
    ''' <param name="strParams">
    ''' Parameters to be calculated (Single value as a string).
    ''' Requires 2 Parameters, optionally 3 for the decimal places.
    ''' </param>
    ''' <param name="strResult">
    ''' Value as string representing the rounded power.
    ''' </param>
    ''' <returns>
    '''true if successful, false otherwise
    ''' </returns>
    ''' <remarks></remarks>
    Private Function EvaluateSpecialFunction_Power(ByRef strParams As String(), ByRef strResult As String) As Boolean

        Dim bolReturn As Boolean = False
        Dim dblNumber As Double = 0.0
        Dim dblPower As Double = 0.0
        ' Default of two decimal places when no usable third parameter is supplied.
        Dim intDecimalPlaces As Integer = 2
        Dim intErrorNumber As Integer
        Dim strErrorDescription As String

        On Error GoTo ErrorHandler

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.MathFunction)
                ' The trace reads slots 0 through 2, and the body reads slot 2 as well. The
                ' caller's array must therefore have at least three slots, even when no rounding
                ' argument is given.
                If strParams(0) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(0)=Nothing!)", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(0)='" & strParams(0) & "')", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                End If
                If strParams(1) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(1)=Nothing!)", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(1)='" & strParams(1) & "')", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                End If
                If strParams(2) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(2)=Nothing!)", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(2)='" & strParams(2) & "')", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                End If
            End If
        End If

        'Number strParam 0.
        If strParams(0) Is Nothing OrElse Not IsNumeric(strParams(0)) _
        OrElse strParams(1) Is Nothing OrElse Not IsNumeric(strParams(1)) Then
            ' A missing or non-numeric base or exponent skips the calculation; CleanUp then sets
            ' the result to "0" and returns False.
            GoTo CleanUp
        End If
        dblNumber = CDbl(strParams(0))
        dblPower = CDbl(strParams(1))
        If strParams(2) IsNot Nothing AndAlso IsNumeric(strParams(2)) Then
            ' CInt rounds a fractional count to the nearest integer, e.g. "2.6" gives 3.
            intDecimalPlaces = CInt(strParams(2))
        Else
            intDecimalPlaces = 2
        End If
        ' Math.Round accepts only 0..15 digits, so the count is clamped on both sides: "-4"
        ' becomes 0 and "20" becomes 15.
        intDecimalPlaces = Math.Min(intDecimalPlaces, 15)
        intDecimalPlaces = Math.Max(intDecimalPlaces, 0)

        ' Math.Pow does not raise errors: a negative base with a fractional exponent yields NaN,
        ' overflow yields Infinity, and that text is returned with True. Example: "2","0.5","3"
        ' gives 1.414, and "2","10" gives 1024.
        strResult = Math.Round(Math.Pow(dblNumber, dblPower), intDecimalPlaces).ToString
        bolReturn = True

' Reached both after a successful calculation and by the GoTo above, so the "0" fallback and the
' closing trace run on either path.
CleanUp:
        On Error Resume Next
        If Not bolReturn Then strResult = "0"

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & bolReturn.ToString() & " -> (strResult='" & strResult & "')", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.MathFunction)
            End If
        End If

        EvaluateSpecialFunction_Power = bolReturn
        Exit Function

ErrorHandler:
        intErrorNumber = Err.Number
        strErrorDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Failure)
            End If
        End If
        ' Resumes at the statement after the failing one, so even after an error control flows on
        ' through CleanUp to the return.
        Resume Next
    End Function

    ''' <summary>
    ''' Evaluates the token by converting it to proper case and doing a search and replace on certain words.
    ''' </summary>
    ''' <param name="aryFunctionParams">
    ''' Parameters to be calculated (Single value as a string).
    ''' The first parameter is the text to convert.
    ''' </param>
    ''' <param name="strResult">
    ''' The text in proper case.
    ''' </param>
    ''' <returns>
    '''true if successful, false otherwise
    ''' </returns>
    ''' <remarks></remarks>
    Private Function EvaluateSpecialFunction_Proper(ByRef aryFunctionParams As String(), ByRef strResult As String) As Boolean

        Dim strProper As String
        Dim strPart1 As String
        Dim intIndex As Integer
        Dim intErrorNumber As Integer
        Dim strErrorDescription As String

        On Error GoTo ErrorHandler
        ' Defaults cover the error path: if anything fails, the handler exits with False and an
        ' empty result.
        EvaluateSpecialFunction_Proper = False
        strResult = ""

        ' StrConv ProperCase capitalises the first letter of each word and lowercases the rest.
        ' Every Replace below is written against that title-cased form.
        strProper = StrConv(aryFunctionParams(0), VbStrConv.ProperCase)

        ' Restores the post-office abbreviation that proper-casing turned into "Po" or "P.o.".
        strProper = strProper.Replace("Po Box", "PO Box")
        strProper = strProper.Replace("P.o. Box", "P.O. Box")

        ' Conjunctions, prepositions and articles are lowered only when they have a space on each
        ' side, so the first and last words of the text keep their capital. "War And Peace"
        ' becomes "War and Peace", but "And Then" is unchanged.
        strProper = strProper.Replace(" And ", " and ")
        strProper = strProper.Replace(" But ", " but ")
        strProper = strProper.Replace(" For ", " for ")
        strProper = strProper.Replace(" Nor ", " nor ")
        strProper = strProper.Replace(" Or ", " or ")
        strProper = strProper.Replace(" So ", " so ")
        strProper = strProper.Replace(" Yet ", " yet ")

        strProper = strProper.Replace(" At ", " at ")
        strProper = strProper.Replace(" By ", " by ")
        strProper = strProper.Replace(" In ", " in ")
        strProper = strProper.Replace(" Of ", " of ")
        strProper = strProper.Replace(" On ", " on ")
        strProper = strProper.Replace(" To ", " to ")

        strProper = strProper.Replace(" An ", " an ")
        strProper = strProper.Replace(" The ", " the ")
        ' This also lowers single-letter designators, turning "Suite A 1" into "Suite a 1". The
        ' block below must therefore run after it to put those letters back.
        strProper = strProper.Replace(" A ", " a ")

        ' Undoes the " A " lowering for unit and building letters: "Bldg A 5" goes to "Bldg a 5"
        ' above and back to "Bldg A 5" here.
        strProper = strProper.Replace("Box a ", "Box A ")
        strProper = strProper.Replace("Building a ", "Building A ")
        strProper = strProper.Replace("Bldg a ", "Bldg A ")
        strProper = strProper.Replace("Room a ", "Room A ")
        strProper = strProper.Replace("Rm a ", "Rm A ")
        strProper = strProper.Replace("Suite a ", "Suite A ")
        strProper = strProper.Replace("Ste a ", "Ste A ")

        ' Ordinal pass. The window starts at 1 because a digit must precede the suffix, and it
        ' stops at Length - 2, the last start of a two-character window. The bound is fixed at
        ' loop entry, which holds because each rewrite keeps the length unchanged. Text of two
        ' characters or fewer skips the loop.
        For intIndex = 1 To strProper.Length - 2
            ' Comparison is on an uppercased copy, so "St", "ST" and "st" all match.
            Select Case strProper.ToUpper.Substring(intIndex, 2)
                Case "ST", "ND", "RD", "TH"
                    If IsNumeric(strProper.Substring(intIndex - 1, 1)) Then
                        ' The suffix qualifies when it ends the text, is followed by a space, or
                        ' is followed by exactly one final character such as a period. "21St Ave"
                        ' becomes "21st Ave", and "3Rd." becomes "3rd.".
                        If intIndex = strProper.Length - 2 OrElse strProper.Substring(intIndex + 2, 1) = " " Or intIndex = strProper.Length - 3 Then
                            ' The string is rebuilt as prefix, lowercased suffix and remainder,
                            ' keeping its length so later indexes stay valid.
                            strPart1 = strProper.Substring(0, intIndex)
                            strPart1 = strPart1 & strProper.Substring(intIndex, 2).ToLower
                            strPart1 = strPart1 & strProper.Substring(intIndex + 2)
                            strProper = strPart1
                            ' Skips past the suffix and the character after it; with the loop's
                            ' own step, the next window starts four positions after the suffix
                            ' began.
                            intIndex = intIndex + 3
                        End If
                    End If
            End Select
        Next intIndex

        EvaluateSpecialFunction_Proper = True
        strResult = strProper

ExitFunction:
        On Error Resume Next
        Exit Function

ErrorHandler:
        intErrorNumber = Err.Number
        strErrorDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Failure)
        GoTo ExitFunction
    End Function


    ''' <summary>
    ''' Evaluates the token with the mathematical range function.
    ''' </summary>
    ''' <param name="strParams">
    ''' Parameters to be calculated (Single value as a string).
    ''' </param>
    ''' <param name="strResult">
    ''' Value as string representing the difference between the largest and smallest value.
    ''' </param>
    ''' <returns>
    '''true if successful, false otherwise
    ''' </returns>
    ''' <remarks></remarks>
    Private Function EvaluateSpecialFunction_Range(ByRef strParams As String(), ByRef strResult As String) As Boolean

        Dim bolReturn As Boolean = False
        Dim intIndex As Integer = 0
        Dim intListCount As Integer = 0
        Dim aryValues As Double()
        Dim dblLargestNumber As Double = 0.0
        Dim dblSmallestNumber As Double = 0.0
        Dim intValueIndex As Integer
        Dim intErrorNumber As Integer
        Dim strErrorDescription As String

        On Error GoTo ErrorHandler

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.MathFunction)
                If strParams(0) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(0)=Nothing!)", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(0)='" & strParams(0) & "')", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                End If
                If strParams(1) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(1)=Nothing!)", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(1)='" & strParams(1) & "')", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                End If
                If strParams(2) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(2)=Nothing!)", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(2)='" & strParams(2) & "')", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                End If
                If strParams(3) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(3)=Nothing!)", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(3)='" & strParams(3) & "')", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                End If
                If strParams(4) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(4)=Nothing!)", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(4)='" & strParams(4) & "')", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                End If
                If strParams(5) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(5)=Nothing!)", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (strParams(5)='" & strParams(5) & "')", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                End If
            End If
        End If

        'Count how many strParams are numeric (any two params can be blank).
        For intIndex = 0 To 5
            ' Slots 0 to 5 are read unconditionally, so the array must have at least six slots.
            ' Nothing and non-numeric text are simply not counted.
            If strParams(intIndex) IsNot Nothing AndAlso IsNumeric(strParams(intIndex)) Then intListCount += 1
        Next intIndex

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Total number of values -> (intListCount=" & intListCount.ToString() & ")", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
        End If

        ' With no numeric value there is nothing to compare, so CleanUp returns False with "0".
        If intListCount < 1 Then GoTo CleanUp

        intValueIndex = 0
        ' The array is sized to exactly the counted values. The fill loop applies the same test as
        ' the counting loop, so intValueIndex never passes the upper bound.
        ReDim aryValues(intListCount - 1)
        intValueIndex = 0
        For intIndex = 0 To 5
            If strParams(intIndex) IsNot Nothing AndAlso IsNumeric(strParams(intIndex)) Then
                aryValues(intValueIndex) = CDbl(strParams(intIndex))
                intValueIndex += 1
            End If
        Next intIndex

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEFORE sorting the array:", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                For intIndex = 0 To UBound(aryValues)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "aryValues(intIndex)='" & aryValues(intIndex).ToString() & "'", 1, 0, False, genmTraceLineColor.MathFunction, True, False)
                Next intIndex
            End If
        End If

        ' After the ascending sort the smallest value is first and the largest last, so the range
        ' is the difference of the two ends. Example: "5", blank, "12", "3" sorts to 3, 5, 12 and
        ' gives 9. A single value gives 0 with True.
        Array.Sort(Of Double)(aryValues)

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER sorting the array:", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                For intIndex = 0 To UBound(aryValues)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "aryValues(intIndex)='" & aryValues(intIndex).ToString() & "'", 1, 0, False, genmTraceLineColor.MathFunction, True, False)
                Next intIndex
            End If
        End If

        dblSmallestNumber = aryValues(0)
        dblLargestNumber = aryValues(UBound(aryValues))

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "LARGEST number -> " & dblLargestNumber.ToString(), 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "SMALLEST number -> " & dblSmallestNumber.ToString(), 0, 0, False, genmTraceLineColor.MathFunction, True, False)
            End If
        End If

        ' Formatted with ToString in the current culture and not rounded.
        strResult = (dblLargestNumber - dblSmallestNumber).ToString()
        bolReturn = True

CleanUp:
        On Error Resume Next
        If Not bolReturn Then strResult = "0"

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & bolReturn.ToString() & " -> (strResult='" & strResult & "')", 0, 0, False, genmTraceLineColor.MathFunction, True, False)
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.MathFunction)
            End If
        End If
        EvaluateSpecialFunction_Range = bolReturn
        Exit Function

ErrorHandler:
        intErrorNumber = Err.Number
        strErrorDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Failure)
            End If
        End If
        ' As in the power evaluator, execution resumes after the failing statement and ends
        ' through the normal return.
        Resume Next
    End Function

    ''' <summary>
    ''' Evaluates the token with the mathematical remainder function.
    ''' </summary>
    ''' <param name="aryFunctionParams">
    ''' Parameters to be calculated (Single value as a string).
    ''' Requires 2 Parameters, optionally 3 for Rounding value.
    ''' </param>
    ''' <param name="strResult">
    ''' Value as string representing the rounded remainder.
    ''' </param>
    ''' <returns>
    '''true if successful, false otherwise
    ''' </returns>
    ''' <remarks></remarks>
    Private Function EvaluateSpecialFunction_Remainder(ByRef aryFunctionParams As String(), ByRef strResult As String) As Boolean
        ' Number of parameters considered, capped at 2; it serves only to require that at least
        ' two are present.
        Dim intTotal As Integer = 0
        Dim dblTotal As Double = 0.0
        Dim intDecimals As Integer = 2
        Dim intErrorNumber As Integer = 0
        Dim strErrorDescription As String = ""

        On Error GoTo ErrorHandler
        EvaluateSpecialFunction_Remainder = False
        dblTotal = 0.0
        ' Under Option Strict Off the Double becomes the string "0", which the early exits return
        ' alongside False.
        strResult = dblTotal

        If aryFunctionParams.Length > 2 Then
            intTotal = 2
        Else
            intTotal = aryFunctionParams.Length
        End If

        If intTotal < 2 Then GoTo ExitFunction

        ' Or evaluates both checks; if either operand is non-numeric, the method exits with False
        ' and "0".
        If Not IsNumeric(aryFunctionParams(0)) Or _
           Not IsNumeric(aryFunctionParams(1)) Then GoTo ExitFunction

        ' VB Mod on Doubles works with fractions and keeps the sign of the dividend: "7.25" Mod
        ' "2" is 1.25, and "-7" Mod "3" is -1. A zero divisor gives NaN rather than an error.
        dblTotal = CDbl(aryFunctionParams(0)) Mod CDbl(aryFunctionParams(1))
        ' The rounding argument is read only when exactly three parameters are passed; with four
        ' or more, the default of 2 decimals is kept.
        If aryFunctionParams.Length = 3 Then
            If IsNumeric(aryFunctionParams(2)) Then
                intDecimals = CInt(aryFunctionParams(2))
            End If
        End If
        ' Math.Round rounds midpoints to even, so 1.25 with one decimal becomes 1.2. A decimal
        ' count outside 0..15 makes Math.Round throw, and the handler then returns False with the
        ' "0" set earlier.
        dblTotal = Math.Round(dblTotal, intDecimals)
        strResult = dblTotal
        EvaluateSpecialFunction_Remainder = True

ExitFunction:
        On Error Resume Next
        Exit Function

ErrorHandler:
        intErrorNumber = Err.Number
        strErrorDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Failure)
        GoTo ExitFunction
    End Function

    ''' <summary>
    ''' Evaluates the token with the mathematical subtract function.
    ''' </summary>
    ''' <param name="aryFunctionParams">
    ''' Parameters to be calculated (Single value as a string).
    ''' Limited to 5 (not checked), a sixth parameter gives the decimal places for rounding.
    ''' </param>
    ''' <param name="strResult">
    ''' Value as string representing the rounded difference.
    ''' </param>
    ''' <returns>
    '''true if successful, false otherwise
    ''' </returns>
    ''' <remarks></remarks>
    Private Function EvaluateSpecialFunction_Subtract(ByRef aryFunctionParams As String(), ByRef strResult As String) As Boolean
        Dim intTotal As Integer = 0
        Dim dblTotal As Double = 0.0
        Dim intDecimals As Integer = 2
        Dim intErrorNumber As Integer
        Dim strErrorDescription As String

        On Error GoTo ErrorHandler
        EvaluateSpecialFunction_Subtract = False
        dblTotal = 0.0
        strResult = dblTotal

        ' At most the first five parameters take part in the subtraction; a sixth is read only as
        ' the decimal count.
        If aryFunctionParams.Length > 5 Then
            intTotal = 5
        Else
            intTotal = aryFunctionParams.Length
        End If

        If intTotal < 2 Then GoTo ExitFunction

        ' The first parameter is the starting value, each later numeric one is subtracted, and
        ' non-numeric entries are skipped. If the first is not numeric the total stays 0, so
        ' {"x","4"} gives -4, while {"10","x","3"} gives 7.
        For intIndex As Integer = 0 To intTotal - 1
            If IsNumeric(aryFunctionParams(intIndex)) Then
                If intIndex = 0 Then
                    dblTotal = CDbl(aryFunctionParams(intIndex))
                Else
                    dblTotal = dblTotal - (CDbl(aryFunctionParams(intIndex)))
                End If
            End If
        Next intIndex

        ' Rounding is taken from slot 5 only when exactly six parameters arrive. For example,
        ' {"10","2.5","1","","","0"} totals 6.5, which rounds to even as 6.
        If aryFunctionParams.Length = 6 Then
            If IsNumeric(aryFunctionParams(5)) Then
                intDecimals = CInt(aryFunctionParams(5))
            End If
        End If

        dblTotal = Math.Round(dblTotal, intDecimals)
        ' Implicit Double-to-String conversion, allowed by Option Strict Off.
        strResult = dblTotal
        EvaluateSpecialFunction_Subtract = True

ExitFunction:
        On Error Resume Next
        Exit Function

ErrorHandler:
        intErrorNumber = Err.Number
        strErrorDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Failure)
        GoTo ExitFunction
    End Function

    ''' <summary>
    ''' Finds the last array parameter with a value in it.
    ''' </summary>
    ''' <param name="aryFunctionParams">array of function parameters to search</param>
    ''' <param name="intAryIndexOfLastValidValue">byref set to the highest index of the array that is not empty </param>
    ''' <returns>boolean value; true if data found, false otherwise</returns>
    ''' <remarks></remarks>
    Private Function FindLastArrayParamWithAValue(ByRef aryFunctionParams() As String, ByRef intAryIndexOfLastValidValue As Integer) As Boolean
        Dim intErrorNumber As Integer
        Dim strErrorDescription As String

        On Error GoTo ErrorHandler
        FindLastArrayParamWithAValue = False
        ' Set before the scan, so an empty array, an all-Nothing array, or an error such as a
        ' Nothing array leaves -1 and False.
        intAryIndexOfLastValidValue = -1

        ' Scanning backwards stops at the first slot that is not Nothing, and an empty string
        ' counts as a value. For {"a", Nothing, "", Nothing} the result is index 2 with True.
        For intIndex As Integer = aryFunctionParams.Length - 1 To 0 Step -1
            If aryFunctionParams(intIndex) IsNot Nothing Then
                intAryIndexOfLastValidValue = intIndex
                FindLastArrayParamWithAValue = True
                Exit For
            End If
        Next intIndex

ExitFunction:
        On Error Resume Next
        Exit Function

ErrorHandler:
        intErrorNumber = Err.Number
        strErrorDescription = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Failure)
        GoTo ExitFunction
    End Function


#End Region

End Class
