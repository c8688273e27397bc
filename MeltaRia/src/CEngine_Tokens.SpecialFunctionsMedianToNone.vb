' Computes the median, minimum or maximum, product and negated-OR results for the special function
' evaluator, each from a string array of function parameters and each returning a Boolean success
' flag plus a string result through a ByRef argument. Every method uses the same shape: trace the
' inputs to mobjDiagnostics when tracing is on, compute, then fall through to a CleanUp label that
' sets the failure value and traces the exit. Runtime errors go to a local ErrorHandler that
' traces the error before resuming. Numeric entries are recognised with IsNumeric, and entries
' that are Nothing or non-numeric are skipped or treated as false.
Imports GalvoTra
Imports GalvoTra.CTypeEnum
Imports GalvoTra.CApplicationEnum
Imports GalvoTra.CEngineEnum
Imports MiraRex.CGlobalConstants
Imports GalvoTra.CFileSystemEnum
Imports FTScriptProject.CScriptProject
Imports Microsoft.VisualBasic.FileIO
Imports EvlaRo.CDiag
Imports GalvoTra.CDebugEnum
Imports GalvoTra.CMessageEnum
Imports GalvoTra.CDatabaseEnum

Imports System.Reflection
Imports System.Data.SqlClient

Partial Public Class CEngine_Tokens

    'objects declarations
