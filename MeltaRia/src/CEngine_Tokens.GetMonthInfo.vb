'******************************************************************************************************
'* Workfile:  CEngine_Tokens.vb 
'* Product:   Field Tech Automation
'* Purpose:   This file contains the TOKEN RECOGNIZER class used to process general statements
'*            independent of the target system.
'*
'******************************************************************************************************

Imports System.Globalization
Imports FTCollection
Imports MiraRex
Imports JalriRel
Imports EvlaRo
Imports GalvoTra
Imports FTScriptProject
Imports LansaVik
Imports QuaneRio
Imports FenreBex


Partial Public Class CEngine_Tokens

    ''' <summary>
    ''' Fills the ByRef outputs for the month that holds strDate. Returns True once a month name was
    ''' obtained, even when no month case below matches. Returns False when strDate is empty or not
    ''' a date, and every output is then left cleared. Weekday numbers use 1 = Sunday through 7 =
    ''' Saturday. strFirstDayOfMonth, strLastDayOfMonth and strDaysInTheMonth come back as digit
    ''' strings. Slots 1 to 4 of aryFullWeeks get the day numbers of the Sundays that begin a week
    ''' lying wholly inside the month. Slot 0 is never written, and unused slots stay 0. A step
    ''' that fails also returns False.
    ''' </summary>
    Public Function GetMonthInfo(ByRef strDate As String, ByRef strMonthDate As String,
                                 ByRef strMonthName As String, ByRef intDayOfMonth As Integer,
                                 ByRef strYear As String, ByRef aryFullWeeks() As Integer,
                                 ByRef intDayOfTheWeek As Integer,
                                 Optional ByRef strFirstDayOfMonth As String = "",
                                 Optional ByRef strLastDayOfMonth As String = "",
                                 Optional ByRef strDaysInTheMonth As String = "") As Boolean
        '
        Dim strCurrentMonth As String = String.Empty
        ' Holds the date parsed once from strDate by CDate. The month number, day, weekday and
        ' year outputs are all read from it, and the per-month cases below then work from strYear
        ' rather than from this value.
        Dim dtDate As Date
        '
        Dim oCultureInfo As CultureInfo = Nothing
        ' Taken from the current culture and used only for GetDaysInMonth. So each month's day
        ' count comes from that calendar, while every weekday number comes from the Visual Basic
        ' Weekday function.
        Dim oCalendar As Calendar = Nothing
        '
        'Error handling.
        On Error GoTo SubError
        ' Passed with traceLineColor to the enter trace and to the exit trace under Exit_Function.
        ' Every path, including errors, reaches that exit trace, so one call's entry and exit are
        ' logged with the same arguments.
        Const THIS_PROC As Integer = 0
        Const traceLineColor As genmTraceLineColor = genmTraceLineColor.clrLight_Green
        ' The outer check keeps IsTraceOn from being read when there is no diagnostics object, and
        ' the inner one makes logging optional. The same nested pair guards each trace call in
        ' this method, so with diagnostics absent or switched off the method does all its work
        ' without logging anything.
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                ' The matching AddTraceExit sits under Exit_Function. Because SubError also
                ' resumes there, an entry logged here is followed by an exit item whether the
                ' method succeeds or fails, as long as tracing stays on.
                mobjDiagnostics.AddTraceEnter(
                    System.Reflection.MethodInfo.GetCurrentMethod(),
                    THIS_PROC, traceLineColor)
            End If
        End If
        '
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                ' The before and after items bracket CreateSpecificCulture. If that call raises,
                ' the trace shows the culture name and then the error item from SubError in place
                ' of the after item.
                mobjDiagnostics.AddTraceItem(
                    System.Reflection.MethodInfo.GetCurrentMethod(),
                    "BEFORE creating CultureInfo object.",
                    THIS_PROC, 0, False, traceLineColor, True)
                ' Logs the current culture's name, which is the setting that
                ' CreateSpecificCulture, IsDate, CDate and MonthName all work from below.
                mobjDiagnostics.AddTraceItem(
                    System.Reflection.MethodInfo.GetCurrentMethod(),
                    "(System.Globalization.CultureInfo.CurrentCulture.Name='" &
                    System.Globalization.CultureInfo.CurrentCulture.Name & "')",
                    THIS_PROC, 0, False, traceLineColor, True)
            End If
        End If
        ' Create the proper CultureInfo object for the current Region/Language settings.
        oCultureInfo = System.Globalization.CultureInfo.CreateSpecificCulture(System.Globalization.CultureInfo.CurrentCulture.Name)
        ' Reaching this item means the specific culture was built. Its Calendar is read next and
        ' is the only source for the month day counts computed in the cases below.
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(
                    System.Reflection.MethodInfo.GetCurrentMethod(),
                    "AFTER creating CultureInfo object.",
                    THIS_PROC, 0, False, traceLineColor, True)
            End If
        End If
        '
        ' Assign a new Calendar Object for the given culture info.
        oCalendar = oCultureInfo.Calendar
        '
        'TRIM WHITESPACE FROM THE DATE VARIABLE.
        strDate = Trim(strDate)
        'CLEAR OUT THE VALUES PASSED IN.
        strMonthName = ""
        ' The outputs are cleared before the empty and IsDate checks, so both early failures
        ' return with every ByRef output blank or zero. Because strDate is ByRef too, the Trim
        ' above also changes the caller's own variable.
        strMonthDate = ""
        intDayOfMonth = 0
        strYear = ""
        intDayOfTheWeek = 0
        ' When a caller leaves out one of these Optional ByRef arguments, Visual Basic passes a
        ' temporary in its place. The clearing here and the later per-month writes then have no
        ' effect on that caller.
        strFirstDayOfMonth = ""
        strLastDayOfMonth = ""
        strDaysInTheMonth = ""
        '
        For iIndex As Integer = 0 To aryFullWeeks.Length - 1
            ' Zeroing works in place on the caller's array, whatever its length. If aryFullWeeks
            ' is Nothing, reading Length raises and On Error sends control to SubError. The
            ' function then returns False, with the other outputs already cleared.
            aryFullWeeks(iIndex) = 0
        Next iIndex
        '
        If Len(strDate) = 0 Then
            'NO DATE PASSED IN.
            If mobjDiagnostics IsNot Nothing Then
                ' Only a blank or all-whitespace strDate reaches this trace, since the value was
                ' trimmed first. No further outputs are set, and GetMonthInfo keeps its default of
                ' False.
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(),
                        "There was no date for the information query.", 0, , False, , True)
                End If
            End If
        ElseIf IsDate(strDate) = False Then
            'THE DATE IS INVALID.
            If mobjDiagnostics IsNot Nothing Then
                ' IsDate applies the current culture's parsing rules. Whether text such as 13/1
                ' followed by a year counts as a date therefore depends on whether that culture
                ' puts the day or the month first. Rejected text leaves the outputs cleared and
                ' the result False.
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(),
                        "The value in not a date..", 0, , False, , True)
                End If
            End If
        Else
            '
            'EXTRACT THE MONTH NAME.
            dtDate = CDate(strDate)
            ' CDate parses with the same current-culture rules that IsDate just accepted, so the
            ' month taken here follows the order that check used. The month number is stored as a
            ' digit string with no leading zero, for example 3 for March.
            strMonthDate = CStr(Microsoft.VisualBasic.DateAndTime.Month(dtDate))
            ' CStr of an Integer month from 1 to 12 is always numeric, so both name lookups run
            ' whenever a date was parsed.
            If IsNumeric(strMonthDate) = True Then
                ' The invariant culture supplies English month names whatever the user's language.
                ' That is what lets the Select Case below compare against twelve fixed English
                ' words, even on a machine set to another language.
                strCurrentMonth = CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(CInt(strMonthDate))
                ' MonthName with False returns the full, unabbreviated name in the current
                ' culture. So strMonthName may be in the user's language while strCurrentMonth
                ' stays English, and callers see only the localized name.
                strMonthName = Microsoft.VisualBasic.DateAndTime.MonthName(CInt(strMonthDate), False)
            End If
            'EXTRACT THE DAY OF THE MONTH.
            intDayOfMonth = Microsoft.VisualBasic.DateAndTime.Day(dtDate)
            'EXTRACT THE DAY OF THE WEEK.
            intDayOfTheWeek = Microsoft.VisualBasic.DateAndTime.Weekday(dtDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
            'EXTRACT THE YEAR.
            strYear = CStr(Microsoft.VisualBasic.DateAndTime.Year(dtDate))
            '
            'ADD STAND ALONE CODE FOR JUST MONTH INFORMATION.
            If Len(strCurrentMonth) = 0 Then
                'NO CURRENT MONTH NAME WAS PROVIDED.
                If mobjDiagnostics IsNot Nothing Then
                    ' This branch leaves GetMonthInfo False even though the month, day, weekday
                    ' and year outputs were already filled just above. A False result therefore
                    ' does not always mean those outputs are blank.
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodInfo.GetCurrentMethod(),
                            "The month value was NOT extracted propely.", 0, , False, , True)
                    End If
                End If
            Else
                'MAKE SURE THE LETTER CASE IS CONSISTENT.
                strCurrentMonth = UCase(strCurrentMonth)
                ' Matching is done on the upper-cased invariant month name, not on the month
                ' number.
                Select Case strCurrentMonth
                    ' Each month case fills the same outputs in the same order: the weekday of the
                    ' 1st as strFirstDayOfMonth, the day count, the full-week Sundays, then the
                    ' weekday of the last day as strLastDayOfMonth. The cases differ in the month
                    ' number, the last-day text and the culture used to parse the 1st, and
                    ' February fetches its day count first.
                    Case "JANUARY"
                        '
                        'CALCULATE AND EXTRACT THE FIRST DAY OF THE MONTH.
                        Dim d0 As Date, str0 As String
                        ' This case alone builds its first-day date with CDate, which uses the
                        ' current culture. A 1/1 string still reads as the first of January
                        ' whether that culture puts the month or the day first.
                        str0 = "1/1/" & strYear
                        d0 = CDate(str0)
                        ' Weekday with FirstDayOfWeek.Sunday maps the 1st to a number from 1 to 7,
                        ' whatever the system's first-day-of-week setting. iFirstDay selects the
                        ' full-week case below and is later overwritten with the last day's
                        ' weekday.
                        Dim iFirstDay As Integer = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'SUNDAY = 1
                        strFirstDayOfMonth = CStr(iFirstDay)
                        'DETERMINE THE NUMBER OF DAYS BASED ON THE YEAR AND MONTH.
                        strDaysInTheMonth = CStr(oCalendar.GetDaysInMonth(CInt(strYear), 1))
                        '
                        'EXTRACT THE FULL WEEKS.
                        If aryFullWeeks.Length < 5 Then
                            'REDIMENSION THE ARRAY TO 5 ROWS.
                            ReDim aryFullWeeks(4)
                        End If
                        ' Each case sets iFac to the number of days from the 1st to the first
                        ' Sunday, which works out as (8 - iFirstDay) Mod 7. A start of 1 gives 0,
                        ' 2 gives 6, and so on down to 7, which gives 1. The first Sunday is day 1
                        ' + iFac, and each pass of the loop moves on by 7.
                        Select Case iFirstDay
                            Case 1
                                ' With a Sunday start and 31 days, the loop writes 1, 8, 15 and
                                ' 22. After the fourth write iFac is 28 and the loop ends, because
                                ' the week starting on the 29th would run to day 35.
                                Dim j, iFac As Integer
                                '
                                'THE MONTH STARTED WITH SUNDAY AS THE FIRST DAY OF THE MONTH.
                                'iFac = (GET NUMBER OF PREVIOUS DAYS THAT MUST BE ADDED TO THE 1ST (THE SHIFT FACTOR)).
                                '   E.G. THE STARTING DAY OF THE MONTH IS A SUNDAY, SHIFT FACTOR MUST BE 0.
                                iFac = 0
                                'THE FACTOR VALUE CALCULATED BELOW ADJUSTS THE START AND STOP POINT DEPENDING ON
                                'THE CALENDAR AND FIRST DAY OF THE MONTH.
                                For j = 1 To 4
                                    'GET THE DATE OF THE FIRST DAY OF THE WEEK (EXCEPT FOR FEBRUARY.
                                    '   EVERY WEEK WILL HAVE 7 DAYS.
                                    aryFullWeeks(j) = 1 + (iFac)
                                    'MEANS:
                                    '- 1 is THE 1ST DAY OF THE MONTH.
                                    '- iFac SHIFTS TO THE NEXT WEEK.
                                    iFac = iFac + 7
                                    'MEANS: IF THE NEXT WEEK PLUS 7 IS GREATER THAN THE NUMBER OF DAYS IN THE MONTH,
                                    '      THE DONE WITH THIS PART OF THE LOOP.
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        ' The first Sunday is at most day 7, so its week ends by
                                        ' day 13 and slot 1 is written without a check. Each later
                                        ' Sunday, at 1 + iFac, is kept only while its week's last
                                        ' day, iFac + 7, stays within strDaysInTheMonth.
                                        Exit For
                                    End If
                                Next j
                            ' A Monday start makes the 7th the first Sunday. With 31 days the loop
                            ' writes 7, 14 and 21; then iFac is 27, and 34 exceeds 31, so slot 4
                            ' stays 0.
                            Case 2
                                Dim j, iFac As Integer
                                iFac = 6
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            ' A Tuesday start gives 6, 13 and 20 for 31 days. After the third
                            ' write iFac is 26, and the week from the 27th would end on day 33, so
                            ' the loop stops.
                            Case 3
                                Dim j, iFac As Integer
                                iFac = 5
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            ' A Wednesday start gives 5, 12 and 19. The next Sunday, the 26th,
                            ' would end its week on day 32, past 31, so only three slots are
                            ' filled.
                            Case 4
                                Dim j, iFac As Integer
                                iFac = 4
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            ' A Thursday start gives 4, 11, 18 and 25 for 31 days. After the third
                            ' write iFac is 24, and 31 does not exceed 31, so the week from the
                            ' 25th to the 31st counts as full.
                            Case 5
                                Dim j, iFac As Integer
                                iFac = 3
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            ' A Friday start gives 3, 10, 17 and 24. The check after the third
                            ' write compares 30 with 31 and continues, and the loop bound ends the
                            ' loop after slot 4.
                            Case 6
                                Dim j, iFac As Integer
                                iFac = 2
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            ' A Saturday start gives 2, 9, 16 and 23. Across the seven cases, a
                            ' 31-day month gets four full weeks for Sunday, Thursday, Friday and
                            ' Saturday starts, and three for Monday to Wednesday starts. Five full
                            ' weeks would need 35 days, so four slots always suffice.
                            Case 7
                                Dim j, iFac As Integer
                                iFac = 1
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                        End Select
                        '
                        'CALCULATE AND EXTRACT THE LAST DAY OF THE MONTH.
                        str0 = "1/31/" & strYear
                        ' Parsing with the invariant culture reads the text as month, day, year
                        ' regardless of the user's settings. For example, for a 31-day month
                        ' starting on a Wednesday (4), the last day's weekday is ((4 - 1 + 30) Mod
                        ' 7) + 1 = 6, a Friday.
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'SUNDAY = 1
                        strLastDayOfMonth = CStr(iFirstDay)
                    ' The day count is fetched first in this case. It also feeds the last-day text
                    ' further down, which here is built from strDaysInTheMonth instead of a fixed
                    ' literal.
                    Case "FEBRUARY"
                        '
                        'CALCULATE AND EXTRACT THE NUMBER OF DAYS IN THE MONTG.
                        Dim d0 As Date, str0 As String, iFirstDay As Integer
                        '
                        'CALCULATE AND EXTRACT THE NUMBER OF DAYS IN THE MONTH.
                        If DateTime.IsLeapYear(CInt(strYear)) Then
                            ' In the Gregorian calendar, GetDaysInMonth for month 2 returns 29
                            ' when IsLeapYear is True (a year divisible by 4 but not by 100, or
                            ' divisible by 400) and 28 otherwise.
                            strDaysInTheMonth = CStr(oCalendar.GetDaysInMonth(CInt(strYear), 2))
                        Else
                            strDaysInTheMonth = CStr(oCalendar.GetDaysInMonth(CInt(strYear), 2))
                        End If
                        '
                        'CALCULATE AND EXTRACT THE FIRST DAY OF THE MONTH.
                        str0 = "2/1/" & strYear
                        ' The invariant parse reads this text as February 1 of strYear. The
                        ' weekday found feeds both strFirstDayOfMonth and the full-week cases
                        ' below.
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1
                        strFirstDayOfMonth = CStr(iFirstDay)
                        'EXTRACT THE FULL WEEKS.
                        If aryFullWeeks.Length < 5 Then
                            'REDIMENSION THE ARRAY TO 5 ROWS.
                            ReDim aryFullWeeks(4)
                        End If
                        ' The iFac values match those of the other months, but the Monday to
                        ' Friday cases stop after three writes. Their fourth Sunday would be day
                        ' 24 or later, ending its week on day 30 or later, which is past even 29
                        ' days. So the lower cap yields the same slots the Exit For check would.
                        Select Case iFirstDay
                            ' A Sunday start fills all four slots, 1, 8, 15 and 22, in both 28-
                            ' and 29-day years. After the third write iFac is 21, and 28 does not
                            ' exceed the count.
                            Case 1
                                Dim j, iFac As Integer
                                'SUNDAY = 1.
                                iFac = 0
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            ' In the Monday-to-Friday start cases of February the loop bound is
                            ' 3, so at most three week starts are written there. A Monday start
                            ' puts the first Sunday on the 7th.
                            Case 2
                                ' With a Monday start, the Sundays 7, 14 and 21 are kept. The week
                                ' of the 21st ends on the 27th, inside even a 28-day February.
                                Dim j, iFac As Integer
                                iFac = 6
                                For j = 1 To 3
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 3
                                ' A Tuesday start gives 6, 13 and 20. After the third write iFac
                                ' is 26, and 33 exceeds both 28 and 29.
                                Dim j, iFac As Integer
                                iFac = 5
                                For j = 1 To 3
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 4
                                ' A Wednesday start gives 5, 12 and 19. The week from the 26th
                                ' would need days up to 32.
                                Dim j, iFac As Integer
                                iFac = 4
                                For j = 1 To 3
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 5
                                ' A Thursday start gives 4, 11 and 18. The check after slot 3
                                ' compares 31 with the count and stops.
                                Dim j, iFac As Integer
                                iFac = 3
                                For j = 1 To 3
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 6
                                ' A Friday start gives 3, 10 and 17. The next Sunday, the 24th,
                                ' would end its week on day 30, beyond a 29-day February.
                                Dim j, iFac As Integer
                                iFac = 2
                                For j = 1 To 3
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 7
                                ' Saturday keeps the bound of 4, and here the day count changes
                                ' the result. With 28 days the slots are 2, 9 and 16, since 29
                                ' exceeds 28. With 29 days the week of the 23rd to the 29th also
                                ' fits, so slot 4 becomes 23.
                                Dim j, iFac As Integer
                                iFac = 1
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                        End Select
                        '
                        'CALCULATE AND EXTRACT THE LAST DAY OF THE MONTH.
                        str0 = "2/" & strDaysInTheMonth & "/" & strYear
                        ' The last-day text is 2/29 or 2/28 followed by the year, built from the
                        ' count above. A 28-day February ends on the weekday before the one it
                        ' starts on, for example 7 for a Sunday start, while a 29-day February
                        ' ends on the same weekday it starts on.
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'SUNDAY = 1.
                        strLastDayOfMonth = CStr(iFirstDay)
                    ' March follows the January steps, but from here on the 1st is parsed with the
                    ' invariant culture. The calendar supplies its count of 31.
                    Case "MARCH"
                        '
                        'CALCULATE AND EXTRACT THE FIRST DAY OF THE MONTH.
                        Dim d0 As Date, str0 As String
                        str0 = "3/1/" & strYear
                        ' Parsing 3/1 with the invariant culture always gives March 1. Parsing the
                        ' same text with current-culture rules could read it as January 3 in a
                        ' day-first culture.
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        Dim iFirstDay As Integer
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1
                        strFirstDayOfMonth = CStr(iFirstDay)
                        'DETERMINE THE NUMBER OF DAYS BASED ON THE YEAR AND MONTH.
                        strDaysInTheMonth = CStr(oCalendar.GetDaysInMonth(CInt(strYear), 3))
                        '
                        'EXTRACT THE FULL WEEKS.
                        'NOTE: LEAP YEAR AFFECTS FEBRUARY.
                        If aryFullWeeks.Length < 5 Then
                            'REDIMENSION THE ARRAY TO 5 ROWS.
                            ReDim aryFullWeeks(4)
                        End If
                        ' The ReDim above runs when the caller's array has fewer than five slots
                        ' and replaces it with a fresh, zeroed five-slot array. Because the
                        ' parameter is ByRef, the caller receives the new array, and indexes 1
                        ' through 4 written below then stay in range.
                        Select Case iFirstDay
                            Case 1
                                Dim j, iFac As Integer
                                'SUNDAY = 1.
                                iFac = 0
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 2
                                Dim j, iFac As Integer
                                iFac = 6
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 3
                                Dim j, iFac As Integer
                                iFac = 5
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 4
                                Dim j, iFac As Integer
                                iFac = 4
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 5
                                Dim j, iFac As Integer
                                iFac = 3
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 6
                                Dim j, iFac As Integer
                                iFac = 2
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 7
                                Dim j, iFac As Integer
                                iFac = 1
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                        End Select
                        '
                        'CALCULATE AND EXTRACT THE LAST DAY OF THE MONTH.
                        str0 = "3/31/" & strYear
                        ' 3/31 is a fixed literal because March always has 31 days. Its weekday
                        ' goes to strLastDayOfMonth, and iFirstDay is not read again after this in
                        ' the case.
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1
                        strLastDayOfMonth = CStr(iFirstDay)
                    ' April is the first 30-day case, with 4/30 as its last-day literal. One day
                    ' fewer than a 31-day month changes the full-week result for exactly one
                    ' starting weekday.
                    Case "APRIL"
                        '
                        'CALCULATE AND EXTRACT THE FIRST DAY OF THE MONTH.
                        Dim d0 As Date, str0 As String
                        Dim iFirstDay As Integer
                        str0 = "4/1/" & strYear
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1
                        strFirstDayOfMonth = CStr(iFirstDay)
                        'DETERMINE THE NUMBER OF DAYS BASED ON THE YEAR AND MONTH.
                        strDaysInTheMonth = CStr(oCalendar.GetDaysInMonth(CInt(strYear), 4))
                        '
                        'EXTRACT THE FULL WEEKS.
                        'NOTE: LEAP YEAR AFFECTS FEBRUARY.
                        If aryFullWeeks.Length < 5 Then
                            'REDIMENSION THE ARRAY TO 5 ROWS.
                            ReDim aryFullWeeks(4)
                        End If
                        ' For a 30-day month, Sunday, Friday and Saturday starts give four full
                        ' weeks, and Monday to Thursday starts give three.
                        Select Case iFirstDay
                            Case 1
                                Dim j, iFac As Integer
                                'SUNDAY = 1.
                                iFac = 0
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 2
                                Dim j, iFac As Integer
                                iFac = 6
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 3
                                Dim j, iFac As Integer
                                iFac = 5
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 4
                                Dim j, iFac As Integer
                                iFac = 4
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            ' A Thursday start gives 4, 11 and 18 only. After the third write iFac
                            ' is 24, and 31 exceeds 30, so the week from the 25th, which would
                            ' need a 31st, is dropped.
                            Case 5
                                Dim j, iFac As Integer
                                iFac = 3
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            ' A Friday start still gives four slots: 3, 10, 17 and 24. After the
                            ' third write the check compares 30 with 30 and continues.
                            Case 6
                                Dim j, iFac As Integer
                                iFac = 2
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 7
                                Dim j, iFac As Integer
                                iFac = 1
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                        End Select
                        '
                        'CALCULATE AND EXTRACT THE LAST DAY OF THE MONTH.
                        str0 = "4/30/" & strYear
                        ' For a 30-day month starting on a Saturday (7), the last day's weekday is
                        ' ((7 - 1 + 29) Mod 7) + 1 = 1, a Sunday.
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1
                        strLastDayOfMonth = CStr(iFirstDay)
                    ' May repeats the 31-day steps with month 5. Only the starting weekday and the
                    ' count affect the loop, so its slots match January's for the same start.
                    Case "MAY"
                        '
                        'CALCULATE AND EXTRACT THE FIRST DAY OF THE MONTH.
                        Dim d0 As Date, str0 As String
                        Dim iFirstDay As Integer
                        str0 = "5/1/" & strYear
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1
                        strFirstDayOfMonth = CStr(iFirstDay)
                        'DETERMINE THE NUMBER OF DAYS BASED ON THE YEAR AND MONTH.
                        strDaysInTheMonth = CStr(oCalendar.GetDaysInMonth(CInt(strYear), 5))
                        '
                        'EXTRACT THE FULL WEEKS.
                        'NOTE: LEAP YEAR AFFECTS FEBRUARY.
                        If aryFullWeeks.Length < 5 Then
                            'REDIMENSION THE ARRAY TO 5 ROWS.
                            ReDim aryFullWeeks(4)
                        End If
                        ' With a count of 31, the test after each write is iFac + 7 > 31. A week
                        ' is kept as long as its Saturday falls on day 31 or earlier.
                        Select Case iFirstDay
                            Case 1
                                Dim j, iFac As Integer
                                'SUNDAY = 1.
                                iFac = 0
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 2
                                Dim j, iFac As Integer
                                iFac = 6
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 3
                                Dim j, iFac As Integer
                                iFac = 5
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 4
                                Dim j, iFac As Integer
                                iFac = 4
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 5
                                Dim j, iFac As Integer
                                iFac = 3
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 6
                                Dim j, iFac As Integer
                                iFac = 2
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 7
                                Dim j, iFac As Integer
                                iFac = 1
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                        End Select
                        '
                        'CALCULATE AND EXTRACT THE LAST DAY OF THE MONTH.
                        str0 = "5/31/" & strYear
                        ' The last day's weekday is read from the literal date, not computed by
                        ' adding the count to the first day. It therefore always agrees with
                        ' Weekday for that calendar date.
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1
                        strLastDayOfMonth = CStr(iFirstDay)
                    ' June is a 30-day case, so it yields the same slots as April for the same
                    ' starting weekday.
                    Case "JUNE"
                        '
                        'CALCULATE AND EXTRACT THE FIRST DAY OF THE MONTH.
                        Dim d0 As Date, str0 As String
                        Dim iFirstDay As Integer
                        str0 = "6/1/" & strYear
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1
                        strFirstDayOfMonth = CStr(iFirstDay)
                        'DETERMINE THE NUMBER OF DAYS BASED ON THE YEAR AND MONTH.
                        strDaysInTheMonth = CStr(oCalendar.GetDaysInMonth(CInt(strYear), 6))
                        '
                        'EXTRACT THE FULL WEEKS.
                        'NOTE: LEAP YEAR AFFECTS FEBRUARY.
                        If aryFullWeeks.Length < 5 Then
                            'REDIMENSION THE ARRAY TO 5 ROWS.
                            ReDim aryFullWeeks(4)
                        End If
                        ' Weekday returns only 1 to 7, so one of the seven cases always runs, and
                        ' at least slot 1 is written whenever a month case is reached.
                        Select Case iFirstDay
                            Case 1
                                Dim j, iFac As Integer
                                'SUNDAY = 1.
                                iFac = 0
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 2
                                Dim j, iFac As Integer
                                iFac = 6
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 3
                                Dim j, iFac As Integer
                                iFac = 5
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 4
                                Dim j, iFac As Integer
                                iFac = 4
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 5
                                Dim j, iFac As Integer
                                iFac = 3
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 6
                                Dim j, iFac As Integer
                                iFac = 2
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            ' A Saturday start gives 2, 9, 16 and 23. The week of the 23rd ends on
                            ' the 29th, one day before a 30-day month ends.
                            Case 7
                                Dim j, iFac As Integer
                                iFac = 1
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                        End Select
                        '
                        'CALCULATE AND EXTRACT THE LAST DAY OF THE MONTH.
                        str0 = "6/30/" & strYear
                        ' 6/30 is parsed month first by the invariant culture, so a current
                        ' culture that puts the day first does not affect the result.
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1
                        strLastDayOfMonth = CStr(iFirstDay)
                    ' July repeats the 31-day steps, with month 7 passed to GetDaysInMonth and
                    ' 7/31 as the last-day literal.
                    Case "JULY"
                        '
                        'CALCULATE AND EXTRACT THE FIRST DAY OF THE MONTH.
                        Dim d0 As Date, str0 As String
                        Dim iFirstDay As Integer
                        str0 = "7/1/" & strYear
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1
                        strFirstDayOfMonth = CStr(iFirstDay)
                        'DETERMINE THE NUMBER OF DAYS BASED ON THE YEAR AND MONTH.
                        strDaysInTheMonth = CStr(oCalendar.GetDaysInMonth(CInt(strYear), 7))
                        '
                        'EXTRACT THE FULL WEEKS.
                        'NOTE: LEAP YEAR AFFECTS FEBRUARY.
                        If aryFullWeeks.Length < 5 Then
                            'REDIMENSION THE ARRAY TO 5 ROWS.
                            ReDim aryFullWeeks(4)
                        End If
                        ' The slots are filled in order from 1 with no gaps. So the first 0 after
                        ' slot 1, if any, marks the end of the Sundays found.
                        Select Case iFirstDay
                            Case 1
                                Dim j, iFac As Integer
                                'SUNDAY = 1.
                                iFac = 0
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 2
                                Dim j, iFac As Integer
                                iFac = 6
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 3
                                Dim j, iFac As Integer
                                iFac = 5
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 4
                                Dim j, iFac As Integer
                                iFac = 4
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 5
                                Dim j, iFac As Integer
                                iFac = 3
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 6
                                Dim j, iFac As Integer
                                iFac = 2
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 7
                                Dim j, iFac As Integer
                                iFac = 1
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                        End Select
                        '
                        'CALCULATE AND EXTRACT THE LAST DAY OF THE MONTH.
                        str0 = "7/31/" & strYear
                        ' As in each case from February on, the last day is parsed with the
                        ' invariant culture, so how the text is read does not depend on the user's
                        ' date settings.
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1
                        strLastDayOfMonth = CStr(iFirstDay)
                    ' August repeats the 31-day steps with month 8 and the literals 8/1 and 8/31.
                    Case "AUGUST"
                        '
                        'CALCULATE AND EXTRACT THE FIRST DAY OF THE MONTH.
                        Dim d0 As Date, str0 As String
                        Dim iFirstDay As Integer
                        str0 = "8/1/" & strYear
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1
                        strFirstDayOfMonth = CStr(iFirstDay)
                        'DETERMINE THE NUMBER OF DAYS BASED ON THE YEAR AND MONTH.
                        strDaysInTheMonth = CStr(oCalendar.GetDaysInMonth(CInt(strYear), 8))
                        '
                        'EXTRACT THE FULL WEEKS.
                        'NOTE: LEAP YEAR AFFECTS FEBRUARY.
                        If aryFullWeeks.Length < 5 Then
                            'REDIMENSION THE ARRAY TO 5 ROWS.
                            ReDim aryFullWeeks(4)
                        End If
                        ' For example, an August starting on Friday (6) gives iFac 2, so slots 1
                        ' to 4 receive 3, 10, 17 and 24. strLastDayOfMonth then becomes ((6 - 1 +
                        ' 30) Mod 7) + 1 = 1, a Sunday.
                        Select Case iFirstDay
                            Case 1
                                Dim j, iFac As Integer
                                'SUNDAY = 1.
                                iFac = 0
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 2
                                Dim j, iFac As Integer
                                iFac = 6
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 3
                                Dim j, iFac As Integer
                                iFac = 5
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 4
                                Dim j, iFac As Integer
                                iFac = 4
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 5
                                Dim j, iFac As Integer
                                iFac = 3
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 6
                                Dim j, iFac As Integer
                                iFac = 2
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 7
                                Dim j, iFac As Integer
                                iFac = 1
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                        End Select
                        '
                        'CALCULATE AND EXTRACT THE LAST DAY OF THE MONTH.
                        str0 = "8/31/" & strYear
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1
                        strLastDayOfMonth = CStr(iFirstDay)
                    ' September is a 30-day case, with 9/30 as its last-day literal.
                    Case "SEPTEMBER"
                        '
                        'CALCULATE AND EXTRACT THE FIRST DAY OF THE MONTH.
                        Dim d0 As Date, str0 As String
                        Dim iFirstDay As Integer
                        str0 = "9/1/" & strYear
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1
                        strFirstDayOfMonth = CStr(iFirstDay)
                        'DETERMINE THE NUMBER OF DAYS BASED ON THE YEAR AND MONTH.
                        strDaysInTheMonth = CStr(oCalendar.GetDaysInMonth(CInt(strYear), 9))
                        '
                        'EXTRACT THE FULL WEEKS.
                        'NOTE: LEAP YEAR AFFECTS FEBRUARY.
                        If aryFullWeeks.Length < 5 Then
                            'REDIMENSION THE ARRAY TO 5 ROWS.
                            ReDim aryFullWeeks(4)
                        End If
                        ' For example, a September starting on Monday (2) gives iFac 6 and slots
                        ' 7, 14 and 21. After the third write iFac is 27, and 34 exceeds 30, so
                        ' slot 4 stays 0.
                        Select Case iFirstDay
                            Case 1
                                Dim j, iFac As Integer
                                'SUNDAY = 1.
                                iFac = 0
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 2
                                Dim j, iFac As Integer
                                iFac = 6
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 3
                                Dim j, iFac As Integer
                                iFac = 5
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 4
                                Dim j, iFac As Integer
                                iFac = 4
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 5
                                Dim j, iFac As Integer
                                iFac = 3
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 6
                                Dim j, iFac As Integer
                                iFac = 2
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 7
                                Dim j, iFac As Integer
                                iFac = 1
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                        End Select
                        '
                        'CALCULATE AND EXTRACT THE LAST DAY OF THE MONTH.
                        str0 = "9/30/" & strYear
                        ' A 30-day month ends on the weekday after its first day, since 29 Mod 7
                        ' is 1. A Monday start (2) therefore gives 3 here.
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1.
                        strLastDayOfMonth = CStr(iFirstDay)
                    ' October is a 31-day case, using month 10 for GetDaysInMonth and the texts
                    ' 10/1 and 10/31 for its first and last days.
                    Case "OCTOBER"
                        '
                        'CALCULATE AND EXTRACT THE FIRST DAY OF THE MONTH.
                        Dim d0 As Date, str0 As String
                        Dim iFirstDay As Integer
                        str0 = "10/1/" & strYear
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1
                        strFirstDayOfMonth = CStr(iFirstDay)
                        'DETERMINE THE NUMBER OF DAYS BASED ON THE YEAR AND MONTH.
                        strDaysInTheMonth = CStr(oCalendar.GetDaysInMonth(CInt(strYear), 10))
                        '
                        'EXTRACT THE FULL WEEKS.
                        'NOTE: LEAP YEAR AFFECTS FEBRUARY.
                        If aryFullWeeks.Length < 5 Then
                            'REDIMENSION THE ARRAY TO 5 ROWS.
                            ReDim aryFullWeeks(4)
                        End If
                        ' For example, an October starting on Thursday (5) gives iFac 3 and fills
                        ' all four slots: 4, 11, 18 and 25. The week of the 25th ends exactly on
                        ' the 31st.
                        Select Case iFirstDay
                            Case 1
                                Dim j, iFac As Integer
                                'SUNDAY = 1.
                                iFac = 0
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 2
                                Dim j, iFac As Integer
                                iFac = 6
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 3
                                Dim j, iFac As Integer
                                iFac = 5
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 4
                                Dim j, iFac As Integer
                                iFac = 4
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 5
                                Dim j, iFac As Integer
                                iFac = 3
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 6
                                Dim j, iFac As Integer
                                iFac = 2
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 7
                                Dim j, iFac As Integer
                                iFac = 1
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                        End Select
                        '
                        'CALCULATE AND EXTRACT THE LAST DAY OF THE MONTH.
                        str0 = "10/31/" & strYear
                        ' A 31-day month ends two weekdays after its first day, since 30 Mod 7 is
                        ' 2. A Saturday start (7) wraps around to 2, a Monday.
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1.
                        strLastDayOfMonth = CStr(iFirstDay)
                    ' November is a 30-day case, with 11/30 as its last-day literal.
                    Case "NOVEMBER"
                        '
                        'CALCULATE AND EXTRACT THE FIRST DAY OF THE MONTH.
                        Dim d0 As Date, str0 As String
                        Dim iFirstDay As Integer
                        str0 = "11/1/" & strYear
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1
                        strFirstDayOfMonth = CStr(iFirstDay)
                        'DETERMINE THE NUMBER OF DAYS BASED ON THE YEAR AND MONTH.
                        strDaysInTheMonth = CStr(oCalendar.GetDaysInMonth(CInt(strYear), 11))
                        '
                        'EXTRACT THE FULL WEEKS.
                        'NOTE: LEAP YEAR AFFECTS FEBRUARY.
                        If aryFullWeeks.Length < 5 Then
                            'REDIMENSION THE ARRAY TO 5 ROWS.
                            ReDim aryFullWeeks(4)
                        End If
                        ' For example, a November starting on Tuesday (3) gives iFac 5 and slots
                        ' 6, 13 and 20. The week of the 27th would need days up to 33.
                        Select Case iFirstDay
                            Case 1
                                Dim j, iFac As Integer
                                'SUNDAY = 1.
                                iFac = 0
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 2
                                Dim j, iFac As Integer
                                iFac = 6
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 3
                                Dim j, iFac As Integer
                                iFac = 5
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 4
                                Dim j, iFac As Integer
                                iFac = 4
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 5
                                Dim j, iFac As Integer
                                iFac = 3
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 6
                                Dim j, iFac As Integer
                                iFac = 2
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 7
                                Dim j, iFac As Integer
                                iFac = 1
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                        End Select
                        '
                        'CALCULATE AND EXTRACT THE LAST DAY OF THE MONTH.
                        str0 = "11/30/" & strYear
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1.
                        strLastDayOfMonth = CStr(iFirstDay)
                    ' December is the last 31-day case. Month 12 goes to GetDaysInMonth, and 12/31
                    ' gives its last day.
                    Case "DECEMBER"
                        '
                        'CALCULATE AND EXTRACT THE FIRST DAY OF THE MONTH.
                        Dim d0 As Date, str0 As String
                        Dim iFirstDay As Integer
                        str0 = "12/1/" & strYear
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1
                        strFirstDayOfMonth = CStr(iFirstDay)
                        'DETERMINE THE NUMBER OF DAYS BASED ON THE YEAR AND MONTH.
                        strDaysInTheMonth = CStr(oCalendar.GetDaysInMonth(CInt(strYear), 12))
                        '
                        'EXTRACT THE FULL WEEKS.
                        'NOTE: LEAP YEAR AFFECTS FEBRUARY.
                        If aryFullWeeks.Length < 5 Then
                            'REDIMENSION THE ARRAY TO 5 ROWS.
                            ReDim aryFullWeeks(4)
                        End If
                        ' For example, a December starting on Saturday (7) gives iFac 1 and slots
                        ' 2, 9, 16 and 23. The 30th and 31st are left over after the last full
                        ' week.
                        Select Case iFirstDay
                            Case 1
                                Dim j, iFac As Integer
                                'SUNDAY = 1.
                                iFac = 0
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 2
                                Dim j, iFac As Integer
                                iFac = 6
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 3
                                Dim j, iFac As Integer
                                iFac = 5
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 4
                                Dim j, iFac As Integer
                                iFac = 4
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 5
                                Dim j, iFac As Integer
                                iFac = 3
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 6
                                Dim j, iFac As Integer
                                iFac = 2
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                            Case 7
                                Dim j, iFac As Integer
                                iFac = 1
                                For j = 1 To 4
                                    aryFullWeeks(j) = 1 + (iFac)
                                    iFac = iFac + 7
                                    If (iFac + 7) > CInt(strDaysInTheMonth) Then
                                        Exit For
                                    End If
                                Next j
                        End Select
                        '
                        'CALCULATE AND EXTRACT THE LAST DAY OF THE MONTH.
                        str0 = "12/31/" & strYear
                        d0 = Date.Parse(str0, CultureInfo.InvariantCulture)
                        iFirstDay = Microsoft.VisualBasic.DateAndTime.Weekday(d0, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                        'Sunday = 1.
                        strLastDayOfMonth = CStr(iFirstDay)
                    ' Reached only if the invariant month name matches none of the twelve words.
                    ' The name is traced, the four month-specific outputs keep their cleared
                    ' values, and the function still returns True.
                    Case Else
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn = True Then
                                mobjDiagnostics.AddTraceItem(
                                    System.Reflection.MethodInfo.GetCurrentMethod(),
                                    "Unexptected value in SELECT statement -> [" & strCurrentMonth & "].",
                                    THIS_PROC, 0, False, , True)
                            End If
                        End If
                End Select
                '
                'RETURN PASS.
                GetMonthInfo = True
            End If
        End If
        '
        'Error Handling.
Exit_Function:
        ' This block is reached both by falling through after normal work and by Resume from
        ' SubError. On Error Resume Next here keeps a failing exit trace from jumping back into
        ' SubError, so the function always leaves through this block.
        On Error Resume Next
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceExit(
                    System.Reflection.MethodInfo.GetCurrentMethod(),
                    THIS_PROC, traceLineColor)
            End If
        End If
        ' Returns the current value of GetMonthInfo, which is True only after a month case or the
        ' Case Else trace has finished. It also keeps control from running on into SubError.
        Exit Function
SubError:
        ' The error number and description are copied before the trace call, so the values logged
        ' are the ones from the failing step.
        Dim lErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        ' The error is only traced when diagnostics exist and tracing is on, and the function then
        ' ends through the exit trace, returning False.
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                ' Outputs set before the failing step keep their values. A False result after an
                ' error may therefore come back with a month name, day or year already filled in.
                mobjDiagnostics.AddTraceItem(
                    System.Reflection.MethodInfo.GetCurrentMethod(),
                    "Error " & lErrNumber & ": '" & strErrDescription, 0, 0, False, , True)
            End If
        End If
        ' GetMonthInfo is set True only after every output, so a trapped error leaves it False.
        Resume Exit_Function
    End Function

End Class
