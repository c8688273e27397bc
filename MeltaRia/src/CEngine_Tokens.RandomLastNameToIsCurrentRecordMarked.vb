Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Reflection
Imports System.Globalization

Imports EvlaRo
Imports FTScriptProject
Imports GalvoTra
Imports JalriRel
Imports FTWin32
Imports FenreBex
Imports FTWin32.CAPI
Imports FTCollection
Imports MiraRex
Imports LansaVik
Imports QuaneRio

Partial Public Class CEngine_Tokens

	' Object references to the Script Project.

	' Object references to the Diagnostic System.

	' Object references to the Data Generator.

	''' <summary>
	''' This method will return the value for the requested Special Token.
	''' The value returned may be an empty string.
	'''
	''' This metod specifically gets a random last name (surname) 
	''' </summary>
	''' <returns>String being the value for the passed token or an empty string when there is not mapped value.</returns>
	''' <remarks></remarks>
	Private Function GetSpecialTokenValue_RandomLastName() As String

		' V15.4.3 (189119)
		' TWR117262 Add support for the random last name token.

		' Flag to indicate the value was generated successfully.
		Dim blnResult As Boolean = False

		Dim strResult As String = String.Empty


		' If GetRandomLastName fails, Resume Next skips the assignment and strResult stays empty,
		' so the token resolves to an empty string instead of raising.
		On Error Resume Next

		' Code Rev 5.0.4.3 (142929)
		' The issue of a random last name is an enhancement.
		' Call the upper level Data Generator to get the next generated value.
		strResult = mobjDataGenerator.GetRandomLastName()

		' Flag that the value was generated successfully.
		blnResult = True

		Dim intErrNum As Integer = Err.Number
		Dim strErrDesc As String = Err.Description
		On Error Resume Next
		If blnResult = False Then
			strResult = ""
		End If

		' Detect any sort of problem.
		If intErrNum <> 0 Then

			' First check if the Logger is assigned (but not yet ready).
			If mobjDiagnostics IsNot Nothing Then

				' Look at the trace flag to see if we are collection debug info or not.
				If mobjDiagnostics.IsTraceOn Then

					' Add the error to the trace stack.
					mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.Errors)

				End If
			End If

		End If

		' Return results.
		Return strResult

	End Function



	''' <summary>
	''' This method will return the value for the requested Special Token.
	''' The value returned may be an empty string.
	'''
	''' This metod returns the current runspeed selected.
	''' </summary>
	''' <returns>String being the value for the passed token or an empty string when there is not mapped value.</returns>
	''' <remarks></remarks>
	Private Function GetSpecialTokenValue_RunSpeed() As String
		Dim blnResult As Boolean = False
		Dim strResult As String = String.Empty

		' Resume Next covers the whole method, so a failing trace or settings read is skipped
		' rather than ending the token lookup.
		On Error Resume Next
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod(), 0, genmTraceLineColor.Special_Tokens)
			End If
		End If

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "RunSpeed = '" & mobjScriptProject.RunSettings.RunSpeed.ToString & "'", 0, 0, False, genmTraceLineColor.Special_Tokens, True, False)
				mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "FullSpeed = '" & mobjScriptProject.RunSettings.FullSpeed.ToString & "'", 0, 0, False, genmTraceLineColor.Special_Tokens, True, False)
			End If
		End If

		' Full speed overrides RunSpeed and always yields the fixed text "11", whatever RunSpeed
		' holds. Otherwise the RunSpeed value is returned in its ToString form.
		If mobjScriptProject.RunSettings.FullSpeed = False Then
			strResult = mobjScriptProject.RunSettings.RunSpeed.ToString()
		Else
			' Display the Full Speed value.
			strResult = "11"
		End If

		blnResult = True

		On Error Resume Next

		If blnResult = False Then
			strResult = String.Empty
		End If

		' Detect any sort of problem.
		If Err.Number <> 0 Then

			' First check if the Logger is assigned (but not yet ready).
			If mobjDiagnostics IsNot Nothing Then

				' Look at the trace flag to see if we are collection debug info or not.
				If mobjDiagnostics.IsTraceOn Then

					' Add the error to the trace stack.
					mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), Err.Number, Err.Description)

				End If
			End If

		End If

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Returning -> (strResult='" & strResult & "')", 0, 0, False, genmTraceLineColor.Special_Tokens, True, False)
				mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), 0, genmTraceLineColor.Special_Tokens)
			End If
		End If

		' Return results.
		Return strResult

	End Function


	''' <summary>
	''' Resolves the support e-mail token. AlvitroBuild picks which constant is used. Under Resume
	''' Next a failed settings read or lookup leaves the result empty.
	''' </summary>
	Private Function GetSpecialTokenValue_SupportEmail() As String
		Dim strResult As String = String.Empty


		On Error Resume Next
		If mobjSessionSettings.AlvitroBuild = True Then
			strResult = (mobjCore.Constants.GetConst(MiraRex.CConstants.genm.Email_AlvitroSupport_Email)).ToString()
		Else
			strResult = (mobjCore.Constants.GetConst(MiraRex.CConstants.genm.Email_Fencing_Tools)).ToString()
		End If

		On Error Resume Next
		Return strResult
	End Function


	''' <summary>
	''' Same pattern as the e-mail token, for the support phone number.
	''' </summary>
	Private Function GetSpecialTokenValue_SupportPhone() As String
		Dim strResult As String = String.Empty

		On Error Resume Next
		If mobjSessionSettings.AlvitroBuild = True Then
			strResult = (mobjCore.Constants.GetConst(MiraRex.CConstants.genm.Phone_AlvitroSupport_No)).ToString()
		Else
			strResult = (mobjCore.Constants.GetConst(MiraRex.CConstants.genm.Phone_Fencing_Tools)).ToString()
		End If


		On Error Resume Next
		Return strResult
	End Function


	''' <summary>
	''' Same pattern as the e-mail token, for the support website.
	''' </summary>
	Private Function GetSpecialTokenValue_SupportWebsite() As String
		Dim strResult As String = String.Empty


		On Error Resume Next
		If mobjSessionSettings.AlvitroBuild = True Then
			strResult = (mobjCore.Constants.GetConst(MiraRex.CConstants.genm.Website_AlvitroSupport)).ToString()
		Else
			strResult = (mobjCore.Constants.GetConst(MiraRex.CConstants.genm.Website_Fencing_Tools)).ToString()
		End If

		On Error Resume Next
		Return strResult
	End Function


	''' <summary>
	''' This method will return the value for the requested Special Token.
	''' The value returned may be an empty string.
	''' </summary>
	''' <returns>String being the value for the passed token or an empty string when there is not mapped value.</returns>
	''' <remarks></remarks>
	Private Function GetSpecialTokenValue_YearWeek() As String
		' Set before anything else, so every failing step below is skipped and the method still
		' returns a string.
		On Error Resume Next

		Dim strResult As String = String.Empty
		Dim blnResult As Boolean = False
		Dim objCurrentCulture As CultureInfo = Nothing
		Dim objCalendar As Calendar = Nothing

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod(), 0, genmTraceLineColor.Engine_DateTime)
			End If
		End If

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "BEFORE creating CultureInfo object.", 0, 0, False, genmTraceLineColor.Engine_DateTime, True, False)
				mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "(System.Globalization.CultureInfo.CurrentCulture.Name='" & CultureInfo.CurrentCulture.Name & "')", 0, 0, False, genmTraceLineColor.Engine_DateTime, True, False)
			End If
		End If

		' Same culture step as in GetYearInfo. Only the culture's default calendar is used for the
		' week number.
		objCurrentCulture = CultureInfo.CreateSpecificCulture(CultureInfo.CurrentCulture.Name)

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "AFTER creating CultureInfo object.", 0, 0, False, genmTraceLineColor.Engine_DateTime, True, False)
			End If
		End If

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "BEFORE creating Calendar object.", 0, 0, False, genmTraceLineColor.Engine_DateTime, True, False)
			End If
		End If

		objCalendar = objCurrentCulture.Calendar

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "AFTER creating Calendar object.", 0, 0, False, genmTraceLineColor.Engine_DateTime, True, False)
			End If
		End If

		' CalendarWeekRule.FirstDay with Sunday makes week 1 the week that holds 1 January, and
		' each new week starts on a Sunday. If 1 January is a Saturday, 2 January is already week
		' 2, and the last days of a year can reach week 53 or 54. This is not the ISO 8601 week
		' number. If the culture or calendar step above failed, Resume Next carries on,
		' intYearWeekNo keeps 0 and the token becomes "0".
		Dim intYearWeekNo As Int32 = objCalendar.GetWeekOfYear(Now, CalendarWeekRule.FirstDay, DayOfWeek.Sunday)
		If mobjDiagnostics IsNot Nothing Then

			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "intYearWeekNo = " & intYearWeekNo.ToString(), 0, 0, False, genmTraceLineColor.Engine_DateTime, True, False)
			End If

		End If

		strResult = intYearWeekNo.ToString()

		' Flag that the week number has successfully been processed.
		blnResult = True

