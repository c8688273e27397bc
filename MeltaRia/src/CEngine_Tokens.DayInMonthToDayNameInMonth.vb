' Works out where the first or last weekday or weekend day falls in the month of a given date.
' DayInMonth returns it as a day-of-month number and DayNameInMonth returns it as a weekday name.
' Both functions use the current moment when no date is given, reject text that IsDate does not
' accept, and pass a set of locals to GetMonthInfo, reading them back afterwards. They then pick
' an answer from fixed Select Case tables keyed on the weekday number of the month's first or last
' day, which the tables read as 1 for Sunday through 7 for Saturday. Each reports success as its
' Boolean return and the answer through the ByRef strResult, and writes trace lines only when
' mobjDiagnostics exists and tracing is on.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports FTCollection.CCollection
Imports FTCollection.CommonGenericFunctions
Imports MiraRex.EngineConstants
Imports EvlaRo
Imports GalvoTra
Imports FTNoderef
Imports FTScripts
Imports QuaneRio
Imports FTToken
Imports MeltaRia.CTokens
Imports FenreBex
Imports FTWin32Security

Imports System.Runtime.InteropServices

Partial Public Class CEngine_Tokens

    ''' <summary>
    ''' Returns through strResult a day number within the month of strDate, chosen by
    ''' venmDayInMonth, and returns True once the chosen branch has run. False means the date was
    ''' rejected, GetMonthInfo failed, or a weekday number fell outside 1 to 7. Weekdays are treated
    ''' as Monday to Friday and weekend days as Saturday and Sunday, judged only from the weekday
    ''' numbers of the month's first and last days. The result holds just the day number, not a full
    ''' date.
    ''' </summary>
    Private Function DayInMonth(ByRef strResult As String, ByVal venmDayInMonth As genmDayInMonth, Optional ByVal strDate As String = "") As Boolean

        'Description: Based on the month of the date field provided, this function will return the following date.
        ' ========================================================================
        ' 1st day of the week in the month        -   1
        ' Last day of the week in the month       -   2
        ' 1st day of the weekend in the month     -   3
        ' last day of the weekend in the month    -   4
        ' The specific date provided              -   5

        'Called By:
        '          SetTheToken_MonthBeginDate
        '          SetTheToken_MonthEndDate
        ' ========================================================================

        Dim dteNow As Date = Now()
        ' These locals are passed to GetMonthInfo and read afterwards. In this function only
        ' intDayOfMonth, strFirstDayOfMonth, strLastDayOfMonth and strDaysInTheMonth shape the
        ' result; the others appear only in trace text.
        Dim strMonthDate As String = String.Empty
        Dim strMonthName As String = String.Empty
        Dim intDayOfMonth As Integer = 0
        Dim strYear As String = String.Empty

        'A 5 week max designation for any month. So the array should be 0 to 4.
        Dim aryFullWeeks(4) As Integer

        ' Weekday number of the examined date itself; DayInMonth only traces it, while
        ' DayNameInMonth turns it into a name.
        Dim intDayOfTheWeek As Integer = 0
        ' Weekday number of the month's first day, held as text and converted with CInt at each
        ' Select Case. The tables read it as 1 for Sunday to 7 for Saturday, and text that CInt
        ' cannot convert raises an error handled at PROC_ERR.
        Dim strFirstDayOfMonth As String = String.Empty
        ' Weekday number of the month's last day, on the same 1 to 7 scale; the last-weekday and
        ' last-weekend tables count back from strDaysInTheMonth according to it.
        Dim strLastDayOfMonth As String = String.Empty
        ' Number of days in the month as text, for example "30". The branches either return it
        ' unchanged or subtract between 1 and 5 from it after CInt.
        Dim strDaysInTheMonth As String = String.Empty

        ' Holds the chosen day until step 4 copies it to strResult, so strResult is set only once
        ' a branch has finished. Under Option Strict Off, integers assigned here become their
        ' decimal text.
        Dim strDayToReturn As String = ""

        ' One colour is used for both the enter and the exit trace lines, so the pair for a call
        ' can be matched in the trace.
        Const cLngTraceLineColor As Int32 = genmTraceLineColor.CF0080FF

        ' Every trace call checks both that the diagnostics object exists and that tracing is on,
        ' so the function behaves the same when no diagnostics object is set.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod(), intIndentLev:=0, venmColor:=cLngTraceLineColor)

        'ERROR TRAPPING...
        On Error GoTo PROC_ERR

        ' ========================================================================
        ' BEGIN PROCEDURE...
        '-------------------------------------------------------------------------
        '1. Initialize the basic settings for any exit condition. 
        DayInMonth = False
        ' strResult is cleared before any validation, so any exit that does not reach step 4 hands
        ' back an empty string together with False.
        strResult = ""

        '2. Validate the data coming in, as needed.
        If Len(strDate) = 0 Then

            ' An empty strDate is replaced by dteNow, the call's start time, which Option Strict
            ' Off converts to text in the current culture's date format. This path skips the
            ' IsDate test and goes straight to GetMonthInfo.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                 "The date field was not provieded.")
            'If no date was provided, then set the date to the current date.
            strDate = dteNow
        ElseIf IsDate(strDate) = False Then

            ' Text that IsDate rejects ends the call at PROC_EXIT with False and an empty
            ' strResult, and GetMonthInfo is not called.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                 "The provided value was not a date.")
            'The value provided was not a date, and we need a date. Exit.
            GoTo PROC_EXIT
        End If

        '3. Perform the primary processing for the procedure.
        If Not GetMonthInfo(
         strDate, strMonthDate, strMonthName, intDayOfMonth, strYear, aryFullWeeks, intDayOfTheWeek,
         strFirstDayOfMonth, strLastDayOfMonth, strDaysInTheMonth) Then

            ' When GetMonthInfo returns False, whatever the locals hold is traced and control
            ' falls through to PROC_EXIT without choosing a day, so the function returns False.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                 "The call to GetMonthInfo() FAILED." & vbNewLine &
                                                 "strDate -> [" & strDate & "]" & vbNewLine &
                                                 "strMonthDate -> [" & strMonthDate & "]" & vbNewLine &
                                                 "strMonthName -> [" & strMonthName & "]" & vbNewLine &
                                                 "intDayOfMonth -> [" & intDayOfMonth & "]" & vbNewLine &
                                                 "strYear -> [" & strYear & "]" & vbNewLine &
                                                 "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbNewLine &
                                                 "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbNewLine &
                                                 "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbNewLine &
                                                 "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbNewLine &
                                                 "strDaysInTheMonth -> [" & strDaysInTheMonth & "]")
        Else
            ' The branches below run only after GetMonthInfo succeeded. Every local is traced
            ' first so that a wrong answer can be matched to the values it came from.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                 "The call to GetMonthInfo()  returned TRUE." & vbNewLine &
                                                 "strDate -> [" & strDate & "]" & vbNewLine &
                                                 "strMonthDate -> [" & strMonthDate & "]" & vbNewLine &
                                                 "strMonthName -> [" & strMonthName & "]" & vbNewLine &
                                                 "intDayOfMonth -> [" & intDayOfMonth & "]" & vbNewLine &
                                                 "strYear -> [" & strYear & "]" & vbNewLine &
                                                 "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbNewLine &
                                                 "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbNewLine &
                                                 "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbNewLine &
                                                 "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbNewLine &
                                                 "strDaysInTheMonth -> [" & strDaysInTheMonth & "]")

            ' dteNow is the call's start time even when a specific date was passed, so this line
            ' does not show the date being examined.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                 "The current date is -> [" & dteNow & "]." & vbNewLine &
                                                 "The number of days in the month is -> (" & strDaysInTheMonth & ").")

            ' Day_in_month ignores the weekday tables and returns the date's own day of the month,
            ' for example 17 for the 17th, as text.
            If venmDayInMonth = genmDayInMonth.Day_in_month Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                     "Retun the day for the specific date provided. " &
                                                     "(This can be the current date.)")
                'The day for the specific date provided.
                strDayToReturn = intDayOfMonth

            ElseIf venmDayInMonth = genmDayInMonth.First_weekday_in_the_month Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                     "Return the first weekday date in the month.")

                'The first weekday of the month.
                Select Case CInt(strFirstDayOfMonth)
                    ' If the month starts on a Sunday (1), the first weekday is Monday the 2nd.
                    ' For 2 to 6 the 1st is itself a weekday, so the answer is 1.
                    Case 1
                        strDayToReturn = 2
                    Case 2
                        strDayToReturn = 1
                    Case 3
                        strDayToReturn = 1
                    Case 4
                        strDayToReturn = 1
                    Case 5
                        strDayToReturn = 1
                    Case 6
                        strDayToReturn = 1
                    ' A month that starts on a Saturday (7) has its first weekday on Monday the
                    ' 3rd.
                    Case 7
                        strDayToReturn = 3
                    ' A weekday number outside 1 to 7 sends the function to PROC_EXIT with False.
                    ' The same guard closes each of the other tables.
                    Case Else
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                             "Unexpected value.")
                        GoTo PROC_EXIT
                End Select

            ElseIf venmDayInMonth = genmDayInMonth.Last_weekday_in_the_month Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                     "Return the Last weekday date in the month.")
                'The last weekday of the month.
                Select Case CInt(strLastDayOfMonth)
                    ' If the month ends on a Sunday, the last weekday is the Friday two days
                    ' earlier; for example, a 30-day month ending on Sunday gives 28. For 2 to 6
                    ' the last day is already a weekday and strDaysInTheMonth is returned
                    ' unchanged.
                    Case 1
                        strDayToReturn = (CInt(strDaysInTheMonth) - 2)
                    Case 2
                        strDayToReturn = strDaysInTheMonth
                    Case 3
                        strDayToReturn = strDaysInTheMonth
                    Case 4
                        strDayToReturn = strDaysInTheMonth
                    Case 5
                        strDayToReturn = strDaysInTheMonth
                    Case 6
                        strDayToReturn = strDaysInTheMonth
                    Case 7
                        ' If the month ends on a Saturday, the answer steps back one day to
                        ' Friday, so 31 becomes 30.
                        strDayToReturn = (CInt(strDaysInTheMonth) - 1)
                    Case Else
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                             "Unexpected value.")
                        GoTo PROC_EXIT
                End Select

            ElseIf venmDayInMonth = genmDayInMonth.First_weekend_day_in_the_month Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                     "Return the First weekend day date in the month.")
                'The first weekend day of the month.
                Select Case CInt(strFirstDayOfMonth)
                    ' These values count forward to the first Saturday or Sunday. A month starting
                    ' on Sunday (1) or Saturday (7) returns 1. Otherwise the answer is the first
                    ' Saturday, which is day 8 minus the first day's number; a month starting on
                    ' Wednesday (4) gives Saturday the 4th.
                    Case 1
                        strDayToReturn = "1"
                    Case 2
                        strDayToReturn = "6"
                    Case 3
                        strDayToReturn = "5"
                    Case 4
                        strDayToReturn = "4"
                    Case 5
                        strDayToReturn = "3"
                    Case 6
                        strDayToReturn = "2"
                    Case 7
                        strDayToReturn = "1"
                    Case Else
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                             "Unexpected value.")
                        GoTo PROC_EXIT
                End Select

            ElseIf venmDayInMonth = genmDayInMonth.Last_weekend_day_in_the_month Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                     "Return the Last weekend day date in the month.")
                'The last weekend day of the month.
                Select Case CInt(strLastDayOfMonth)
                    ' These values count back to the last Saturday or Sunday. A month ending on
                    ' Sunday (1) or Saturday (7) returns its last day. Otherwise the answer is the
                    ' last Sunday, which lies (last-day number minus 1) days before the end; a
                    ' 31-day month ending on Friday (6) gives 26.
                    Case 1
                        strDayToReturn = strDaysInTheMonth
                    Case 2
                        strDayToReturn = (CInt(strDaysInTheMonth) - 1)
                    Case 3
                        strDayToReturn = (CInt(strDaysInTheMonth) - 2)
                    Case 4
                        strDayToReturn = (CInt(strDaysInTheMonth) - 3)
                    Case 5
                        strDayToReturn = (CInt(strDaysInTheMonth) - 4)
                    Case 6
                        strDayToReturn = (CInt(strDaysInTheMonth) - 5)
                    Case 7
                        strDayToReturn = strDaysInTheMonth
                    Case Else
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                             "Unexpected value.")
                        GoTo PROC_EXIT
                End Select
            End If

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                 "The strResult is [" & strResult & "].")

            '4. Return the data to the calling procedure.
            strResult = strDayToReturn

            ' True is set only here, after a branch has completed without jumping to PROC_EXIT.
            DayInMonth = True
        End If