#Region "Special Functions - Calculations"


    ''' <summary>
    ''' Returns the median of the numeric entries among strParams(0) to strParams(4), with
    ''' strParams(5) choosing how an even count is resolved: it counts the numeric entries, copies
    ''' them into an exactly sized Double array, sorts it and picks the middle element or elements.
    ''' The caller must supply at least six entries, because index 5 is read in the trace block and
    ''' in the even branch.
    ''' </summary>
    Private Function EvaluateSpecialFunction_Median(ByRef strParams() As String,
                                                       ByRef strResult As String) As Boolean

        ' Stays False until the calculation finishes, so every early exit through the error
        ' handler ends in CleanUp with strResult set to "0".
        Dim blnReturn As Boolean = False

        Dim intIndex As Integer = 0
        Dim intListCount As Integer = 0         'number of numeric values
        ' Only the even-count branch uses these two values, and the sub function option picks
        ' between them.
        Dim dblMiddle1 As Double = 0
        Dim dblMiddle2 As Double = 0

        'use error handling
        On Error GoTo ErrorHandler

        ' Tracing reads indexes 0 to 5 directly, so with tracing on a shorter array raises an
        ' error here, and the method returns False with "0".
        If mobjDiagnostics IsNot Nothing Then
            If CBool(mobjDiagnostics.IsTraceOn) = True Then
                mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod, 0, genmTraceLineColor.enmDarkBlue)
                If strParams(0) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(0)=Nothing!)", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(0)='" & strParams(0) & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                End If
                If strParams(1) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(1)=Nothing!)", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(1)='" & strParams(1) & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                End If
                If strParams(2) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(2)=Nothing!)", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(2)='" & strParams(2) & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                End If
                If strParams(3) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(3)=Nothing!)", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(3)='" & strParams(3) & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                End If
                If strParams(4) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(4)=Nothing!)", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(4)='" & strParams(4) & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                End If
                If strParams(5) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(5)=Nothing!)", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(5)='" & strParams(5) & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                End If
            End If
        End If
        'init
        intIndex = 0

        'cycle through the values and count the non null numeric values
        For intIndex = 0 To 4
            ' The first pass only counts, so the array can be sized exactly; the load pass below
            ' must use the same two tests, or intArrayCounter would run past the end of the array
            ' or leave unused zero slots that sort into the result.
            If strParams(intIndex) Is Nothing Then
                'skip empty values
            Else
                If IsNumeric(strParams(intIndex)) = True Then
                    intListCount += 1
                End If
            End If
        Next intIndex
        If mobjDiagnostics IsNot Nothing Then
            If CBool(mobjDiagnostics.IsTraceOn) = True Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Total number of values -> (intListCount=" & intListCount.ToString & ")", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
        End If

        'size the array so it will nicely store the numbers
        'so 0 to listCount-1
        Dim aryValues(intListCount - 1) As Double
        'prepare the array
        Dim intArrayCounter As Integer = 0

        'init
        intIndex = 0

        'cycle through the values and load the values into the array
        For intIndex = 0 To 4
            If strParams(intIndex) Is Nothing Then
                'skip empty values
            Else
                If IsNumeric(strParams(intIndex)) = True Then
                    ' Assigning the string to a Double element converts it implicitly; the
                    ' IsNumeric test just above lets the conversion succeed, so the counter
                    ' advances in step with the first pass.
                    aryValues(intArrayCounter) = strParams(intIndex)
                    intArrayCounter += 1
                End If
            End If
        Next intIndex

        If mobjDiagnostics IsNot Nothing Then
            If CBool(mobjDiagnostics.IsTraceOn) = True Then
                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "BEFORE sorting the array:", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                ' For an empty array UBound returns -1, so these trace loops do not run when no
                ' value was numeric.
                For intIndex = 0 To UBound(aryValues)
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "aryValues(intIndex)='" & aryValues(intIndex).ToString & "'", 1, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                Next intIndex
            End If
        End If

        'sort the array
        Array.Sort(aryValues)

        If mobjDiagnostics IsNot Nothing Then
            If CBool(mobjDiagnostics.IsTraceOn) = True Then
                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "AFTER sorting the array:", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                For intIndex = 0 To UBound(aryValues)
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "aryValues(intIndex)='" & aryValues(intIndex).ToString & "'", 1, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                Next intIndex
            End If
        End If

        'we need to see if our array bound is odd or even
        If aryValues.GetUpperBound(0) Mod 2 = 0 Then
            'ODD return the middle value
            If mobjDiagnostics IsNot Nothing Then
                If CBool(mobjDiagnostics.IsTraceOn) = True Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "There are an ODD number of values.", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
            End If
            ' An even upper bound means an odd count, so the middle index is exactly half of it;
            ' for example values 5, 1, 3 sort to 1, 3, 5, the upper bound is 2, and index 1 gives
            ' "3".
            strResult = aryValues(aryValues.GetUpperBound(0) / 2).ToString
        Else
            'EVEN return the average of the two middle numbers (unless we override)
            If mobjDiagnostics IsNot Nothing Then
                If CBool(mobjDiagnostics.IsTraceOn) = True Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "There are an EVEN number of values.", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
            End If
            ' With an odd upper bound the two middle elements sit at ub \ 2 and ub \ 2 + 1; for
            ' example 3, 1, 4, 2 sort to 1, 2, 3, 4, the upper bound is 3, and indexes 1 and 2
            ' give 2 and 3.
            dblMiddle1 = aryValues(aryValues.GetUpperBound(0) \ 2)
            dblMiddle2 = aryValues(aryValues.GetUpperBound(0) \ 2 + 1)
            ' OrElse stops evaluation before CInt can run on Nothing or non-numeric text, and CInt
            ' rounds the option, so "0.4" counts as 0; for the 1, 2, 3, 4 example, option 0 or a
            ' missing option gives "2.5".
            If strParams(5) Is Nothing OrElse IsNumeric(strParams(5)) = False OrElse CInt(strParams(5)) = 0 Then 'no 6th parameter (from the function retrieval parameters) or sub function 0 (default=Average)
                strResult = ((dblMiddle1 + dblMiddle2) / 2).ToString
                If mobjDiagnostics IsNot Nothing Then
                    If CBool(mobjDiagnostics.IsTraceOn) = True Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Taking the AVERAGE of the two middle number -> (strResult='" & strResult & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                End If
            ElseIf CInt(strParams(5)) = 1 Then 'sub function option to select larger number
                ' Option 1 takes the upper middle value, which is 3 for the 1, 2, 3, 4 example,
                ' because the array is sorted ascending.
                strResult = dblMiddle2.ToString
                If mobjDiagnostics IsNot Nothing Then
                    If CBool(mobjDiagnostics.IsTraceOn) = True Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Taking the LARGER of the two middle number -> (strResult='" & strResult & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                End If
            ElseIf CInt(strParams(5)) = 2 Then 'sub function option to select smaller number
                ' Option 2 takes the lower middle value, which is 2 for the same example.
                strResult = dblMiddle1.ToString
                If mobjDiagnostics IsNot Nothing Then
                    If CBool(mobjDiagnostics.IsTraceOn) = True Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Taking the SMALLER of the two middle number -> (strResult='" & strResult & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                End If
            Else 'any other sub function option
                'default to average
                strResult = ((dblMiddle1 + dblMiddle2) / 2).ToString
                ' Any option other than 0, 1 or 2, such as 7, falls back to the same average as
                ' option 0.
                If mobjDiagnostics IsNot Nothing Then
                    If CBool(mobjDiagnostics.IsTraceOn) = True Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "UNEXPECTED SCENARIO! Therefore take the AVERAGE of the two middle number -> (strResult='" & strResult & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                End If
            End If
        End If

        'return
        blnReturn = True

        GoTo CleanUp
' Any runtime error lands here. With no numeric value among the five, the array is empty and its
' upper bound is -1. Since -1 Mod 2 is -1, the even branch runs, and reading aryValues(0) raises
' an error, so the method returns False with "0".
ErrorHandler:
        Dim lngErrNumber As Integer
        Dim strErrDescription As String
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If CBool(mobjDiagnostics.IsTraceOn) = True Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.enmRed)
        End If
        ' Resume CleanUp abandons the calculation, so the return value stays False after an
        ' error.
        Resume CleanUp
CleanUp:
        On Error Resume Next
        ' Callers therefore always get numeric text in strResult, but only the Boolean return
        ' tells a real zero apart from a failure.
        If blnReturn = False Then
            strResult = "0"
        End If
        If mobjDiagnostics IsNot Nothing Then
            If CBool(mobjDiagnostics.IsTraceOn) = True Then
                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Returning " & blnReturn.ToString & " -> (strResult='" & strResult & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod, 0, genmTraceLineColor.enmDarkBlue)
            End If
        End If
        ' The result is returned by assigning to the function name, after CleanUp has run on both
        ' the success and the error path.
        EvaluateSpecialFunction_Median = blnReturn
    End Function

    ''' <summary>
    ''' Returns the smallest value when blnMin is True and the largest otherwise, scanning every
    ''' entry of strParams including index 5, unlike the median, which ignores that index for
    ''' values. The first numeric entry seeds strResult, then each later numeric entry is compared
    ''' as a Double and the winner is written back as text.
    ''' </summary>
    Private Function EvaluateSpecialFunction_MinMax(ByVal blnMin As Boolean,
                                                       ByRef strParams() As String,
                                                       ByRef strResult As String) As Boolean


        Dim blnReturn As Boolean = False

        Dim intParamCounter As Integer = 0

        ' Set when at least one entry is numeric; without such an entry the comparison loops are
        ' skipped and the method returns False with "0".
        Dim blnUseForCalc As Boolean = False


        'use error handling
        On Error GoTo ErrorHandler
        If mobjDiagnostics IsNot Nothing Then
            If CBool(mobjDiagnostics.IsTraceOn) = True Then
                mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod, 0, genmTraceLineColor.enmDarkBlue)
                If strParams(0) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(0)=Nothing!)", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(0)='" & strParams(0) & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                End If
                If strParams(1) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(1)=Nothing!)", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(1)='" & strParams(1) & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                End If
                If strParams(2) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(2)=Nothing!)", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(2)='" & strParams(2) & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                End If
                If strParams(3) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(3)=Nothing!)", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(3)='" & strParams(3) & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                End If
                If strParams(4) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(4)=Nothing!)", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(4)='" & strParams(4) & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                End If
                If strParams(5) Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(5)=Nothing!)", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Inbound param -> (strParams(5)='" & strParams(5) & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                End If
            End If
        End If

        'Check how many in the parameter array have values
        For intParamCounter = 0 To strParams.Count - 1
            ' This pass only decides whether there is anything to compare; entries that are
            ' Nothing or fail IsNumeric are ignored here and in both loops below.
            If strParams(intParamCounter) Is Nothing Then
                'do nothing
            Else
                If IsNumeric(strParams(intParamCounter)) = True Then
                    blnUseForCalc = True
                End If
            End If
        Next intParamCounter

        ' No numeric entry leaves blnReturn False, so CleanUp replaces strResult with "0".
        If blnUseForCalc = False Then
            'do nothing at the moment

        Else
            'compare any of the values with respect to the sub function
            '
            'work out the first valid value
            For intParamCounter = 0 To strParams.Count - 1
                If strParams(intParamCounter) Is Nothing Then
                Else
                    If IsNumeric(strParams(intParamCounter)) = True Then
                        'set this as the value to start with
                        strResult = strParams(intParamCounter)
                        If mobjDiagnostics IsNot Nothing Then
                            If CBool(mobjDiagnostics.IsTraceOn) = True Then
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Start with value -> " & strResult & " (from strParams(" & intParamCounter.ToString & "))", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                            End If
                        End If
                        ' Exit For leaves intParamCounter on the index of the seed value, and the
                        ' next loop starts just after it. If only one entry is numeric, strResult
                        ' keeps its original text, for example " 7" with its space.
                        Exit For
                    End If
                End If
            Next intParamCounter

            ' The start value is computed from the exit index before the loop reassigns the
            ' variable. For example, with Nothing, "7", "x", "3", "9", Nothing and blnMin True,
            ' the seed is 7 from index 1 and comparisons begin at index 2.
            For intParamCounter = intParamCounter + 1 To strParams.Count - 1
                If strParams(intParamCounter) Is Nothing Then
                    'do nothing
                Else
                    If IsNumeric(strParams(intParamCounter)) = True Then
                        If mobjDiagnostics IsNot Nothing Then
                            If CBool(mobjDiagnostics.IsTraceOn) = True Then
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Trying to beat " & strResult & " with " & CDbl(strParams(intParamCounter).ToString) & ".", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                            End If
                        End If
                        'we are comparing numbers
                        If blnMin = True Then
                            ' Both sides are converted to Double on every step, so strResult
                            ' round-trips through text. In the example above, 3 beats 7 and the
                            ' result becomes "3", then 9 does not beat it and the result stays
                            ' "3".
                            strResult = Math.Min(CDbl(strParams(intParamCounter)), CDbl(strResult)).ToString
                        Else
                            strResult = Math.Max(CDbl(strParams(intParamCounter)), CDbl(strResult)).ToString
                        End If
                        If mobjDiagnostics IsNot Nothing Then
                            If CBool(mobjDiagnostics.IsTraceOn) = True Then
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Result -> " & strResult, 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                            End If
                        End If
                    End If
                End If
            Next intParamCounter

            'assume things all went well
            blnReturn = True

        End If

        GoTo CleanUp
' Because of Resume Next, a failing comparison is skipped and the scan goes on with the next
' entry, so the method can still report True with the last good result.
ErrorHandler:
        Dim lngErrNumber As Integer
        Dim strErrDescription As String
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If CBool(mobjDiagnostics.IsTraceOn) = True Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.enmRed)
        End If
        ' Execution continues after the failing statement, so blnReturn can
        ' still be set True.
        Resume Next
CleanUp:
        On Error Resume Next
        ' Only the no-numeric-entry case reaches here with blnReturn False, since errors resume
        ' inside the calculation rather than at CleanUp.
        If blnReturn = False Then
            strResult = "0"
        End If
        If mobjDiagnostics IsNot Nothing Then
            If CBool(mobjDiagnostics.IsTraceOn) = True Then
                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Returning " & blnReturn.ToString & " -> (strResult='" & strResult & "')", 0, 0, False, genmTraceLineColor.enmDarkBlue, True, False)
                mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod, 0, genmTraceLineColor.enmDarkBlue)
            End If
        End If
        ' The Boolean result is assigned last, after CleanUp has written the trace lines.
        EvaluateSpecialFunction_MinMax = blnReturn
    End Function

    ''' <summary>
    ''' Multiplies the first two to five entries of aryFunctionParams together, then rounds the
    ''' product to a number of decimal places taken from a sixth entry, or 2 when there is none. It
    ''' returns False with "0" when fewer than two entries are supplied or when an error occurs.
    ''' </summary>
    Private Function EvaluateSpecialFunction_Multiply(ByRef aryFunctionParams() As String,
                              ByRef strResult As String) As Boolean

        Dim intVariableCounter As Integer = 0
        Dim dblCumulative As Double = 0
        ' Holds the number of decimal places passed to Math.Round below, not a count of
        ' parameters; it stays 2 unless the sixth entry overrides it.
        Dim intExpectedParams As Integer = 2
        'use error handling
        On Error GoTo ErrorHandler

        EvaluateSpecialFunction_Multiply = False

        dblCumulative = 0

        ' The Double is converted implicitly to the text "0", which is the result left on every
        ' path that returns False.
        strResult = dblCumulative

        ' Only the first five entries take part in the product, because the sixth is reserved for
        ' the rounding digits.
        If aryFunctionParams.Length > 5 Then
            intVariableCounter = 5
        Else
            intVariableCounter = aryFunctionParams.Length
        End If


        ' With fewer than two entries nothing is multiplied, and the function keeps its False
        ' value and the "0" result.
        If intVariableCounter < 2 Then


        Else

            'we have more than 1 we can try and maybe do something

            Dim intIndex As Integer = 0

            ' The first entry seeds the product and later numeric entries multiply into it; for
            ' example "2", "3", "x", "4" gives 2 * 3 = 6, skips "x", then gives 6 * 4 = 24.
            For intIndex = 0 To (intVariableCounter - 1)
                'check if the value is numeric
                If IsNumeric(aryFunctionParams(intIndex)) = True Then
                    If intIndex = 0 Then
                        'set the first one
                        dblCumulative = aryFunctionParams(intIndex)
                    Else
                        dblCumulative = dblCumulative * aryFunctionParams(intIndex)
                    End If
                Else
                    ' A rejected first or second entry forces the product to 0, and later
                    ' multiplications keep it 0. A rejected entry from the third onward is just
                    ' skipped, so it acts like a factor of 1.
                    If (intIndex = 0) Or (intIndex = 1) Then
                        'if either value 1 or 2 is not numeric then we cannot do anything
                        dblCumulative = 0
                    End If
                End If
            Next intIndex

            'do we have a 6th value and was that "rounding"?
            If aryFunctionParams.Length = 6 Then
                ' The rounding digits are read only when the array has exactly six entries; a
                ' longer array keeps the default of 2. The implicit conversion to Integer rounds
                ' the text, so "2.6" becomes 3.
                If IsNumeric(aryFunctionParams(5)) = True Then intExpectedParams = aryFunctionParams(5)
            End If

            ' Math.Round rounds half to even by default, so 2.5 with 0 digits gives 2. A digit
            ' count outside 0 to 15 raises an error, which skips the next two lines, so strResult
            ' stays "0" and the function stays False.
            dblCumulative = Math.Round(dblCumulative, intExpectedParams)
            strResult = dblCumulative


            ' True is set only after the rounded product has been stored in strResult.
            EvaluateSpecialFunction_Multiply = True

        End If

        GoTo CleanUp
