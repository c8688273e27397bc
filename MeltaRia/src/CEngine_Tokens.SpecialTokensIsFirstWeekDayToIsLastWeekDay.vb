' Works out the text values of several special tokens: whether a given or current date is the
' first weekday, the first weekend day or the last weekday of its month; whether breakpoints are
' ignored in the project's run settings; and several states of the target image. The three date
' methods share one path. They default to the current moment when no date is given and stop on
' text that IsDate rejects. GetMonthInfo then splits the date into day-of-month and day-of-week
' numbers, and the method compares the day against a computed target day. These methods return
' True when an answer was produced and pass "True" or "False" back through strResult. The
' remaining methods return the text directly and fall back to "False" when their source object is
' Nothing or an error is raised. Tracing through mobjDiagnostics happens only when that object
' exists and IsTraceOn is set.
Option Strict Off
Option Explicit On

Imports GalvoTra

Partial Public Class CEngine_Tokens

#Region "Member Variables"

#End Region

#Region "Methods"

	'---------------------------------------------------------------------------------------
	' Procedure : GetSpecialTokenValue_IsFirstWeekDayInMonth
	' DateTime  : 10/13/2005 11:03
	'---------------------------------------------------------------------------------------
	'
	Private Function GetSpecialTokenValue_IsFirstWeekDayInMonth(ByRef strResult As String, Optional ByVal strDate As String = "") As Boolean
		' Decides whether strDate, or the current moment when strDate is empty, is the first day
		' of its month whose day-of-week number is neither 1 nor 7. The function result only says
		' whether an answer was produced. strResult holds "True" or "False" on success and stays
		' empty when the text is not a date or GetMonthInfo fails. Now is read once here, so the
		' default date is fixed at entry.
		Dim dtCurDate As Date = Now
		Dim strMonthDate As String = String.Empty
		Dim strMonthName As String = String.Empty
		Dim intDayOfMonth As Integer = 0
		Dim strYear As String = String.Empty
		' Declared with upper bound 4, so it has five slots; GetMonthInfo receives it, but this
		' method only traces its length.
		Dim aryFullWeeks(4) As Integer
		Dim intDayOfTheWeek As Integer = 0
		Dim strFirstDayOfMonth As String = String.Empty
		Dim strLastDayOfMonth As String = String.Empty
		Dim strDaysInTheMonth As String = String.Empty
		Dim blnResult As Boolean = False
		Dim intFirstWeekDay As Integer = 0
		' The same indent and colour are passed to AddTraceEnter and AddTraceExit, so the enter
		' and exit lines of this call match.
		Dim intTraceIndent As Integer = 0
		Dim enmTraceColor As genmTraceLineColor = genmTraceLineColor.NonEssentialFunctionEnters
		Dim intErrNumber As Integer
		Dim strErrDescription As String

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceIndent, enmTraceColor)
		End If
		' The handler is set after the entry trace, so an error raised by AddTraceEnter is not
		' routed to Errs.
		On Error GoTo Errs
		' Failure defaults are set first, so any jump to ExitHere before the success path returns
		' False with an empty strResult.
		GetSpecialTokenValue_IsFirstWeekDayInMonth = False
		strResult = ""
		' An empty date means "use now". CStr(dtCurDate) gives the current culture's date-and-time
		' text, time of day included, and that text is what GetMonthInfo receives.
		If Len(strDate) = 0 Then
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The date field was not provieded.", 0, 0, False, genmTraceLineColor.Normal, True, False)
			End If
			strDate = CStr(dtCurDate)
		ElseIf IsDate(strDate) = False Then
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The provied value was not a date.", 0, 0, False, genmTraceLineColor.Normal, True, False)
			End If
			GoTo ExitHere
		End If

		' GetMonthInfo fills every ByRef output from strDate. This method uses intDayOfMonth,
		' intDayOfTheWeek and strFirstDayOfMonth, reading the last as the day-of-week number of
		' the month's first day. On failure only the trace is written, and the function keeps its
		' False result.
		If GetMonthInfo(strDate, strMonthDate, strMonthName, intDayOfMonth, strYear, aryFullWeeks, intDayOfTheWeek, strFirstDayOfMonth, strLastDayOfMonth, strDaysInTheMonth) = False Then
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The call to GetMonthInfo() FAILED." & vbNewLine & _
																						  "strDate -> [" & strDate & "]" & vbNewLine & _
																						  "strMonthDate -> [" & strMonthDate & "]" & vbNewLine & _
																						  "strMonthName -> [" & strMonthName & "]" & vbNewLine & _
																						  "intDayOfMonth -> [" & intDayOfMonth & "]" & vbNewLine & _
																						  "strYear -> [" & strYear & "]" & vbNewLine & _
																						  "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbNewLine & _
																						  "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbNewLine & _
																						  "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbNewLine & _
																						  "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbNewLine & _
																						  "strDaysInTheMonth -> [" & strDaysInTheMonth & "]", 0, 0, False, genmTraceLineColor.Normal, True, False)
			End If
		Else
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The call to GetMonthInfo()  returned TRUE." & vbNewLine & _
																						  "strDate -> [" & strDate & "]" & vbNewLine & _
																						  "strMonthDate -> [" & strMonthDate & "]" & vbNewLine & _
																						  "strMonthName -> [" & strMonthName & "]" & vbNewLine & _
																						  "intDayOfMonth -> [" & intDayOfMonth & "]" & vbNewLine & _
																						  "strYear -> [" & strYear & "]" & vbNewLine & _
																						  "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbNewLine & _
																						  "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbNewLine & _
																						  "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbNewLine & _
																						  "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbNewLine & _
																						  "strDaysInTheMonth -> [" & strDaysInTheMonth & "]", 0, 0, False, genmTraceLineColor.Normal, True, False)
			End If
			' Day-of-week numbers 1 and 7 count as the weekend, so a weekend date always gives
			' "False" without checking the day of the month.
			If intDayOfTheWeek = 1 Or intDayOfTheWeek = 7 Then
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The day of the week for strDate (The current date) is a weekend.", 0, 0, False, genmTraceLineColor.Normal, True, False)
				End If
			Else
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The day of the week for strDate (The current date)  is a weekday.", 0, 0, False, genmTraceLineColor.Normal, True, False)
				End If
				' The first weekday comes from the number of day 1. If day 1 is numbered 1, day 2
				' is the first weekday. If day 1 is numbered 7, days 1 and 2 are both weekend (7,
				' then 1), so day 3 is first. Any other number makes day 1 itself a weekday. CInt
				' raises an error on non-numeric text, which is handled at Errs.
				If CInt(strFirstDayOfMonth) = 1 Then
					intFirstWeekDay = 2
				ElseIf CInt(strFirstDayOfMonth) = 7 Then
					intFirstWeekDay = 3
				Else
					intFirstWeekDay = 1
				End If
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The first weedday is -> [" & intFirstWeekDay & "] and the current day is [" & intDayOfMonth & "].", 0, 0, False, genmTraceLineColor.Normal, True, False)
				End If
				' Example: a month whose day 1 is numbered 7 gives intFirstWeekDay 3, so only a
				' date on the 3rd sets blnResult.
				If intDayOfMonth = intFirstWeekDay Then
					blnResult = True 'This means that the current date is the first weekday of the month
				End If
			End If
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "blnResult is -> [" & blnResult & "].", 0, 0, False, genmTraceLineColor.Normal, True, False)
			End If
			' CStr of a Boolean yields "True" or "False", the text the token receives.
			strResult = CStr(blnResult)
			GetSpecialTokenValue_IsFirstWeekDayInMonth = True
		End If

