' Three date tests for CEngine_Tokens. Each takes an optional date string, which falls back to the
' current system time when empty. Each reports its answer through a ByRef string that ends up
' holding the text "True" or "False", while the Boolean return says only whether the test could be
' evaluated. Each method checks the input with IsDate, then asks GetMonthInfo for the day of the
' month, a weekday number for the first of the month and an array of day numbers, each of which is
' treated here as the Sunday that starts a seven-day week. IsFirstFullWeekInMonth compares the day
' against one slot of that array, IsFullWeekInMonth scans every filled slot, and
' IsFirstWeekInMonth uses the starting weekday instead. All three share the same guarded tracing
' on mobjDiagnostics and the same error handler, which logs the error and resumes at the next
' statement.
#Region " Imports "

Imports System.Runtime.InteropServices
Imports GalvoTra

#End Region ' Imports

Partial Public Class CEngine_Tokens

    ''' <summary>
    ''' Sets strResult to "True" when the day of strDate falls in the seven days starting at the day
    ''' number GetMonthInfo puts in aryFullWeeks(1), and "False" otherwise. Returns True only when
    ''' that comparison was reached. For an unparseable date or a failed GetMonthInfo it returns
    ''' False and leaves strResult empty.
    ''' </summary>
    Private Function IsFirstFullWeekInMonth(ByRef strResult As String, Optional ByVal strDate As String = "") As Boolean

        ' Captured on entry and used only when no date string is supplied, so an empty call tests
        ' the moment the method began.
        Dim dtmSystemDate As DateTime = Now
        Dim strMonthDate As String = String.Empty
        Dim strMonthName As String = String.Empty
        Dim intDayOfMonth As Integer = 0
        Dim strYear As String = String.Empty
        ' Declared with upper bound 4, so it has five slots (0 to 4) for GetMonthInfo to fill.
        ' This method reads only slot 1.
        Dim aryFullWeeks(4) As Integer
        Dim intDayOfTheWeek As Integer = 0
        Dim strFirstDayOfMonth As String = String.Empty
        Dim strLastDayOfMonth As String = String.Empty
        Dim strDaysInTheMonth As String = String.Empty
        ' Holds the day of the month that opens the first full week; every Case below is an offset
        ' from this one value.
        Dim intFirstFullWeekSunday As Integer
        ' Colour and indent passed to both the enter and exit trace calls, so the two trace lines
        ' for one call match.
        Const mconTraceColor As genmTraceLineColor = genmTraceLineColor.modCodeProfilerControlFlow
        Const mcintTraceIndent As Integer = 0

        ' Every trace call in this method is wrapped in the same two checks: the diagnostics
        ' object must exist and tracing must be on. With no diagnostics object the method runs
        ' silently.
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), mcintTraceIndent, mconTraceColor)
            End If
        End If

        ' From here on, any runtime error jumps to ProcedureError, which logs it and resumes at
        ' the statement after the one that failed rather than leaving the method.
        On Error GoTo ProcedureError

        ' Resetting the outputs first means every early exit returns False with an empty
        ' strResult, so a caller can tell "not evaluated" from "False".
        strResult = ""
        intFirstFullWeekSunday = 0
        IsFirstFullWeekInMonth = False

        ' Len returns 0 for both an empty string and Nothing, so an omitted argument and an
        ' explicit Nothing both take the current-time path.
        If Len(strDate) = 0 Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The date field was not provieded.", 0, 0, False, 0, True, False)
                End If
            End If
            ' The DateTime is converted to text with the current culture's format, so it can go
            ' through the same string path as a caller-supplied date.
            strDate = dtmSystemDate
        ElseIf Not IsDate(strDate) Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The provied value was not a date.", 0, 0, False, 0, True, False)
                End If
            End If
            ' An input that IsDate rejects never reaches GetMonthInfo; the method exits with a
            ' False return and strResult still empty.
            GoTo ProcedureExit
        End If

        ' GetMonthInfo fills every argument after strDate by reference. Only intDayOfMonth and
        ' aryFullWeeks are used for the decision here; the rest appear in the trace dumps.
        If Not GetMonthInfo(strDate, strMonthDate, strMonthName, intDayOfMonth,
                            strYear, aryFullWeeks, intDayOfTheWeek,
                            strFirstDayOfMonth, strLastDayOfMonth, strDaysInTheMonth) Then
            ' On failure the partially filled outputs are dumped to the trace so the caller can
            ' see how far GetMonthInfo got before the method exits with False.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to GetMonthInfo() FAILED." & vbCrLf &
                                                 "strDate -> [" & strDate & "]" & vbCrLf &
                                                 "strMonthDate -> [" & strMonthDate & "]" & vbCrLf &
                                                 "strMonthName -> [" & strMonthName & "]" & vbCrLf &
                                                 "intDayOfMonth -> [" & intDayOfMonth & "]" & vbCrLf &
                                                 "strYear -> [" & strYear & "]" & vbCrLf &
                                                 "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbCrLf &
                                                 "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbCrLf &
                                                 "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbCrLf &
                                                 "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbCrLf &
                                                 "strDaysInTheMonth -> [" & strDaysInTheMonth & "]", 0, 0, False, 0, True, False)
                End If
            End If
            ' Leaves through ProcedureExit so the exit trace is still written and the return value
            ' stays False.
            GoTo ProcedureExit
        Else
            ' The success dump is identical to the failure dump apart from its heading, so the two
            ' can be compared line by line in a trace.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to GetMonthInfo()  returned TRUE." & vbCrLf &
                                                 "strDate -> [" & strDate & "]" & vbCrLf &
                                                 "strMonthDate -> [" & strMonthDate & "]" & vbCrLf &
                                                 "strMonthName -> [" & strMonthName & "]" & vbCrLf &
                                                 "intDayOfMonth -> [" & intDayOfMonth & "]" & vbCrLf &
                                                 "strYear -> [" & strYear & "]" & vbCrLf &
                                                 "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbCrLf &
                                                 "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbCrLf &
                                                 "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbCrLf &
                                                 "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbCrLf &
                                                 "strDaysInTheMonth -> [" & strDaysInTheMonth & "]", 0, 0, False, 0, True, False)
                End If
            End If

            ' Slot 1 of the array is taken as the Sunday of the first full week. Slot 0 is not
            ' consulted here.
            intFirstFullWeekSunday = aryFullWeeks(1)

            ' Check if the Date is in the first full week...
            Select Case intDayOfMonth
                ' The seven Case expressions are computed at run time from intFirstFullWeekSunday
                ' and together cover Sunday through Sunday+6. For example, if slot 1 holds 5, days
                ' 5 to 11 give "True", day 9 matches Sunday+4 (Thursday), and day 12 falls to Case
                ' Else.
                Case intFirstFullWeekSunday
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Sunday in the first Full week of the month in strdate" & vbCrLf &
                                                         "The date is -> [" & strDate & "] " & " and the first full week of the month Sunday is -> [" & intFirstFullWeekSunday & "].", 0, 0, False, 0, True, False)
                        End If
                    End If
                    ' Assigning a Boolean to a String stores the text "True", which is what
                    ' callers of this method receive.
                    strResult = True
                ' The ranges of the seven cases do not overlap, so their order does not change the
                ' result; only the trace wording differs between them.
                Case intFirstFullWeekSunday + 1
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Monday in the first Full week of the month in strdate." & vbCrLf &
                                                         "The date is -> [" & strDate & "] " & " and the first full week of the month Sunday is -> [" & intFirstFullWeekSunday & "].", 0, 0, False, 0, True, False)
                        End If
                    End If
                    strResult = True
                Case intFirstFullWeekSunday + 2
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "'This is Tuesday in the first Full week of the month in strdate." & vbCrLf &
                                                         "The date is -> [" & strDate & "] " & " and the first full week of the month Sunday is -> [" & intFirstFullWeekSunday & "].", 0, 0, False, 0, True, False)
                        End If
                    End If
                    strResult = True
                Case intFirstFullWeekSunday + 3
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Wednesday in the first Full week of the month in strdate." & vbCrLf &
                                                         "The date is -> [" & strDate & "] " & " and the first full week of the month Sunday is -> [" & intFirstFullWeekSunday & "].", 0, 0, False, 0, True, False)
                        End If
                    End If
                    strResult = True
                Case intFirstFullWeekSunday + 4
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Thursday in the first Full week of the month in strdate." & vbCrLf &
                                                         "The date is -> [" & strDate & "] " & " and the first full week of the month Sunday is -> [" & intFirstFullWeekSunday & "].", 0, 0, False, 0, True, False)
                        End If
                    End If
                    strResult = True
                Case intFirstFullWeekSunday + 5
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Friday in the first Full week of the month in strdate." & vbCrLf &
                                                         "The date is -> [" & strDate & "] " & " and the first full week of the month Sunday is -> [" & intFirstFullWeekSunday & "].", 0, 0, False, 0, True, False)
                        End If
                    End If
                    strResult = True
                Case intFirstFullWeekSunday + 6
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Saturday in the first Full week of the month in strdate." & vbCrLf &
                                                         "The date is -> [" & strDate & "] " & " and the first full week of the month Sunday is -> [" & intFirstFullWeekSunday & "].", 0, 0, False, 0, True, False)
                        End If
                    End If
                    strResult = True
                ' Reached for any day before the first full week's Sunday or more than six days
                ' after it.
                Case Else
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is NOT a date within the frist full week of the month." & vbCrLf &
                                                         "The date is -> [" & strDate & "] " & " and the first full week of the month Sunday is -> [" & intFirstFullWeekSunday & "].", 0, 0, False, 0, True, False)
                        End If
                    End If
                    ' The Boolean False becomes the text "False"; unlike the early exits,
                    ' strResult is no longer empty here, because the test did run.
                    strResult = False
            End Select

            ' Logs the final text value so the trace shows exactly what the caller will read back.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The strResult is [" & strResult & "].", 0, 0, False, 0, True, False)
                End If
            End If
            ' Set only after strResult has been decided, so a True return always comes with a
            ' "True" or "False" in strResult.
            IsFirstFullWeekInMonth = True
        End If

