' Works out the values of special tokens: date facts (whether a date is the last weekend day of
' its month, the number of days in a month, the week within the current month or quarter, the
' quarter and the month within it, and the year of the next or previous month), the run and silent
' state flags, and random first names and genders. Each function reads the clock or shared class
' members (mobjScriptProject, mobjSessionSettings, mobjDataGenerator) and produces its answer as
' text. The two functions that accept a date string pass the date to GetMonthInfo for a breakdown
' of its month. They return True only when that breakdown succeeds, and they hand the token value
' back through the ByRef strResult. The other functions return the string directly and fall back
' to "" or "False" when a step fails. Every trace call first checks that mobjDiagnostics exists
' and that IsTraceOn is set, so the functions also run without diagnostics.
Option Strict Off
Option Explicit On

Imports GalvoTra


Partial Public Class CEngine_Tokens


#Region " *** Declare Module Level Variables *** "

#End Region


#Region " *** Class Functions *** "


    ''' <summary>
    ''' Answers whether a date is the last Saturday or Sunday of its month. The answer goes into
    ''' strResult as "True" or "False". The Boolean return only reports that a valid date was broken
    ''' down by GetMonthInfo. A True return with strResult "False" means the date was checked and is
    ''' not the last weekend day.
    ''' </summary>
    Private Function GetSpecialTokenValue_IsLastWeekEndDayInMonth(ByRef strResult As String, Optional ByVal strDate As String = "") As Boolean
        ' Holds the current date and time, which becomes the date to test when the caller passes
        ' no date.
        Dim intMonthNumber As Date = Now
        Dim strMonthDate As String = String.Empty
        Dim strMonthName As String = String.Empty
        Dim intDayOfMonth As Integer = 0
        Dim strYear As String = String.Empty
        ' Declared with an upper bound of 4, so it has five slots. It is handed to GetMonthInfo
        ' and is only read afterwards for its length in the trace text.
        Dim aryFullWeeks(4) As Integer
        Dim intDayOfTheWeek As Integer = Nothing
        Dim strFirstDayOfMonth As String = String.Empty
        Dim strLastDayOfMonth As String = String.Empty
        Dim strDaysInTheMonth As String = String.Empty
        Dim blnResult As Boolean = False
        Dim lngLastWeekEndDayInMonthNo As Integer = 0
        ' Passed to both AddTraceEnter and AddTraceExit so that the entry and exit lines of this
        ' call share the same indent value.
        Dim lngTraceIndent As Integer = 0
        Dim enmTraceColor As genmTraceLineColor = genmTraceLineColor.gintTRACE_LEVEL_TOKEN_DATE

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), lngTraceIndent, enmTraceColor)
        End If

        ' Any runtime error jumps to PROC_ERR, which logs the error and resumes at the following
        ' statement. A failing step is skipped rather than ending the function, and the outputs
        ' keep whatever they held at that moment.
        On Error GoTo PROC_ERR
        ' Defaults are set first so that every early jump to PROC_CONTINUE returns False with an
        ' empty strResult.
        GetSpecialTokenValue_IsLastWeekEndDayInMonth = False
        strResult = ""


        ' An empty date falls back to today's date and time, converted to text by CStr so that it
        ' takes the same string path as a supplied date.
        If Len(strDate) = 0 Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The date field was not provieded.")
            End If
            strDate = CStr(intMonthNumber)
        Else
            ' A value that IsDate rejects ends the call at once, returning False and leaving
            ' strResult empty.
            If Not IsDate(strDate) Then
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The provied value was not a date.")
                End If
                GoTo PROC_CONTINUE

            End If
        End If
        ' Everything used below (day of month, weekday, weekday of the last day, days in the
        ' month) is read from the variables passed here. The answer therefore depends entirely on
        ' what GetMonthInfo leaves in them.
        If Not GetMonthInfo(strDate, strMonthDate, strMonthName, intDayOfMonth, strYear, aryFullWeeks, intDayOfTheWeek,
                                strFirstDayOfMonth, strLastDayOfMonth, strDaysInTheMonth) Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to GetMonthInfo() FAILED." & vbNewLine & "strDate -> [" & strDate & "]" & vbNewLine & "strMonthDate -> [" & strMonthDate & "]" & vbNewLine & "strMonthName -> [" & strMonthName & "]" & vbNewLine & "intDayOfMonth -> [" & intDayOfMonth & "]" & vbNewLine & "strYear -> [" & strYear & "]" & vbNewLine & "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbNewLine & "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbNewLine & "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbNewLine & "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbNewLine & "strDaysInTheMonth -> [" & strDaysInTheMonth & "]")
            End If
            GoTo PROC_CONTINUE
        Else
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to GetMonthInfo()  returned TRUE." & vbNewLine & "strDate -> [" & strDate & "]" & vbNewLine & "strMonthDate -> [" & strMonthDate & "]" & vbNewLine & "strMonthName -> [" & strMonthName & "]" & vbNewLine & "intDayOfMonth -> [" & intDayOfMonth & "]" & vbNewLine & "strYear -> [" & strYear & "]" & vbNewLine & "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbNewLine & "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbNewLine & "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbNewLine & "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbNewLine & "strDaysInTheMonth -> [" & strDaysInTheMonth & "]")
            End If

            ' Weekday values 1 and 7 are treated as the weekend. Any other weekday skips the
            ' calculation, leaving blnResult False, so strResult becomes "False" while the
            ' function still returns True.
            If intDayOfTheWeek = 1 Or intDayOfTheWeek = 7 Then
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The day of the week for strDate (The current date) is a weekend.")
                End If
                ' strLastDayOfMonth is read as the weekday number of the month's last day, with 2
                ' to 6 being the days after 1. Subtracting that number minus one steps back to the
                ' nearest day 1. For example, a 30-day month ending on weekday 4 gives 30 - 3 =
                ' 27, which is weekday 1 and the month's last weekend day.
                If CInt(strLastDayOfMonth) = 2 Then
                    lngLastWeekEndDayInMonthNo = CInt(strDaysInTheMonth) - 1
                ElseIf CInt(strLastDayOfMonth) = 3 Then
                    lngLastWeekEndDayInMonthNo = CInt(strDaysInTheMonth) - 2
                ElseIf CInt(strLastDayOfMonth) = 4 Then
                    lngLastWeekEndDayInMonthNo = CInt(strDaysInTheMonth) - 3
                ElseIf CInt(strLastDayOfMonth) = 5 Then
                    lngLastWeekEndDayInMonthNo = CInt(strDaysInTheMonth) - 4
                ElseIf CInt(strLastDayOfMonth) = 6 Then
                    lngLastWeekEndDayInMonthNo = CInt(strDaysInTheMonth) - 5
                Else
                    ' Covers a last day of weekday 1 or 7, which is itself a weekend day, so the
                    ' last weekend day is the final day of the month.
                    lngLastWeekEndDayInMonthNo = CInt(strDaysInTheMonth)
                End If
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The last weekend day is -> [" & lngLastWeekEndDayInMonthNo & "] and the current day is [" & intDayOfMonth & "].")
                End If
                ' The date is the last weekend day only when its day number equals the computed
                ' one. Any earlier weekend day in the month stays False.
                If intDayOfMonth = lngLastWeekEndDayInMonthNo Then
                    blnResult = True
                End If
            Else
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The day of the week for strDate (The current date)  is a weekday.")
                End If
            End If

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "blnResult is -> [" & blnResult & "].")
            End If
            ' With Option Strict Off, the Boolean is converted implicitly to the text "True" or
            ' "False".
            strResult = blnResult
            ' True here means only that the check ran to completion. The answer itself is the text
            ' in strResult.
            GetSpecialTokenValue_IsLastWeekEndDayInMonth = True
        End If


