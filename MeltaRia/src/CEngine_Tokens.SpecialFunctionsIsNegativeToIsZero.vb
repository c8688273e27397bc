Option Strict Off
Option Explicit On

Imports EvlaRo
Imports GalvoTra
Imports FenreBex
Imports System.Reflection
Imports MiraRex

Partial Public Class CEngine_Tokens

    '*********************************************************************************
    '*
    'ILLUSTRATION:   @("Function" IsNegative(@("Number)))
    '*
    '*Purpose:   To determine if the passed in number represents a negative number
    '*Assumptions:   None.
    '*Results: The function returns "TRUE" if the number is a negative number
    '*         or "FALSE" if it is >=0.  It is up to the user to make sure that
    '*         the number passed in is actually a number.   If it is not a number
    '*         this function returns "FALSE".
    '*
    '*********************************************************************************
    Private Function EvaluateSpecialFunction_IsNegative(ByRef aryFunctionParams() As String, ByRef strResult As String) As Boolean

        ' Tests whether the first parameter is negative; any further parameters are ignored. The
        ' Boolean return only reports whether evaluation ran, while strResult carries the answer
        ' as text. Example: "-0.5" gives strResult "True". "0", "12", "abc" and "" all give
        ' "False", each with a return of True. An empty array returns False.
        Dim dblNumber As Double
        Dim strNumber As String
        Dim blnResult As Boolean
        Const mstrFunctionName As String = "EvaluateSpecialFunction_IsNegative"

        ' The indent and colour are captured once so the enter and exit trace lines carry
        ' identical values and pair up. They are declared before On Error so EXIT_FUNCTION can use
        ' them on every path.
        Dim intTraceIndent As Int32 = 0
        Dim mTraceLineColor As genmTraceLineColor = genmTraceLineColor.genmTraceLineColor_Function

        ' Any runtime error below jumps to PROC_ERR, which ends the function with a return of
        ' False. This includes a Nothing array reaching the Length check and a failed conversion.
        On Error GoTo PROC_ERR

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                ' The enter trace is written before the parameter check, so an early exit for an
                ' empty array still gets a matching exit line.
                mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod, intTraceIndent, mTraceLineColor)
            End If
        End If


        'initialize the vars
        dblNumber = -1
        strNumber = String.Empty
        blnResult = False

        ' Failure is the default. The statement that reports success runs only after strResult is
        ' written, so every early exit, or any error before that point, returns False with
        ' strResult as the caller passed it.
        EvaluateSpecialFunction_IsNegative = False

        'qualify the aryFunctionParams(0) to make sure it has params
        If aryFunctionParams.Length < 1 Then
            'if we got here then the function called with a empty string
            'otherwise we can assume the string is good because
            'it was validated in the parseFunctionParams method
            GoTo EXIT_FUNCTION
        End If

        'get the 0 param aryFunctionParams(0) from the array
        strNumber = aryFunctionParams(0)

        '*******************************************************************************
        'qualify the strNumber to make sure it is a number before worrying about if it
        'is negative or not
        '
        'make sure it is a number before comparing it
        If IsNumeric(strNumber) Then
            ' IsNumeric is checked first, so CDbl is reached only for text it accepts. Text that
            ' is not numeric skips both branches and leaves blnResult False. Both calls follow the
            ' current culture, so the machine settings decide which decimal and grouping
            ' separators are accepted.
            dblNumber = CDbl(strNumber)
            ' The comparison is strict, so zero is not negative. "-0" converts to negative zero,
            ' which is not below 0, so it also gives "False".
            If dblNumber < 0 Then
                blnResult = True
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                        "The number in aryFunctionParams(0) -> [" & aryFunctionParams(0) & "] is less than 0, " & " blnResult is => " & blnResult & ".", _
                        0, _
                        0, _
                        False, _
                        genmTraceLineColor.genmTraceLineColor_Info, _
                        True, _
                        False)
                    End If
                End If
            Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                        "The number in aryFunctionParams(0) is NOT less than 0, the value is -> [" & aryFunctionParams(0) & "]," & " blnResult is => " & blnResult & ".", _
                        0, _
                        0, _
                        False, _
                        genmTraceLineColor.genmTraceLineColor_Info, _
                        True, _
                        False)
                    End If
                End If
            End If
        End If

        '*******************************************************************************
        'now trace the length of the strNumber

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                "The number in aryFunctionParams(0) -> [" & aryFunctionParams(0) & "]" & " has a length of -> " & Len(aryFunctionParams(0)) & ".", _
                0, _
                0, _
                False, _
                genmTraceLineColor.genmTraceLineColor_Info, _
                True, _
                False)
            End If
        End If

        '***************************************************************************************
        'set the return value here
        strResult = blnResult

        ' strResult was just assigned from a Boolean. With Option Strict Off, the implicit
        ' conversion stores the text "True" or "False", and that text is what callers receive.
        ' Success is set before the last trace call, so an error raised inside that call still
        ' leaves a return of True.
        EvaluateSpecialFunction_IsNegative = True

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                "The function was successful and the blnResult is => " & blnResult & ".", _
                0, _
                0, _
                False, _
                genmTraceLineColor.genmTraceLineColor_Info, _
                True, _
                False)
            End If
        End If