ExitHere:
		' Errors while writing the exit trace are ignored, so the function leaves through Exit
		' Function with whatever result was already set.
		On Error Resume Next
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceIndent, enmTraceColor)
		End If
		Exit Function

Errs:
		' The error is logged as a normal trace line, not through AddTraceErr. Resume Next then
		' continues at the statement after the failing one, so the method runs on rather than
		' leaving. The return value depends on which later steps still succeed.
		intErrNumber = Err.Number
		strErrDescription = Err.Description
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Error " & intErrNumber & ": '" & strErrDescription, 0, 0, False, genmTraceLineColor.Normal, True, False)
		End If
		Resume Next
	End Function

	'---------------------------------------------------------------------------------------
	' Procedure : GetSpecialTokenValue_IsFirstWeekEndDayInMonth
	' DateTime  : 10/13/2005 11:57
	'---------------------------------------------------------------------------------------
	'
	Private Function GetSpecialTokenValue_IsFirstWeekEndDayInMonth(ByRef strResult As String, Optional ByVal strDate As String = "") As Boolean
		' Follows the same flow as the first-weekday check, but asks whether the date is the first
		' day of its month numbered 1 or 7. A weekday date always gives "False". A weekend date is
		' compared against the computed first weekend day.
		Dim dtCurDate As Date = Now
		Dim strMonthDate As String = String.Empty
		Dim strMonthName As String = String.Empty
		Dim intDayOfMonth As Integer = 0
		Dim strYear As String = String.Empty
		' Five-slot array filled by GetMonthInfo; only its length appears in the trace.
		Dim aryFullWeeks(4) As Integer
		Dim intDayOfTheWeek As Integer = 0
		Dim strFirstDayOfMonth As String = String.Empty
		Dim strLastDayOfMonth As String = String.Empty
		Dim strDaysInTheMonth As String = String.Empty
		Dim blnResult As Boolean = False
		Dim intFirstWeekendDay As Integer = 0
		Dim intTraceIndent As Integer = 0
		Dim enmTraceColor As genmTraceLineColor = genmTraceLineColor.NonEssentialFunctionEnters
		Dim intErrNumber As Integer
		Dim strErrDescription As String

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceIndent, enmTraceColor)
		End If
		' As in the other date methods, errors are caught only from here on, after the entry
		' trace.
		On Error GoTo Errs
		GetSpecialTokenValue_IsFirstWeekEndDayInMonth = False
		strResult = ""
		' No date means the current moment, converted to text in the current culture's format.
		If Len(strDate) = 0 Then
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The date field was not provieded.", 0, 0, False, genmTraceLineColor.Normal, True, False)
			End If
			strDate = CStr(dtCurDate)
		ElseIf IsDate(strDate) = False Then
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The provied value was not a date.", 0, 0, False, genmTraceLineColor.Normal, True, False)
			End If
			GoTo ExitHere
		End If

		' On failure the outputs are traced as GetMonthInfo left them, and the method reports
		' False.
		If GetMonthInfo(strDate, strMonthDate, strMonthName, intDayOfMonth, strYear, aryFullWeeks, intDayOfTheWeek, strFirstDayOfMonth, strLastDayOfMonth, strDaysInTheMonth) = False Then
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The call to GetMonthInfo() FAILED." & vbNewLine & _
																						  "strDate -> [" & strDate & "]" & vbNewLine & _
																						  "strMonthDate -> [" & strMonthDate & "]" & vbNewLine & _
																						  "strMonthName -> [" & strMonthName & "]" & vbNewLine & _
																						  "intDayOfMonth -> [" & intDayOfMonth & "]" & vbNewLine & _
																						  "strYear -> [" & strYear & "]" & vbNewLine & _
																						  "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbNewLine & _
																						  "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbNewLine & _
																						  "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbNewLine & _
																						  "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbNewLine & _
																						  "strDaysInTheMonth -> [" & strDaysInTheMonth & "]", 0, 0, False, genmTraceLineColor.Normal, True, False)
			End If
		Else
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The call to GetMonthInfo()  returned TRUE." & vbNewLine & _
																						  "strDate -> [" & strDate & "]" & vbNewLine & _
																						  "strMonthDate -> [" & strMonthDate & "]" & vbNewLine & _
																						  "strMonthName -> [" & strMonthName & "]" & vbNewLine & _
																						  "intDayOfMonth -> [" & intDayOfMonth & "]" & vbNewLine & _
																						  "strYear -> [" & strYear & "]" & vbNewLine & _
																						  "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbNewLine & _
																						  "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbNewLine & _
																						  "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbNewLine & _
																						  "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbNewLine & _
																						  "strDaysInTheMonth -> [" & strDaysInTheMonth & "]", 0, 0, False, genmTraceLineColor.Normal, True, False)
			End If
			' Only weekend dates go on to the day-of-month comparison.
			If intDayOfTheWeek = 1 Or intDayOfTheWeek = 7 Then
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The day of the week for strDate (The current date) is a weekend.", 0, 0, False, genmTraceLineColor.Normal, True, False)
				End If
				' The target is the first day numbered 7. If day 1 is numbered 2, days 1 to 5 run
				' 2 to 6, so day 6 is numbered 7 and is the first weekend day. Each later starting
				' number moves it one day earlier, down to day 2 for a start on 6. Starts numbered
				' 1 or 7 fall to Else, because day 1 is already a weekend day.
				If CInt(strFirstDayOfMonth) = 2 Then
					intFirstWeekendDay = 6
				ElseIf CInt(strFirstDayOfMonth) = 3 Then
					intFirstWeekendDay = 5
				ElseIf CInt(strFirstDayOfMonth) = 4 Then
					intFirstWeekendDay = 4
				ElseIf CInt(strFirstDayOfMonth) = 5 Then
					intFirstWeekendDay = 3
				ElseIf CInt(strFirstDayOfMonth) = 6 Then
					intFirstWeekendDay = 2
				Else
					intFirstWeekendDay = 1
				End If
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The first weekend day is -> [" & intFirstWeekendDay & "] and the current day is [" & intDayOfMonth & "].", 0, 0, False, genmTraceLineColor.Normal, True, False)
				End If
				' Example: a month starting on number 4 gives intFirstWeekendDay 4. A weekend date
				' on the 4th returns True; a weekend date on the 11th returns False.
				If intDayOfMonth = intFirstWeekendDay Then
					blnResult = True 'This means that the current date is the first weekend day of the month
				End If
			Else
				' Weekday dates leave blnResult False, so no day-of-month check is made.
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The day of the week for strDate (The current date)  is a weekday.", 0, 0, False, genmTraceLineColor.Normal, True, False)
				End If
			End If
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "blnResult is -> [" & blnResult & "].", 0, 0, False, genmTraceLineColor.Normal, True, False)
			End If
			' strResult is filled only on this path, after GetMonthInfo succeeded.
			strResult = CStr(blnResult)
			GetSpecialTokenValue_IsFirstWeekEndDayInMonth = True
		End If

