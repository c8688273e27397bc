' Four special-function evaluators for the token engine: Add, And, Average and Between. Each one
' takes the function's arguments as an array of strings. Add, And and Average write their text
' result into the ByRef strResult and return a Boolean success flag, while Between returns the
' selected text directly. All four share the class field mobjDiagnostics and check that it exists
' and has tracing on before every trace call. Errors go through On Error handlers that log the
' error and then resume at a labelled exit or at the next statement.
Imports System.Reflection
Imports EvlaRo
Imports GalvoTra
Imports GalvoTra.Commons
Imports GalvoTra.TokenDirectives
Imports FTScriptProject.CCommonFunctions

Partial Public Class CEngine_Tokens

#Region "Class Level Variables"

    '******************************************************************************************
    'For diagnostics, Has TraceEnter, TraceExit, TraceErr
    '******************************************************************************************

    '************************************************************************************
    'Evaluate Tokens
    '************************************************************************************
#End Region

#Region "Pseudo Macros: Complex Functions"

    ''' <summary>
    ''' Non-numeric arguments are skipped, yet they still count toward the two-argument minimum. For
    ''' example, Add("4","abc") returns True with "4".
    ''' </summary>
    Private Function EvaluateSpecialFunction_Add(ByRef aryFunctionParams() As String, ByRef strResult As String) As Boolean

        '**********************************************************************
        'Purpose:   This Special Function will sum up all of the parameters
        '           together.  The function supports up to 6 parameters, the
        '           first five are to be added up together.
        '           The function return numeric value of string form.
        'Inputs:    aryFunctionParams() as string -> the numbers to add up.
        '           Example:Add(PARAM1,PARAM2,PARAM3,PARAM4,PARAM5,DecimalPlaces)
        '               The sixth parameter "Decimal Places" is optional.
        '           example: Add(2.1,3.3) = 5.4
        'Outputs:   Optional Result String in strResult
        'Returns:   TRUE -> The value was added up
        '           FALSE -> There were fewer than two parameters to add up.
        '**********************************************************************
        Dim intParamCount As Integer = 0
        Dim dblSum As Double = 0
        ' Two decimal places are used whenever no valid sixth argument is given.
        Dim decimalPlaces As Integer = 2

        ' A runtime error logs through ErrorHandler and resumes at Exiting. The function then
        ' returns False and strResult keeps the "0" set below, because success is only marked
        ' after rounding.
        On Error GoTo ErrorHandler

        EvaluateSpecialFunction_Add = False

        dblSum = 0.0#
        ' strResult is preset to "0" so callers see zero when there are too few arguments or when
        ' an error occurs.
        strResult = CStr(dblSum)
        'Evaluate number of parameters....
        If aryFunctionParams.Length > 5 Then
            ' Only the first five slots are summed, because index 5 is reserved for the
            ' decimal-place count.
            intParamCount = 5
        Else
            intParamCount = aryFunctionParams.Length
        End If

        ' The minimum is checked on the argument count, not on how many are numeric. Add("x","y")
        ' therefore returns True with "0".
        If intParamCount >= 2 Then

            'Evaluate and sum the numbers...
            For x As Integer = 0 To intParamCount - 1
                If IsNumeric(aryFunctionParams(x)) Then
                    dblSum += CDbl(aryFunctionParams(x))
                End If
            Next x

            ' The decimal places are read only when there are exactly six arguments. With seven or
            ' more, the default of 2 applies.
            If aryFunctionParams.Length = 6 Then
                If IsNumeric(aryFunctionParams(5)) Then
                    ' CInt rounds a fractional count to the nearest even integer, so "2.5" becomes
                    ' 2. Math.Round only accepts 0 to 15 digits, so a value such as "20" throws,
                    ' and the call returns False with "0".
                    decimalPlaces = CInt(aryFunctionParams(5))
                End If
            End If


            'Round number to decimal place if set...
            dblSum = System.Math.Round(dblSum, decimalPlaces)

            'Assign the sum as a string to result param/return....
            strResult = CStr(dblSum)
            EvaluateSpecialFunction_Add = True

        End If