EXIT_FUNCTION:

        ' Resume Next stops a failure in the exit trace from jumping to PROC_ERR, which would send
        ' control back here again. The function then ends with whatever return value it already
        ' holds.
        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If


        If mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), intTraceIndent, mTraceLineColor)
        End If

        Exit Function

PROC_ERR:

        Dim intErrNbr As Integer
        ' Err.Number and Err.Description are copied before the trace call, because another call
        ' can reset Err and the values to be logged would then be lost.
        intErrNbr = Err.Number
        Dim strErrDesc As String
        strErrDesc = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNbr, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        ' Leaving through EXIT_FUNCTION writes the exit trace on the error path too, which keeps
        ' enter and exit lines balanced. The return value is still False here unless the error
        ' came from the final success trace.
        GoTo EXIT_FUNCTION

    End Function

    '*********************************************************************************
    '*
    '*Purpose:   To determine if the passed in number represents a positive number
    '*Assumptions:   None.
    '*Results: The function returns "TRUE" if the number is >=0
    '*         or "FALSE" if it is negative.  It is up to the user to make sure that
    '*         the number passed in is actually a number.   If it is not a number
    '*         this function returns "FALSE".
    '*
    '*********************************************************************************
    Private Function EvaluateSpecialFunction_IsPositive(ByRef aryFunctionParams() As String, ByRef strResult As String) As Boolean

        ' Same pattern as IsNegative, but the test is >= 0, so zero counts as positive. Example:
        ' "0" and "-0" give "True", and "-0.01" gives "False". Non-numeric text gives "False" with
        ' a return of True. IsNegative and IsPositive are exact complements only for numeric text;
        ' for anything else both report "False".
        Dim dblNumber As Double
        Dim strNumber As String
        Dim blnResult As Boolean
        Const mstrFunctionName As String = "EvaluateSpecialFunction_IsPositive"

        Dim intTraceIndent As Int32 = 0
        Dim mTraceLineColor As genmTraceLineColor = genmTraceLineColor.genmTraceLineColor_Function

        On Error GoTo PROC_ERR

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), intTraceIndent, mTraceLineColor)
            End If
        End If


        'initialize the vars
        dblNumber = -1
        strNumber = String.Empty
        blnResult = False

        ' Failure stays the default until strResult has been written, so an empty array or an
        ' error returns False.
        EvaluateSpecialFunction_IsPositive = False

        'qualify the aryFunctionParams(0) to make sure it has params
        If aryFunctionParams.Length < 1 Then
            'if we got here then the function called with a empty string
            'otherwise we can assume the string is good because
            'it was validated in the parseFunctionParams method
            GoTo EXIT_FUNCTION
        End If

        'get the 0 param aryFunctionParams(0) from the array
        strNumber = aryFunctionParams(0)

        '*******************************************************************************
        'qualify the strNumber to make sure it is a number before worrying about if it
        'is negative or not
        '
        'make sure it is a number before comparing it

        If IsNumeric(strNumber) Then
            dblNumber = CDbl(strNumber)
            ' Negative zero satisfies >= 0, so "-0" reports "True" here and "False" in IsNegative.
            If dblNumber >= 0 Then
                blnResult = True
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                        "The number in aryFunctionParams(0) -> [" & aryFunctionParams(0) & "] is greater than 0, " & " blnResult is => " & blnResult & ".", _
                        0, _
                        0, _
                        False, _
                        genmTraceLineColor.genmTraceLineColor_Info, _
                        True, _
                        False)
                    End If
                End If
            Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                        "The number in aryFunctionParams(0) is NOT greater than 0, the value is -> [" & aryFunctionParams(0) & "]," & " blnResult is => " & blnResult & ".", _
                        0, _
                        0, _
                        False, _
                        genmTraceLineColor.genmTraceLineColor_Info, _
                        True, _
                        False)
                    End If
                End If
            End If
        End If

        '*******************************************************************************
        'now trace the length of the strNumber

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                "The number in aryFunctionParams(0) -> [" & aryFunctionParams(0) & "]" & " has a length of -> " & Len(aryFunctionParams(0)) & ".", _
                0, _
                0, _
                False, _
                genmTraceLineColor.genmTraceLineColor_Info, _
                True, _
                False)
            End If
        End If

        '***************************************************************************************
        'set the return value here
        strResult = blnResult

        ' As in IsNegative, strResult now holds the text "True" or "False", and success is set
        ' only after it has been written.
        EvaluateSpecialFunction_IsPositive = True

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                "The function was successful and the blnResult is => " & blnResult & ".", _
                0, _
                0, _
                False, _
                genmTraceLineColor.genmTraceLineColor_Info, _
                True, _
                False)
            End If
        End If