ExitHere:
		On Error Resume Next
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceIndent, enmTraceColor)
		End If
		Exit Function

Errs:
		' The error goes to the trace as a normal item. Resume Next carries on after the failing
		' statement instead of leaving the function.
		intErrNumber = Err.Number
		strErrDescription = Err.Description
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Error " & intErrNumber & ": '" & strErrDescription, 0, 0, False, genmTraceLineColor.Normal, True, False)
		End If
		Resume Next
	End Function

	'---------------------------------------------------------------------------------------
	' Procedure : GetSpecialTokenValue_IsIgnoreBreakpoints
	' DateTime  : 1/14/2008 09:28
	'---------------------------------------------------------------------------------------
	'
	Private Function GetSpecialTokenValue_IsIgnoreBreakpoints() As String
		' Returns the IgnoreBreakpoints run setting of mobjScriptProject as "True" or "False".
		' blnResult records that the lookup finished. If reading the setting raises an error, for
		' example through a Nothing reference, blnResult stays False and the answer falls back to
		' "False".
		Dim blnResult As Boolean = False
		Dim strIsIgnoreBreakpoints As String = String.Empty

		On Error GoTo Errs
		If mobjScriptProject.RunSettings.IgnoreBreakpoints = True Then
			strIsIgnoreBreakpoints = "True"
		Else
			strIsIgnoreBreakpoints = "False"
		End If
		blnResult = True

