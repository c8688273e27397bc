' Answers three questions about a date's place in its month: whether it falls in the last full
' week, whether it falls in the last week, and what the abbreviated weekday name of the month's
' last day is. Each function takes an optional date string and uses the current date when that
' string is empty. Text that IsDate rejects ends the call. Otherwise the function asks a month
' helper (GetMonthInfo or DayNameInMonth) for the month's layout and decides from that. In all
' three, the Boolean return only says the work completed; the answer itself goes back as text in
' the ByRef strResult. Every path, including error recovery, leaves through the GetOutTaDodge
' label, so each traced enter is matched by a traced exit when mobjDiagnostics is set and tracing
' is on.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports JalriRel
Imports JalriRel.Script_Expression
Imports EvlaRo
Imports GalvoTra

Partial Public Class CEngine_Tokens


	''' <summary>
	''' Sets strResult to "True" or "False" according to whether the day of the month lies in a
	''' seven-day window. The window starts at the value GetMonthInfo puts in aryFullWeeks, index 4
	''' when that is non-zero and otherwise index 3. The function returns True only when
	''' GetMonthInfo succeeded and the window check ran.
	''' </summary>
	Private Function IsLastFullWeekInMonth(ByRef strResult As String, Optional strDate As String = "") As Boolean
		''********************************************************************************************
		''Description:  This function will look at the date and determine if it is last full week of the month.
		''
		''Parameters:   strResult - Receives the results of the function either True or False
		''              strDate - The date to be evaluated or if blank then use the current date.
		''
		''Returns:      True or False - True for success False for failure
		''
		''Date created: 2008-05-27
		''
		''********************************************************************************************

		' ** Arguments:
		' **    strResult - ByRef
		' **    strDate - ByVal, Optional, Default=""
		' ** Local Variables:
		Dim datNow As Date = Now
		Dim strMonthDate As String = ""
		Dim strMonthName As String = ""
		Dim intDayOfMonth As Integer
		Dim strYear As String = ""
		' Five slots, indexes 0 to 4, filled by GetMonthInfo. A zero in index 4 is read below as a
		' month with only four full weeks.
		Dim aryFullWeeks(4) As Integer
		Dim intDayOfTheWeek As Integer
		Dim strFirstDayOfMonth As String = ""
		Dim strLastDayOfMonth As String = ""
		Dim strDaysInTheMonth As String = ""
		' Day of the month on which the window starts; the seven match cases compare the day
		' against this value and the next six.
		Dim intFirstSundayOfTheLastFullWeek As Integer
		''initialize the error capture routine.
		Dim intErrNum As Integer
		Dim strErrDesc As String
		Dim TraceLevel As Integer = 0
		Dim TraceLineColor As genmTraceLineColor = genmTraceLineColor.DARK_GRAY
		''
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), TraceLevel, TraceLineColor)
			End If
		End If
		''
		On Error GoTo CatchError
		''Set the success flag to false until we get through processing the function.
		strResult = ""
		' Cleared before any exit can happen, so every early exit leaves it at zero.
		intFirstSundayOfTheLastFullWeek = 0
		' Stays False on every early exit; only the end of the success branch sets it True.
		IsLastFullWeekInMonth = False
		' An empty date means the current date is evaluated instead.
		If Len(strDate) = 0 Then
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The date field was not provieded.")
				End If
			End If
			' Because Option Strict is off, the Date is turned into text in the current culture's
			' format. strDate is ByVal, so the caller's argument is not changed.
			strDate = datNow
		ElseIf IsDate(strDate) = False Then
			' Both branches jump to GetOutTaDodge, leaving the function False and strResult empty;
			' the trace line is the only difference between them.
			If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The provided value was not a date.")
				GoTo GetOutTaDodge
			Else
				GoTo GetOutTaDodge
			End If
		End If
		' GetMonthInfo fills every ByRef output from strDate. On False, only a trace of whatever
		' values it left is written, and control falls through to GetOutTaDodge with the function
		' still False.
		If GetMonthInfo(strDate, strMonthDate, strMonthName, intDayOfMonth, strYear, aryFullWeeks, intDayOfTheWeek, strFirstDayOfMonth, strLastDayOfMonth, strDaysInTheMonth) = False Then
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to GetMonthInfo() FAILED." & vbCrLf & _
																	"strDate -> [" & strDate & "]" & vbCrLf & _
																	"strMonthDate -> [" & strMonthDate & "]" & vbCrLf & _
																	"strMonthName -> [" & strMonthName & "]" & vbCrLf & _
																	"intDayOfMonth -> [" & intDayOfMonth & "]" & vbCrLf & _
																	"strYear -> [" & strYear & "]" & vbCrLf & _
																	"aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbCrLf & _
																	"intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbCrLf & _
																	"strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbCrLf & _
																	"strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbCrLf & _
																	"strDaysInTheMonth -> [" & strDaysInTheMonth & "]")
				End If
			End If
		Else
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to GetMonthInfo()  returned TRUE." & vbCrLf & _
																	"strDate -> [" & strDate & "]" & vbCrLf & _
																	"strMonthDate -> [" & strMonthDate & "]" & vbCrLf & _
																	"strMonthName -> [" & strMonthName & "]" & vbCrLf & _
																	"intDayOfMonth -> [" & intDayOfMonth & "]" & vbCrLf & _
																	"strYear -> [" & strYear & "]" & vbCrLf & _
																	"aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbCrLf & _
																	"intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbCrLf & _
																	"strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbCrLf & _
																	"strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbCrLf & _
																	"strDaysInTheMonth -> [" & strDaysInTheMonth & "]")
				End If
			End If
			''
			''See which month week if 4 or 5 weeks long.
			If aryFullWeeks(4) = 0 Then
				''This only has 4 weeks.
				intFirstSundayOfTheLastFullWeek = aryFullWeeks(3)
			Else
				''This month has 5 full weeeks.
				intFirstSundayOfTheLastFullWeek = aryFullWeeks(4)
			End If
			''See if the day is with in the last full week of the month
			Select Case intDayOfMonth
				' Cases are tested in order against the day of the month. For example, if
				' aryFullWeeks(4) is 0 and aryFullWeeks(3) is 22, days 22 to 28 each match one
				' case and day 29 falls to Case Else.
				Case intFirstSundayOfTheLastFullWeek
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Sunday in the last Full week of the month in strdate" & vbCrLf & "The date is -> [" & strDate & "]  and the last full week of the month Sunday is -> [" & intFirstSundayOfTheLastFullWeek & "].")
						End If
					End If
					' Assigning a Boolean to the String parameter stores the text "True" because
					' Option Strict is off; callers read the answer from this text, not from the
					' return value.
					strResult = True
				Case intFirstSundayOfTheLastFullWeek + 1
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Monday in the last Full week of the month in strdate." & vbCrLf & "The date is -> [" & strDate & "]  and the last full week of the month Sunday is -> [" & intFirstSundayOfTheLastFullWeek & "].")
						End If
					End If
					strResult = True
				Case intFirstSundayOfTheLastFullWeek + 2
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "'This is Tuesday in the last Full week of the month in strdate." & vbCrLf & "The date is -> [" & strDate & "]  and the last full week of the month Sunday is -> [" & intFirstSundayOfTheLastFullWeek & "].")
						End If
					End If
					strResult = True
				Case intFirstSundayOfTheLastFullWeek + 3
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Wednesday in the last Full week of the month in strdate." & vbCrLf & "The date is -> [" & strDate & "]  and the last full week of the month Sunday is -> [" & intFirstSundayOfTheLastFullWeek & "].")
						End If
					End If
					strResult = True
				Case intFirstSundayOfTheLastFullWeek + 4
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Thursday in the last Full week of the month in strdate." & vbCrLf & "The date is -> [" & strDate & "]  and the last full week of the month Sunday is -> [" & intFirstSundayOfTheLastFullWeek & "].")
						End If
					End If
					strResult = True
				Case intFirstSundayOfTheLastFullWeek + 5
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Friday in the last Full week of the month in strdate." & vbCrLf & "The date is -> [" & strDate & "]  and the last full week of the month Sunday is -> [" & intFirstSundayOfTheLastFullWeek & "].")
						End If
					End If
					strResult = True
				Case intFirstSundayOfTheLastFullWeek + 6
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is Saturday in the last Full week of the month in strdate." & vbCrLf & "The date is -> [" & strDate & "]  and the last full week of the month Sunday is -> [" & intFirstSundayOfTheLastFullWeek & "].")
						End If
					End If
					strResult = True
				' Any day before or after the seven-day window gives "False", yet the function
				' still returns True because the check itself completed.
				Case Else
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "This is NOT a date within the frist full week of the month." & vbCrLf & "The date is -> [" & strDate & "]  and the last full week of the month Sunday is -> [" & intFirstSundayOfTheLastFullWeek & "].")
						End If
					End If
					strResult = False
			End Select
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The strResult is [" & strResult & "].")
				End If
			End If
			' Reached only after GetMonthInfo succeeded and the window was checked, so True here
			' means strResult holds a real answer.
			IsLastFullWeekInMonth = True
		End If