EXIT_FUNCTION:

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If


        If mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), intTraceIndent, mTraceLineColor)
        End If

        Exit Function

PROC_ERR:

        Dim intErrNbr As Integer
        intErrNbr = Err.Number
        Dim strErrDesc As String
        strErrDesc = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNbr, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        GoTo EXIT_FUNCTION

    End Function

    '*********************************************************************************
    '*
    'ILLUSTRATION @("Function" IsProper(@("String")))
    '*Purpose:   To determine if the passed in string is properly formatted
    '*Assumptions:   None.
    '*Results: The function returns "TRUE" if the strings match and we know
    '*         this is properly formatted
    '*
    '*********************************************************************************
    Private Function EvaluateSpecialFunction_IsProper(ByRef aryFunctionParams() As String, ByRef strResult As String) As Boolean

        ' Reports whether the first parameter comes back unchanged from
        ' EvaluateSpecialFunction_Proper, comparing the original text with that function's result.
        ' If that call reports failure, this function returns False and leaves strResult as
        ' passed. An empty array also returns False.
        Dim strParam1 As String
        Dim strProperParam1 As String
        ' Dim aryParams(1) gives indices 0 and 1. Only index 0 is filled, so
        ' EvaluateSpecialFunction_Proper receives a two-element array whose second element is
        ' Nothing.
        Dim aryParams(1) As String

        Dim blnResult As Boolean
        Const mstrFunctionName As String = "EvaluateSpecialFunction_IsProper"

        Dim intTraceIndent As Int32 = 0
        Dim mTraceLineColor As genmTraceLineColor = genmTraceLineColor.genmTraceLineColor_Function

        On Error GoTo PROC_ERR

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), intTraceIndent, mTraceLineColor)
            End If
        End If


        'initialize the vars
        strParam1 = String.Empty
        strProperParam1 = String.Empty
        blnResult = False

        EvaluateSpecialFunction_IsProper = False

        'qualify the aryFunctionParams(0) to make sure it has params
        If aryFunctionParams.Length < 1 Then
            'if we got here then the function called with a empty string
            'otherwise we can assume the string is good because
            'it was validated in the parseFunctionParams method
            GoTo EXIT_FUNCTION
        End If

        'get the 0 param from the array
        strParam1 = aryFunctionParams(0)
        ' strParam1 keeps the original text for the comparison. Whatever
        ' EvaluateSpecialFunction_Proper does with aryParams cannot change that variable.
        aryParams(0) = aryFunctionParams(0)

        ' The result of the call arrives through strProperParam1. The comparison below is the only
        ' test applied.
        If Not EvaluateSpecialFunction_Proper(aryParams, strProperParam1) Then
            GoTo EXIT_FUNCTION
        End If

        '*******************************************************************************
        'now qualify the two strings, if they match then set the strResult to True

        If strParam1 = strProperParam1 Then
            blnResult = True
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                    "The string in strParam1 -> [" & strParam1 & "] is proprly formatted, " & " blnResult is => " & blnResult, _
                    0, _
                    0, _
                    False, _
                    genmTraceLineColor.genmTraceLineColor_Info, _
                    True, _
                    False)
                End If
            End If
        Else
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                    "The string in strParam1 is NOT properly formatted, the value before the proper is -> [" & strParam1 & "] and the value after the proper is -> [" & strProperParam1 & "].", _
                    0, _
                    0, _
                    False, _
                    genmTraceLineColor.genmTraceLineColor_Info, _
                    True, _
                    False)
                End If
            End If
        End If

        '*******************************************************************************
        'now trace the length of the strParam1

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                "The string in strParam1 -> [" & strParam1 & "]" & " has a length of -> " & Len(strParam1) & ".", _
                0, _
                0, _
                False, _
                genmTraceLineColor.genmTraceLineColor_Info, _
                True, _
                False)
            End If
        End If

        '***************************************************************************************
        'set the return value here
        strResult = blnResult

        ' Success is set only after strResult has received the text "True" or "False".
        EvaluateSpecialFunction_IsProper = True

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                "The function was successful and the blnResult is => " & blnResult & ".", _
                0, _
                0, _
                False, _
                genmTraceLineColor.genmTraceLineColor_Info, _
                True, _
                False)
            End If
        End If

