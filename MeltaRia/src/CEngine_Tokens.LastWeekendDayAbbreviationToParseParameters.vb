' Computes calendar facts about a month and splits parameter text into separate arguments. The
' three date functions follow the same steps. They default an empty date to Now and reject text
' that IsDate refuses. They then ask a helper (DayNameInMonth or GetMonthInfo) for the month's
' layout. Finally they write the answer as text into the ByRef strResult and return True only when
' they produced a result. MonthDayCount and MonthTotals both read from GetMonthInfo the
' Sunday-based weekday numbers of the month's first and last days and the count of nonzero
' full-week entries, then add partial first and last weeks around those full weeks. Tracing goes
' through mobjDiagnostics only when it is set and tracing is on, and run-time errors are logged
' before execution resumes at the next statement. ParseParameters stands apart: it walks a string
' one character at a time and splits it at commas that are outside quotes and parentheses.
Imports GalvoTra
Imports VB = Microsoft.VisualBasic

Partial Public Class CEngine_Tokens

    ''' <summary>
    ''' Returns in strResult the abbreviated name that WeekdayName gives for the day DayNameInMonth
    ''' reports for the genmDayInMonthLast position in strDate's month. strResult stays empty in
    ''' three cases: the date is not valid, the helper fails, or the name it returns is not one of
    ''' the seven upper-cased English names. True is returned only after a name was mapped.
    ''' </summary>
    Private Function LastWeekendDayAbbreviationInMonth(ByRef strResult As String, Optional ByVal strDate As String = "") As Boolean

        Const intTRACEINDENTLEVEL As Integer = 0
        Const penmTRACELINECOLOR As GalvoTra.genmTraceLineColor = genmTraceLineColor.genmTraceLineColorFunctionGrey

        ' Captured once, so the defaulted date and its trace message show the same moment.
        Dim lngStartTime As Date = Now
        Dim strWeekEndDay As String = String.Empty

        If Not (mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, intTRACEINDENTLEVEL, penmTRACELINECOLOR)
            End If
        End If

        ' From here on, a run-time error jumps to PROC_ERR, which logs it and resumes at the
        ' statement after the failing one, so the method keeps going instead of stopping.
        On Error GoTo PROC_ERR

        ' The failure outcome is set first, so every early GoTo ExitProcess leaves False and an
        ' empty result.
        LastWeekendDayAbbreviationInMonth = False
        strResult = ""

        If Len(strDate) = 0 Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The date field was not provieded the current date is -> [" & lngStartTime & "].")
            End If
            ' An omitted date means the moment captured at entry, turned into text so the rest of
            ' the method treats both cases alike.
            strDate = CStr(lngStartTime)
        Else
            ' Text that IsDate rejects ends the call with False; the trace line is written only
            ' when diagnostics exist and tracing is on.
            If IsDate(strDate) = False Then
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The provided value was not a date.")
                    GoTo ExitProcess
                Else
                    GoTo ExitProcess
                End If
            End If
        End If

        ' DayNameInMonth fills strWeekEndDay by reference with a full day name; when it returns
        ' False, that is logged and this method also returns False.
        If DayNameInMonth(strWeekEndDay, GalvoTra.genmDayInMonth.genmDayInMonthLast, strDate) = False Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The call to DayNameInMonth() to get the last weekend day in the month FAILED!")
            End If
        Else
            ' Upper-casing makes the match ignore case. Each branch passes the Sunday-based index
            ' of its day, for example FRIDAY gives 6, and WeekdayName with True returns the short
            ' form of that day.
            Select Case UCase(strWeekEndDay)
                Case "SUNDAY"
                    strResult = WeekdayName(1, True, FirstDayOfWeek.Sunday)
                Case "MONDAY"
                    strResult = WeekdayName(2, True, FirstDayOfWeek.Sunday)
                Case "TUESDAY"
                    strResult = WeekdayName(3, True, FirstDayOfWeek.Sunday)
                Case "WEDNESDAY"
                    strResult = WeekdayName(4, True, FirstDayOfWeek.Sunday)
                Case "THURSDAY"
                    strResult = WeekdayName(5, True, FirstDayOfWeek.Sunday)
                Case "FRIDAY"
                    strResult = WeekdayName(6, True, FirstDayOfWeek.Sunday)
                Case "SATURDAY"
                    strResult = WeekdayName(7, True, FirstDayOfWeek.Sunday)
                ' Any other text, such as a name in another language, counts as a failure.
                Case Else
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Unexpected weekend day value.")
                        GoTo ExitProcess
                    Else
                        GoTo ExitProcess
                    End If
            End Select
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The strResult is [" & strResult & "].")
            End If
            ' Reached only when one of the seven branches has set strResult.
            LastWeekendDayAbbreviationInMonth = True
        End If