' Single exit point: the invalid-date jump, the GetMonthInfo failure and the normal path all
' arrive here. The switch to On Error Resume Next stops a failure in the exit trace from
' re-entering CatchError.
GetOutTaDodge:
		''
		On Error Resume Next
		''end the diagnostic trace for this item.
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), TraceLevel, TraceLineColor)
			End If
		End If
		' Keeps normal flow from running into the CatchError block below.
		Exit Function
' Reached only through On Error GoTo. It records the error number and text, then Resume Next
' continues at the statement after the one that failed, so processing carries on rather than
' leaving at once.
CatchError:
		intErrNum = Err.Number
		strErrDesc = Err.Description
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & intErrNum & ": '" & strErrDesc)
			End If
		End If
		Resume Next
	End Function

	''' <summary>
	''' Sets strResult to whether the day falls in the month's final, possibly partial, week.
	''' GetMonthInfo supplies the weekday number of the last day and the number of days in the
	''' month. A day qualifies when it is no more than (weekday number - 1) days before the last
	''' day.
	''' </summary>
	Private Function IsLastWeekInMonth(ByRef strResult As String, Optional strDate As String = "") As Boolean
		''********************************************************************************************
		''Description:  This function will look at the date and determine if it is in the last week of the month.
		''
		''Parameters:   strResult - Receives the results of the function either True or False
		''              strDate - The date to be evaluated or if blank then use the current date.
		''
		''Returns:      True or False - True for success False for failure
		''
		''Date created: 2008-05-27
		''
		''********************************************************************************************

		' ** Arguments:
		' **    strResult - ByRef
		' **    strDate - ByVal, Optional, Default=""
		' ** Local Variables:
		Dim datNow As Date = Now
		Dim strMonthDate As String = ""
		Dim strMonthName As String = ""
		Dim intDayOfMonth As Integer
		Dim strYear As String = ""
		Dim aryFullWeeks(4) As Integer
		Dim intDayOfTheWeek As Integer
		Dim strFirstDayOfMonth As String = ""
		Dim strLastDayOfMonth As String = ""
		Dim strDaysInTheMonth As String = ""
		' Weekday number of the month's last day, parsed from GetMonthInfo's strLastDayOfMonth
		' text; the trace messages treat 1 to 7 as Sunday to Saturday.
		Dim intLastDayOfTheWeek As Integer
		' Number of days in the month, which is also the day number of its last day.
		Dim intMonthDay As Integer
		''initialize the error capture routine.
		Dim intErrNum As Integer
		Dim strErrDesc As String
		Dim TraceLevel As Integer = 0
		Dim TraceLineColor As genmTraceLineColor = genmTraceLineColor.DARK_GRAY
		''
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), TraceLevel, TraceLineColor)
			End If
		End If
		''
		On Error GoTo CatchError
		''Set the success flag to false until we get through processing the function.
		strResult = ""
		' Remains False for the invalid-date, GetMonthInfo-failure and unexpected-weekday exits.
		IsLastWeekInMonth = False
		If Len(strDate) = 0 Then
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The date field was not provieded.")
				End If
			End If
			' The current date becomes culture-formatted text here; the caller's argument is
			' untouched because strDate is ByVal.
			strDate = datNow
		ElseIf IsDate(strDate) = False Then
			' An unparsable date leaves through GetOutTaDodge with False and an empty strResult,
			' whether or not tracing is on.
			If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The provided value was not a date.")
				GoTo GetOutTaDodge
			Else
				GoTo GetOutTaDodge
			End If
		End If
		' Only strLastDayOfMonth, strDaysInTheMonth and intDayOfMonth from this call feed the
		' decision below.
		If GetMonthInfo(strDate, strMonthDate, strMonthName, intDayOfMonth, strYear, aryFullWeeks, intDayOfTheWeek, strFirstDayOfMonth, strLastDayOfMonth, strDaysInTheMonth) = False Then
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to GetMonthInfo() FAILED." & vbCrLf & _
																	"strDate -> [" & strDate & "]" & vbCrLf & _
																	"strMonthDate -> [" & strMonthDate & "]" & vbCrLf & _
																	"strMonthName -> [" & strMonthName & "]" & vbCrLf & _
																	"intDayOfMonth -> [" & intDayOfMonth & "]" & vbCrLf & _
																	"strYear -> [" & strYear & "]" & vbCrLf & _
																	"aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbCrLf & _
																	"intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbCrLf & _
																	"strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbCrLf & _
																	"strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbCrLf & _
																	"strDaysInTheMonth -> [" & strDaysInTheMonth & "]")
				End If
			End If
		Else
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to GetMonthInfo()  returned TRUE." & vbCrLf & _
																	"strDate -> [" & strDate & "]" & vbCrLf & _
																	"strMonthDate -> [" & strMonthDate & "]" & vbCrLf & _
																	"strMonthName -> [" & strMonthName & "]" & vbCrLf & _
																	"intDayOfMonth -> [" & intDayOfMonth & "]" & vbCrLf & _
																	"strYear -> [" & strYear & "]" & vbCrLf & _
																	"aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbCrLf & _
																	"intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbCrLf & _
																	"strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbCrLf & _
																	"strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbCrLf & _
																	"strDaysInTheMonth -> [" & strDaysInTheMonth & "]")
				End If
			End If
			''
			intLastDayOfTheWeek = CInt(strLastDayOfMonth)
			' CInt raises an error on non-numeric text; CatchError then logs it and resumes at the
			' next statement.
			intMonthDay = CInt(strDaysInTheMonth)
			' Each case accepts the last (weekday number - 1) days, which are the days from the
			' case-1 day before month end through the month's last day. For example, a 30-day
			' month ending on case 5 accepts days 26 to 30, since 26 >= 30 - 4, and gives "False"
			' for day 25.
			Select Case intLastDayOfTheWeek
				' When the month ends on weekday 1, its last week is that single day, so only an
				' exact match with the day count counts.
				Case 1
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Sunday is the last day of the month in strdate." & vbCrLf & "The date is -> [" & strDate & "].")
						End If
					End If
					If intDayOfMonth = intMonthDay Then
						strResult = True
					Else
						strResult = False
					End If
				Case 2
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Monday is the last day of the month in strdate." & vbCrLf & "The date is -> [" & strDate & "].")
						End If
					End If
					If intDayOfMonth >= (intMonthDay - 1) Then
						strResult = True
					Else
						strResult = False
					End If
				Case 3
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Tuesday is the last day of the month in strdate." & vbCrLf & "The date is -> [" & strDate & "].")
						End If
					End If
					If intDayOfMonth >= (intMonthDay - 2) Then
						strResult = True

					Else
						strResult = False
					End If
				Case 4
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Wednesday is the last day of the month in strdate." & vbCrLf & "The date is -> [" & strDate & "].")
						End If
					End If
					If intDayOfMonth >= (intMonthDay - 3) Then
						strResult = True
					Else
						strResult = False
					End If
				Case 5
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Thursday is the last day of the month in strdate." & vbCrLf & "The date is -> [" & strDate & "].")
						End If
					End If
					If intDayOfMonth >= (intMonthDay - 4) Then
						strResult = True
					Else
						strResult = False
					End If
				Case 6
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Friday is the last day of the month in strdate." & vbCrLf & "The date is -> [" & strDate & "].")
						End If
					End If
					If intDayOfMonth >= (intMonthDay - 5) Then
						strResult = True
					Else
						strResult = False
					End If
				Case 7
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Saturday is the last Day of the month in strdate." & vbCrLf & "The date is -> [" & strDate & "].")
						End If
					End If
					If intDayOfMonth >= (intMonthDay - 6) Then
						strResult = True
					Else
						strResult = False
					End If
				' A weekday number outside 1 to 7 jumps out with strResult still empty and the
				' function False.
				Case Else
					If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Unexpected weekday for the last day of the month.")
						GoTo GetOutTaDodge
					Else
						GoTo GetOutTaDodge
					End If
			End Select
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The strResult is [" & strResult & "].")
				End If
			End If
			' Set only after one of the seven cases wrote "True" or "False" into strResult.
			IsLastWeekInMonth = True
		End If