' The single exit point for both normal completion and the early GoTo exits; the error handler
' never jumps here directly.
ProcedureExit:

        ' Turns off the jump to ProcedureError, so a failure while writing the exit trace is
        ' ignored instead of looping back into the handler.
        On Error Resume Next

        ' Without a diagnostics object there is no exit trace to write, so the current return
        ' value is handed back immediately.
        If mobjDiagnostics Is Nothing Then Return IsFirstFullWeekInMonth
        If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), mcintTraceIndent, mconTraceColor)
        End If
        Return IsFirstFullWeekInMonth

' Sits after the Return statements, so it runs only when an error transfers control here.
ProcedureError:

        ' The error number and text are copied before any other call can reset the Err object.
        Dim intError As Integer = Err.Number
        Dim strError As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & intError & ": '" & strError, 0, 0, False, 0, True, False)
            End If
        End If

        ' Continues at the statement after the one that raised the error, so the method carries on
        ' with whatever values were set before the failure.
        Resume Next

    End Function

    ''' <summary>
    ''' Sets strResult to "True" when the day of strDate falls in the month's first calendar week,
    ''' counted from the 1st up to the first Saturday, using the weekday number GetMonthInfo returns
    ''' for the first of the month. Returns False with an empty strResult on bad input, a
    ''' GetMonthInfo failure or a weekday number outside 1 to 7.
    ''' </summary>
    Private Function IsFirstWeekInMonth(ByRef strResult As String, Optional ByVal strDate As String = "") As Boolean

        ' Used only when the caller passes no date, as in IsFirstFullWeekInMonth.
        Dim dtmSystemDate As DateTime = Now
        Dim strMonthDate As String = String.Empty
        Dim strMonthName As String = String.Empty
        Dim intDayOfMonth As Integer = 0
        Dim strYear As String = String.Empty
        ' Passed to GetMonthInfo only because its signature needs it; this method never reads the
        ' array.
        Dim aryFullWeeks(4) As Integer
        Dim intDayOfTheWeek As Integer = 0
        Dim strFirstDayOfMonth As String = String.Empty
        Dim strLastDayOfMonth As String = String.Empty
        Dim strDaysInTheMonth As String = String.Empty
        ' Starts at 0, which falls to Case Else below if the conversion from strFirstDayOfMonth
        ' never assigns it.
        Dim intFirstDayOftheMonthWeekday As Integer

        Const mconTraceColor As genmTraceLineColor = genmTraceLineColor.modCodeProfilerControlFlow
        Const mcintTraceIndent As Integer = 0

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), mcintTraceIndent, mconTraceColor)
            End If
        End If

        ' Same log-and-resume handling as in IsFirstFullWeekInMonth: an error does not end the
        ' method but skips only the failing statement.
        On Error GoTo ProcedureError

        ' The outputs start cleared, so every exit before the Select Case returns False with an
        ' empty strResult.
        strResult = ""
        intFirstDayOftheMonthWeekday = 0
        IsFirstWeekInMonth = False

        ' An empty or Nothing argument falls back to the time captured on entry.
        If Len(strDate) = 0 Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The date field was not provieded.", 0, 0, False, 0, True, False)
                End If
            End If
            ' Converted to culture-formatted text so the rest of the method always works from a
            ' string.
            strDate = dtmSystemDate
        ElseIf Not IsDate(strDate) Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The provided value was not a date.", 0, 0, False, 0, True, False)
                End If
            End If
            ' Leaves before GetMonthInfo is called, keeping the False return and the empty
            ' strResult.
            GoTo ProcedureExit
        End If

        ' Only intDayOfMonth and strFirstDayOfMonth feed the decision; the other outputs are
        ' logged only.
        If Not GetMonthInfo(strDate, strMonthDate, strMonthName, intDayOfMonth,
                            strYear, aryFullWeeks, intDayOfTheWeek,
                            strFirstDayOfMonth, strLastDayOfMonth, strDaysInTheMonth) Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to GetMonthInfo() FAILED." & vbCrLf &
                                                 "strDate -> [" & strDate & "]" & vbCrLf &
                                                 "strMonthDate -> [" & strMonthDate & "]" & vbCrLf &
                                                 "strMonthName -> [" & strMonthName & "]" & vbCrLf &
                                                 "intDayOfMonth -> [" & intDayOfMonth & "]" & vbCrLf &
                                                 "strYear -> [" & strYear & "]" & vbCrLf &
                                                 "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbCrLf &
                                                 "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbCrLf &
                                                 "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbCrLf &
                                                 "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbCrLf &
                                                 "strDaysInTheMonth -> [" & strDaysInTheMonth & "]", 0, 0, False, 0, True, False)
                End If
            End If
            ' Exits through ProcedureExit so the exit trace still pairs with the enter trace.
            GoTo ProcedureExit
        Else
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to GetMonthInfo()  returned TRUE." & vbCrLf &
                                                 "strDate -> [" & strDate & "]" & vbCrLf &
                                                 "strMonthDate -> [" & strMonthDate & "]" & vbCrLf &
                                                 "strMonthName -> [" & strMonthName & "]" & vbCrLf &
                                                 "intDayOfMonth -> [" & intDayOfMonth & "]" & vbCrLf &
                                                 "strYear -> [" & strYear & "]" & vbCrLf &
                                                 "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbCrLf &
                                                 "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbCrLf &
                                                 "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbCrLf &
                                                 "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbCrLf &
                                                 "strDaysInTheMonth -> [" & strDaysInTheMonth & "]", 0, 0, False, 0, True, False)
                End If
            End If

            ' If strFirstDayOfMonth is not numeric, CInt raises an error. The handler resumes at
            ' the Select Case with the value still 0, which lands in Case Else and returns False.
            intFirstDayOftheMonthWeekday = CInt(strFirstDayOfMonth)

            ' This Case Select checks if the Date is in the first week...
            Select Case intFirstDayOftheMonthWeekday
                ' Weekday numbers run from 1 for Sunday to 7 for Saturday, matching the trace
                ' text. Each case allows days 1 through 8 minus the weekday.
                Case 1
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Sunday in the first dat of the month in strdate" & vbCrLf &
                                                         "The date is -> [" & strDate & "].", 0, 0, False, 0, True, False)
                        End If
                    End If
                    ' When the month opens on a Sunday, the first week is the full seven days, so
                    ' days 1 to 7 qualify.
                    If intDayOfMonth <= 7 Then strResult = True Else strResult = False
                Case 2
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Monday in the first day of the month in strdate." & vbCrLf &
                                                         "The date is -> [" & strDate & "].", 0, 0, False, 0, True, False)
                        End If
                    End If
                    ' A Monday start leaves six days (Monday to Saturday) in the first week, so
                    ' the limit is 6.
                    If intDayOfMonth <= 6 Then strResult = True Else strResult = False
                Case 3
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "'Tuesday si the first day of the month in strdate." & vbCrLf &
                                                         "The date is -> [" & strDate & "].", 0, 0, False, 0, True, False)
                        End If
                    End If
                    ' A Tuesday start gives five days; for example, the 5th is that Saturday and
                    ' qualifies, while the 6th starts the next week and does not.
                    If intDayOfMonth <= 5 Then strResult = True Else strResult = False
                Case 4
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Wednesday is the first day of the month in strdate." & vbCrLf &
                                                         "The date is -> [" & strDate & "].", 0, 0, False, 0, True, False)
                        End If
                    End If
                    ' A Wednesday start gives four days: the 1st through the 4th.
                    If intDayOfMonth <= 4 Then strResult = True Else strResult = False
                Case 5
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Thursday is the first day of the month in strdate." & vbCrLf &
                                                         "The date is -> [" & strDate & "].", 0, 0, False, 0, True, False)
                        End If
                    End If
                    ' A Thursday start gives three days: Thursday, Friday and Saturday.
                    If intDayOfMonth <= 3 Then strResult = True Else strResult = False
                Case 6
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Friday is the first day of the month in strdate." & vbCrLf &
                                                         "The date is -> [" & strDate & "].", 0, 0, False, 0, True, False)
                        End If
                    End If
                    ' A Friday start gives two days, so only the 1st and 2nd qualify.
                    If intDayOfMonth <= 2 Then strResult = True Else strResult = False
                Case 7
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Saturday is the first Day of the month in strdate." & vbCrLf &
                                                         "The date is -> [" & strDate & "].", 0, 0, False, 0, True, False)
                        End If
                    End If
                    ' A Saturday start makes the 1st the only day of the first week, so any later
                    ' day gives "False".
                    If intDayOfMonth <= 1 Then strResult = True Else strResult = False
                ' Catches any weekday number outside 1 to 7, including the 0 left behind when the
                ' CInt conversion failed.
                Case Else
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Unexpected weekday for the first day of the month.", 0, 0, False, 0, True, False)
                        End If
                    End If
                    ' Skips setting the success flag, so the method returns False and strResult
                    ' stays empty.
                    GoTo ProcedureExit
            End Select

            ' Reached only from cases 1 to 7, each of which has set strResult to "True" or
            ' "False".
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The strResult is [" & strResult & "].", 0, 0, False, 0, True, False)
                End If
            End If
            ' Marks the test as evaluated; callers should read strResult only when this is True.
            IsFirstWeekInMonth = True
        End If

