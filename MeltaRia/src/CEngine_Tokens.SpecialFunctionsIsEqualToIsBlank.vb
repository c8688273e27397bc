#Region "REQUIRED NAMESPACES"
Imports FTScriptProject
Imports EvlaRo
Imports FTWin32.clsWin32API
Imports FTWin32.clsWin32Window
Imports LansaVik
Imports QuaneRio
Imports GalvoTra
Imports MiraRex
Imports System.Math




#End Region

Partial Public Class CEngine_Tokens

#Region "MODULE-WIDE VARIABLES"

#End Region
    ''*******************************************************************************
    ''*
    ''* NAME:            EvaluateSpecialFunction_IsEqual
    ''*
    ''* OUTPUT:          Boolean
    ''*
    ''* COMMENTS:        None
    ''*
    ''*******************************************************************************
    '''
    ''' SPECIAL FUNCTION: Is_Equal ; Compares the relationship between two parameters, or substitutes, as to their alphanumeric or numeric equality
    '''                                 to each other.  If both parameter values are considered NUMERIC each are separately converted to DOUBLE variables
    '''                                 before being evaluated.  Otherwise, both parameters are evaluated as byte comparisons of their corresponding
    '''                                 alphanumeric contents.
    ''' <param name="aryFunctionParams">An ordered array of the Function (Token) parameters (assumed to be in order of param1, param2)</param>
    ''' <param name="strResult">A variable returned (pass by reference) containing the logical comparison for IS EQUAL evaluation.</param>
    ''' <returns>Boolean indicating if the function evaluated correctly or not</returns>
    ''' <remarks>1) In the instance where an expected/required function parameter was not provided for when the super function was called, there
    '''             exists either empty string values in the param argument array that is passed into this special function variant method, or,
    '''             the param argument array is not fully dimensioned relative to the required number of arguments this special function variant
    '''             is designed to utilize and evaluate.....til such time that all tokens and/or substitutes have their values known and defined 
    '''             the evaluation of special functions that are passed these required params can not yet be evaluated or determined as to their 
    '''             logical boolean value.....as such, the function is expected to gracefully exit (i.e. return failure of the evaluation at 
    '''             this point in time).  Though no logical boolean value is expected for the special function under this condition, the parent
    '''             function caller does expect to see a value populated within the string value variable argument.  This value, in this case, is
    '''             expected to be blank so as not to give any indication to the parent or main function caller, that the strResult variable was
    '''             modified with some intended output.
    ''' </remarks>
    Private Function EvaluateSpecialFunction_IsEqual(
                ByRef aryFunctionParams() As String,
                ByRef strResult As String) As Boolean

        ' Returns True once two elements are compared, with strResult "True" or "False". Returns
        ' False when fewer than two elements arrive or an error is raised. Only elements 0 and 1
        ' are used.
        Dim strParam1 As String = String.Empty
        Dim strParam2 As String = String.Empty
        Dim dblParam1 As Double = 0.0#
        Dim dblParam2 As Double = 0.0#
        Dim blnIsEqual As Boolean = False

        Dim Severity As Integer = 0
        Dim Category As genmTraceLineColor = genmTraceLineColor.Color_Purple

        On Error GoTo ProcErr

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), Severity, Category)
        End If

        ' If aryFunctionParams is Nothing, the Length test raises an error that ProcErr catches,
        ' so the call returns False.
        EvaluateSpecialFunction_IsEqual = False

        'In the required functname(param1, param2) structure, the essential params are param1 and param2.
        'If these are not both present we must exit gracefully.
        If aryFunctionParams.Length < 2 Then
            'Nothing to evaluate.
        Else

            strParam1 = aryFunctionParams(0)
            strParam2 = aryFunctionParams(1)

            'Are both params numeric?
            If IsNumeric(strParam1) And IsNumeric(strParam2) Then
                ' Both elements must pass IsNumeric; if only one does, the pair is compared as
                ' text. IsNumeric and CDbl follow the current culture's number format. "10",
                ' "10.00" and "010" all convert to the same Double and compare equal, though their
                ' text differs.
                dblParam1 = CDbl(strParam1)
                dblParam2 = CDbl(strParam2)

                If dblParam1 = dblParam2 Then
                    blnIsEqual = True
                End If

                If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                            "The comparison is numeric strParam1 is [" & strParam1 &
                                            "] and strParam2 is [" & strParam2 & "]. " &
                                                "The result of dblParam1 = dblParam2 is " & blnIsEqual)
                End If

            Else

                ' String.Equals is ordinal and case-sensitive, so "abc" and "ABC" are unequal. Two
                ' Nothing elements are equal, but Nothing and "" are not. IsNumeric rejects both,
                ' so they always reach this test.
                If String.Equals(strParam1, strParam2) Then

                    blnIsEqual = True

                    If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                        Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                        "The comparison between  strParam1 [" & strParam1 &
                                            "] and strParam2 [" & strParam2 & "] is => " & blnIsEqual)
                    End If

                Else

                    blnIsEqual = False

                    If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                        Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                        "The comparison between  strParam1 [" & strParam1 &
                                            "] and strParam2 [" & strParam2 & "] is => " & blnIsEqual)
                    End If
                End If

                If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                        "The comparison is not numeric strParam1 is [" & strParam1 &
                                        "] and strParam2 is [" & strParam2 & "]. " &
                                            "The length of strParam1 is -> " & Len(strParam1) & " and the length of strParam2 is -> " &
                                            Len(strParam2))
                End If
            End If

            'Set the return string value, by reference, as the ASCII representation of the Boolean value.
            strResult = blnIsEqual

            'Mark that the function’s evaluated successfully.
            EvaluateSpecialFunction_IsEqual = True

            If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                    "The function was successful and the blnResult is => " & blnIsEqual & ".")
            End If

        End If

EvaluateSpecialFunction_IsEqual_Exit:
        ' Resume Next stops an error in the exit trace from jumping back to ProcErr. ProcErr
        ' returns to this label, so that would repeat without end.
        On Error Resume Next
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), Severity, Category)
            End If
        End If

        Exit Function

ProcErr:
        ' Err is copied before any trace call so those calls cannot change what is reported.
        Dim intNum As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intNum, strErrorDescription, 0,
                                           GalvoTra.genmTraceLineColor.Color_Red)
        End If

        ' The return value was set to False before any work and is set to True only after
        ' strResult is written. An error raised before that point leaves the call returning False.
        GoTo EvaluateSpecialFunction_IsEqual_Exit

    End Function

    ''*******************************************************************************
    ''*
    ''* NAME:            EvaluateSpecialFunction_IsGreaterThan
    ''*
    ''* OUTPUT:          Boolean
    ''*
    ''* COMMENTS:        None
    ''*
    ''*******************************************************************************
    ' - special functions: isGreaterThan


    Private Function EvaluateSpecialFunction_IsGreaterThan(
                ByRef aryFunctionParams() As String,
                ByRef strResult As String) As Boolean

        ' Same shape as IsEqual, with a strict greater-than test: numeric when both elements
        ' parse, ordinal text otherwise. Returns False for fewer than two elements or an error.
        Dim strParam1 As String = String.Empty
        Dim strParam2 As String = String.Empty
        Dim dblParam1 As Double = 0.0#
        Dim dblParam2 As Double = 0.0#
        Dim lResult As Integer
        Dim blnIsGreaterThan As Boolean = False

        Dim Severity As Integer = 0
        Dim Category As genmTraceLineColor = genmTraceLineColor.Color_Purple

        On Error GoTo ProcErr

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), Severity, Category)
        End If

        EvaluateSpecialFunction_IsGreaterThan = False

        'In the required functname(param1, param2) structure, the essential params are param1 and param2.
        'If these are not both present we must exit gracefully.
        If aryFunctionParams.Length < 2 Then
            'Nothing to evaluate.
        Else

            strParam1 = aryFunctionParams(0)
            strParam2 = aryFunctionParams(1)

            'Are both params numeric?
            If IsNumeric(strParam1) And IsNumeric(strParam2) Then
                ' Both elements must be numeric for this path. If only one is, the pair goes to
                ' the ordinal text comparison below.
                dblParam1 = CDbl(strParam1)
                dblParam2 = CDbl(strParam2)

                ' Equal numbers give False; only a strictly larger first value gives True.
                If dblParam1 > dblParam2 Then
                    blnIsGreaterThan = True
                End If

                If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                            "The comparison is numeric strParam1 is [" & strParam1 &
                                            "] and strParam2 is [" & strParam2 & "]. " &
                                                "The result of dblParam1 > dblParam2 is => " & blnIsGreaterThan)
                End If

            Else

                ' CompareOrdinal compares UTF-16 code units. Uppercase sorts before lowercase, so
                ' "a" is greater than "Z". Digits compare one character at a time, so "10a" is not
                ' greater than "9a". Nothing sorts below any string. Equal values give False.
                lResult = String.CompareOrdinal(strParam1, strParam2)
                If lResult > 0 Then

                    blnIsGreaterThan = True

                    If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                        Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                    "The comparison between  strParam1 [" & strParam1 &
                                        "] and strParam2 [" & strParam2 & "] is => " & blnIsGreaterThan)
                    End If

                Else
                    If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                        Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                    "The comparison between  strParam1 [" & strParam1 &
                                        "] and strParam2 [" & strParam2 & "] is => " & blnIsGreaterThan)
                    End If
                End If

                If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                        "The comparison is not numeric strParam1 is [" & strParam1 &
                                        "] and strParam2 is [" & strParam2 & "]. " &
                                            "The length of strParam1 is -> " & Len(strParam1) & " and the length of strParam2 is -> " &
                                            Len(strParam2))
                End If
            End If

            ' The implicit conversion writes "True" or "False", the same text the other comparison
            ' functions return.
            strResult = blnIsGreaterThan

            'Mark that the function’s evaluated successfully.
            EvaluateSpecialFunction_IsGreaterThan = True

            If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                    "The function was successful and the blnResult is => " & blnIsGreaterThan & ".")
            End If

        End If

EvaluateSpecialFunction_IsGreaterThan_Exit:
        On Error Resume Next
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), Severity, Category)
            End If
        End If

        Exit Function

ProcErr:
        Dim intNum As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intNum, strErrorDescription, 0,
                                           GalvoTra.genmTraceLineColor.Color_Red)
        End If

        GoTo EvaluateSpecialFunction_IsGreaterThan_Exit

    End Function

    ''*******************************************************************************
    ''*
    ''* NAME:            EvaluateSpecialFunction_IsLessThan
    ''*
    ''* OUTPUT:          Boolean
    ''*
    ''* COMMENTS:        None
    ''*
    ''*******************************************************************************
    ' - special functions: isLessThan

    Private Function EvaluateSpecialFunction_IsLessThan(
                ByRef aryFunctionParams() As String,
                ByRef strResult As String) As Boolean

        ' Mirror of IsGreaterThan with a strict less-than test. Returns False for fewer than two
        ' elements or an error.
        Dim strParam1 As String = String.Empty
        Dim strParam2 As String = String.Empty
        Dim dblParam1 As Double = 0.0#
        Dim dblParam2 As Double = 0.0#
        Dim lResult As Integer
        Dim blnIsLessThan As Boolean = False

        Dim Severity As Integer = 0
        Dim Category As genmTraceLineColor = genmTraceLineColor.Color_Purple

        On Error GoTo ProcErr

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), Severity, Category)
        End If

        EvaluateSpecialFunction_IsLessThan = False

        'In the required functname(param1, param2) structure, the essential params are param1 and param2.
        'If these are not both present we must exit gracefully.
        If aryFunctionParams.Length < 2 Then
            'Nothing to evaluate.
        Else

            strParam1 = aryFunctionParams(0)
            strParam2 = aryFunctionParams(1)

            'Are both params numeric?
            If IsNumeric(strParam1) And IsNumeric(strParam2) Then
                ' Both elements must be numeric for this path. Equal numbers give False; only a
                ' strictly smaller first value gives True.
                dblParam1 = CDbl(strParam1)
                dblParam2 = CDbl(strParam2)

                If dblParam1 < dblParam2 Then
                    blnIsLessThan = True

                End If

                If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                            "The comparison is numeric strParam1 is [" & strParam1 &
                                            "] and strParam2 is [" & strParam2 & "]. " &
                                                "The result of dblParam1 < dblParam2 is => " & blnIsLessThan)
                End If

            Else

                ' Same ordinal rules as in IsGreaterThan: "Z" is less than "a", "10a" is less than
                ' "9a", Nothing is less than any string, and equal values give False.
                lResult = String.CompareOrdinal(strParam1, strParam2)
                If lResult < 0 Then

                    blnIsLessThan = True

                    If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                        Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                        "The comparison between  strParam1 [" & strParam1 &
                                            "] and strParam2 [" & strParam2 & "] is => " & blnIsLessThan)
                    End If

                Else
                    If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                        Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                        "The comparison between  strParam1 [" & strParam1 &
                                            "] and strParam2 [" & strParam2 & "] is => " & blnIsLessThan)
                    End If
                End If

                If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                        "The comparison is not numeric strParam1 is [" & strParam1 &
                                        "] and strParam2 is [" & strParam2 & "]. " &
                                            "The length of strParam1 is -> " & Len(strParam1) & " and the length of strParam2 is -> " &
                                            Len(strParam2))
                End If
            End If


            strResult = blnIsLessThan

            'Mark that the function’s evaluated successfully.
            EvaluateSpecialFunction_IsLessThan = True

            If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                    "The function was successful and the blnResult is => " & blnIsLessThan & ".")
            End If

        End If

EvaluateSpecialFunction_IsLessThan_Exit:
        On Error Resume Next
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), Severity, Category)
            End If
        End If

        Exit Function

ProcErr:
        Dim intNum As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intNum, strErrorDescription, 0,
                                           GalvoTra.genmTraceLineColor.Color_Red)
        End If

        GoTo EvaluateSpecialFunction_IsLessThan_Exit

    End Function

    ''*******************************************************************************
    ''*
    ''* NAME:            EvaluateSpecialFunction_Contains
    ''*
    ''* OUTPUT:          Boolean
    ''*
    ''* COMMENTS:        None
    ''*
    ''*******************************************************************************
    ' - special functions: contains

    Private Function EvaluateSpecialFunction_Contains(
                ByRef aryFunctionParams() As String,
                ByRef strResult As String) As Boolean

        ' Returns True with strResult "True" when element 1 occurs in element 0, optionally
        ' ignoring case by element 2. Returns False with strResult blank for fewer than two
        ' elements, a Nothing in either of the first two, or an error.
        Dim strParam1 As String = String.Empty
        Dim strParam2 As String = String.Empty
        Dim blnTemp As Boolean = False
        Dim blnResult As Boolean = False

        On Error GoTo ProcErr

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod())
        End If

        'Initialize result to blank to begin as this code allows for graceful exits before the final
        'calculation can be performed if one or more of the function params are only Arguement Definitions
        'and not fully substituted and resolved.
        strResult = ""
        EvaluateSpecialFunction_Contains = False

        'In the required functname(param1, param2) structure, the essential params are param1 and param2.
        'If these are not both present (i.e. their array elements are NOT populated) we must exit 
        'gracefully.
        If aryFunctionParams.Length < 2 Then

            If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                        "Less than 2 arry items in aryFunctionParams.")
            End If

        Else
            'Assume we have at least 2 params
            'Test to ensure param elements have been substituted with values and are not null.
            If aryFunctionParams(0) IsNot Nothing And aryFunctionParams(1) IsNot Nothing Then

                strParam1 = aryFunctionParams(0)
                strParam2 = aryFunctionParams(1)

                If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                    "The search string  is -> [" & aryFunctionParams(0) & "]  and ")
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                    "the search value  is -> [" & aryFunctionParams(1) & "],  blnResult is => " & blnResult)
                End If

            Else

                If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                    "The search string  -> [" & aryFunctionParams(0) & "] is blank  or ")
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                    "the search value  -> [" & aryFunctionParams(1) & "] is blank,  blnResult is => " & blnResult)
                End If

                ' Jumping to the exit here keeps strResult blank and the return value False. This
                ' marks the call as not yet evaluable while the first or second element is
                ' Nothing.
                GoTo EvaluateSpecialFunction_Contains_Exit

            End If


            'Check if the ignore case Param value is populated with the value of the param substitute.
            If aryFunctionParams.Length > 2 AndAlso aryFunctionParams(2) IsNot Nothing Then
                ' The If above reads element 2 only when it is present. With only two elements
                ' the search stays case-sensitive. CBool takes "True", "False" or numeric text,
                ' where nonzero means True. Any other text ends in ProcErr.
                blnTemp = CBool(aryFunctionParams(2))
            End If

            If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                    "The ignore case value is -> [" & CStr(blnTemp) & "].")
            End If


            'Test to ensure the strings are not set to be searched in a Case-Sensitive way.
            If blnTemp Then
                ' Both sides are upper-cased with the current culture so that the InStr below
                ' compares them in one case. Example: ("Hello World","WORLD","True") searches for
                ' "WORLD" in "HELLO WORLD", finds it at position 7, and returns "True".
                strParam1 = UCase(strParam1)
                strParam2 = UCase(strParam2)

                If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                    "The search string  is -> [" & strParam1 & "]  and ")
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                    "the search value  is -> [" & strParam2 & "],  ignore case is => " & blnTemp)
                End If
            End If

            'Next perform the functions “unique” evaluation.

            If Len(strParam1) < Len(strParam2) Then
                ' A search value longer than the search string cannot occur in it. The result
                ' stays False, yet the call still reports success with strResult "False".
                If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                    "The string [" & strParam1 & "] has (" & Len(strParam1) & ") characters and [" & strParam2 & "] has (" & Len(strParam2) & ").")
                End If
            Else
                ' InStr returns the 1-based position of the match, or 0. An empty search value is
                ' found at position 1, so it yields "True".
                If InStr(strParam1, strParam2) <> 0 Then
                    blnResult = True
                    'The search value is contained in the search string, thus returning TRUE.
                    If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                        Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                    "The search value [" & strParam2 & "]  was found in the search string [" & strParam1 & "], the blnResult is => " & blnResult)

                        Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                    "The match was found at position (" & InStr(strParam1, strParam2) & ").")
                    End If

                Else

                    If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                        Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                    "The search value [" & strParam2 & "]  was NOT found in the search string [" & strParam1 & "], the blnResult is => " & blnResult)

                        Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                    "The Instr() function result was -> (" & InStr(strParam1, strParam2) & ").")
                    End If

                End If


            End If

            'Set the return string value, by reference, as the ASCII representation of the Boolean value.
            strResult = blnResult

            'Mark that the function’s evaluated successfully.
            EvaluateSpecialFunction_Contains = True

            If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                    "The function was successful and the blnResult is => " & blnResult & ".")
            End If
        End If

EvaluateSpecialFunction_Contains_Exit:
        On Error Resume Next
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod())
            End If
        End If

        Exit Function

ProcErr:
        Dim intNum As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intNum, strErrorDescription, 0,
                                           GalvoTra.genmTraceLineColor.Color_Red)
        End If

        GoTo EvaluateSpecialFunction_Contains_Exit

    End Function

    ''*******************************************************************************
    ''*
    ''* NAME:            EvaluateSpecialFunction_Divide
    ''*
    ''* OUTPUT:          Boolean
    ''*
    ''* COMMENTS:        None
    ''*
    ''*******************************************************************************
    ' - special functions: divide

    Private Function EvaluateSpecialFunction_Divide(
                ByRef aryFunctionParams() As String,
                ByRef strResult As String) As Boolean

        ' Divides element 0 by each following element in order, up to element 4. Rounds to 2
        ' digits, or to the count in element 5 when exactly six elements arrive. Returns False
        ' with strResult "0" for fewer than two elements, a non-numeric element 1, a zero divisor,
        ' or an error.
        Dim intNumberOfParams As Integer = 0

        'Set double as default
        Dim dblResult As Double = 0.0#
        'The default is to presume that the number of digits to round the result to is 2: using the VB "Round()" method available through the Math
        'library -  VB.Math.Round(double value), (int digits)
        '"digits is optional and specifies the number of digits to round the result to."  This optional parameter is posited to
        'be found within the the arg designator parameters if defined specifically.  Otherwise, it is defined to be '2'.
        Dim intDigits As Integer = 2

        Dim intNum As Integer = 0
        Dim strErrorDescription As String = ""

        On Error GoTo ProcErr

        EvaluateSpecialFunction_Divide = False
        ' strResult is set to the text of 0 before any check. Every failure in this function
        ' therefore returns False with strResult "0", not blank as in Contains.
        dblResult = 0.0

        'Initialize the Result string value.
        strResult = dblResult

        'Limit the number of params to be divided to 5.

        If aryFunctionParams.Length > 5 Then
            ' Only elements 0 to 4 are operands. Element 5 is read after the loop, and only as the
            ' rounding digit count. Elements past that are never used.
            intNumberOfParams = 5
        Else
            intNumberOfParams = aryFunctionParams.Length
        End If

        'To be considered essential and viable, this method requires a minimum of 2 parameters
        'to be sent to it so that the dividend and the divisor are present.
        If intNumberOfParams < 2 Then

        Else

            For intParamLoop As Integer = 0 To intNumberOfParams - 1
                'Traverse through each param element in the aryFunctionParams array.
                'What is imperative is the block of code to prevent a "DIVIDE by ZERO" exception.

                If Not IsNumeric(aryFunctionParams(intParamLoop)) Then
                    'Is this the dividend?
                    If intParamLoop = 0 Then
                        'Yes, then presume that ZERO is a default.
                        dblResult = 0.0
                    ElseIf intParamLoop = 1 Then
                        'NO, this is the DIVISOR whereupon the presence
                        'of a value ZERO is UNDESIRABLE as it would result in a Divide By Zero
                        'Error!
                        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                            "Required Funct Param2 is NON-Numeric and assumed to be equal to zero. This results in a Divide By Zero Error. Evaluation FAILED -> Return FALSE!",
                                            0, 0, False,
                                            GalvoTra.genmTraceLineColor.Color_Red, True)


                        End If
                        dblResult = 0.0
                        GoTo EvaluateSpecialFunction_Divide_Exit

                    End If
                Else


                    If intParamLoop = 0 Then
                        dblResult = CDbl(aryFunctionParams(intParamLoop))
                    Else
                        ' Resume Next lets a conversion or division error reach the Err test below
                        ' instead of ProcErr. The On Error statement also clears Err, so that test
                        ' sees only this element's error. The handler is restored at the end of
                        ' the division branch. The zero and Err exits jump out first, and the exit
                        ' label sets Resume Next anyway.
                        On Error Resume Next
                        'Perform the divsion of the result by each value contained in the array
                        'elements as they are iteratively evaluated.  Prevent a Divide By ZERO
                        'error by testing for a ZERO value prior to division.

                        If CDbl(aryFunctionParams(intParamLoop)) = 0 Then
                            ' Dividing a Double by zero raises no error in VB; it gives Infinity
                            ' or NaN. Without this zero test, such a value would be rounded and
                            ' returned as text. Here the call fails instead, and strResult stays
                            ' "0".
                            If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                                "Param" & CStr(intParamLoop + 1) & " is ZERO. This results in a Divide By Zero Error. Evaluation FAILED -> Return FALSE!",
                                                0, 0, False,
                                                GalvoTra.genmTraceLineColor.Color_Red, True)
                            End If
                            dblResult = 0.0
                            GoTo EvaluateSpecialFunction_Divide_Exit
                        Else
                            ' Quotients chain left to right. For example ("100","8","5") gives 100
                            ' / 8 = 12.5, then 12.5 / 5 = 2.5.
                            dblResult = dblResult / CDbl(aryFunctionParams(intParamLoop))
                            If Err.Number <> 0 Then
                                intNum = Err.Number
                                strErrorDescription = Err.Description
                                If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                            "Error " & CStr(intNum) & ": '" & strErrorDescription & "' -> Resulted from -> dblResult ('" & CStr(dblResult) & "') / Param" & CStr(intParamLoop + 1) & " ('" & aryFunctionParams(intParamLoop) & "')", 0, 0, False,
                                            GalvoTra.genmTraceLineColor.Color_Red, True)


                                End If
                                dblResult = 0.0
                                GoTo EvaluateSpecialFunction_Divide_Exit

                            End If

                            On Error GoTo ProcErr
                            'Re-protecting with graceful exit upon an error condition.
                        End If

                    End If
                End If

            Next intParamLoop

            'With 6 params the sixth one defines the number of digits to round to.
            If aryFunctionParams.Length = 6 Then
                ' The digit count applies only when exactly six elements arrive; with seven or
                ' more it stays 2. CInt rounds half to even, so "2.5" gives 2 digits. Math.Round
                ' accepts 0 to 15 digits; a count outside that range raises an error, and ProcErr
                ' returns False. Example: ("10","3","","","","4") skips the three blank operands
                ' and yields 3.3333.
                If IsNumeric(aryFunctionParams(5)) Then
                    intDigits = CInt(aryFunctionParams(5))
                End If
            End If

            ' Math.Round rounds half to even by default. For example ("1","8") gives 0.125, which
            ' becomes 0.12, not 0.13.
            dblResult = Math.Round(dblResult, intDigits)

            ' CStr follows the current culture, so the decimal separator in strResult depends on
            ' the machine's settings.
            strResult = CStr(dblResult)

            EvaluateSpecialFunction_Divide = True


        End If

EvaluateSpecialFunction_Divide_Exit:
        On Error Resume Next
        Exit Function

ProcErr:
        intNum = Err.Number
        strErrorDescription = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intNum, strErrorDescription, 0,
                                           GalvoTra.genmTraceLineColor.Color_Red)
        End If

        GoTo EvaluateSpecialFunction_Divide_Exit

    End Function


    ''*******************************************************************************
    ''*
    ''* NAME:            EvaluateSpecialFunction_IsBlank
    ''*
    ''* OUTPUT:          Boolean
    ''*
    ''* COMMENTS:        None
    ''*
    ''*******************************************************************************
    ' - special functions: isBlank
    ''' <summary>
    ''' An ordered array of the Function (Token) parameters (assumed to be in order of param1, param2)
    ''' </summary>
    ''' <param name="aryFunctionParams">An array of Function (Token) parameters</param>
    ''' <param name="strResult">The string to contain the Is_Blank results</param>
    ''' <remarks>1) In the instance where an expected/required function parameter was not provided for when the super function was called, there
    '''             exists either empty string values in the param argument array that is passed into this special function variant method, or,
    '''             the param argument array is not fully dimensioned relative to the required number of arguments this special function variant
    '''             is designed to utilize and evaluate.....til such time that all tokens and/or substitutes have their values known and defined 
    '''             the evaluation of special functions that are passed these required params can not yet be evaluated or determined as to their 
    '''             logical boolean value.....as such, the function is expected to gracefully exit (i.e. return failure of the evaluation at 
    '''             this point in time).  Though no logical boolean value is expected for the special function under this condition, the parent
    '''             function caller does expect to see a value populated within the string value variable argument.  This value, in this case, is
    '''             expected to be blank so as not to give any indication to the parent or main function caller, that the strResult variable was
    '''             modified with some intended output.
    ''' </remarks>
    Private Function EvaluateSpecialFunction_IsBlank(
                ByRef aryFunctionParams() As String,
                ByRef strResult As String) As Boolean

        ' Returns True with "True" when element 0 is Nothing or empty, otherwise "False". Returns
        ' False only for an empty array or an error.
        Dim strValueParam1 As String = String.Empty
        Dim blnResult As Boolean = False

        Dim Severity As Integer = 0
        Dim Category As genmTraceLineColor = genmTraceLineColor.Color_Purple

        On Error GoTo ProcErr

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), Severity, Category)
        End If

        ' With an empty array nothing is evaluated, and the call returns False.
        EvaluateSpecialFunction_IsBlank = False

        'In the specific functname() structure, no arguments are required. However, the parent argument
        'is a valid requirement and must be present.
        'If the parent argument is NOT present  (i.e. their array elements are NOT populated) we must exit 
        'gracefully.
        If aryFunctionParams.Length < 1 Then

        Else

            ' Len treats Nothing as length 0, so an unset element counts as blank, like "".
            ' Whitespace such as " " has length 1 and does not count. Only element 0 is examined;
            ' extra elements are ignored.
            strValueParam1 = aryFunctionParams(0)


            'Is Param1 blank?

            If Len(strValueParam1) = 0 Then

                blnResult = True

                If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                    "The string in strParam1 -> [" & strValueParam1 & "] is blank  blnResult is => " & blnResult)
                End If

            Else

                If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                    "The string in strParam1 -> [" & strValueParam1 & "] is NOT blank  blnResult is => " & blnResult)
                End If

            End If

            If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                    "The string in strParam1 -> [" & strValueParam1 & "] has a length of -> " & Len(strValueParam1) & ".")
            End If

            'Set the return string value, by reference, as the ASCII representation of the Boolean value.
            strResult = blnResult

            'Mark that the function’s evaluated successfully.
            EvaluateSpecialFunction_IsBlank = True

            If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                "The function was successful and the blnResult is => " & blnResult & ".")
            End If

        End If

EvaluateSpecialFunction_IsBlank_Exit:
        On Error Resume Next
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), Severity, Category)
            End If
        End If

        Exit Function

ProcErr:
        Dim intNum As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intNum, strErrorDescription, 0,
                                           GalvoTra.genmTraceLineColor.Color_Red)
        End If

        GoTo EvaluateSpecialFunction_IsBlank_Exit

    End Function

End Class