' Every path ends here, including success, a rejected date, a failed GetMonthInfo and an
' out-of-range weekday number; DayInMonth holds the value that is returned.
PROC_EXIT:
        ' From this point errors are ignored, so a failure while writing the exit trace does not
        ' change the returned value.
        On Error Resume Next

        ' Without a diagnostics object the value is returned at once. Otherwise Exit Function
        ' below returns the same DayInMonth value after the exit trace.
        If mobjDiagnostics Is Nothing Then Return DayInMonth
        If mobjDiagnostics.IsTraceOn Then _
            mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), intIndentLev:=0, venmColor:=cLngTraceLineColor)
        ' Exit Function keeps execution from falling into the PROC_ERR block that follows.
        Exit Function

' Reached through On Error GoTo for any runtime error in the body, such as CInt on text that is
' not a number.
PROC_ERR:
        ' The error number and description are copied before any other call runs, so the logged
        ' values are those of the failing statement.
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
            mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Error " & CStr(lngErrNum) & ": " & "'" & strErrDesc)
        ' Resume Next continues at the statement after the one that failed, so an error does not
        ' by itself end the call. The return value is whatever DayInMonth holds when PROC_EXIT is
        ' reached.
        Resume Next

    End Function

    ''' <summary>
    ''' Follows the same steps as DayInMonth but returns a full weekday name from WeekdayName,
    ''' counted from Sunday, instead of a day number. The names come out in the current culture's
    ''' language. Failure rules are unchanged: a bad date, a failed GetMonthInfo or an out-of-range
    ''' weekday number gives False with an empty strResult.
    ''' </summary>
    Private Function DayNameInMonth(
     ByRef strResult As String, ByVal venmDayInMonth As genmDayInMonth, Optional ByVal strDate As String = "") As Boolean

        'Description: Based on the month of the date field provided, this function will return the following date.
        ' ========================================================================
        ' 1st day of the week in the month        -   1
        ' Last day of the week in the month       -   2
        ' 1st day of the weekend in the month     -   3
        ' last day of the weekend in the month    -   4
        ' The specific date provided              -   5

        'Called By:
        '          SetTheToken_MonthBeginDate
        '          SetTheToken_MonthEndDate
        ' ========================================================================

        Dim dteNow As Date = Now()
        ' As in DayInMonth, these are passed to GetMonthInfo and read afterwards. Here
        ' intDayOfTheWeek, strFirstDayOfMonth and strLastDayOfMonth decide the name, while
        ' intDayOfMonth and strDaysInTheMonth appear only in trace text.
        Dim strMonthDate As String = String.Empty
        Dim strMonthName As String = String.Empty
        Dim intDayOfMonth As Integer = 0
        Dim strYear As String = String.Empty

        'A 5 week max designation for any month. So the array should be 0 to 4.
        Dim aryFullWeeks(4) As Integer

        Dim intDayOfTheWeek As Integer = 0
        Dim strFirstDayOfMonth As String = String.Empty
        Dim strLastDayOfMonth As String = String.Empty
        Dim strDaysInTheMonth As String = String.Empty

        Dim strDayToReturn As String = ""

        ' The same colour is used for this function's enter and exit trace lines.
        Const cLngTraceLineColor As Int32 = genmTraceLineColor.CF0080FF

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod(), intIndentLev:=0, venmColor:=cLngTraceLineColor)

        'ERROR TRAPPING...
        On Error GoTo PROC_ERR

        ' ========================================================================
        ' BEGIN PROCEDURE...
        '-------------------------------------------------------------------------
        '1. Initialize the basic settings for any exit condition. 
        DayNameInMonth = False
        ' Cleared up front, so any early exit leaves an empty name.
        strResult = ""

        '2. Validate the data coming in, as needed.
        If Len(strDate) = 0 Then

            ' As in DayInMonth, a missing date is replaced by the current moment converted to
            ' text, and the IsDate test is skipped.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                 "The date field was not provieded.")
            'If no date was provided, then set the date to the current date.
            strDate = dteNow
        ElseIf IsDate(strDate) = False Then

            ' Text that cannot be read as a date ends the call with False before GetMonthInfo
            ' runs.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                 "The provided value was not a date.")
            'The value provided was not a date, and we need a date. Exit.
            GoTo PROC_EXIT
        End If

        '3. Perform the primary processing for the procedure.
        If Not GetMonthInfo(
         strDate, strMonthDate, strMonthName, intDayOfMonth, strYear, aryFullWeeks, intDayOfTheWeek,
         strFirstDayOfMonth, strLastDayOfMonth, strDaysInTheMonth) Then

            ' A failed GetMonthInfo is traced and the function returns False with no name.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                 "The call to GetMonthInfo() FAILED." & vbNewLine &
                                                 "strDate -> [" & strDate & "]" & vbNewLine &
                                                 "strMonthDate -> [" & strMonthDate & "]" & vbNewLine &
                                                 "strMonthName -> [" & strMonthName & "]" & vbNewLine &
                                                 "intDayOfMonth -> [" & intDayOfMonth & "]" & vbNewLine &
                                                 "strYear -> [" & strYear & "]" & vbNewLine &
                                                 "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbNewLine &
                                                 "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbNewLine &
                                                 "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbNewLine &
                                                 "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbNewLine &
                                                 "strDaysInTheMonth -> [" & strDaysInTheMonth & "]")
        Else
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                 "The call to GetMonthInfo()  returned TRUE." & vbNewLine &
                                                 "strDate -> [" & strDate & "]" & vbNewLine &
                                                 "strMonthDate -> [" & strMonthDate & "]" & vbNewLine &
                                                 "strMonthName -> [" & strMonthName & "]" & vbNewLine &
                                                 "intDayOfMonth -> [" & intDayOfMonth & "]" & vbNewLine &
                                                 "strYear -> [" & strYear & "]" & vbNewLine &
                                                 "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbNewLine &
                                                 "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbNewLine &
                                                 "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbNewLine &
                                                 "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbNewLine &
                                                 "strDaysInTheMonth -> [" & strDaysInTheMonth & "]")

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                 "The current date is -> [" & dteNow & "]." & vbNewLine &
                                                 "The number of days in the month is -> (" & strDaysInTheMonth & ").")

            If venmDayInMonth = genmDayInMonth.Day_in_month Then
                ' The date's own weekday name comes from intDayOfTheWeek. A value outside 1 to 7
                ' makes WeekdayName raise an error, which is handled at PROC_ERR.
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                     "Retun the day for the specific date provided. " &
                                                     "(This can be the current date.)")
                'The day for the specific date provided.
                strDayToReturn = WeekdayName(intDayOfTheWeek, False, FirstDayOfWeek.Sunday)

            ElseIf venmDayInMonth = genmDayInMonth.First_weekday_in_the_month Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                     "Return the first weekday name in the month.")

                'The first weekday of the month.
                Select Case CInt(strFirstDayOfMonth)
                    ' A Sunday start (1) maps to Monday through WeekdayName(2). Starts from Monday
                    ' to Friday (2 to 6) return the first day's own name, with the text in
                    ' strFirstDayOfMonth converted to Integer implicitly under Option Strict Off.
                    Case 1
                        strDayToReturn = WeekdayName(2, False, FirstDayOfWeek.Sunday)
                    Case 2
                        strDayToReturn = WeekdayName(strFirstDayOfMonth, False, FirstDayOfWeek.Sunday)
                    Case 3
                        strDayToReturn = WeekdayName(strFirstDayOfMonth, False, FirstDayOfWeek.Sunday)
                    Case 4
                        strDayToReturn = WeekdayName(strFirstDayOfMonth, False, FirstDayOfWeek.Sunday)
                    Case 5
                        strDayToReturn = WeekdayName(strFirstDayOfMonth, False, FirstDayOfWeek.Sunday)
                    Case 6
                        strDayToReturn = WeekdayName(strFirstDayOfMonth, False, FirstDayOfWeek.Sunday)
                    Case 7
                        ' A Saturday start (7) also gives Monday, the first weekday after that
                        ' weekend.
                        strDayToReturn = WeekdayName(2, False, FirstDayOfWeek.Sunday)
                    Case Else
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                             "Unexpected value.")
                        ' Out-of-range weekday numbers exit with False here and in each table
                        ' below, as in DayInMonth.
                        GoTo PROC_EXIT
                End Select

            ElseIf venmDayInMonth = genmDayInMonth.Last_weekday_in_the_month Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                     "Return the Last weekday name in the month.")

                'The last weekday of the month.
                Select Case CInt(strLastDayOfMonth)
                    ' A month ending on Sunday (1) or Saturday (7) has Friday, WeekdayName(6), as
                    ' its last weekday. A month ending Monday to Friday returns the last day's own
                    ' name.
                    Case 1
                        strDayToReturn = WeekdayName(6, False, FirstDayOfWeek.Sunday)
                    Case 2
                        strDayToReturn = WeekdayName(strLastDayOfMonth, False, FirstDayOfWeek.Sunday)
                    Case 3
                        strDayToReturn = WeekdayName(strLastDayOfMonth, False, FirstDayOfWeek.Sunday)
                    Case 4
                        strDayToReturn = WeekdayName(strLastDayOfMonth, False, FirstDayOfWeek.Sunday)
                    Case 5
                        strDayToReturn = WeekdayName(strLastDayOfMonth, False, FirstDayOfWeek.Sunday)
                    Case 6
                        strDayToReturn = WeekdayName(strLastDayOfMonth, False, FirstDayOfWeek.Sunday)
                    Case 7
                        strDayToReturn = WeekdayName(6, False, FirstDayOfWeek.Sunday)
                    Case Else
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                             "Unexpected value.")
                        GoTo PROC_EXIT
                End Select

            ElseIf venmDayInMonth = genmDayInMonth.First_weekend_day_in_the_month Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                     "Return the First weekend day name in the month.")
                'The first weekend day of the month.
                Select Case CInt(strFirstDayOfMonth)
                    ' Starts on Sunday (1) or Saturday (7) are themselves weekend days and return
                    ' their own names. A start from Monday to Friday reaches Saturday,
                    ' WeekdayName(7), first.
                    Case 1
                        strDayToReturn = WeekdayName(strFirstDayOfMonth, False, FirstDayOfWeek.Sunday)
                    Case 2
                        strDayToReturn = WeekdayName(7, False, FirstDayOfWeek.Sunday)
                    Case 3
                        strDayToReturn = WeekdayName(7, False, FirstDayOfWeek.Sunday)
                    Case 4
                        strDayToReturn = WeekdayName(7, False, FirstDayOfWeek.Sunday)
                    Case 5
                        strDayToReturn = WeekdayName(7, False, FirstDayOfWeek.Sunday)
                    Case 6
                        strDayToReturn = WeekdayName(7, False, FirstDayOfWeek.Sunday)
                    Case 7
                        strDayToReturn = WeekdayName(strFirstDayOfMonth, False, FirstDayOfWeek.Sunday)
                    Case Else
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                             "Unexpected value.")
                        GoTo PROC_EXIT
                End Select

            ElseIf venmDayInMonth = genmDayInMonth.Last_weekend_day_in_the_month Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                     "Return the Last weekend day name in the month.")
                'The last weekend day of the month.
                Select Case CInt(strLastDayOfMonth)
                    ' A month ending on Sunday (1) or Saturday (7) returns that day's name. A
                    ' month ending Monday to Friday returns Sunday, WeekdayName(1), the same day
                    ' DayInMonth counts back to.
                    Case 1
                        strDayToReturn = WeekdayName(strLastDayOfMonth, False, FirstDayOfWeek.Sunday)
                    Case 2
                        strDayToReturn = WeekdayName(1, False, FirstDayOfWeek.Sunday)
                    Case 3
                        strDayToReturn = WeekdayName(1, False, FirstDayOfWeek.Sunday)
                    Case 4
                        strDayToReturn = WeekdayName(1, False, FirstDayOfWeek.Sunday)
                    Case 5
                        strDayToReturn = WeekdayName(1, False, FirstDayOfWeek.Sunday)
                    Case 6
                        strDayToReturn = WeekdayName(1, False, FirstDayOfWeek.Sunday)
                    Case 7
                        strDayToReturn = WeekdayName(strLastDayOfMonth, False, FirstDayOfWeek.Sunday)
                    Case Else
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                             "Unexpected value.")
                        GoTo PROC_EXIT
                End Select
            End If

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),
                                                 "The strResult is [" & strResult & "].")

            '4. Return the data to the calling procedure.
            strResult = strDayToReturn

            ' Success is flagged only after strResult holds the chosen name.
            DayNameInMonth = True
        End If

' Every outcome of DayNameInMonth ends here, and the function's own name holds the value returned.
PROC_EXIT:
        On Error Resume Next

        ' Both return paths yield the same DayNameInMonth value; the exit trace is written only
        ' when tracing is on.
        If mobjDiagnostics Is Nothing Then Return DayNameInMonth
        If mobjDiagnostics.IsTraceOn Then _
            mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), intIndentLev:=0, venmColor:=cLngTraceLineColor)
        ' Exit Function stops execution from running into the error block below.
        Exit Function

' Any runtime error in the body lands here, for example an implicit conversion of non-numeric text
' or a WeekdayName argument outside 1 to 7.
PROC_ERR:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
            mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Error " & CStr(lngErrNum) & ": " & "'" & strErrDesc)
        ' Execution continues after the failing statement, so the returned value is whatever
        ' DayNameInMonth holds when PROC_EXIT is reached.
        Resume Next

    End Function

End Class