' Common exit for the success path and every GoTo above.
ProcedureExit:

        ' Prevents an error in the exit trace from re-entering ProcedureError.
        On Error Resume Next

        ' Skips the exit trace when no diagnostics object exists.
        If mobjDiagnostics Is Nothing Then Return IsFirstWeekInMonth
        If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), mcintTraceIndent, mconTraceColor)
        End If
        Return IsFirstWeekInMonth

' Reachable only through an error jump, because both paths above it end in Return.
ProcedureError:

        ' Captured first so the logged values belong to the error that brought control here.
        Dim intError As Integer = Err.Number
        Dim strError As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & intError & ": '" & strError, 0, 0, False, 0, True, False)
            End If
        End If

        ' Resumes after the failing statement. A failure at the CInt line therefore ends up in
        ' Case Else rather than stopping the method.
        Resume Next

    End Function

    ''' <summary>
    ''' Sets strResult to "True" when the day of strDate falls in any of the seven-day spans that
    ''' start at the day numbers in aryFullWeeks slots 1 to 4, and "False" when none contain it.
    ''' Returns True once the scan has finished, and False with an empty strResult for bad input or
    ''' a failed GetMonthInfo.
    ''' </summary>
    Private Function IsFullWeekInMonth(ByRef strResult As String, Optional ByVal strDate As String = "") As Boolean

        ' The fallback moment used when strDate is empty.
        Dim dtmSystemDate As DateTime = Now
        Dim strMonthDate As String = String.Empty
        Dim strMonthName As String = String.Empty
        Dim intDayOfMonth As Integer = 0
        Dim strYear As String = String.Empty
        ' Five slots (0 to 4); the loop below reads slots 1 to 4 and stops at the first one
        ' holding 0.
        Dim aryFullWeeks(4) As Integer
        Dim intDayOfTheWeek As Integer = 0
        Dim strFirstDayOfMonth As String = String.Empty
        Dim strLastDayOfMonth As String = String.Empty
        Dim strDaysInTheMonth As String = String.Empty
        ' Starts False so that finishing the scan with no match, or stopping at an empty slot,
        ' reports "False".
        Dim blnResult As Boolean = False
        Dim intIndex As Integer
        ' Holds the Sunday of the week under test; it is reloaded from the array on each pass of
        ' the loop.
        Dim intLastWeekSunday As Integer
        Const mconTraceColor As genmTraceLineColor = genmTraceLineColor.modCodeProfilerControlFlow
        Const mcintTraceIndent As Integer = 0

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), mcintTraceIndent, mconTraceColor)
            End If
        End If

        ' An error inside the loop is logged and the method resumes at the next statement, so the
        ' scan goes on with the values it already has.
        On Error GoTo ProcedureError

        ' Cleared first so the early exits hand back an empty strResult alongside a False return.
        strResult = ""
        intLastWeekSunday = 0
        IsFullWeekInMonth = False

        ' An empty or Nothing date string is replaced by the entry time below.
        If Len(strDate) = 0 Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The date field was not provieded.", 0, 0, False, 0, True, False)
                End If
            End If
            ' The current time becomes culture-formatted text before it goes to GetMonthInfo.
            strDate = dtmSystemDate
        ElseIf Not IsDate(strDate) Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The provided value was not a date.", 0, 0, False, 0, True, False)
                End If
            End If
            ' A non-date input stops here without calling GetMonthInfo.
            GoTo ProcedureExit
        End If

        ' This method needs intDayOfMonth and the array of week-start days; the other outputs are
        ' only traced.
        If Not GetMonthInfo(strDate, strMonthDate, strMonthName, intDayOfMonth,
                            strYear, aryFullWeeks, intDayOfTheWeek,
                            strFirstDayOfMonth, strLastDayOfMonth, strDaysInTheMonth) Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to GetMonthInfo() FAILED." & vbCrLf &
                                                 "strDate -> [" & strDate & "]" & vbCrLf &
                                                 "strMonthDate -> [" & strMonthDate & "]" & vbCrLf &
                                                 "strMonthName -> [" & strMonthName & "]" & vbCrLf &
                                                 "intDayOfMonth -> [" & intDayOfMonth & "]" & vbCrLf &
                                                 "strYear -> [" & strYear & "]" & vbCrLf &
                                                 "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbCrLf &
                                                 "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbCrLf &
                                                 "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbCrLf &
                                                 "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbCrLf &
                                                 "strDaysInTheMonth -> [" & strDaysInTheMonth & "]", 0, 0, False, 0, True, False)
                End If
            End If
            ' A GetMonthInfo failure returns False through the common exit.
            GoTo ProcedureExit
        Else
            ' Logs the filled outputs before the scan, so the array's contents can be compared
            ' with the match found, if any.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to GetMonthInfo()  returned TRUE." & vbCrLf &
                                                 "strDate -> [" & strDate & "]" & vbCrLf &
                                                 "strMonthDate -> [" & strMonthDate & "]" & vbCrLf &
                                                 "strMonthName -> [" & strMonthName & "]" & vbCrLf &
                                                 "intDayOfMonth -> [" & intDayOfMonth & "]" & vbCrLf &
                                                 "strYear -> [" & strYear & "]" & vbCrLf &
                                                 "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbCrLf &
                                                 "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbCrLf &
                                                 "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbCrLf &
                                                 "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbCrLf &
                                                 "strDaysInTheMonth -> [" & strDaysInTheMonth & "]", 0, 0, False, 0, True, False)
                End If
            End If

            ' Length - 1 is 4, so the loop covers slots 1 to 4 in ascending order. Slot 0 is never
            ' examined.
            For intIndex = 1 To aryFullWeeks.Length - 1
                intLastWeekSunday = aryFullWeeks(intIndex)
                ' A 0 slot ends the scan, so any slot after the first empty one is ignored even if
                ' it holds a day number.
                If intLastWeekSunday = 0 Then
                    Exit For
                End If
                ' Check if the Date is in this full considered week...
                Select Case intDayOfMonth
                    ' Each case tests the day against one offset from this week's Sunday. Together
                    ' the cases cover the seven days from intLastWeekSunday to
                    ' intLastWeekSunday+6.
                    Case intLastWeekSunday
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Sunday in a Full week of the month in strdate" & vbCrLf &
                                                             "The date is -> [" & strDate & "] " & " and this full week of the month Sunday is -> [" & intLastWeekSunday & "].", 0, 0, False, 0, True, False)
                            End If
                        End If
                        blnResult = True
                        ' Exit For leaves the whole loop, not just the Select Case, so the first
                        ' week containing the day ends the scan.
                        Exit For
                    ' Offsets 1 to 6 mirror those in IsFirstFullWeekInMonth; the labels assume the
                    ' week starts on a Sunday.
                    Case intLastWeekSunday + 1
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Monday in this Full week of the month in strdate." & vbCrLf &
                                                             "The date is -> [" & strDate & "] " & " and this full week of the month Sunday is -> [" & intLastWeekSunday & "].", 0, 0, False, 0, True, False)
                            End If
                        End If
                        blnResult = True
                        Exit For
                    Case intLastWeekSunday + 2
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "'This is Tuesday in this Full week of the month in strdate." & vbCrLf &
                                                             "The date is -> [" & strDate & "] " & " and this full week of the month Sunday is -> [" & intLastWeekSunday & "].", 0, 0, False, 0, True, False)
                            End If
                        End If
                        blnResult = True
                        Exit For
                    Case intLastWeekSunday + 3
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Wednesday in this Full week of the month in strdate." & vbCrLf &
                                                             "The date is -> [" & strDate & "] " & " and this full week of the month Sunday is -> [" & intLastWeekSunday & "].", 0, 0, False, 0, True, False)
                            End If
                        End If
                        blnResult = True
                        Exit For
                    Case intLastWeekSunday + 4
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Thursday in this Full week of the month in strdate." & vbCrLf &
                                                             "The date is -> [" & strDate & "] " & " and this full week of the month Sunday is -> [" & intLastWeekSunday & "].", 0, 0, False, 0, True, False)
                            End If
                        End If
                        blnResult = True
                        Exit For
                    Case intLastWeekSunday + 5
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Friday in this Full week of the month in strdate." & vbCrLf &
                                                             "The date is -> [" & strDate & "] " & " and this full week of the month Sunday is -> [" & intLastWeekSunday & "].", 0, 0, False, 0, True, False)
                            End If
                        End If
                        blnResult = True
                        Exit For
                    Case intLastWeekSunday + 6
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Saturday in this Full week of the month in strdate." & vbCrLf &
                                                             "The date is -> [" & strDate & "] " & " and this full week of the month Sunday is -> [" & intLastWeekSunday & "].", 0, 0, False, 0, True, False)
                            End If
                        End If
                        blnResult = True
                        Exit For
                    ' No match in this week only logs; the loop goes on to the next slot. For
                    ' example, with slots 3, 10, 17 and 24, day 20 misses the first two weeks and
                    ' matches 17+3 in the third.
                    Case Else
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is NOT a date within the ths full week of the month." & vbCrLf &
                                                             "The date is -> [" & strDate & "] " & " and this full week of the month Sunday is -> [" & intLastWeekSunday & "].", 0, 0, False, 0, True, False)
                            End If
                        End If
                End Select
            Next
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The strResult is [" & strResult & "].", 0, 0, False, 0, True, False)
                End If
            End If
            ' The Boolean becomes the text "True" or "False". This is the only place strResult is
            ' set on the success path.
            strResult = blnResult
            ' Set after the scan, so a True return means the whole array was checked or a match
            ' was found.
            IsFullWeekInMonth = True
        End If

' Shared exit for the success path and the GoTo exits.
ProcedureExit:

        ' Disables the error jump so the exit trace cannot loop back into the handler.
        On Error Resume Next

        ' Returns straight away when there is no diagnostics object to write the exit trace to.
        If mobjDiagnostics Is Nothing Then Return IsFullWeekInMonth
        If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), mcintTraceIndent, mconTraceColor)
        End If
        Return IsFullWeekInMonth

' Only entered through an error, since the code above it always returns first.
ProcedureError:

        ' Copies the error details before the trace call can disturb the Err object.
        Dim intError As Integer = Err.Number
        Dim strError As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & intError & ": '" & strError, 0, 0, False, 0, True, False)
            End If
        End If

        ' Continues after the failing statement. Inside the loop this means the remaining slots
        ' are still checked.
        Resume Next

    End Function

End Class