ErrorHandler:
        Dim lngErrNumber As Integer
        Dim stErrDescription As String
        lngErrNumber = Err.Number
        stErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If CBool(mobjDiagnostics.IsTraceOn) = True Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, stErrDescription, 0, genmTraceLineColor.enmRed)
        End If
        ' Resuming at CleanUp skips the rest of the calculation, so the function value stays False
        ' as set at the start.
        Resume CleanUp
CleanUp:
        ' No failure value is written here; strResult already holds "0" or the rounded product.
        On Error Resume Next

    End Function

    ''' <summary>
    ''' Returns "True" in strResult only when none of the parameters counts as true, and "False"
    ''' when at least one does, so it acts as a negated OR. Numeric text is true when nonzero, the
    ''' words TRUE and FALSE are read without regard to case or outer spaces, and any other text
    ''' counts as false.
    ''' </summary>
    Private Function EvaluateSpecialFunction_None(ByRef aryFunctionParams() As String,
                             ByRef strResult As String) As Boolean

        Dim intValueCounter As Integer = 0
        ' Starts True and is switched to False by the first parameter that evaluates true; nothing
        ' switches it back.
        Dim blnControl As Boolean = True
        Dim blnValue As Boolean = False
        Dim strValue As String = String.Empty
        'use error handling
        On Error GoTo ErrorHandler
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod, 0, genmTraceLineColor.enmMediumSpringGreen)
            End If
        End If
        ' The empty string stays as the result on every path that returns False: too few
        ' parameters, a Nothing parameter, or a runtime error.
        strResult = ""

        EvaluateSpecialFunction_None = False

        ' A single parameter is rejected, so "0" alone gives False with an empty result rather
        ' than "True".
        If aryFunctionParams.Length < 2 Then
            'This function does not make sense
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "The Function MUST have at least 2 Parameters, it is REQUIRED but NOT provided!.", 0, 0, False, genmTraceLineColor.enmBlack, True, False)
            End If
        Else
            For intValueCounter = 0 To aryFunctionParams.Length - 1
                ' The loop has no early exit after a true value, so a Nothing entry found later
                ' still aborts the whole evaluation with False and an empty result.
                If aryFunctionParams(intValueCounter) Is Nothing Then
                    'every parameter needs a value, so stop here
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "The value in parameter (" & intValueCounter & ") is ""NOTHING"", there must values in all parameters to evaluate for a valid OR.", 0, 0, False, genmTraceLineColor.enmBlack, True, False)
                    End If
                    GoTo CleanUp
                Else
                    strValue = aryFunctionParams(intValueCounter)
                    If IsNumeric(strValue) Then

                        ' CBool on numeric text gives False for zero and True for any other value,
                        ' so "0" leaves the result unchanged and "2" or "-1.5" switches it to
                        ' "False".
                        blnValue = CBool(strValue)
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "The value in parameter (" & intValueCounter & ") is [" & strValue & "] and the boolean for comparison is -> " & blnValue & ".", 0, 0, False, genmTraceLineColor.enmBlack, True, False)
                            End If
                        End If
                    Else
                        ' Trim and UCase make " true " and "False" match. The numeric branch above
                        ' already handled digits, so this branch only sees words and other text.
                        If Trim(UCase(strValue)) = "TRUE" Then
                            blnValue = True
                        ElseIf Trim(UCase(strValue)) = "FALSE" Then
                            blnValue = False
                        Else
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "The value in parameter (" & intValueCounter & ") is [" & strValue & "]. This cannot be evaluated as a boolean.", 0, 0, False, genmTraceLineColor.enmBlack, True, False)
                                End If
                            End If
                            ' Unrecognised text such as "abc" is counted as false instead of
                            ' failing, so "0", "false", "abc" still produces "True".
                            blnValue = False

                        End If
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "The value in parameter (" & intValueCounter & ") is [" & strValue & "] and the boolean for comparison is -> " & blnValue & ".", 0, 0, False, genmTraceLineColor.enmBlack, True, False)
                            End If
                        End If
                    End If
                    ' One true parameter is enough to switch the outcome, so "0", "1" gives
                    ' "False".
                    If blnValue = True Then
                        blnControl = False
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "The value in parameter (" & intValueCounter & ") is [" & strValue & "] and the boolean for comparison is -> " & blnValue & " strResult is -> " & blnControl & ".", 0, 0, False, genmTraceLineColor.enmBlack, True, False)
                            End If
                        End If
                    End If
                End If

            Next intValueCounter

            'return
            strResult = blnControl
            ' Success is reported only after every entry has been checked, and the preceding
            ' assignment converts blnControl to the text "True" or "False".
            EvaluateSpecialFunction_None = True
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "The return value for EvaluateSpecialFunction_None is -> " & EvaluateSpecialFunction_None & " and  strResult is -> " & blnControl & ".", 0, 0, False, genmTraceLineColor.enmBlack, True, False)
                End If
            End If
        End If
        GoTo CleanUp
ErrorHandler:
        Dim lngErrNumber As Integer
        Dim stErrDescription As String
        lngErrNumber = Err.Number
        stErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, stErrDescription, 0, genmTraceLineColor.enmRed)
        End If
        ' Resuming at CleanUp leaves the function value False, as set before the loop, and the
        ' exit trace is still written.
        Resume CleanUp
CleanUp:
        On Error Resume Next
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod, 0, genmTraceLineColor.enmMediumSpringGreen)
        End If
    End Function

#End Region

End Class