' Shared exit point, reached both by normal completion and by the handler's Resume.
Exiting:
        'Clear all memory objects...
        On Error Resume Next

Finalize:
        ' Exit Function stops normal flow from running into ErrorHandler.
        Exit Function

ErrorHandler:

        Dim lngError As Integer
        Dim strError As String

        lngError = Err.Number
        strError = Err.Description

        'Set Err Source to set of Err parameters....
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngError, strError, , genmTraceLineColor.DarkRed_2)
            End If
        End If
        ' Resume clears the error state and leaves through Exiting. The return value stays False
        ' because it is set True only after a successful sum.
        Resume Exiting

    End Function

    ''' <summary>
    ''' Each argument is mapped to a Boolean, and every argument is evaluated with no short-circuit,
    ''' so the trace lists all of them. For example, And("1","TRUE"," false") returns True with
    ''' strResult "False".
    ''' </summary>
    Private Function EvaluateSpecialFunction_And(ByRef aryFunctionParams() As String, ByRef strResult As String) As Boolean

        '**********************************************************************
        'Purpose:   This Special Function will perform the logical ANDing
        '           of the boolean results for all function parameters (i.e. all expressions that
        '           are to be evaluated separately) and the return value will hold
        '           the overall TRUE/FALSE Value of all of the logical operators ANDing
        '           the boolean results of the functino parameters together.
        '           The function return value is boolean, but the associated result
        '           uses the string forms "True/False" for the associated boolean value
        '           of all of the function parameters ANDed together with the associated
        '           logical operators.
        '           There must be at least two parameters in the function.
        'Inputs:    aryFunctionParams() as string -> the values to AND together.
        '           Example:And(PARAM1,PARAM2,...)
        'Outputs:   Optional Result String in strResult
        'Returns:   TRUE -> And Function Behavior Succeeded and the value was calculated
        '           FALSE -> And Function Behavior Failed, result string didn;t change.
        '**********************************************************************

        Dim lngIInt As Integer = 0
        ' The accumulator starts True and can only be turned False, so it remains True only when
        ' every argument evaluates true.
        Dim blnComp As Boolean = True
        Dim blnVal As Boolean = False
        Dim strVal As String = String.Empty

        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod, , genmTraceLineColor.DarkNavy_201)
        End If

        ' The empty result and the False return are set before validation, so every early exit
        ' reports them.
        strResult = ""
        EvaluateSpecialFunction_And = False

        ' With fewer than two arguments, the function returns False and the result stays empty.
        If aryFunctionParams.Length < 2 Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "The Function MUST have at least 2 Parameters, it is REQUIRED but NOT provided!.")
                End If
            End If
            GoTo Exiting
        End If

        'Extract the Boolean Comparisons and Perform the Comparison....
        For lngIInt = 0 To aryFunctionParams.Length - 1

            ' A Nothing argument anywhere aborts the whole evaluation with an empty result, even
            ' if an earlier argument was already false.
            If aryFunctionParams(lngIInt) Is Nothing Then

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "The value in parameter (" & CStr(lngIInt) & ") is ""NOTHING"", there must be default values to evaluate for a valid AND.")
                    End If
                End If

                GoTo Exiting
            Else

                strVal = aryFunctionParams(lngIInt)

                If IsNumeric(strVal) Then
                    ' For numeric text, CBool gives False for zero and True for any other number,
                    ' so "-3" counts as True.
                    blnVal = CBool(strVal)
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "The value in parameter (" & CStr(lngIInt) & ") is [" & strVal & "] and the boolean for comparison is -> " & CStr(blnVal) & ".")
                        End If
                    End If
                Else
                    ' Text is matched as TRUE or FALSE regardless of case and surrounding spaces.
                    If Trim(UCase(strVal)) = "TRUE" Then
                        blnVal = True
                    ElseIf Trim(UCase(strVal)) = "FALSE" Then
                        blnVal = False
                    Else

                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "The value in parameter (" & CStr(lngIInt) & ") is [" & strVal & "]. This cannot be evaluated as a boolean.")
                            End If
                        End If
                        ' Unrecognised text counts as False instead of failing, so And("abc","1")
                        ' still returns True with result "False".
                        blnVal = False
                    End If
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "The value in parameter (" & CStr(lngIInt) & ") is [" & strVal & "] and the boolean for comparison is -> " & CStr(blnVal) & ".")
                        End If
                    End If
                End If

                If Not blnVal Then
                    blnComp = False
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "The value in parameter (" & CStr(lngIInt) & ") is [" & strVal & "] and the boolean for comparison is -> " & CStr(blnVal) & " strResult is -> " & CStr(blnComp) & ".")
                        End If
                    End If
                End If
            End If

        Next lngIInt

        ' CStr of a Boolean produces "True" or "False".
        strResult = CStr(blnComp)

        EvaluateSpecialFunction_And = True
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "The return value for EvaluateSpecialFunction_And is -> " & CStr(EvaluateSpecialFunction_And) & " and  strResult is -> " & CStr(blnComp) & ".")
            End If
        End If

' Reached by the early GoTo jumps, by normal completion and by the handler's Resume. It falls into
' Finalize, so every path writes a trace exit that matches the trace enter.
Exiting:
        'Clear all memory objects...
        On Error Resume Next

Finalize:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod, , genmTraceLineColor.DarkNavy_201)
        End If
        Exit Function
ErrorHandler:

        Dim lngError As Integer
        Dim strError As String

        lngError = Err.Number
        strError = Err.Description

        'Set Err Source to set of Err parameters....
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngError, strError, , genmTraceLineColor.DarkRed_2)
            End If
        End If
        ' After Resume, the return value is whatever was last assigned, which is False for any
        ' failure before the success flag is set.
        Resume Exiting

    End Function

    'Calculates the average of the numeric parameter values
    Private Function EvaluateSpecialFunction_Average(ByRef strParams() As String, ByRef strResult As String) As Boolean

        ' blnSuccess decides both the return value and whether strResult receives the average or
        ' "0".
        Dim blnSuccess As Boolean = False
        Dim lngPar As Integer = 0
        Dim blnNumericFound As Boolean = False
        Dim lngNum As Integer = 0
        Dim dblTot As Double = 0.0#
        Dim dblAve As Double = 0#

        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod, , genmTraceLineColor.DarkBlue_6)

                ' The trace block reads slots 0 through 5 by fixed index, so with tracing on it
                ' relies on at least six elements being passed.
                If strParams(0) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Inbound param -> (strParams(0)=Nothing!)", , , , genmTraceLineColor.DarkBlue_6)
                Else
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Inbound param -> (strParams(0)='" & strParams(0) & "')", , , , genmTraceLineColor.DarkBlue_6)
                End If

                If strParams(1) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Inbound param -> (strParams(1)=Nothing!)", , , , genmTraceLineColor.DarkBlue_6)
                Else
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Inbound param -> (strParams(1)='" & strParams(1) & "')", , , , genmTraceLineColor.DarkBlue_6)
                End If

                If strParams(2) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Inbound param -> (strParams(2)=Nothing!)", , , , genmTraceLineColor.DarkBlue_6)
                Else
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Inbound param -> (strParams(2)='" & strParams(2) & "')", , , , genmTraceLineColor.DarkBlue_6)
                End If

                If strParams(3) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Inbound param -> (strParams(3)=Nothing!)", , , , genmTraceLineColor.DarkBlue_6)
                Else
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Inbound param -> (strParams(3)='" & strParams(3) & "')", , , , genmTraceLineColor.DarkBlue_6)
                End If

                If strParams(4) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Inbound param -> (strParams(4)=Nothing!)", , , , genmTraceLineColor.DarkBlue_6)
                Else
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Inbound param -> (strParams(4)='" & strParams(4) & "')", , , , genmTraceLineColor.DarkBlue_6)
                End If

                If strParams(5) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Inbound param -> (strParams(5)=Nothing!)", , , , genmTraceLineColor.DarkBlue_6)
                Else
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Inbound param -> (strParams(5)='" & strParams(5) & "')", , , , genmTraceLineColor.DarkBlue_6)
                End If
            End If
        End If

        ' This first pass only decides whether any numeric value exists. Nothing entries are
        ' skipped before IsNumeric is called.
        For lngPar = 0 To strParams.Count - 1
            If Not strParams(lngPar) Is Nothing Then
                If IsNumeric(strParams(lngPar)) Then
                    blnNumericFound = True
                End If
            End If
        Next

        If Not blnNumericFound Then
            ' No numeric values found, so no result
        Else
            ' The second pass counts and sums only numeric entries; non-numeric ones are ignored
            ' rather than treated as zero. For example, ("2","x","4",Nothing) gives 6 / 2 = 3.
            For lngPar = 0 To strParams.Count - 1
                If Not strParams(lngPar) Is Nothing Then
                    If IsNumeric(strParams(lngPar)) Then
                        lngNum = lngNum + 1
                        dblTot = dblTot + CDbl(strParams(lngPar))
                    End If
                End If
            Next

            ' lngNum is at least 1 here because the first pass found a numeric entry, so this
            ' never divides by zero.
            dblAve = dblTot / lngNum

            blnSuccess = True


        End If

        ' From here on, errors are ignored silently so that the result assignment and the trace
        ' exit still run.
        On Error Resume Next

        If Not blnSuccess Then
            ' When no entry is numeric, the result is "0" and the return value is False.
            strResult = "0"
        Else
            ' The average is not rounded, and ToString formats it using the current culture's
            ' decimal separator.
            strResult = dblAve.ToString
        End If

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Returning " & blnSuccess.ToString & " -> (strResult='" & strResult & "')", , , , genmTraceLineColor.DarkBlue_6)
                mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod, , genmTraceLineColor.DarkBlue_6)
            End If
        End If

        ' Return stops normal flow from running into ErrorHandler.
        Return blnSuccess

ErrorHandler:
        Dim lngError As Integer
        Dim strError As String

        lngError = Err.Number
        strError = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngError, strError, , genmTraceLineColor.DarkRed_2)
        End If

        ' Resume Next continues with the statement after the one that failed, instead of leaving
        ' the function.
        Resume Next

    End Function

    ''' <summary>
    ''' Slots 0 through 4 are read by index, so the array needs at least five elements. Forward mode
    ''' treats slot 1 as the left boundary and slot 2 as the right. Reverse mode searches slot 1
    ''' backward from the end as the right boundary and uses slot 2 as the left. A boundary that is
    ''' given but not found yields "", and giving neither boundary returns the whole source.
    ''' </summary>
    Private Function EvaluateSpecialFunction_Between(ByRef aryFunctionParams() As String, ByVal blnReverse As Boolean) As String

        '***********************************************************************
        'This function will select the text between the passed in boundaries
        ' Param0 = String from which to select
        ' Param1 = Left boundary (optional)
        ' Param2 = Right Boundary (optional)
        ' Param3 = Start Position
        ' Param4 = Whether Between includes the left/right boundaries
        '
        'Copy from DBX
        '*******************************************************************

        Dim strSource As String = String.Empty
        Dim strLeft As String = String.Empty
        Dim strRight As String = String.Empty

        Dim lngLeftPos As Integer = 0
        Dim lngRightPos As Integer = 0
        Dim lngLenLeft As Integer = 0
        Dim lngStart As Integer = 1
        ' A value of -1 tells InStrRev to search from the end of the string.
        Dim lngBackward As Integer = -1
        ' In forward mode, True picks the first right boundary after the left boundary, and False
        ' picks the last one in the source. Reverse mode starts with False.
        Dim blnIncBoun As Boolean = True
        Dim strSelect As String = String.Empty

        On Error GoTo ErrorHandler

        ' The empty return value covers every early exit.
        EvaluateSpecialFunction_Between = ""

        If blnReverse Then
            blnIncBoun = False
        End If

        If aryFunctionParams(0) Is Nothing Then
            Exit Function
        End If
        If Len(aryFunctionParams(0)) <= 0 Then
            Exit Function
        End If

        strSource = aryFunctionParams(0)
        ' strSelect starts as the whole source and is returned unchanged when neither boundary is
        ' given.
        strSelect = aryFunctionParams(0)

        ' Without a first boundary, the start position in slot 3 is never read.
        If aryFunctionParams(1) Is Nothing Then
            GoTo GetRight
        End If
        If Len(aryFunctionParams(1)) <= 0 Then
            GoTo GetRight
        End If
        ' In forward mode, slot 3 is a 1-based start position. In reverse mode it counts back from
        ' the end: for a length of 10 and "3", the search starts at 10 - 2 = 8, ignoring the last
        ' two characters.
        If aryFunctionParams(3) IsNot Nothing Then
            If Len(aryFunctionParams(3)) > 0 Then
                If IsNumeric(aryFunctionParams(3)) Then

                    If blnReverse Then
                        lngBackward = Len(strSource) - (CInt(aryFunctionParams(3)) - 1)
                    Else
                        lngStart = CInt(aryFunctionParams(3))
                    End If

                End If
            End If
        End If
        If blnReverse Then
            strRight = aryFunctionParams(1)
            ' Reverse mode finds the last occurrence of slot 1 at or before lngBackward.
            lngRightPos = InStrRev(strSource, strRight, lngBackward)

            If lngRightPos > 0 Then
                If aryFunctionParams(2) IsNot Nothing Then
                    If Len(aryFunctionParams(2)) = 0 Then
                        ' With slot 2 empty, the selection is the text before that occurrence:
                        ' "a/b/c" with "/" gives "a/b".
                        strSelect = Left(aryFunctionParams(0), lngRightPos - 1)
                    End If
                End If
            Else
                ' The boundary was not found, so the result is empty.
                strSelect = ""
                GoTo Exiting
            End If

        Else
            strLeft = aryFunctionParams(1)
            lngLenLeft = Len(strLeft)
            ' Forward mode finds the first occurrence of slot 1 at or after lngStart.
            lngLeftPos = InStr(lngStart, strSource, strLeft)
            If lngLeftPos > 0 Then
                If aryFunctionParams(2) IsNot Nothing Then
                    If Len(aryFunctionParams(2)) = 0 Then
                        ' With slot 2 empty, the selection is the text after the boundary. For
                        ' "key=value" with "=", leftPos is 4 and Right(s, 9 - 4) gives "value".
                        strSelect = Right(aryFunctionParams(0), Len(aryFunctionParams(0)) - (lngLeftPos + lngLenLeft - 1))
                    End If
                End If
            Else
                strSelect = ""
                GoTo Exiting
            End If
        End If

' Also the entry point when slot 1 is absent.
GetRight:
        If aryFunctionParams(2) Is Nothing Then
            GoTo GetBetween
        End If
        If Len(aryFunctionParams(2)) <= 0 Then
            GoTo GetBetween
        End If
        ' Slot 4 is read with CBool. In reverse mode, only a false value changes the flag, setting
        ' it to True.
        If aryFunctionParams(4) IsNot Nothing Then
            If Len(aryFunctionParams(4)) > 0 Then
                If blnReverse Then
                    If Not CBool(aryFunctionParams(4)) Then
                        blnIncBoun = True
                    End If
                Else
                    blnIncBoun = CBool(aryFunctionParams(4))
                End If
            End If
        End If

        ' In reverse mode, slot 2 is the left boundary. With the flag True it is the first
        ' occurrence in the whole source, since lngStart stays 1; otherwise it is the last
        ' occurrence before the right boundary.
        If blnReverse Then
            If blnIncBoun Then
                strLeft = aryFunctionParams(2)
                lngLenLeft = Len(strLeft)
                lngLeftPos = InStr(lngStart, strSource, strLeft)
            Else
                If lngRightPos > 0 Then
                    lngBackward = lngRightPos - 1
                Else
                    lngBackward = -1
                End If

                strLeft = aryFunctionParams(2)
                lngLenLeft = Len(strLeft)
                ' For "a/b/c/d" in reverse with "/" and "/", rightPos is 6, and the search back
                ' from 5 gives leftPos 4, which selects "c".
                lngLeftPos = InStrRev(strSource, strLeft, lngBackward)
            End If

            If lngLeftPos > 0 Then
                If aryFunctionParams(1) Is Nothing Then
                    ' With only slot 2 given, the selection is the text after it.
                    strSelect = Right(aryFunctionParams(0), Len(aryFunctionParams(0)) - (lngLeftPos + lngLenLeft - 1))
                ElseIf Len(aryFunctionParams(1)) = 0 Then
                    strSelect = Right(aryFunctionParams(0), Len(aryFunctionParams(0)) - (lngLeftPos + lngLenLeft - 1))
                End If
            Else
                strSelect = ""
                GoTo Exiting
            End If

            ' This skips the forward right-boundary search below.
            GoTo GetBetween
        End If

        If blnIncBoun Then
            If lngLeftPos > 0 Then
                ' The search starts just past the left boundary, or at 1 when there is none.
                lngBackward = lngLeftPos + lngLenLeft
            Else
                lngBackward = 1
            End If
        End If

        strRight = aryFunctionParams(2)
        If blnIncBoun Then
            lngRightPos = InStr(lngBackward, strSource, strRight)
        Else
            ' With the flag False, lngBackward is still -1, so this finds the last occurrence in
            ' the whole source. For "a/b/c/d" with "/" and "/", True gives rightPos 4 and "b",
            ' while False gives rightPos 6 and "b/c".
            lngRightPos = InStrRev(strSource, strRight, lngBackward)
        End If

        If lngRightPos > 0 Then
            If aryFunctionParams(1) Is Nothing Then
                ' With only a right boundary, the selection is the text before it.
                strSelect = Left(aryFunctionParams(0), lngRightPos - 1)
            ElseIf Len(aryFunctionParams(1)) = 0 Then
                strSelect = Left(aryFunctionParams(0), lngRightPos - 1)
            End If
        Else
            strSelect = ""
            GoTo Exiting
        End If

GetBetween:
        ' When both boundaries are found, leftPos is moved past the left boundary before slicing.
        ' For "a[bc]d", leftPos goes from 2 to 3 and rightPos is 5, so Mid(s, 3, 2) gives "bc".
        If lngLeftPos > 0 And lngRightPos > 0 Then
            lngLeftPos = lngLeftPos + lngLenLeft
            If lngLeftPos < lngRightPos Then
                strSelect = Mid(aryFunctionParams(0), lngLeftPos, lngRightPos - lngLeftPos)
                GoTo ReturnValue
            ElseIf lngRightPos = lngLeftPos Then
                strSelect = ""
                GoTo ReturnValue
            Else
                ' A right boundary that lies inside or before the left one returns "" through
                ' Exiting.
                strSelect = ""
                GoTo Exiting
            End If
        Else
            ' When only one boundary or neither was found, the one-sided slice or the whole source
            ' is returned.
            GoTo ReturnValue
        End If

ReturnValue:
        EvaluateSpecialFunction_Between = strSelect

Exiting:
        On Error Resume Next
        Exit Function

ErrorHandler:

        Dim lngError As Integer
        Dim strError As String

        lngError = Err.Number
        strError = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngError, strError, , genmTraceLineColor.DarkRed_2)
        End If

        ' Resume Next continues with the statement after the one that failed.
        Resume Next
    End Function

#End Region

End Class