PROC_CONTINUE:
        ' Switches to Resume Next before the exit trace, so a failure while tracing cannot jump
        ' back into PROC_ERR.
        On Error Resume Next
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), lngTraceIndent, enmTraceColor)
        End If
        Exit Function

' Records the error number and description, then continues after the failing statement via Resume
' Next.
PROC_ERR:
        Dim lngError As Integer = Err.Number
        Dim strError As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & lngError & ": '" & strError)
        End If
        Resume Next

    End Function
    ''' <summary>
    ''' Returns "True" when the script project's run state is gintSTATE_RUNNING. It returns "False"
    ''' for any other state or when reading the state fails.
    ''' </summary>
    Private Function GetSpecialTokenValue_IsRunning() As String
        Dim blnTrace As Boolean = False
        Dim strValue As String = String.Empty

        On Error GoTo PROC_ERR
        ' A failing lookup goes to PROC_ERR, so it does not raise out of this token and gives "False".
        If mobjScriptProject.RunSettings.RunState = genmRunState.gintSTATE_RUNNING Then
            strValue = "True"
        Else
            strValue = "False"
        End If

PROC_CONTINUE:
        ' The normal path falls through PROC_CONTINUE and sets blnTrace. The error path enters at
        ' PROC_TRACE below it, so blnTrace stays False there and the value is forced to "False".
        blnTrace = True