EXIT_FUNCTION:

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If


        If mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), intTraceIndent, mTraceLineColor)
        End If

        Exit Function

PROC_ERR:

        Dim intErrNbr As Integer
        intErrNbr = Err.Number
        Dim strErrDesc As String
        strErrDesc = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNbr, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        GoTo EXIT_FUNCTION

    End Function

    '*********************************************************************************
    '*
    '*Purpose:   To determine if the passed in string is quote wrapped
    '*Assumptions:   None.
    '*Results: The function returns "TRUE" if we know this is quote wrapped
    '*
    '*********************************************************************************
    Private Function EvaluateSpecialFunction_IsQuoteWrapped(ByRef aryFunctionParams() As String, ByRef strResult As String) As Boolean

        ' Reports "True" when the first parameter both starts and ends with a double-quote
        ' character. Single quotes do not count, and nothing between the ends is examined. A value
        ' that is just one double quote is both its own first and last character, so it also
        ' reports "True". An empty value yields two empty strings and reports "False".
        Dim strFirstChar As String
        Dim strLastChar As String

        Dim blnResult As Boolean
        Const mstrFunctionName As String = "EvaluateSpecialFunction_IsQuoteWrapped"

        Dim intTraceIndent As Int32 = 0
        Dim mTraceLineColor As genmTraceLineColor = genmTraceLineColor.genmTraceLineColor_Function

        On Error GoTo PROC_ERR

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), intTraceIndent, mTraceLineColor)
            End If
        End If


        'initialize the vars
        strFirstChar = String.Empty
        strLastChar = String.Empty
        blnResult = False

        EvaluateSpecialFunction_IsQuoteWrapped = False

        'qualify the aryFunctionParams(0) to make sure it has params
        If aryFunctionParams.Length < 1 Then
            'if we got here then the function called with a empty string
            'otherwise we can assume the string is good because
            'it was validated in the parseFunctionParams method
            GoTo EXIT_FUNCTION
        End If

        '*******************************************************************************
        'qualify the strParam1 to find the first char to find out if it is a quote
        strFirstChar = Left$(aryFunctionParams(0), 1)
        strLastChar = Right$(aryFunctionParams(0), 1)
        ' """" is the Visual Basic literal for a string holding one double-quote character.
        If strFirstChar = """" And strLastChar = """" Then
            blnResult = True
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                    "The string in aryFunctionParams(0) -> [" & aryFunctionParams(0) & "] is quotewrapped, " & " blnResult is => " & blnResult & ".", _
                    0, _
                    0, _
                    False, _
                    genmTraceLineColor.genmTraceLineColor_Info, _
                    True, _
                    False)
                End If
            End If
        Else
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                    "The string in aryFunctionParams(0) is NOT quotewrapped, the value is -> [" & aryFunctionParams(0) & "]," & " blnResult is => " & blnResult & ".", _
                    0, _
                    0, _
                    False, _
                    genmTraceLineColor.genmTraceLineColor_Info, _
                    True, _
                    False)
                End If
            End If
        End If

        '*******************************************************************************
        'now trace the length of the aryFunctionParams(0)

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                "The string in aryFunctionParams(0) -> [" & aryFunctionParams(0) & "]" & " has a length of -> " & Len(aryFunctionParams(0)) & ".", _
                0, _
                0, _
                False, _
                genmTraceLineColor.genmTraceLineColor_Info, _
                True, _
                False)
            End If
        End If

        '***************************************************************************************
        'set the return value here
        strResult = blnResult

        ' As in the other helpers, strResult holds the text "True" or "False" before success is
        ' reported.
        EvaluateSpecialFunction_IsQuoteWrapped = True

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                "The function was successful and the blnResult is => " & blnResult & ".", _
                0, _
                0, _
                False, _
                genmTraceLineColor.genmTraceLineColor_Info, _
                True, _
                False)
            End If
        End If