' Errs is reached both by falling through after a successful lookup and by an error jump;
' blnResult tells the two cases apart.
Errs:
		On Error Resume Next
		' Only the error path replaces the value; after success the text set above is returned
		' unchanged.
		If Not blnResult Then strIsIgnoreBreakpoints = "False"
		GetSpecialTokenValue_IsIgnoreBreakpoints = strIsIgnoreBreakpoints
	End Function

	'---------------------------------------------------------------------------------------
	' Procedure : GetSpecialTokenValue_IsImageLandscape
	' DateTime  : 6/20/2006 21:58
	'---------------------------------------------------------------------------------------
	'
	Private Function GetSpecialTokenValue_IsImageLandscape() As String
		' Returns the landscape test of mobjTarget_Images as text. "False" is set before anything
		' else, so a missing image object or any error leaves that answer in place.
		Dim strIsImageLandscape As String
		Dim intErrNumber As Integer
		Dim strErrDescription As String

		strIsImageLandscape = "False"

		On Error GoTo Errs

		' With no image target there is nothing to test, so the default is returned without a
		' trace line.
		If mobjTarget_Images Is Nothing Then
			GoTo ExitHere
		End If

		' If the call raises an error the assignment never happens, so the variable still holds
		' "False" when ExitHere returns it.
		strIsImageLandscape = mobjTarget_Images.IsImageLandscape().ToString()