PROC_TRACE:
        On Error Resume Next
        If blnTrace = False Then
            strValue = "False"
        End If
        GetSpecialTokenValue_IsRunning = strValue
        Exit Function
PROC_ERR:
        Dim lngError As Long = Err.Number
        Dim strError As String = Err.Description
        GoTo PROC_TRACE
    End Function
    ''' <summary>
    ''' Returns "True" or "False" from the session's SilentMode flag. If reading the flag fails,
    ''' execution goes through PROC_ERR and reaches PROC_TRACE with blnTrace still False, so the
    ''' result is "False".
    ''' </summary>
    Private Function GetSpecialTokenValue_IsSilent() As String
        Dim blnTrace As Boolean = False
        Dim strValue As String = String.Empty

        On Error GoTo PROC_ERR
        If mobjSessionSettings.SilentMode Then
            strValue = "True"
        Else
            strValue = "False"
        End If

PROC_CONTINUE:
        blnTrace = True
PROC_TRACE:
        On Error Resume Next
        If blnTrace = False Then
            strValue = "False"
        End If
        GetSpecialTokenValue_IsSilent = strValue
        Exit Function
PROC_ERR:
        Dim lngError As Long = Err.Number
        Dim strError As String = Err.Description
        GoTo PROC_TRACE
    End Function
    ''' <summary>
    ''' Gives the number of days in the month of the supplied date, or of today when no date is
    ''' passed. The value comes back as the text GetMonthInfo placed in strDaysInTheMonth. The
    ''' return value and the input checks follow the same pattern as the last-weekend-day check:
    ''' False with an empty strResult for a non-date or a failed breakdown.
    ''' </summary>
    Private Function GetSpecialTokenValue_MonthsTotalDays(ByRef strResult As String, Optional ByVal strDate As String = "") As Boolean

        Dim intMonthNumber As Date = Now
        Dim strMonthDate As String = String.Empty
        Dim strMonthName As String = String.Empty
        Dim intDayOfMonth As Integer = 0
        Dim strYear As String = String.Empty
        Dim aryFullWeeks(4) As Integer
        Dim intDayOfTheWeek As Integer = Nothing
        Dim strFirstDayOfMonth As String = String.Empty
        Dim strLastDayOfMonth As String = String.Empty
        Dim strDaysInTheMonth As String = String.Empty
        Dim lngCalculatedMonth As Integer = 0
        Dim enmTraceColor As genmTraceLineColor = genmTraceLineColor.gintTRACE_LEVEL_TOKEN_DATE

        If mobjDiagnostics IsNot Nothing Then
            ' lngCalculatedMonth is not changed anywhere in this function. It serves only as the
            ' trace indent for both the entry and exit calls, and its value is 0.
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), lngCalculatedMonth, enmTraceColor)
        End If

        On Error GoTo PROC_ERR
        GetSpecialTokenValue_MonthsTotalDays = False
        strResult = ""

        ' An empty date falls back to the current date and time turned into text.
        If Len(strDate) = 0 Then
            strDate = CStr(intMonthNumber)
        Else
            ' A string that is not a date returns False with strResult empty.
            If Not IsDate(strDate) Then
                GoTo PROC_CONTINUE

            End If
        End If
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The current date is -> [" & CStr(intMonthNumber) & "]." & vbNewLine & "The number of the month is -> (" & strMonthDate & ").")
        End If
        If Not GetMonthInfo(strDate, strMonthDate, strMonthName, intDayOfMonth, strYear, aryFullWeeks, intDayOfTheWeek,
                                strFirstDayOfMonth, strLastDayOfMonth, strDaysInTheMonth) Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to GetMonthInfo() FAILED." & vbNewLine & "strDate -> [" & strDate & "]" & vbNewLine & "strMonthDate -> [" & strMonthDate & "]" & vbNewLine & "strMonthName -> [" & strMonthName & "]" & vbNewLine & "intDayOfMonth -> [" & intDayOfMonth & "]" & vbNewLine & "strYear -> [" & strYear & "]" & vbNewLine & "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbNewLine & "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbNewLine & "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbNewLine & "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbNewLine & "strDaysInTheMonth -> [" & strDaysInTheMonth & "]")
            End If
            GoTo PROC_CONTINUE
        Else
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to GetMonthInfo()  returned TRUE." & vbNewLine & "strDate -> [" & strDate & "]" & vbNewLine & "strMonthDate -> [" & strMonthDate & "]" & vbNewLine & "strMonthName -> [" & strMonthName & "]" & vbNewLine & "intDayOfMonth -> [" & intDayOfMonth & "]" & vbNewLine & "strYear -> [" & strYear & "]" & vbNewLine & "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbNewLine & "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbNewLine & "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbNewLine & "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbNewLine & "strDaysInTheMonth -> [" & strDaysInTheMonth & "]")
            End If
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The month date is -> [" & strDate & "]." & vbNewLine & "The number of days in the next month is -> (" & strDaysInTheMonth & ").")
            End If
            ' The day count is passed through unchanged as text. No arithmetic is done on it here.
            strResult = strDaysInTheMonth
            GetSpecialTokenValue_MonthsTotalDays = True
        End If


PROC_CONTINUE:
        ' Resume Next before the exit trace keeps a tracing failure from jumping back into
        ' PROC_ERR.
        On Error Resume Next
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), lngCalculatedMonth, enmTraceColor)
        End If
        Exit Function

PROC_ERR:
        Dim lngError As Integer = Err.Number
        Dim strError As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & lngError & ": '" & strError)
        End If
        Resume Next

    End Function
    ''' <summary>
    ''' Returns the week of the current month as text. Week 1 runs from the 1st up to the first
    ''' Sunday after it, and each later Sunday starts a new week.
    ''' </summary>
    Private Function GetSpecialTokenValue_MonthWeek() As String
        ' Resume Next covers the whole body. A statement that raises is skipped and execution
        ' carries on, so blnTrace is still set and whatever strResult then holds is returned.
        On Error Resume Next

        Dim strResult As String = String.Empty
        Dim blnTrace As Boolean = False

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.gintTRACE_LEVEL_TOKEN)
        End If

        ' Steps back Day - 1 days from now to reach the 1st of the month, keeping the current time
        ' of day. For example, on the 10th it subtracts 9 days.
        Dim dtFirstDayOfMonth As Date = Now.AddDays(-(Now.Day - 1))

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "First day of month -> (dtFirstDayOfMonth='" & dtFirstDayOfMonth & "')", 0, 0, False, genmTraceLineColor.gintTRACE_LEVEL_TOKEN, True, False)
        End If

        Dim intTodayDayNo As Integer = Now.Day

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Today's day number -> (intTodayDayNo=" & intTodayDayNo & ")", 0, 0, False, genmTraceLineColor.gintTRACE_LEVEL_TOKEN, True, False)
        End If

        Dim intWeekNo As Integer = 1
        Dim dtTemp As Date
        Dim intIdx As Integer
        ' Starts at 2 because day 1 always belongs to week 1, even when the 1st is a Sunday. Only
        ' days after the 1st, up to and including today, are checked.
        For intIdx = 2 To intTodayDayNo
            dtTemp = dtFirstDayOfMonth
            dtTemp = dtTemp.AddDays(intIdx - 1)
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "(dtTemp='" & dtTemp.ToString & "')" & "(Weekday(dtTemp)='" & Weekday(dtTemp, FirstDayOfWeek.Sunday).ToString & "').", 0, 0, False, genmTraceLineColor.gintTRACE_LEVEL_TOKEN, True, False)
            End If
            ' Weekday with FirstDayOfWeek.Sunday returns 1 for a Sunday, so each Sunday after the
            ' 1st adds a week. For example, in a month whose 1st is a Wednesday, the 5th is a
            ' Sunday, so on the 10th the result is 2.
            If Weekday(dtTemp, FirstDayOfWeek.Sunday) = 1 Then
                intWeekNo = intWeekNo + 1
            End If
        Next intIdx

        strResult = intWeekNo.ToString
        blnTrace = True

PROC_TRACE:
        On Error Resume Next
        If blnTrace = False Then
            strResult = String.Empty
        End If
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Returning -> (strResult='" & strResult & "')", 0, 0, False, genmTraceLineColor.gintTRACE_LEVEL_TOKEN, True, False)
                mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.gintTRACE_LEVEL_TOKEN)
            End If
        End If

        GetSpecialTokenValue_MonthWeek = strResult
        Exit Function

PROC_ERR:
        Dim lngError As Long = Err.Number
        Dim strError As String = Err.Description
        GoTo PROC_TRACE

    End Function
    ''' <summary>
    ''' Returns the year of the month after the current one, either in full or with its first two
    ''' characters removed when blnAbbreviateYear is True.
    ''' </summary>
    Private Function GetSpecialTokenValue_NextMonthYear(ByVal blnAbbreviateYear As Boolean) As String
        On Error Resume Next

        Dim strResult As String = String.Empty
        Dim blnTrace As Boolean = False
        Dim lngNextMonthYear As Integer = 0

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.gintTRACE_LEVEL_TOKEN)
        End If

        ' DateAdd handles the rollover into the next year. In December, one month ahead falls in
        ' January, so the following year is returned. In every other month the current year is
        ' returned.
        lngNextMonthYear = Year(DateAdd(DateInterval.Month, 1, Now))
        If blnAbbreviateYear = False Then
            strResult = lngNextMonthYear.ToString
        Else
            ' Remove(0, 2) drops the first two characters, so a four-digit year keeps only its
            ' last two digits.
            strResult = lngNextMonthYear.ToString.Remove(0, 2)
        End If
        blnTrace = True

PROC_TRACE:
        On Error Resume Next
        If blnTrace = False Then
            strResult = String.Empty
        End If
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Returning -> (strResult='" & strResult & "')", 0, 0, False, genmTraceLineColor.gintTRACE_LEVEL_TOKEN, True, False)
                mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.gintTRACE_LEVEL_TOKEN)
            End If
        End If

        GetSpecialTokenValue_NextMonthYear = strResult
        Exit Function

PROC_ERR:
        Dim lngError As Integer = Err.Number
        Dim strError As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, lngError, strError, 0, genmTraceLineColor.gintTRACE_LEVEL_ERROR)
        End If
        GoTo PROC_TRACE
    End Function
    ''' <summary>
    ''' Returns the year of the month before the current one, either in full or shortened to its
    ''' last two digits when blnAbbreviateYear is True.
    ''' </summary>
    Private Function GetSpecialTokenValue_PreviousMonthYear(ByVal blnAbbreviateYear As Boolean) As String
        On Error Resume Next

        Dim strResult As String = String.Empty
        Dim blnTrace As Boolean = False
        Dim lngPreviousMonthYear As Integer = 0

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.gintTRACE_LEVEL_TOKEN)
        End If

        ' Going back one month crosses into the prior year only in January. In every other month
        ' the current year is returned.
        lngPreviousMonthYear = Year(DateAdd(DateInterval.Month, -1, Now))
        If blnAbbreviateYear = False Then
            strResult = lngPreviousMonthYear.ToString
        Else
            ' Removing the first two characters of a four-digit year leaves its final two digits.
            strResult = lngPreviousMonthYear.ToString.Remove(0, 2)
        End If
        blnTrace = True

PROC_TRACE:
        On Error Resume Next
        If blnTrace = False Then
            strResult = String.Empty
        End If
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Returning -> (strResult='" & strResult & "')", 0, 0, False, genmTraceLineColor.gintTRACE_LEVEL_TOKEN, True, False)
                mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.gintTRACE_LEVEL_TOKEN)
            End If
        End If

        GetSpecialTokenValue_PreviousMonthYear = strResult
        Exit Function

PROC_ERR:
        Dim lngError As Integer = Err.Number
        Dim strError As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, lngError, strError, 0, genmTraceLineColor.gintTRACE_LEVEL_ERROR)
        End If
        GoTo PROC_TRACE
    End Function
    ''' <summary>
    ''' Maps the current month to its calendar quarter, from "1" to "4".
    ''' </summary>
    Private Function GetSpecialTokenValue_Quarter() As String
        Dim strResult As String = String.Empty

        On Error Resume Next
        Dim dtmDate As Date = Now

        ' Months 1 to 3 give "1" and months 10 to 12 give "4". For example, August (8) falls in 7
        ' to 9 and gives "3".
        Select Case dtmDate.Month
            Case 1, 2, 3
                strResult = "1"
            Case 4, 5, 6
                strResult = "2"
            Case 7, 8, 9
                strResult = "3"
            Case 10, 11, 12
                strResult = "4"
            Case Else
                strResult = ""
        End Select