EXIT_FUNCTION:

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If


        If mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), intTraceIndent, mTraceLineColor)
        End If

        Exit Function

PROC_ERR:

        Dim intErrNbr As Integer
        intErrNbr = Err.Number
        Dim strErrDesc As String
        strErrDesc = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNbr, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        GoTo EXIT_FUNCTION

    End Function

    '*********************************************************************************
    '*
    'ILLUSTRATION:   field.specialFunctionIsSpace
    '*Purpose:   To determine if the field is a space ("" with no spaces)
    '*Assumptions:   None.
    '*Results: The function returns "TRUE" if the string holds only spaces
    '*
    '*********************************************************************************
    Private Function EvaluateSpecialFunction_IsSpace(ByRef aryFunctionParams() As String, ByRef strResult As String) As Boolean

        ' Reports "True" only for a non-empty value made entirely of characters that Trim$
        ' removes. Example: "   " (three spaces) gives "True", " a " gives "False", and "" gives
        ' "False" because the zero-length branch never sets blnResult. Trim$ does not remove tabs,
        ' so a value of only tabs gives "False". An empty array returns False and leaves strResult
        ' unchanged.
        Dim strParam1 As String
        Dim blnResult As Boolean
        Const mstrFunctionName As String = "EvaluateSpecialFunction_IsSpace"

        Dim intTraceIndent As Int32 = 0
        Dim mTraceLineColor As genmTraceLineColor = genmTraceLineColor.genmTraceLineColor_Function

        On Error GoTo PROC_ERR

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), intTraceIndent, mTraceLineColor)
            End If
        End If


        'initialize the vars
        strParam1 = String.Empty
        blnResult = False

        EvaluateSpecialFunction_IsSpace = False

        'qualify the aryFunctionParams(0) to make sure it has params
        If aryFunctionParams.Length < 1 Then
            'if we got here then the function called with a empty string
            'otherwise we can assume the string is good because
            'it was validated in the parseFunctionParams method
            GoTo EXIT_FUNCTION
        End If

        'get the 0 param aryFunctionParams(0) from the array
        strParam1 = aryFunctionParams(0)

        '*******************************************************************************
        'now get the length of the strParam1, if it is 0 then it is blank
        'otherwise process it

        If Len(strParam1) = 0 Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                    "The string in strParam1 -> [" & strParam1 & "] is blank " & " blnResult is => " & blnResult, _
                    0, _
                    0, _
                    False, _
                    genmTraceLineColor.genmTraceLineColor_Info, _
                    True, _
                    False)
                End If
            End If
        Else
            'trim the string to see if it is ""
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                    "The string in strParam1 is NOT blank, the value before the trim is -> [" & strParam1 & "].", _
                    0, _
                    0, _
                    False, _
                    genmTraceLineColor.genmTraceLineColor_Info, _
                    True, _
                    False)
                End If
            End If
            ' strParam1 is overwritten with the trimmed text. The length trace after this block
            ' therefore reports the trimmed length, e.g. 0 for a value of only spaces, not the
            ' original length.
            strParam1 = Trim$(strParam1)
            If Len(strParam1) > 0 Then
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                        "The string in strParam1 -> [" & strParam1 & "] is NOT blank after the trim and" & " blnResult is => " & blnResult, _
                        0, _
                        0, _
                        False, _
                        genmTraceLineColor.genmTraceLineColor_Info, _
                        True, _
                        False)
                    End If
                End If
            Else
                ' Only reached when the original value was non-empty and trimming removed every
                ' character.
                blnResult = True
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                        "The string in strParam1 -> [" & strParam1 & "] is blank after the trim and" & " blnResult is => " & blnResult, _
                        0, _
                        0, _
                        False, _
                        genmTraceLineColor.genmTraceLineColor_Info, _
                        True, _
                        False)
                    End If
                End If
            End If
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                "The string in strParam1 -> [" & strParam1 & "]" & " has a length of -> " & Len(strParam1) & ".", _
                0, _
                0, _
                False, _
                genmTraceLineColor.genmTraceLineColor_Info, _
                True, _
                False)
            End If
        End If

        '***************************************************************************************
        'set the return value here
        strResult = blnResult

        ' Success is reported only after strResult holds "True" or "False".
        EvaluateSpecialFunction_IsSpace = True

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                "The function was successful and the blnResult is => " & blnResult & ".", _
                0, _
                0, _
                False, _
                genmTraceLineColor.genmTraceLineColor_Info, _
                True, _
                False)
            End If
        End If