ExitHere:
		On Error Resume Next
		GetSpecialTokenValue_IsImageLandscape = strIsImageLandscape
		Exit Function

Errs:
		' Unlike the date methods, errors here go to AddTraceErr with the Errors colour, and
		' control then returns through ExitHere instead of resuming.
		intErrNumber = Err.Number
		strErrDescription = Err.Description
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Errors)
		End If
		GoTo ExitHere
	End Function

	'---------------------------------------------------------------------------------------
	' Procedure : GetSpecialTokenValue_IsImageOpen
	' DateTime  : 6/20/2006 21:39
	'---------------------------------------------------------------------------------------
	'
	Private Function GetSpecialTokenValue_IsImageOpen() As String
		' Reports whether mobjTarget_Images has an image open, as the string form of IsImageOpen,
		' or "False" when the target is Nothing or the call fails.
		Dim strIsImageOpen As String
		Dim intErrNumber As Integer
		Dim strErrDescription As String

		strIsImageOpen = "False"

		On Error GoTo Errs

		' A Nothing target skips the call and returns the default.
		If mobjTarget_Images Is Nothing Then
			GoTo ExitHere
		End If

		strIsImageOpen = mobjTarget_Images.IsImageOpen().ToString()

ExitHere:
		On Error Resume Next
		GetSpecialTokenValue_IsImageOpen = strIsImageOpen
		Exit Function

Errs:
		' The error number and text are logged, then ExitHere returns the value held so far, which
		' is still "False".
		intErrNumber = Err.Number
		strErrDescription = Err.Description
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Errors)
		End If
		GoTo ExitHere
	End Function

	'---------------------------------------------------------------------------------------
	' Procedure : GetSpecialTokenValue_IsImagePortrait
	' DateTime  : 6/20/2006 22:07
	'---------------------------------------------------------------------------------------
	'
	Private Function GetSpecialTokenValue_IsImagePortrait() As String
		' Reports the portrait test of mobjTarget_Images as text, defaulting to "False" for a
		' missing target or an error.
		Dim strIsImagePortrait As String
		Dim intErrNumber As Integer
		Dim strErrDescription As String

		strIsImagePortrait = "False"

		On Error GoTo Errs

		' Nothing to test without an image target; the default is returned.
		If mobjTarget_Images Is Nothing Then
			GoTo ExitHere
		End If

		' The text is taken from the ToString of whatever IsImagePortrait returns; an error here
		' leaves "False".
		strIsImagePortrait = mobjTarget_Images.IsImagePortrait().ToString()

ExitHere:
		On Error Resume Next
		GetSpecialTokenValue_IsImagePortrait = strIsImagePortrait
		Exit Function

Errs:
		' The error is logged through AddTraceErr, and the method still returns normally with its
		' default.
		intErrNumber = Err.Number
		strErrDescription = Err.Description
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Errors)
		End If
		GoTo ExitHere
	End Function

	'---------------------------------------------------------------------------------------
	' Procedure : GetSpecialTokenValue_IsImageSaved
	' DateTime  : 6/20/2006 21:50
	'---------------------------------------------------------------------------------------
	'
	Private Function GetSpecialTokenValue_IsImageSaved() As String
		' Reports whether the target image is saved, as the string form of IsImageSaved, or
		' "False" when there is no target or the call raises an error.
		Dim strIsImageSaved As String
		Dim intErrNumber As Integer
		Dim strErrDescription As String

		strIsImageSaved = "False"

		On Error GoTo Errs

		' Without an image target the call is skipped and "False" is returned.
		If mobjTarget_Images Is Nothing Then
			GoTo ExitHere
		End If

		strIsImageSaved = mobjTarget_Images.IsImageSaved().ToString()