ExitProcess:
        ' Errors are ignored from here on, so the trace exit cannot send control back into
        ' PROC_ERR.
        On Error Resume Next ' something may have made the object go away, and there is nothing to do about it
        If Not (mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, intTRACEINDENTLEVEL, penmTRACELINECOLOR)
            End If
        End If

        Exit Function

' Handler for the On Error GoTo above. It records the error number and description, then Resume
' Next continues with the statement after the failing one, so the outputs are whatever the
' remaining statements set.
PROC_ERR:
        With Err()
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & .Number & ": '" & .Description)
            End If
        End With
        Resume Next

    End Function

    ''' <summary>
    ''' Counts how many times a weekday falls in strDate's month and returns the count as text in
    ''' strResult. The weekday is strDayName, or the weekday of strDate itself when strDayName is
    ''' empty. The count adds one for a partial first week that reaches the day, one for each
    ''' nonzero full-week entry from GetMonthInfo, and one for a partial last week that reaches the
    ''' day.
    ''' </summary>
    Private Function MonthDayCount(ByRef strResult As String, Optional ByVal strDayName As String = "", Optional ByVal strDate As String = "") As Boolean

        Const intTRACEINDENTLEVEL As Integer = 0
        Const penmTRACELINECOLOR As GalvoTra.genmTraceLineColor = genmTraceLineColor.genmTraceLineColorFunctionGrey

        Dim lngStartTime As Date = Now
        Dim strMonthDate As String = String.Empty
        Dim strMonthName As String = String.Empty
        Dim intDayOfMonth As Integer = 0
        Dim strYear As String = String.Empty
        ' Five slots, indices 0 to 4, filled by GetMonthInfo; the loops below read only indices 1
        ' to 4.
        Dim aryFullWeeks(4) As Integer
        Dim intDayOfTheWeek As Integer = 0
        Dim strFirstDayOfMonth As String = String.Empty
        Dim strLastDayOfMonth As String = String.Empty
        Dim strDaysInTheMonth As String = String.Empty

        Dim intLastDayOfTheWeek As Integer = 0
        Dim intFirstDayOfTheWeek As Integer = 0
        Dim intDayCount As Integer = 0
        Dim intTalliedDayCount As Integer = 0

        If Not (mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, intTRACEINDENTLEVEL, penmTRACELINECOLOR)
            End If
        End If

        On Error GoTo PROC_ERR

        MonthDayCount = False
        strResult = ""

        If Len(strDate) = 0 Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The date field was not provieded the current date is -> [" & lngStartTime & "].")
            End If
            strDate = CStr(lngStartTime)
        Else
            If IsDate(strDate) = False Then
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The provided value was not a date.")
                    GoTo ExitProcess
                Else
                    GoTo ExitProcess
                End If
            End If
        End If

        ' GetMonthInfo fills every ByRef output, but only aryFullWeeks and the first and last day
        ' values feed the count; the rest appear only in the trace.
        If GetMonthInfo(strDate, strMonthDate, strMonthName, intDayOfMonth, strYear, aryFullWeeks, intDayOfTheWeek, strFirstDayOfMonth, strLastDayOfMonth, strDaysInTheMonth) = False Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The call to GetMonthInfo() FAILED." & vbCrLf & "strDate -> [" & strDate & "]" & vbCrLf & "strMonthDate -> [" & strMonthDate & "]" & vbCrLf & "strMonthName -> [" & strMonthName & "]" & vbCrLf & "intDayOfMonth -> [" & intDayOfMonth & "]" & vbCrLf & "strYear -> [" & strYear & "]" & vbCrLf & "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbCrLf & "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbCrLf & "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbCrLf & "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbCrLf & "strDaysInTheMonth -> [" & strDaysInTheMonth & "]")
            End If
        Else
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The call to GetMonthInfo()  returned TRUE." & vbCrLf & "strDate -> [" & strDate & "]" & vbCrLf & "strMonthDate -> [" & strMonthDate & "]" & vbCrLf & "strMonthName -> [" & strMonthName & "]" & vbCrLf & "intDayOfMonth -> [" & intDayOfMonth & "]" & vbCrLf & "strYear -> [" & strYear & "]" & vbCrLf & "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbCrLf & "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbCrLf & "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbCrLf & "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbCrLf & "strDaysInTheMonth -> [" & strDaysInTheMonth & "]")
            End If

            If Len(strDayName) = 0 Then
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The day field was not provieded the name will be extracted from this date -> [" & strDate & "].")
                End If
                ' With no day name given, the full upper-case name of the date's own weekday is
                ' used, so the result is how many of that weekday the month holds.
                strDayName = UCase(WeekdayName(Weekday(CDate(strDate), FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday))
            Else
                ' Trimmed and upper-cased, so " monday" matches MONDAY.
                strDayName = UCase(Trim(strDayName))
            End If

            ' Both values are compared with 1 and 7 below as Sunday-based weekday numbers of the
            ' month's first and last days, so CInt needs numeric text here.
            intLastDayOfTheWeek = CInt(strLastDayOfMonth)
            intFirstDayOfTheWeek = CInt(strFirstDayOfMonth)

            '// Identify by day name the days to be counted on the month
            Select Case strDayName
                ' Sunday is day 1. A first week that does not start on Sunday holds no Sunday, so
                ' only the full weeks and a partial last week can add to the count, and a partial
                ' last week always starts on Sunday.
                Case "SUNDAY" 'Sunday
                    intDayCount = 1
                    intTalliedDayCount = 0
                    ' Counts the nonzero entries at indices 1 to 4; index 0 is never read.
                    For i As Integer = 1 To aryFullWeeks.Length - 1
                        If aryFullWeeks(i) > 0 Then intTalliedDayCount = intTalliedDayCount + 1
                    Next i
                    ' A month ending on Saturday (7) has no partial last week to add.
                    If intLastDayOfTheWeek = 7 Then
                        GoTo RESULT_CALCULATION_COMPLETE
                    Else
                        If intDayCount <= intLastDayOfTheWeek Then
                            intTalliedDayCount = intTalliedDayCount + 1
                            GoTo RESULT_CALCULATION_COMPLETE
                        End If
                    End If
                ' Monday to Friday all follow one pattern, with intDayCount as the day number. Add
                ' one when the first week is partial and starts on or before the day, then add the
                ' full weeks. Then add one when the last week is partial and ends on or after the
                ' day. Example: first day 4, last day 6 and three nonzero entries give Monday 0 +
                ' 3 + 1 = 4.
                Case "MONDAY" 'Monday
                    intDayCount = 2
                    intTalliedDayCount = 0
                    ' A month starting on Sunday has no partial first week, so this empty branch
                    ' adds nothing.
                    If intFirstDayOfTheWeek = 1 Then
                    Else
                        ' The partial first week runs from the first day to Saturday, so it holds
                        ' this day only when the day number is at least the first day's.
                        If intDayCount >= intFirstDayOfTheWeek Then
                            intTalliedDayCount = intTalliedDayCount + 1
                        End If
                    End If
                    For i As Integer = 1 To aryFullWeeks.Length - 1
                        If aryFullWeeks(i) > 0 Then intTalliedDayCount = intTalliedDayCount + 1
                    Next i
                    If intLastDayOfTheWeek = 7 Then
                        GoTo RESULT_CALCULATION_COMPLETE
                    Else
                        ' The partial last week runs from Sunday to the last day, so it holds this
                        ' day only when the day number is at most the last day's.
                        If intDayCount <= intLastDayOfTheWeek Then
                            intTalliedDayCount = intTalliedDayCount + 1
                            GoTo RESULT_CALCULATION_COMPLETE
                        End If
                    End If
                Case "TUESDAY" 'Tuesday
                    intDayCount = 3
                    intTalliedDayCount = 0
                    If intFirstDayOfTheWeek = 1 Then
                    Else
                        If intDayCount >= intFirstDayOfTheWeek Then
                            intTalliedDayCount = intTalliedDayCount + 1
                        End If
                    End If
                    For i As Integer = 1 To aryFullWeeks.Length - 1
                        If aryFullWeeks(i) > 0 Then intTalliedDayCount = intTalliedDayCount + 1
                    Next i
                    If intLastDayOfTheWeek = 7 Then
                        GoTo RESULT_CALCULATION_COMPLETE
                    Else
                        If intDayCount <= intLastDayOfTheWeek Then
                            intTalliedDayCount = intTalliedDayCount + 1
                            GoTo RESULT_CALCULATION_COMPLETE
                        End If
                    End If
                ' With first day 4, last day 6 and three nonzero entries, Wednesday gets 1 (since
                ' 4 >= 4) + 3 + 1 (since 4 <= 6) = 5.
                Case "WEDNESDAY" 'Wednesday
                    intDayCount = 4
                    intTalliedDayCount = 0

                    If intFirstDayOfTheWeek = 1 Then
                    Else
                        If intDayCount >= intFirstDayOfTheWeek Then
                            intTalliedDayCount = intTalliedDayCount + 1
                        End If
                    End If
                    For i As Integer = 1 To aryFullWeeks.Length - 1
                        If aryFullWeeks(i) > 0 Then intTalliedDayCount = intTalliedDayCount + 1
                    Next i
                    If intLastDayOfTheWeek = 7 Then
                        GoTo RESULT_CALCULATION_COMPLETE
                    Else
                        If intDayCount <= intLastDayOfTheWeek Then
                            intTalliedDayCount = intTalliedDayCount + 1
                            GoTo RESULT_CALCULATION_COMPLETE
                        End If
                    End If
                Case "THURSDAY" 'Thursday
                    intDayCount = 5
                    intTalliedDayCount = 0

                    If intFirstDayOfTheWeek = 1 Then
                    Else
                        If intDayCount >= intFirstDayOfTheWeek Then
                            intTalliedDayCount = intTalliedDayCount + 1
                        End If
                    End If
                    For i As Integer = 1 To aryFullWeeks.Length - 1
                        If aryFullWeeks(i) > 0 Then intTalliedDayCount = intTalliedDayCount + 1
                    Next i
                    If intLastDayOfTheWeek = 7 Then
                        GoTo RESULT_CALCULATION_COMPLETE
                    Else
                        If intDayCount <= intLastDayOfTheWeek Then
                            intTalliedDayCount = intTalliedDayCount + 1
                            GoTo RESULT_CALCULATION_COMPLETE
                        End If
                    End If
                ' With the same inputs, Friday gets 1 (6 >= 4) + 3 + 1 (6 <= 6) = 5.
                Case "FRIDAY" 'Friday
                    intDayCount = 6
                    intTalliedDayCount = 0

                    If intFirstDayOfTheWeek = 1 Then
                    Else
                        If intDayCount >= intFirstDayOfTheWeek Then
                            intTalliedDayCount = intTalliedDayCount + 1
                        End If
                    End If
                    For i As Integer = 1 To aryFullWeeks.Length - 1
                        If aryFullWeeks(i) > 0 Then intTalliedDayCount = intTalliedDayCount + 1
                    Next i
                    If intLastDayOfTheWeek = 7 Then
                        GoTo RESULT_CALCULATION_COMPLETE
                    Else
                        If intDayCount <= intLastDayOfTheWeek Then
                            intTalliedDayCount = intTalliedDayCount + 1
                            GoTo RESULT_CALCULATION_COMPLETE
                        End If
                    End If
                ' Saturday (7) always lies in a partial first week when one exists, and never in a
                ' partial last week, which ends before Saturday. That is why no last-week check
                ' follows; with the same inputs it gets 1 + 3 = 4.
                Case "SATURDAY" 'Saturday
                    intDayCount = 7
                    intTalliedDayCount = 0

                    If intFirstDayOfTheWeek = 1 Then
                    Else
                        If intDayCount >= intFirstDayOfTheWeek Then
                            intTalliedDayCount = intTalliedDayCount + 1
                        End If
                    End If
                    For i As Integer = 1 To aryFullWeeks.Length - 1
                        If aryFullWeeks(i) > 0 Then intTalliedDayCount = intTalliedDayCount + 1
                    Next i
                    GoTo RESULT_CALCULATION_COMPLETE
                ' Names outside the seven upper-case English forms end the call with False and an
                ' empty result.
                Case Else
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Unexpected week day value.")
                        GoTo ExitProcess
                    Else
                        GoTo ExitProcess
                    End If
            End Select

' Every counting branch reaches this label, either by GoTo or by falling out of the Select; Case
' Else never does.
RESULT_CALCULATION_COMPLETE:
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The strResult is [" & strResult & "].")
            End If
            strResult = CStr(intTalliedDayCount)
            MonthDayCount = True
        End If

ExitProcess:
        On Error Resume Next ' something may have made the object go away, and there is nothing to do about it
        If Not (mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, intTRACEINDENTLEVEL, penmTRACELINECOLOR)
            End If
        End If

        Exit Function

PROC_ERR:
        With Err()
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & .Number & ": '" & .Description)
            End If
        End With
        Resume Next

    End Function

    ''' <summary>
    ''' Totals weeks, whole weeks, weekdays or weekend days for the current, next or previous month
    ''' of strDate, as venmMonthTotalItem chooses, and returns the number as text in strResult. It
    ''' returns False with an empty result for a bad date, a failed GetMonthInfo call or an enum
    ''' value not handled below.
    ''' </summary>
    Private Function MonthTotals(ByRef strResult As String, ByVal venmMonthTotalItem As GalvoTra.genmMonthTotal, Optional ByVal strDate As String = "") As Boolean

        Const intTRACEINDENTLEVEL As Integer = 0
        Const penmTRACELINECOLOR As GalvoTra.genmTraceLineColor = genmTraceLineColor.genmTraceLineColorFunctionGrey

        Dim lngStartTime As Date = Now
        Dim strMonthDate As String = String.Empty
        Dim strMonthName As String = String.Empty
        Dim intDayOfMonth As Integer = 0
        Dim strYear As String = String.Empty
        Dim aryFullWeeks(4) As Integer
        Dim intDayOfTheWeek As Integer = 0
        Dim strFirstDayOfMonth As String = String.Empty
        Dim strLastDayOfMonth As String = String.Empty
        Dim strDaysInTheMonth As String = String.Empty

        Dim intLastDayOfTheWeek As Integer = 0
        Dim intFirstDayOfTheWeek As Integer = 0
        Dim intDayCount As Integer = 0
        Dim intTalliedDayCount As Integer = 0

        If Not (mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, intTRACEINDENTLEVEL, penmTRACELINECOLOR)
            End If
        End If

        On Error GoTo PROC_ERR

        MonthTotals = False
        strResult = ""

        If Len(strDate) = 0 Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The date field was not provieded the current date is -> [" & lngStartTime & "].")
            End If
            strDate = CStr(lngStartTime)
        Else
            If IsDate(strDate) = False Then
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The provided value was not a date.")
                    GoTo ExitProcess
                Else
                    GoTo ExitProcess
                End If
            End If
        End If

        ' This first pass only moves the date: Current members keep it, while Next and Previous
        ' members shift it by one month. VB names ignore case, so genmMonthTotalCurrentWeekDays
        ' here and genmMonthTotalCurrentWeekdays below name the same member.
        Select Case venmMonthTotalItem
            Case GalvoTra.genmMonthTotal.genmMonthTotalCurrentWeeks, GalvoTra.genmMonthTotal.genmMonthTotalCurrentWholeWeeks, GalvoTra.genmMonthTotal.genmMonthTotalCurrentWeekDays, GalvoTra.genmMonthTotal.genmMonthTotalCurrentWeekEndDays

            Case GalvoTra.genmMonthTotal.genmMonthTotalNextWeeks, GalvoTra.genmMonthTotal.genmMonthTotalNextWholeWeeks, GalvoTra.genmMonthTotal.genmMonthTotalNextWeekDays, GalvoTra.genmMonthTotal.genmMonthTotalNextWeekEndDays
                ' AddMonths keeps the day where it can and otherwise clamps it to the target
                ' month's last day, so 31 January moves to the end of February, still inside the
                ' wanted month. DateValue drops the time before the value goes back into the
                ' string.
                Dim datNewDate As Date = strDate
                strDate = DateValue(CStr(datNewDate.AddMonths(1)))
            Case GalvoTra.genmMonthTotal.genmMonthTotalPreviousWeeks, GalvoTra.genmMonthTotal.genmMonthTotalPreviousWholeWeeks, GalvoTra.genmMonthTotal.genmMonthTotalPreviousWeekDays, GalvoTra.genmMonthTotal.genmMonthTotalPreviousWeekEndDays
                Dim datNewDate As Date = strDate
                strDate = DateValue(CStr(datNewDate.AddMonths(-1)))
        End Select

        ' GetMonthInfo now describes the month that the adjusted date lies in.
        If GetMonthInfo(strDate, strMonthDate, strMonthName, intDayOfMonth, strYear, aryFullWeeks, intDayOfTheWeek, strFirstDayOfMonth, strLastDayOfMonth, strDaysInTheMonth) = False Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The call to GetMonthInfo() FAILED." & vbCrLf & "strDate -> [" & strDate & "]" & vbCrLf & "strMonthDate -> [" & strMonthDate & "]" & vbCrLf & "strMonthName -> [" & strMonthName & "]" & vbCrLf & "intDayOfMonth -> [" & intDayOfMonth & "]" & vbCrLf & "strYear -> [" & strYear & "]" & vbCrLf & "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbCrLf & "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbCrLf & "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbCrLf & "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbCrLf & "strDaysInTheMonth -> [" & strDaysInTheMonth & "]")
            End If
        Else
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The call to GetMonthInfo()  returned TRUE." & vbCrLf & "strDate -> [" & strDate & "]" & vbCrLf & "strMonthDate -> [" & strMonthDate & "]" & vbCrLf & "strMonthName -> [" & strMonthName & "]" & vbCrLf & "intDayOfMonth -> [" & intDayOfMonth & "]" & vbCrLf & "strYear -> [" & strYear & "]" & vbCrLf & "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbCrLf & "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbCrLf & "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbCrLf & "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbCrLf & "strDaysInTheMonth -> [" & strDaysInTheMonth & "]")
            End If

            intLastDayOfTheWeek = CInt(strLastDayOfMonth)
            intFirstDayOfTheWeek = CInt(strFirstDayOfMonth)

            '// Total up the appropriate day type values to the Tally day count
            Select Case venmMonthTotalItem
                ' Whole weeks are just the count of nonzero entries at indices 1 to 4.
                Case GalvoTra.genmMonthTotal.genmMonthTotalCurrentWholeWeeks, GalvoTra.genmMonthTotal.genmMonthTotalPreviousWholeWeeks, GalvoTra.genmMonthTotal.genmMonthTotalNextWholeWeeks
                    intTalliedDayCount = 0
                    For i As Integer = 1 To aryFullWeeks.Length - 1
                        If aryFullWeeks(i) > 0 Then intTalliedDayCount = intTalliedDayCount + 1
                    Next i
                ' All weeks touched: add one for a partial first week (first day not Sunday) and
                ' one for a partial last week (last day not Saturday). First day 4, last day 6 and
                ' three nonzero entries give 1 + 3 + 1 = 5.
                Case GalvoTra.genmMonthTotal.genmMonthTotalCurrentWeeks, GalvoTra.genmMonthTotal.genmMonthTotalPreviousWeeks, GalvoTra.genmMonthTotal.genmMonthTotalNextWeeks
                    intTalliedDayCount = 0
                    If intFirstDayOfTheWeek <> 1 Then
                        intTalliedDayCount = intTalliedDayCount + 1
                    End If
                    For i As Integer = 1 To aryFullWeeks.Length - 1
                        If aryFullWeeks(i) > 0 Then intTalliedDayCount = intTalliedDayCount + 1
                    Next i
                    If intLastDayOfTheWeek <> 7 Then 'Saturday
                        intTalliedDayCount = intTalliedDayCount + 1
                    End If
                ' Weekdays (Monday to Friday): each full week adds 5, and each partial week adds
                ' the weekdays worked out from its weekday number.
                Case GalvoTra.genmMonthTotal.genmMonthTotalCurrentWeekdays, GalvoTra.genmMonthTotal.genmMonthTotalPreviousWeekdays, GalvoTra.genmMonthTotal.genmMonthTotalNextWeekdays
                    intDayCount = 0
                    intTalliedDayCount = 0
                    ' A partial first week from day f to Saturday holds 7 - f weekdays; f = 4
                    ' (Wednesday) gives Wednesday, Thursday and Friday = 3. Starting on Saturday
                    ' (7) it holds none, and starting on Sunday (1) it is a full week.
                    If Not (intFirstDayOfTheWeek = 1) And Not (intFirstDayOfTheWeek = 7) Then '1 for Sunday  7 for Saturday
                        intDayCount = 7 - (intFirstDayOfTheWeek)
                    End If
                    For i As Integer = 1 To aryFullWeeks.Length - 1
                        If aryFullWeeks(i) > 0 Then intTalliedDayCount = intTalliedDayCount + 5
                    Next i
                    '// Add the number of last days of the month
                    If Not (intLastDayOfTheWeek = 7) And Not (intLastDayOfTheWeek = 1) Then '7 for Saturday 1 for Sunday
                        ' A partial last week from Sunday to day l holds l - 1 weekdays; l = 6
                        ' (Friday) gives 5, and ending on Sunday (1) it holds none.
                        intDayCount = intDayCount + (intLastDayOfTheWeek - 1)
                    End If
                    ' With first 4, last 6 and three nonzero entries, the total is 3 + 15 + 5 =
                    ' 23.
                    intTalliedDayCount = intTalliedDayCount + intDayCount
                ' Weekend days: each full week adds one Saturday and one Sunday.
                Case GalvoTra.genmMonthTotal.genmMonthTotalCurrentWeekEndDays, GalvoTra.genmMonthTotal.genmMonthTotalPreviousWeekEndDays, GalvoTra.genmMonthTotal.genmMonthTotalNextWeekEndDays
                    intDayCount = 0
                    intTalliedDayCount = 0
                    ' A partial first week always ends on Saturday, so it adds exactly one weekend
                    ' day.
                    If intFirstDayOfTheWeek <> 1 Then 'Sat and Sunday Buckets Intial 
                        intDayCount = 1
                    End If
                    For i As Integer = 1 To aryFullWeeks.Length - 1
                        If aryFullWeeks(i) > 0 Then intTalliedDayCount = intTalliedDayCount + 2
                    Next i
                    '// Add the number of last days of the month
                    If intLastDayOfTheWeek <> 7 Then
                        ' A partial last week always starts on Sunday, so it adds one. With first
                        ' 4, last 6 and three nonzero entries, the total is 1 + 6 + 1 = 8.
                        intDayCount = intDayCount + 1
                    End If
                    intTalliedDayCount = intTalliedDayCount + intDayCount
                ' Enum values named in neither Select reach here and return False.
                Case Else
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Unexpected month total Item to be totaled. (ie. weeks, full weeks, weekdays or weekend days) ")
                        GoTo ExitProcess
                    Else
                        GoTo ExitProcess
                    End If
            End Select
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The strResult is [" & strResult & "].")
            End If
            strResult = CStr(intTalliedDayCount)
            MonthTotals = True
        End If

ExitProcess:
        On Error Resume Next ' something may have made the object go away, and there is nothing to do about it
        If Not (mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, intTRACEINDENTLEVEL, penmTRACELINECOLOR)
            End If
        End If

        Exit Function

PROC_ERR:
        With Err()
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & .Number & ": '" & .Description)
            End If
        End With
        Resume Next

    End Function

    ''' <summary>
    ''' Splits strParam into intParamsCount strings at commas that are outside double quotes and
    ''' outside parentheses. Quotes, parentheses and inner commas stay in the pieces, while the
    ''' separating commas and the spaces right after them are dropped. With intParamsCount of zero
    ''' or less, the one-element array is returned untouched, and any slot that receives no
    ''' characters stays Nothing rather than an empty string.
    ''' </summary>
    Private Function ParseParameters(ByVal strParam As String, ByVal intParamsCount As Integer) As String()

        Dim strParameters(0) As String
        Dim strChar As String
        Dim intIndex As Integer

        Dim intParam As Integer

        ' Set to False after an opening parenthesis and to True after a closing one, both only
        ' outside strings; a comma can split only while it is True.
        Dim fIsValidSpacer As Boolean = True
        ' Cleared for a single character to keep it out of the current slot, and reset to True
        ' after every character.
        Dim fIsValidParam As Boolean = True
        ' Flipped by each double quote; while it is True, parentheses are not counted and commas
        ' do not split.
        Dim fIsString As Boolean = False
        ' Holds the parenthesis depth outside strings; commas split only at depth 0.
        Dim intQuoteCount As Integer = 0

        ' Set right after a splitting comma and cleared by the next character that is not a space,
        ' so only the spaces opening a new piece are dropped.
        Dim fUseParam As Boolean = False

        On Error GoTo PROC_ERR

        If intParamsCount > 0 Then
            ReDim strParameters(intParamsCount - 1)

            ' Each character is sorted by kind, and every case then reaches ADD_CHAR_TO_PARAM,
            ' either by GoTo or by leaving the Select.
            For intIndex = 1 To Len(strParam)
                strChar = Mid(strParam, intIndex, 1)

                Select Case strChar
                    ' A space after a splitting comma is dropped and fUseParam stays set, so a
                    ' whole run of such spaces is dropped. Other spaces, including trailing ones
                    ' before a comma, are kept.
                    Case " " 'Space
                        If fUseParam = True Then
                            fIsValidParam = False
                            GoTo ADD_CHAR_TO_PARAM
                        Else
                            GoTo ADD_CHAR_TO_PARAM
                        End If
                    ' Parentheses inside a quoted string leave the depth unchanged, but the
                    ' character itself is still kept.
                    Case "(" 'FOpen
                        'Keeping Track of how many open parens there are.
                        If fIsString = False Then
                            intQuoteCount = intQuoteCount + 1
                            fIsValidSpacer = False
                        End If
                        If fUseParam = True Then
                            fUseParam = False
                        Else
                            GoTo ADD_CHAR_TO_PARAM
                        End If
                    Case ")" 'FClosed
                        If fIsString = False Then
                            fIsValidSpacer = True
                            intQuoteCount = intQuoteCount - 1
                        End If
                        If fUseParam = True Then
                            fUseParam = False
                        Else
                            GoTo ADD_CHAR_TO_PARAM
                        End If
                    Case "," 'Comma
                        If fUseParam = True Then
                            fUseParam = False
                        End If
                        ' A top-level comma closes the current slot. When there are more such
                        ' commas than slots, the index stays on the last slot so later pieces join
                        ' it; 'a,b,c' with two slots gives 'a' and 'bc'.
                        If fIsValidSpacer = True And intQuoteCount = 0 And fIsString = False Then
                            '// Move onto the next parm
                            intParam = intParam + 1
                            If intParam >= intParamsCount Then
                                intParam = intParamsCount - 1
                            End If
                            ' Clearing fIsValidParam keeps the comma itself out of every slot, and
                            ' fUseParam marks the start of a new piece.
                            fIsValidParam = False
                            fUseParam = True
                            GoTo ADD_CHAR_TO_PARAM
                        Else
                            GoTo ADD_CHAR_TO_PARAM
                        End If
                    ' The quote character itself is always kept in the slot.
                    Case """" 'Quote
                        fIsString = Not (fIsString)
                        If fUseParam = True Then
                            fUseParam = False
                        Else
                            GoTo ADD_CHAR_TO_PARAM
                        End If
                    Case Else
                        If fUseParam = True Then
                            fUseParam = False
                        End If
                End Select

' Example with three slots: the quoted text "a, b", then f(x, y), then two spaces and z, yield "a,
' b" with its quotes, f(x, y) and z. The comma inside the quotes and the one inside the
' parentheses do not split.
ADD_CHAR_TO_PARAM:
                If fIsValidParam = True Then
                    strParameters(intParam) = strParameters(intParam) & strChar
                End If

                fIsValidParam = True
            Next intIndex

        End If

        ParseParameters = strParameters

        Exit Function

' Any error resumes at the next statement, so the array built so far is still returned.
PROC_ERR:
        Resume Next

    End Function

End Class