EXIT_FUNCTION:

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If


        If mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), intTraceIndent, mTraceLineColor)
        End If

        Exit Function

PROC_ERR:

        Dim intErrNbr As Integer
        intErrNbr = Err.Number
        Dim strErrDesc As String
        strErrDesc = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNbr, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        GoTo EXIT_FUNCTION

    End Function

    '*********************************************************************************
    '*
    '*Purpose:   To determine if the passed in number is a whole number
    '*Assumptions:   None.
    '*Results: The function returns "TRUE" if the number is a valid whole number
    '*         This function is a hard fix, meaning that it assumes that the number
    '*         passed in any sort of long or real , but has no decimal digits to the
    '*         right of the decimal point.
    '*
    '*********************************************************************************
    Private Function EvaluateSpecialFunction_IsWholeNumber(ByRef aryFunctionParams() As String, ByRef strResult As String) As Boolean

        ' Reports "True" when the first parameter is numeric and has no fractional part. Fix
        ' truncates toward zero, so the value is whole exactly when truncation leaves it
        ' unchanged. Example: "4", "4.0" and "-12" give "True". "4.5" has Fix 4 and "-3.7" has Fix
        ' -3, so both give "False". Non-numeric text gives "False" with a return of True.
        Dim dblNumber As Double
        Dim dblFix As Double
        Dim strNumber As String
        Dim blnResult As Boolean
        Const mstrFunctionName As String = "EvaluateSpecialFunction_IsWholeNumber"

        Dim intTraceIndent As Int32 = 0
        Dim mTraceLineColor As genmTraceLineColor = genmTraceLineColor.genmTraceLineColor_Function

        ' Any runtime error, including one from CDbl or Fix, jumps to PROC_ERR and the function
        ' returns False.
        On Error GoTo PROC_ERR

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), intTraceIndent, mTraceLineColor)
            End If
        End If


        'initialize the vars
        dblNumber = 0
        dblFix = 0
        strNumber = String.Empty
        blnResult = False

        EvaluateSpecialFunction_IsWholeNumber = False

        'qualify the aryFunctionParams(0) to make sure it has params
        If aryFunctionParams.Length < 1 Then
            'if we got here then the function called with a empty string
            'otherwise we can assume the string is good because
            'it was validated in the parseFunctionParams method
            GoTo EXIT_FUNCTION
        End If

        'get the 0 param aryFunctionParams(0) from the array
        strNumber = aryFunctionParams(0)

        '*******************************************************************************
        'qualify the strNumber to make sure it is a number before worrying about if it
        'is whole or not
        '
        'make sure it is a number before comparing it

        If IsNumeric(strNumber) Then
            dblNumber = CDbl(strNumber)
            dblFix = Fix(dblNumber)
            ' The test runs on the converted Double, so a fraction lost in conversion does not
            ' count. A double of magnitude 2^53 or more has no fractional part at all, so text
            ' such as "1E20" gives "True".
            If dblNumber = dblFix Then
                blnResult = True
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                        "The number in aryFunctionParams(0) -> [" & aryFunctionParams(0) & "] is a whole number, " & " blnResult is => " & blnResult & ".", _
                        0, _
                        0, _
                        False, _
                        genmTraceLineColor.genmTraceLineColor_Info, _
                        True, _
                        False)
                    End If
                End If
            Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                        "The number in aryFunctionParams(0) is NOT a whole number, the value is -> [" & aryFunctionParams(0) & "]," & " blnResult is => " & blnResult & ".", _
                        0, _
                        0, _
                        False, _
                        genmTraceLineColor.genmTraceLineColor_Info, _
                        True, _
                        False)
                    End If
                End If
            End If
        End If

        '*******************************************************************************
        'now trace the length of the strNumber

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                "The number in aryFunctionParams(0) -> [" & aryFunctionParams(0) & "]" & " has a length of -> " & Len(aryFunctionParams(0)) & ".", _
                0, _
                0, _
                False, _
                genmTraceLineColor.genmTraceLineColor_Info, _
                True, _
                False)
            End If
        End If

        '***************************************************************************************
        'set the return value here
        strResult = blnResult

        ' Success is reported only after strResult holds "True" or "False".
        EvaluateSpecialFunction_IsWholeNumber = True

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                "The function was successful and the blnResult is => " & blnResult & ".", _
                0, _
                0, _
                False, _
                genmTraceLineColor.genmTraceLineColor_Info, _
                True, _
                False)
            End If
        End If