CleanUp:
		On Error Resume Next
		' Close and release the culture object.
		objCurrentCulture = Nothing
		' Close and release the calender object.
		objCalendar = Nothing

		If blnResult = False Then
			strResult = String.Empty
		End If

		' Detect any sort of problem.
		If Err.Number <> 0 Then

			' First check if the Logger is assigned (but not yet ready).
			If mobjDiagnostics IsNot Nothing Then

				' Look at the trace flag to see if we are collection debug info or not.
				If mobjDiagnostics.IsTraceOn Then

					' Add the error to the trace stack.
					mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Error " & Err.Number & ": '" & Err.Description)

				End If
			End If

		End If


		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Returning -> (strResult='" & strResult & "')", 0, 0, False, genmTraceLineColor.Engine_DateTime, True, False)
				mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), 0, genmTraceLineColor.Engine_DateTime)
			End If
		End If

		Return strResult

	End Function


	''' <summary>
	''' This is useful to lookup data elements that are generic. For example, looking up
	''' date information based on the system cadence. First, it will get the Gregorian date
	''' using Now or take in the given date. From that date, then we can derive all parts of that
	''' date which include days in the year, days in the month, day of the week, etc.
	''' 
	''' </summary>
	''' <param name="strResult">Value returned to the caller for providing the requested data element.</param>
	''' <param name="venmYearInfo">genmYear enum values that designate what data element to return.</param>
	''' <param name="strDate">Date value used to derive the data element. If not given,
	'''							then the current date and time will be used to look up the information.</param>
	''' <returns>True - Look up the date information was successful. False - Something went wrong.</returns>
	''' <remarks></remarks>
	Private Function GetYearInfo(ByRef strResult As String, _
								ByVal venmYearInfo As genmYear, _
								Optional ByVal strDate As String = "") As Boolean

		' For the given date, look up date/time information.

		Dim objNow As Date = Now

		Dim strCurrentDate As String = String.Empty
		Dim strCurrentDateOfMonth As String = String.Empty
		Dim intDayOfMonth As Int32 = 0
		Dim strCurrentYear As String = String.Empty
		' The upper bound is 4, so the array holds five entries, indexes 0 to 4.
		Dim arrCurrentWeeks(4) As Int32
		Dim intCurrentDayOfTheWeek As Int32 = 0
		Dim strCurrentFirstDateOfMonth As String = String.Empty
		Dim strCurrentLastDateOfMonth As String = String.Empty
		Dim strCurrentDaysInMonth As String = String.Empty

		Dim intIndex1 As Int32 = 0
		' Accumulates across all twelve months and is never reset inside the loop.
		Dim intWeekCount As Int32 = 0

		' Added Code Rev: 2.0.0.1 (52381)
		' Get a culture of the current UI system as a whole.
		Dim objCurrentCulture As CultureInfo = Nothing
		Dim objCalendar As Calendar = Nothing

		Dim eventColor As genmTraceLineColor = genmTraceLineColor.Tokens
		Dim lineInfo As Int32 = 0

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod(), lineInfo, eventColor)
			End If
		End If

		' Errors before this line, in the trace-enter call, propagate to the caller. From here on
		' they go to PROC_ERR.
		On Error GoTo PROC_ERR

		' Once, set up the culture and calendar objects.
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "BEFORE creating CultureInfo object.", lineInfo, 0, False, eventColor, True, False)
				mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "(System.Globalization.CultureInfo.CurrentCulture.Name='" & CultureInfo.CurrentCulture.Name & "')", lineInfo, 0, False, eventColor, True, False)
			End If
		End If

		' CreateSpecificCulture turns a neutral current culture into a specific one, so its
		' Calendar can be used for the date lookups.
		objCurrentCulture = CultureInfo.CreateSpecificCulture(CultureInfo.CurrentCulture.Name)

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "AFTER creating CultureInfo object.", lineInfo, 0, False, eventColor, True, False)
			End If
		End If

		' The calendar is the culture's default, not necessarily Gregorian. The lines that follow
		' set False and "" first, so every jump to PROC_EXIT before the final assignment returns
		' False with an empty strResult. An empty strDate is replaced by CStr(Now), formatted in
		' the current culture, which the CDate in each Case parses back the same way. A strDate
		' that IsDate rejects exits at once.
		objCalendar = objCurrentCulture.Calendar

		' Set up the return flag to false.
		GetYearInfo = False

		' Reset the return value.
		strResult = ""

		' Make sure there is a date given.
		If Len(strDate) = 0 Then

			' Error trap: The given TimeFormat value was empty.
			If mobjDiagnostics IsNot Nothing Then

				' Look at the trace flag to see if we are collection debug info or not.
				If mobjDiagnostics.IsTraceOn Then

					' Add a trace item.
					mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "The date field was not provieded.", 0, 0, False, genmTraceLineColor.Normal, True, False)

				End If
			End If

			' Assign the current date.
			strDate = CStr(objNow)

		ElseIf IsDate(strDate) = False Then

			' Error trap: The given strDate is NOT a valid value.
			If mobjDiagnostics IsNot Nothing Then

				' Look at the trace flag to see if we are collection debug info or not.
				If mobjDiagnostics.IsTraceOn Then

					' Add a trace item.
					mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "The provided value was not a date.", 0, 0, False, genmTraceLineColor.Normal, True, False)

				End If
			End If

			' Kick out of the calling method.
			GoTo PROC_EXIT
		End If

		' Look at the type of year information requested.
		Select Case venmYearInfo

			Case genmYear.DaysInTheYear

				' Get the days in the year based on the given date.
				Dim dteDate01 As Date = CDate(strDate)
				Dim intYearNumber As Int32 = objCalendar.GetYear(dteDate01)
				' The count comes from the culture's calendar. Under the Gregorian calendar a leap
				' year gives 366 and other years 365.
				strResult = CStr(objCalendar.GetDaysInYear(intYearNumber))

				' Look at the trace flag to see if we are collection debug info or not.
				If mobjDiagnostics IsNot Nothing Then

					If mobjDiagnostics.IsTraceOn = True Then

						' Add the trace line item.
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "The days of the year (" & intYearNumber & ") are -> [" & strResult & "].", 0, 0, False, genmTraceLineColor.Normal, True, False)

					End If

				End If

			Case genmYear.MonthsInTheYear

				' Get the months in the year based on the given date.
				Dim dteDate01 As Date = CDate(strDate)
				Dim intYearNumber As Int32 = objCalendar.GetYear(dteDate01)
				' A Gregorian year always gives 12. A calendar with leap months, such as the
				' Hebrew calendar, can give 13.
				strResult = CStr(objCalendar.GetMonthsInYear(intYearNumber))

				' Look at the trace flag to see if we are collection debug info or not.
				If mobjDiagnostics IsNot Nothing Then

					If mobjDiagnostics.IsTraceOn = True Then


						' Add the trace line item.
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "The monhts of the year (" & intYearNumber & ") are -> [" & strResult & "].", 0, 0, False, genmTraceLineColor.Normal, True, False)

					End If

				End If

			' This fixed value ignores strDate. WeekOfTheYear under the FirstDay/Sunday rule can
			' return 53 or 54, so the two need not agree.
			Case genmYear.WeeksInTheYear

				' Assuming a year has 52 weeks 
				strResult = "52"

			Case genmYear.FullWeeksInTheMonths

				' The number of full weeks in the months.

				' __________________________________________________________________________
				'
				' WHAT ABOUT WHEN A MONTH STARTS AND ENDS IN A WEEKEND, ONLY THE SUNDAY OF 
				' THAT FIRST WEEK IS PART OF THE PREVIOUS MONTH.  SUNDAY IS ALWAY A CONSIDERED
				' A WEEK PAID IN FULL.
				' __________________________________________________________________________

				Dim dteDate01 As Date = CDate(strDate)

				Dim strDateOfMonth As String = CStr(VB.Day(dteDate01))
				Dim strDateYear As String = CStr(Year(dteDate01))
				Dim strTempMonth As String
				Dim strTempDate As String
				Dim intCount As Int32 = 0
				' Walks months 1 to 12 of the year of strDate. If GetMonthInfo fails for any
				' month, the method exits through PROC_EXIT with False and an empty strResult,
				' dropping the weeks counted so far.
				For intCount = 1 To 12
					' Get the month number first.
					strTempMonth = CStr(intCount)
					' The 1st of each month stands for the whole month. It is written in the
					' current culture's format and calendar, the ones GetMonthInfo reads back.
					strTempDate = CStr(DateSerial(CInt(strDateYear), intCount, 1))

					' Get the whole of the given month.
					If GetMonthInfo(strTempDate, strCurrentDate, strCurrentDateOfMonth, intDayOfMonth, strCurrentYear, _
								   arrCurrentWeeks, intCurrentDayOfTheWeek, _
								   strCurrentFirstDateOfMonth, strCurrentLastDateOfMonth, strCurrentDaysInMonth) = False Then

						' Error trap: The given strDate is NOT a valid value.
						If mobjDiagnostics IsNot Nothing Then

							' Look at the trace flag to see if we are collection debug info or not.
							If mobjDiagnostics.IsTraceOn Then

								' Add a trace item.
								mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "The call to GetMonthInfo() FAILED." & vbCrLf & "strTempDate -> [" & strTempDate & "]" & vbCrLf & "strMonthDate -> [" & strCurrentDate & "]" & vbCrLf & "strMonthName -> [" & strCurrentDateOfMonth & "]" & vbCrLf & "intDayOfMonth -> [" & intDayOfMonth & "]" & vbCrLf & "strYear -> [" & strCurrentYear & "]" & vbCrLf & "aryFullWeeks length -> [" & arrCurrentWeeks.Length & "]" & vbCrLf & "intDayOfTheWeek -> [" & intCurrentDayOfTheWeek & "]" & vbCrLf & "strFirstDayOfMonth -> [" & strCurrentFirstDateOfMonth & "]" & vbCrLf & "strLastDayOfMonth -> [" & strCurrentLastDateOfMonth & "]" & vbCrLf & "strDaysInTheMonth -> [" & strCurrentDaysInMonth & "]", 0, 0, False, genmTraceLineColor.Normal, True, False)
							End If
						End If

						' Kick out of the calling method.
						GoTo PROC_EXIT
					End If

					' Look at the trace flag to see if we are collection debug info or not.
					If mobjDiagnostics IsNot Nothing Then

						If mobjDiagnostics.IsTraceOn = True Then

							' Add the trace line item.
							mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "The call to GetMonthInfo()  returned TRUE." & vbCrLf & "strstrTempDateDate -> [" & strTempDate & "]" & vbCrLf & "strMonthDate -> [" & strCurrentDate & "]" & vbCrLf & "strMonthName -> [" & strCurrentDateOfMonth & "]" & vbCrLf & "intDayOfMonth -> [" & intDayOfMonth & "]" & vbCrLf & "strYear -> [" & strCurrentYear & "]" & vbCrLf & "aryFullWeeks length -> [" & arrCurrentWeeks.Length & "]" & vbCrLf & "intDayOfTheWeek -> [" & intCurrentDayOfTheWeek & "]" & vbCrLf & "strFirstDayOfMonth -> [" & strCurrentFirstDateOfMonth & "]" & vbCrLf & "strLastDayOfMonth -> [" & strCurrentLastDateOfMonth & "]" & vbCrLf & "strDaysInTheMonth -> [" & strCurrentDaysInMonth & "]", 0, 0, False, genmTraceLineColor.Normal, True, False)

						End If
					End If

					' For the given month, now count the number of full weeks in that month.
					For intIndex1 = 1 To arrCurrentWeeks.Length - 1

						' Index 0 is skipped, so only slots 1 to 4 count, giving at most 4 weeks
						' per month and 48 for the year. The array is handed to GetMonthInfo for
						' each month without being cleared here.
						If arrCurrentWeeks(intIndex1) > 0 Then
							intWeekCount += 1
						End If
					Next

				Next

				' Move the total to the method variable.
				strResult = CStr(intWeekCount)

				' Look at the trace flag to see if we are collection debug info or not.
				If mobjDiagnostics IsNot Nothing Then

					If mobjDiagnostics.IsTraceOn = True Then

						' Add the trace line item.
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "The full weeks of the year (" & strDateYear & ") are -> [" & strResult & "].", 0, 0, False, genmTraceLineColor.Normal, True, False)

					End If

				End If


			Case genmYear.WeekOfTheYear

				' Get the current week of the year.  For example, is it week 52 or week 38.
				Dim dteDate01 As Date = CDate(strDate)

				Dim intYearNumber As Int32 = Year(dteDate01)
				' Same week rule as the YearWeek token, applied to strDate instead of Now.
				strResult = CStr(objCalendar.GetWeekOfYear(dteDate01, CalendarWeekRule.FirstDay, DayOfWeek.Sunday))

				' Look at the trace flag to see if we are collection debug info or not.
				If mobjDiagnostics IsNot Nothing Then

					If mobjDiagnostics.IsTraceOn = True Then

						' Add the trace line item.
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "The current week of the year (" & intYearNumber & ") is -> [" & strResult & "].", 0, 0, False, genmTraceLineColor.Normal, True, False)

					End If

				End If

			' Only this value returns False. A genmYear value with no Case here falls through to
			' GetYearInfo = True with strResult still "".
			Case genmYear.EmptyStringValue

				If mobjDiagnostics IsNot Nothing Then

					If mobjDiagnostics.IsTraceOn = True Then

						' Add the trace line item.
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Unknown genmYear.", 0, 0, False, genmTraceLineColor.Normal, True, False)
					End If

				End If

				GoTo PROC_EXIT

		End Select

		GetYearInfo = True

PROC_EXIT:
		On Error Resume Next

		' First check if the Logger is assigned (but not yet ready).
		If mobjDiagnostics IsNot Nothing Then

			' Look at the trace flag to see if we are collection debug info or not.
			If mobjDiagnostics.IsTraceOn = True Then

				mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), lineInfo, eventColor)

			End If
		End If

		' Kick out of the subroutine.
		Exit Function

PROC_ERR:
		Dim intErrNum As Integer = Err.Number
		Dim strErrSource As String = Err.Description


		' First check if the Logger is assigned (but not yet ready).
		If mobjDiagnostics IsNot Nothing Then

			' Look at the trace flag to see if we are collection debug info or not.
			If mobjDiagnostics.IsTraceOn = True Then

				' Add the trace line item.
				mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Error " & intErrNum & ": '" & strErrSource, 0, 0, False, genmTraceLineColor.Normal, True, False)

			End If
		End If

		' Resume PROC_EXIT clears the error and leaves the method, so it returns False with an
		' empty strResult.
		strResult = ""
		Resume PROC_EXIT

	End Function
	''' <summary>
	''' Writes "True" or "False" into strValue from the ADDED field of the current record. It
	''' returns False only when there is no database object or it has no fields.
	''' </summary>
	Private Function IsCurrentRecordMarked(ByRef strValue As String) As Boolean

		Dim _lineInfo As Int32 = 0
		' Assign a color to this log event.
		Dim _eventColor As genmTraceLineColor = genmTraceLineColor.Tokens

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod(), _lineInfo, _eventColor)
			End If
		End If

		' The PROC_ERR label is used for error handling.
		On Error GoTo PROC_ERR

		' Assume failure.
		IsCurrentRecordMarked = False

		' Reset
		strValue = ""

		' Check to see if a FORM has been loaded.
		If mobjEngine_Database Is Nothing Then

			' Error trap: There is NO FORM loaded.
			If mobjDiagnostics IsNot Nothing Then

				' Look at the trace flag to see if we are collection debug info or not.
				If mobjDiagnostics.IsTraceOn = True Then

					' Add the trace line item.
					mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "The mobjEngine_Database is NOTHING.", 0, 0, False, genmTraceLineColor.Normal, True, False)

				End If
			End If


			' Leaves with False and the empty strValue set above.
			GoTo do_exit
		Else
			' Check to see if the form is ready for the next record write.
			Dim lngFieldCount As Long = mobjEngine_Database.FieldCount()

			If lngFieldCount <= 0 Then

				' Error trap: There is No Database.
				If mobjDiagnostics IsNot Nothing Then

					' Look at the trace flag to see if we are collection debug info or not.
					If mobjDiagnostics.IsTraceOn = True Then

						' Add the trace line item.
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "There is No Database loaded.", 0, 0, False, genmTraceLineColor.Normal, True, False)

					End If
				End If

				' No fields is treated as no database and also leaves with False and an empty
				' strValue.
				GoTo do_exit
			End If

			' Get the current record position.
			Dim lngCurrentRecord As Long = mobjEngine_Database.CurRecPtr

			If mobjDiagnostics IsNot Nothing Then

				' Look at the trace flag to see if we are collection debug info or not.
				If mobjDiagnostics.IsTraceOn = True Then

					' Add the trace lin item.
					mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "The current record number is -> " & lngCurrentRecord & vbCrLf & "The number of Fields is -> " & lngFieldCount, 0, 0, False, genmTraceLineColor.Normal, True, False)

				End If
			End If

			Dim strFieldName As String

			' Loop throuth and save off each field value.
			Dim intIndex As Int32

			' Field indexes run from 0 to FieldCount - 1. With 3 fields the loop reads indexes 0,
			' 1 and 2.
			For intIndex = 0 To CInt(lngFieldCount - 1)

				' Get the field.
				strFieldName = mobjEngine_Database.FieldName(intIndex)

				If mobjDiagnostics IsNot Nothing Then

					' Look at the trace flag to see if we are collection debug info or not.
					If mobjDiagnostics.IsTraceOn = True Then

						' Add the trace lin item.
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Field name : " & strFieldName, 0, 0, False, genmTraceLineColor.Normal, True, False)

					End If
				End If


				' Only the first field whose name equals ADDED is read, because Exit For stops the
				' scan there.
				If strFieldName = "ADDED" Then

					' UCase makes the test case-insensitive, so "a" and "A" both mark the record.
					' Any other value, including an empty one, gives "False".
					If UCase(mobjEngine_Database.FieldVal(strFieldName).ToString()) = "A" Then

						strValue = "True"

						If mobjDiagnostics IsNot Nothing Then

							' Look at the trace flag to see if we are collection debug info or not.
							If mobjDiagnostics.IsTraceOn = True Then

								' Add the trace line item.
								mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Marked is -> [" & strValue & "].", 0, 0, False, genmTraceLineColor.Normal, True, False)

							End If
						End If
					Else
						strValue = "False"
						If mobjDiagnostics IsNot Nothing Then

							' Look at the trace flag to see if we are collection debug info or not.
							If mobjDiagnostics.IsTraceOn = True Then

								' Add the trace line item.
								mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Marked is -> [" & strValue & "].", 0, 0, False, genmTraceLineColor.Normal, True, False)

							End If
						End If
					End If

					Exit For
				End If


			Next

		End If

		' Update the function value.
		IsCurrentRecordMarked = True

do_exit:
		On Error Resume Next

		' First check if the Logger is assigned (but not yet ready).
		If mobjDiagnostics IsNot Nothing Then

			' Look at the trace flag to see if we are collection debug info or not.
			If mobjDiagnostics.IsTraceOn = True Then

				mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), _lineInfo, _eventColor)

			End If
		End If

		' Kick out of the subroutine.
		Exit Function

PROC_ERR:
		Dim intErrNum As Integer = Err.Number
		Dim strErrSource As String = Err.Description

		' First check if the Logger is assigned (but not yet ready).
		If mobjDiagnostics IsNot Nothing Then

			' Look at the trace flag to see if we are collection debug info or not.
			If mobjDiagnostics.IsTraceOn = True Then

				' Add the trace lin item..
				mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Error " & intErrNum & ": '" & strErrSource, 0, 0, False, genmTraceLineColor.Normal, True, False)

			End If
		End If

		' Resume Next goes back to the statement after the failure, so a failed
		' field read does not end the loop.
		Resume Next

	End Function
End Class