ExitHere:
		On Error Resume Next
		GetSpecialTokenValue_IsImageSaved = strIsImageSaved
		Exit Function

Errs:
		' Errors are traced and swallowed; the caller always receives a string.
		intErrNumber = Err.Number
		strErrDescription = Err.Description
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Errors)
		End If
		GoTo ExitHere
	End Function

	'---------------------------------------------------------------------------------------
	' Procedure : GetSpecialTokenValue_IsImageSquare
	' DateTime  : 6/20/2006 21:58
	'---------------------------------------------------------------------------------------
	'
	Private Function GetSpecialTokenValue_IsImageSquare() As String
		' Reports the square test of mobjTarget_Images as text, defaulting to "False" when the
		' target is missing or the call fails.
		Dim strIsImageSquare As String
		Dim intErrNumber As Integer
		Dim strErrDescription As String

		strIsImageSquare = "False"

		On Error GoTo Errs

		' A Nothing target means the default "False" is returned untraced.
		If mobjTarget_Images Is Nothing Then
			GoTo ExitHere
		End If

		strIsImageSquare = mobjTarget_Images.IsImageSquare().ToString()

ExitHere:
		On Error Resume Next
		GetSpecialTokenValue_IsImageSquare = strIsImageSquare
		Exit Function

Errs:
		' Logged with AddTraceErr, then the default or the already-set value is returned through
		' ExitHere.
		intErrNumber = Err.Number
		strErrDescription = Err.Description
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Errors)
		End If
		GoTo ExitHere
	End Function

	'---------------------------------------------------------------------------------------
	' Procedure : GetSpecialTokenValue_IsLastWeekDayInMonth
	' DateTime  : 10/13/2005 11:03
	'---------------------------------------------------------------------------------------
	'
	Private Function GetSpecialTokenValue_IsLastWeekDayInMonth(ByRef strResult As String, Optional ByVal strdate As String = "") As Boolean
		' Follows the same flow as the first-weekday check, but asks whether the date is the last
		' day of its month not numbered 1 or 7. It reads strLastDayOfMonth as the day-of-week
		' number of the month's last day and strDaysInTheMonth as the count of days. The parameter
		' is spelled strdate here; Visual Basic names are not case-sensitive.
		Dim dtCurDate As Date = Now
		Dim strMonthDate As String = String.Empty
		Dim strMonthName As String = String.Empty
		Dim intDayOfMonth As Integer = 0
		Dim strYear As String = String.Empty
		' Five-slot array passed to GetMonthInfo; only its length reaches the trace.
		Dim aryFullWeeks(4) As Integer
		Dim intDayOfTheWeek As Integer = 0
		Dim strFirstDayOfMonth As String = String.Empty
		Dim strLastDayOfMonth As String = String.Empty
		Dim strDaysInTheMonth As String = String.Empty
		Dim blnResult As Boolean = False
		Dim intLastWeekDay As Integer = 0
		Dim intTraceIndent As Integer = 0
		Dim enmTraceColor As genmTraceLineColor = genmTraceLineColor.NonEssentialFunctionEnters
		Dim intErrNumber As Integer
		Dim strErrDescription As String

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceIndent, enmTraceColor)
		End If
		' Errors before this point, including in the entry trace, are not handled here.
		On Error GoTo Errs
		GetSpecialTokenValue_IsLastWeekDayInMonth = False
		strResult = ""
		' An empty date falls back to the current moment as text.
		If Len(strdate) = 0 Then
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The date field was not provieded.", 0, 0, False, genmTraceLineColor.Normal, True, False)
			End If
			strdate = CStr(dtCurDate)
		ElseIf IsDate(strdate) = False Then
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The provied value was not a date.", 0, 0, False, genmTraceLineColor.Normal, True, False)
			End If
			GoTo ExitHere
		End If

		' Beyond the day numbers, this method needs strLastDayOfMonth and strDaysInTheMonth from
		' GetMonthInfo.
		If GetMonthInfo(strdate, strMonthDate, strMonthName, intDayOfMonth, strYear, aryFullWeeks, intDayOfTheWeek, strFirstDayOfMonth, strLastDayOfMonth, strDaysInTheMonth) = False Then
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The call to GetMonthInfo() FAILED." & vbNewLine & _
																						  "strDate -> [" & strdate & "]" & vbNewLine & _
																						  "strMonthDate -> [" & strMonthDate & "]" & vbNewLine & _
																						  "strMonthName -> [" & strMonthName & "]" & vbNewLine & _
																						  "intDayOfMonth -> [" & intDayOfMonth & "]" & vbNewLine & _
																						  "strYear -> [" & strYear & "]" & vbNewLine & _
																						  "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbNewLine & _
																						  "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbNewLine & _
																						  "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbNewLine & _
																						  "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbNewLine & _
																						  "strDaysInTheMonth -> [" & strDaysInTheMonth & "]", 0, 0, False, genmTraceLineColor.Normal, True, False)
			End If
		Else
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The call to GetMonthInfo()  returned TRUE." & vbNewLine & _
																						  "strDate -> [" & strdate & "]" & vbNewLine & _
																						  "strMonthDate -> [" & strMonthDate & "]" & vbNewLine & _
																						  "strMonthName -> [" & strMonthName & "]" & vbNewLine & _
																						  "intDayOfMonth -> [" & intDayOfMonth & "]" & vbNewLine & _
																						  "strYear -> [" & strYear & "]" & vbNewLine & _
																						  "aryFullWeeks length -> [" & aryFullWeeks.Length & "]" & vbNewLine & _
																						  "intDayOfTheWeek -> [" & intDayOfTheWeek & "]" & vbNewLine & _
																						  "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" & vbNewLine & _
																						  "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" & vbNewLine & _
																						  "strDaysInTheMonth -> [" & strDaysInTheMonth & "]", 0, 0, False, genmTraceLineColor.Normal, True, False)
			End If
			' Weekend dates never match, so they give "False" directly.
			If intDayOfTheWeek = 1 Or intDayOfTheWeek = 7 Then
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The day of the week for strDate (The current date) is a weekend.", 0, 0, False, genmTraceLineColor.Normal, True, False)
				End If
			Else
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The day of the week for strDate (The current date)  is a weekday.", 0, 0, False, genmTraceLineColor.Normal, True, False)
				End If
				' Steps back from the last day past any weekend days. If the last day is numbered
				' 1, the day before is numbered 7, so the last weekday is two days earlier. If it
				' is numbered 7, the last weekday is one day earlier. Otherwise the last day
				' itself is a weekday. Example: a 31-day month ending on number 1 gives 29, and a
				' 30-day month ending on number 7 also gives 29.
				If CInt(strLastDayOfMonth) = 1 Then
					intLastWeekDay = CInt(strDaysInTheMonth) - 2
				ElseIf CInt(strLastDayOfMonth) = 7 Then
					intLastWeekDay = CInt(strDaysInTheMonth) - 1
				Else
					intLastWeekDay = CInt(strDaysInTheMonth)
				End If
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "The last weekday is -> [" & intLastWeekDay & "] and the current day is [" & intDayOfMonth & "].", 0, 0, False, genmTraceLineColor.Normal, True, False)
				End If
				' A match means the date is the last weekday of the month.
				If intDayOfMonth = intLastWeekDay Then
					blnResult = True 'This means that the current date is the last weekday of the month
				End If
			End If
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "blnResult is -> [" & blnResult & "].", 0, 0, False, genmTraceLineColor.Normal, True, False)
			End If
			' Set only after GetMonthInfo succeeded; every earlier exit leaves strResult empty.
			strResult = CStr(blnResult)
			GetSpecialTokenValue_IsLastWeekDayInMonth = True
		End If

ExitHere:
		' Exit-trace errors are ignored so the function can still return.
		On Error Resume Next
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceIndent, enmTraceColor)
		End If
		Exit Function

Errs:
		' The failure is traced as a normal item. Resume Next continues with the statement after
		' the failing one, so later steps can still set strResult and the return value.
		intErrNumber = Err.Number
		strErrDescription = Err.Description
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Error " & intErrNumber & ": '" & strErrDescription, 0, 0, False, genmTraceLineColor.Normal, True, False)
		End If
		Resume Next
	End Function

#End Region

End Class