EXIT_FUNCTION:

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If


        If mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), intTraceIndent, mTraceLineColor)
        End If

        Exit Function

PROC_ERR:

        Dim intErrNbr As Integer
        intErrNbr = Err.Number
        Dim strErrDesc As String
        strErrDesc = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNbr, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        GoTo EXIT_FUNCTION

    End Function

    '*********************************************************************************
    '*
    '*Purpose:   To determine if the passed in number represents 0
    '*Assumptions:   None.
    '*Results: The function returns "TRUE" if the number is 0
    '*         , or "FALSE" if it is <> 0.  It is up to the user to make sure that
    '*         the number passed in is actually a number.   If it is not a number
    '*         this function returns "FALSE".
    '*
    '*********************************************************************************
    Private Function EvaluateSpecialFunction_IsZero(ByRef aryFunctionParams() As String, ByRef strResult As String) As Boolean

        ' Reports "True" when the first parameter is numeric and converts to exactly 0. "0",
        ' "0.00" and "-0" all give "True". No tolerance is applied, so "0.0000001" gives "False".
        ' Non-numeric text, including an empty value, gives "False" with a return of True.
        Dim dblNumber As Double
        Dim strNumber As String
        Dim blnResult As Boolean
        Const mstrFunctionName As String = "EvaluateSpecialFunction_IsZero"

        Dim intTraceIndent As Int32 = 0
        Dim mTraceLineColor As genmTraceLineColor = genmTraceLineColor.genmTraceLineColor_Function

        On Error GoTo PROC_ERR

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), intTraceIndent, mTraceLineColor)
            End If
        End If


        'initialize the vars
        dblNumber = -1
        strNumber = String.Empty
        blnResult = False

        EvaluateSpecialFunction_IsZero = False

        'qualify the aryFunctionParams(0) to make sure it has params
        If aryFunctionParams.Length < 1 Then
            'if we got here then the function called with a empty string
            'otherwise we can assume the string is good because
            'it was validated in the parseFunctionParams method
            GoTo EXIT_FUNCTION
        End If

        'get the 0 param aryFunctionParams(0) from the array
        strNumber = aryFunctionParams(0)

        '*******************************************************************************
        'qualify the strNumber to make sure it is a number before worrying about if it
        'is zero or not
        '
        'make sure it is a number before comparing it

        If IsNumeric(strNumber) Then
            dblNumber = CDbl(strNumber)
            ' Negative zero equals 0 for doubles, so "-0" passes this test.
            If dblNumber = 0 Then
                blnResult = True
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                        "The number in aryFunctionParams(0) -> [" & aryFunctionParams(0) & "] is 0, " & " blnResult is => " & blnResult & ".", _
                        0, _
                        0, _
                        False, _
                        genmTraceLineColor.genmTraceLineColor_Info, _
                        True, _
                        False)
                    End If
                End If
            Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                        "The number in aryFunctionParams(0) is NOT 0, the value is -> [" & aryFunctionParams(0) & "]," & " blnResult is => " & blnResult & ".", _
                        0, _
                        0, _
                        False, _
                        genmTraceLineColor.genmTraceLineColor_Info, _
                        True, _
                        False)
                    End If
                End If
            End If
        End If

        '*******************************************************************************
        'now trace the length of the strNumber

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                "The number in aryFunctionParams(0) -> [" & aryFunctionParams(0) & "]" & " has a length of -> " & Len(aryFunctionParams(0)) & ".", _
                0, _
                0, _
                False, _
                genmTraceLineColor.genmTraceLineColor_Info, _
                True, _
                False)
            End If
        End If

        '***************************************************************************************
        'set the return value here
        strResult = blnResult

        ' Success is reported only after strResult holds "True" or "False". An error in the trace
        ' that follows still leaves this return at True.
        EvaluateSpecialFunction_IsZero = True

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                "The function was successful and the blnResult is => " & blnResult & ".", _
                0, _
                0, _
                False, _
                genmTraceLineColor.genmTraceLineColor_Info, _
                True, _
                False)
            End If
        End If

EXIT_FUNCTION:

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If


        If mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), intTraceIndent, mTraceLineColor)
        End If

        Exit Function

PROC_ERR:

        Dim intErrNbr As Integer
        intErrNbr = Err.Number
        Dim strErrDesc As String
        strErrDesc = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNbr, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        GoTo EXIT_FUNCTION

    End Function

End Class