PROC_CONTINUE:
        On Error Resume Next
        GetSpecialTokenValue_Quarter = strResult
        Exit Function

PROC_ERR:
        Dim lngError As Integer = Err.Number
        Dim strError As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, lngError, strError, 0, genmTraceLineColor.gintTRACE_LEVEL_ERROR)
        End If
        Resume Next

    End Function
    ''' <summary>
    ''' Returns the position of the current month within its quarter, from 1 to 3, as text.
    ''' </summary>
    Private Function GetSpecialTokenValue_QuarterMonth() As String
        On Error Resume Next

        Dim strResult As String = String.Empty
        Dim blnTrace As Boolean = False

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.gintTRACE_LEVEL_TOKEN)
        End If

        Dim dtmDate As Date = Now
        Dim lngFirstMonthOfQuarter As Integer = 0

        'Get the first month for this quarter
        Select Case dtmDate.Month
            Case 1, 2, 3
                lngFirstMonthOfQuarter = 1
            Case 4, 5, 6
                lngFirstMonthOfQuarter = 4
            Case 7, 8, 9
                lngFirstMonthOfQuarter = 7
            Case 10, 11, 12
                lngFirstMonthOfQuarter = 10
        End Select

        ' Counts from the quarter's first month. For example, August has a first month of 7, so (8
        ' - 7) + 1 = 2, making it the second month of the third quarter.
        Dim lngMonthOfQuarter As Integer = (dtmDate.Month - lngFirstMonthOfQuarter) + 1
        strResult = lngMonthOfQuarter.ToString
        blnTrace = True

PROC_TRACE:
        On Error Resume Next
        If blnTrace = False Then
            strResult = String.Empty
        End If
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Returning -> (strResult='" & strResult & "')", 0, 0, False, genmTraceLineColor.gintTRACE_LEVEL_TOKEN, True, False)
                mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.gintTRACE_LEVEL_TOKEN)
            End If
        End If

        GetSpecialTokenValue_QuarterMonth = strResult
        Exit Function

PROC_ERR:
        Dim lngError As Integer = Err.Number
        Dim strError As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, lngError, strError, 0, genmTraceLineColor.gintTRACE_LEVEL_ERROR)
        End If
        GoTo PROC_TRACE


    End Function
    ''' <summary>
    ''' Returns the week of the current quarter as text. It counts from week 1 on the quarter's
    ''' first day and adds one for each Sunday after that day, up to today.
    ''' </summary>
    Private Function GetSpecialTokenValue_QuarterWeek() As String
        On Error Resume Next

        Dim strResult As String = String.Empty
        Dim blnTrace As Boolean = False

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.gintTRACE_LEVEL_TOKEN)
        End If

        Dim dtFirstDayOfQuarter As Date
        Dim intTodayDayNo As Integer = 0
        Dim intTemp As Integer = 0

        ' Now is read once here, so every step below uses the same date. The quarter start is
        ' DateSerial(year, Int((month - 1) / 3) * 3 + 1, 1). With Option Strict Off, the division
        ' yields a fraction that Int floors. For example, May gives Int(4 / 3) = 1, so month 4,
        ' and the start is April 1.
        Dim dtmDate As Date = Now

        'Compute the first day of this quarter.
        dtFirstDayOfQuarter = DateSerial(dtmDate.Year, Int((dtmDate.Month - 1) / 3) * 3 + 1, 1)

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "First day of quarter -> (dtFirstDayOfQuarter='" & dtFirstDayOfQuarter & "')", 0, 0, False, genmTraceLineColor.gintTRACE_LEVEL_TOKEN, True, False)
        End If

        'If we are in the first month of the quarter, intTodayDayNo will be intTemp later.
        'So, only add to the total when we are in the second or third month.
        If dtmDate.Month > dtFirstDayOfQuarter.Month Then
            'Get the number of days in the first month.
            intTodayDayNo = Date.DaysInMonth(dtFirstDayOfQuarter.Year, dtFirstDayOfQuarter.Month)
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Adding in total days in FIRST month of this quarter -> (intTodayDayNo=" & intTodayDayNo & ")", 0, 0, False, genmTraceLineColor.gintTRACE_LEVEL_TOKEN, True, False)
            End If
        End If

        ' For the third month of a quarter, the second month's length is added as well. For
        ' example, on June 10 this gives 30 (April) + 31 (May) before today's day is added.
        If dtmDate.Month > dtFirstDayOfQuarter.Month + 1 Then
            'Get the number of days in the second month.
            intTemp = Date.DaysInMonth(dtFirstDayOfQuarter.Year, dtFirstDayOfQuarter.Month + 1)
            intTodayDayNo = intTodayDayNo + intTemp
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Adding in total days in SECOND month of this quarter -> (intTemp=" & intTemp & ")" & "(intTodayDayNo=" & intTodayDayNo.ToString & ")", 0, 0, False, genmTraceLineColor.gintTRACE_LEVEL_TOKEN, True, False)
            End If
        End If


        ' Adds today's day of the month, making intTodayDayNo today's day number within the
        ' quarter. For example, May 10 gives 30 + 10 = 40, and June 10 gives 30 + 31 + 10 = 71.
        intTemp = dtmDate.Day
        intTodayDayNo = intTodayDayNo + intTemp
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Adding in total days in CURRENT month of this quarter -> (intTemp=" & intTemp & ")" & "(intTodayDayNo=" & intTodayDayNo.ToString & ")", 0, 0, False, genmTraceLineColor.gintTRACE_LEVEL_TOKEN, True, False)
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Today's day number -> (intTodayDayNo=" & intTodayDayNo & ")", 0, 0, False, genmTraceLineColor.gintTRACE_LEVEL_TOKEN, True, False)
            End If
        End If

        ' Starts at 1 because the quarter's first day always belongs to week 1.
        Dim intQuarterWeekNo As Integer = 1
        Dim dtTemp As Date
        Dim intIdx As Integer = 0

        'When counting weeks, start with 2 because dtFirstDayOfQuarter is counted once already.
        For intIdx = 2 To intTodayDayNo
            'Compute the date and check to see if it is a Sunday.
            dtTemp = dtFirstDayOfQuarter
            ' dtFirstDayOfQuarter falls at midnight of the 1st, so adding intIdx - 1 days yields
            ' day number intIdx of the quarter. Day 2, for example, is the 2nd of the first month.
            dtTemp = dtTemp.AddDays(intIdx - 1)
            ' Each Sunday after the first day opens a new week. If the quarter starts on a Sunday,
            ' that first day stays in week 1 and does not add a week.
            If Weekday(dtTemp, FirstDayOfWeek.Sunday) = 1 Then
                'We found a Sunday, increment the counter.
                intQuarterWeekNo = intQuarterWeekNo + 1
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Found a Sunday, increment Quarter week no -> (dtTemp='" & dtTemp & "')" & "(intQuarterWeekNo=" & intQuarterWeekNo & ")", 0, 0, False, genmTraceLineColor.gintTRACE_LEVEL_TOKEN, True, False)
                End If
            End If
        Next intIdx

        strResult = intQuarterWeekNo.ToString
        blnTrace = True

PROC_TRACE:
        On Error Resume Next
        If blnTrace = False Then
            strResult = String.Empty
        End If
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Returning -> (strResult='" & strResult & "')", 0, 0, False, genmTraceLineColor.gintTRACE_LEVEL_TOKEN, True, False)
                mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.gintTRACE_LEVEL_TOKEN)
            End If
        End If

        GetSpecialTokenValue_QuarterWeek = strResult
        Exit Function

PROC_ERR:
        Dim lngError As Long = Err.Number
        Dim strError As String = Err.Description
        GoTo PROC_TRACE

    End Function
    ''' <summary>
    ''' Returns a random first name for the requested gender from mobjDataGenerator. The second
    ''' argument is fixed at False.
    ''' </summary>
    Private Function GetSpecialTokenValue_RandomFirstName(ByVal venmGender As genmRandomNameGender) As String

        Dim blnTrace As Boolean = False
        Dim strResult As String = String.Empty

        On Error Resume Next

        ' Under Resume Next, a call that raises leaves strResult empty, and blnTrace is still set,
        ' so "" is returned.
        strResult = mobjDataGenerator.GetRandomFirstName(venmGender, False)
        blnTrace = True

PROC_TRACE:
        On Error Resume Next
        If blnTrace = False Then
            strResult = ""
        End If
        GetSpecialTokenValue_RandomFirstName = strResult
        Exit Function

PROC_ERR:
        Dim lngError As Long = Err.Number
        Dim strError As String = Err.Description
        GoTo PROC_TRACE

    End Function
    ''' <summary>
    ''' Returns a random gender from mobjDataGenerator, passing blnAbbrev through unchanged.
    ''' </summary>
    Private Function GetSpecialTokenValue_RandomGender(ByVal blnAbbrev As Boolean) As String

        Dim blnTrace As Boolean = False
        Dim strResult As String = String.Empty

        On Error Resume Next

        ' If this call raises, Resume Next skips the assignment, so the function returns the empty
        ' string that strResult started with.
        strResult = mobjDataGenerator.GetRandomGender(blnAbbrev)
        blnTrace = True

PROC_TRACE:
        On Error Resume Next
        If blnTrace = False Then
            strResult = ""
        End If
        GetSpecialTokenValue_RandomGender = strResult
        Exit Function

PROC_ERR:
        Dim lngError As Long = Err.Number
        Dim strError As String = Err.Description
        GoTo PROC_TRACE

    End Function


#End Region

End Class