' Every path, including the unexpected-weekday jump, reaches this exit trace. From here on, errors
' are ignored rather than sent to CatchError.
GetOutTaDodge:
		''
		On Error Resume Next
		''end the diagnostic trace for this item.
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), TraceLevel, TraceLineColor)
			End If
		End If
		Exit Function
' Logs the error and resumes after the failing statement, so later steps still run and decide the
' return value.
CatchError:
		intErrNum = Err.Number
		strErrDesc = Err.Description
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & intErrNum & ": '" & strErrDesc)
			End If
		End If
		Resume Next
	End Function

	''' <summary>
	''' Puts the abbreviated weekday name of the month's last day into strResult. DayNameInMonth
	''' supplies the full name, which is matched without regard to case against English names and
	''' turned into a weekday number for WeekdayName.
	''' </summary>
	Private Function LastWeekDayAbbreviationInMonth(ByRef strResult As String, Optional strDate As String = "") As Boolean
		''********************************************************************************************
		''Description:  This function will determine the weekday abbreviation of the last day of the month.
		''
		''Parameters:   strResult - Receives the weekday abbreviation of the last day of the month.
		''              strDate - The date to be evaluated or if blank then use the current date.
		''
		''Return:       True or False - True for success False for failure
		''
		''Date created: 2008-05-29
		''
		''********************************************************************************************

		' ** Arguments:
		' **    strResult - ByRef
		' **    strDate - ByVal, Optional, Default=""
		' ** Local Variables:
		Dim strLastDayOfTheMonth As String = ""
		' Read once on entry, so the traced current date and the default date are the same moment.
		Dim datNow As Date = Now
		'initialize the error capture routine.
		Dim intErrNum As Integer
		Dim strErrDesc As String
		Dim TraceLevel As Integer = 0
		Dim TraceLineColor As genmTraceLineColor = genmTraceLineColor.DARK_GRAY
		''
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), TraceLevel, TraceLineColor)
			End If
		End If
		''
		On Error GoTo CatchError
		''
		LastWeekDayAbbreviationInMonth = False
		''
		''make sure we have something to work with.
		strResult = ""
		''Make sure we have a date to work with, if the date was not provided
		''then use today's date.
		If Len(strDate) = 0 Then
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The date field was not provieded the current date is -> [" & datNow & "].")
				End If
			End If
			' The current date is converted to culture-formatted text before it is passed to
			' DayNameInMonth.
			strDate = datNow
		ElseIf IsDate(strDate) = False Then
			' An unparsable date ends the call with False and an empty strResult, whether or not
			' tracing is on.
			If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The provided value was not a date.")
				GoTo GetOutTaDodge
			Else
				GoTo GetOutTaDodge
			End If
		End If
		''get the name of the last day of the month.
		If DayNameInMonth(strLastDayOfTheMonth, genmDayInMonth.LAST_DAY, strDate) = False Then
			' DayNameInMonth could not give the last day's name for strDate; the jump below
			' returns False with strResult still empty.
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to DayNameInMonth() to get the last weekday in the month FAILED!")
				End If
			End If
			GoTo GetOutTaDodge
		End If

		''if the long day name is SUNDAY.
		Select Case UCase(strLastDayOfTheMonth)
			' UCase makes the match ignore case, but only English full names are listed, so any
			' other text falls to Case Else.
			Case "SUNDAY"
				' With Abbreviate True and FirstDayOfWeek.Sunday, WeekdayName maps 1 to Sunday
				' through 7 to Saturday and returns the current culture's abbreviation, for
				' example "Sun" in an English culture.
				strResult = WeekdayName(1, True, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
			Case "MONDAY"
				strResult = WeekdayName(2, True, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
			Case "TUESDAY"
				strResult = WeekdayName(3, True, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
			Case "WEDNESDAY"
				strResult = WeekdayName(4, True, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
			Case "THURSDAY"
				strResult = WeekdayName(5, True, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
			Case "FRIDAY"
				strResult = WeekdayName(6, True, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
			Case "SATURDAY"
				strResult = WeekdayName(7, True, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
			' An unrecognised name leaves strResult empty and the function False.
			Case Else
				If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Unexpected week day value.")
					GoTo GetOutTaDodge
				Else
					GoTo GetOutTaDodge
				End If
		End Select

		''log the data returned.
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The strResult is [" & strResult & "].")
			End If
		End If
		''Retrun success
		LastWeekDayAbbreviationInMonth = True
' Success falls straight into this label, so the exit trace runs on every path; errors after this
' point are ignored.
GetOutTaDodge:
		''
		On Error Resume Next
		''end the diagnostic trace for this item.
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), TraceLevel, TraceLineColor)
			End If
		End If
		' Keeps normal flow from running into the CatchError block below.
		Exit Function
' Records the error and resumes after the failing statement, so the function may go on to later
' steps rather than stopping here.
CatchError:
		intErrNum = Err.Number
		strErrDesc = Err.Description
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & intErrNum & ": '" & strErrDesc)
			End If
		End If
		' Returns to the statement after the one that raised the error.
		Resume Next
		''
	End Function
End Class
