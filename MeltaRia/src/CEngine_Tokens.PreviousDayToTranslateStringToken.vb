' Turns bracketed script tokens into literal text and computes neighbouring calendar days.
' TranslateStringToken picks a handler from the token's first two characters and stops early
' whenever mobjRunSettings.Error_Action reports an error. "[?LOOKUP(" tokens go to
' TranslateSpecialFunction, which splits out the function name and arguments, resolves each
' argument through TranslateEntireString, and evaluates the result with EvaluateSpecialFunction.
' PreviousDay and NextDay share one shape: choose a base date, shift it by a weekday-dependent
' offset, then format it as a name, a date or an abbreviation. All of them write trace lines to
' mobjDiagnostics only when it exists and tracing is on.
Option Strict Off
Option Explicit On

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
	''' Steps back from strDate, or from Now when strDate is empty, to the previous calendar day,
	''' weekday (Monday to Friday) or weekend day, and returns it through strResult. Returns False
	''' with an empty strResult when strDate is not a date or the kind is Unknown.
	''' </summary>
	Private Function PreviousDay(ByRef strResult As String, ByVal venmPreviousDay As GalvoTra.genmPreviousDay, Optional ByVal strDate As String = "") As Boolean
		'+++VERSION=1
		Dim lngWeekday As Integer
		Dim dtmDate As Date

		' The level and colour are passed to both AddTraceEnter and AddTraceExit, so the entry and
		' exit trace lines match.
		Const cintProcedureLevel As Integer = 0
		Const cenmProcedureColor As GalvoTra.genmTraceLineColor = GalvoTra.genmTraceLineColor.Gainsboro

		If (Not (mobjDiagnostics Is Nothing)) Then
			If (mobjDiagnostics.IsTraceOn) Then
				mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, cintProcedureLevel, cenmProcedureColor)
			End If
		End If

		' From here on, a runtime error is traced by ProcError and execution resumes at the
		' statement after the one that failed.
		On Error GoTo ProcError

		' Clearing the result first means every early exit below returns False with an empty
		' string.
		PreviousDay = False
		strResult = ""
		' Now carries a time of day; the DateValue calls below remove it before the date is
		' formatted.
		dtmDate = Now
		If Len(strDate) = 0 Then
			If (Not (mobjDiagnostics Is Nothing)) Then
				If (mobjDiagnostics.IsTraceOn) Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The date field was not provieded the current date is -> [" & dtmDate & "].")
				End If
			End If
		Else
			If IsDate(strDate) = False Then
				If (Not (mobjDiagnostics Is Nothing)) Then
					If (mobjDiagnostics.IsTraceOn) Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The provided value was not a date.")
					End If
				End If

				' A non-empty string that IsDate rejects leaves the function at False, without
				' falling back to today.
				GoTo ExitProc
			End If

			dtmDate = CDate(strDate)
		End If


		Select Case venmPreviousDay
			Case genmPreviousDay.PreviousWeekDayName, genmPreviousDay.PreviousWeekDayDate, genmPreviousDay.PreviousWeekDayAbbreviation
				' Weekday uses Sunday as day 1 by default, so vbSunday is 1 and vbSaturday is 7.
				lngWeekday = Weekday(dtmDate)
				Select Case lngWeekday
					' Sunday goes back 2 days and Monday goes back 3, both to the Friday before.
					' Any other day goes back 1; for example, Saturday gives Friday and Tuesday
					' gives Monday.
					Case vbSunday
						' Converting through CStr and DateValue keeps only the date part of the
						' shifted value.
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, -2, dtmDate)))
						lngWeekday = Weekday(dtmDate)
					Case vbMonday
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, -3, dtmDate)))
						lngWeekday = Weekday(dtmDate)
					Case Else
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, -1, dtmDate)))
						lngWeekday = Weekday(dtmDate)
				End Select
			Case genmPreviousDay.PreviousWeekendDayName, genmPreviousDay.PreviousWeekendDayDate, genmPreviousDay.PreviousWeekendDayAbbreviation
				lngWeekday = Weekday(dtmDate)
				' Each weekday moves back to the most recent Sunday, for example Wednesday minus
				' 3. Saturday also reaches the Sunday six days earlier, not the day before. The
				' Else branch covers Sunday (to Saturday) and Monday (to Sunday).
				Select Case lngWeekday
					Case vbSaturday
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, -6, dtmDate)))
						lngWeekday = Weekday(dtmDate)
					Case vbFriday
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, -5, dtmDate)))
						lngWeekday = Weekday(dtmDate)
					Case vbThursday
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, -4, dtmDate)))
						lngWeekday = Weekday(dtmDate)
					Case vbWednesday
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, -3, dtmDate)))
						lngWeekday = Weekday(dtmDate)
					Case vbTuesday
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, -2, dtmDate)))
						lngWeekday = Weekday(dtmDate)
					Case Else
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, -1, dtmDate)))
						lngWeekday = Weekday(dtmDate)
				End Select

			' The plain previous day ignores weekdays and always steps back exactly one day.
			Case genmPreviousDay.PreviousDayName, genmPreviousDay.PreviousDayDate, genmPreviousDay.PreviousDayAbbreviation
				dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, -1, dtmDate)))
				lngWeekday = Weekday(dtmDate)
		End Select

		' The second Select only formats the shifted date, so shifting and output format can be
		' combined in any of the nine ways.
		Select Case venmPreviousDay
			Case genmPreviousDay.PreviousWeekDayName, genmPreviousDay.PreviousWeekendDayName, genmPreviousDay.PreviousDayName
				' With False, WeekdayName returns the full name in the current culture, for
				' example "Friday".
				strResult = WeekdayName(lngWeekday, False)
				If (Not (mobjDiagnostics Is Nothing)) Then
					If (mobjDiagnostics.IsTraceOn) Then
						If venmPreviousDay = genmPreviousDay.PreviousWeekDayName Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The previous Weekday name is -> [" & strResult & "].")
						Else
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The previous Weekend day name is -> [" & strResult & "].")
						End If
					End If
				End If
			Case genmPreviousDay.PreviousWeekDayDate, genmPreviousDay.PreviousWeekendDayDate, genmPreviousDay.PreviousDayDate
				' With Option Strict Off the Date is converted implicitly to a string in the
				' current culture's date format.
				strResult = dtmDate
				If (Not (mobjDiagnostics Is Nothing)) Then
					If (mobjDiagnostics.IsTraceOn) Then
						If venmPreviousDay = genmPreviousDay.PreviousWeekDayDate Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The previous Weekday date is -> [" & strResult & "].")
						Else
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The previous Weekend day date is -> [" & strResult & "].")
						End If
					End If
				End If
			Case genmPreviousDay.PreviousWeekDayAbbreviation, genmPreviousDay.PreviousWeekendDayAbbreviation, genmPreviousDay.PreviousDayAbbreviation
				' True gives the abbreviated name, for example "Fri".
				strResult = WeekdayName(lngWeekday, True)
				If (Not (mobjDiagnostics Is Nothing)) Then
					If (mobjDiagnostics.IsTraceOn) Then
						If venmPreviousDay = genmPreviousDay.PreviousWeekDayAbbreviation Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The previous Weekday name is -> [" & strResult & "].")
						Else
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The previous Weekend day name is -> [" & strResult & "].")
						End If
					End If
				End If
			Case genmPreviousDay.Unknown
				If (Not (mobjDiagnostics Is Nothing)) Then
					If (mobjDiagnostics.IsTraceOn) Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Unexpected previous day value. (weekday Name, Weekday date, Weekday abbreviation, weekend day name, weekend Day date or weekend day abbreviation)")
					End If
				End If

				' Unknown skips the line that sets True, so the caller gets False and an empty
				' strResult.
				GoTo ExitProc
		End Select

		PreviousDay = True

ExitProc:
		' Errors are ignored while writing the exit trace so that cleanup always reaches Exit
		' Function.
		On Error Resume Next
		If (Not (mobjDiagnostics Is Nothing)) Then
			If (mobjDiagnostics.IsTraceOn) Then
				mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, cintProcedureLevel, cenmProcedureColor)
			End If
		End If
		Exit Function
ProcError:
		Dim lngError As Integer
		Dim strError As String

		lngError = Err.Number
		strError = Err.Description

		If (Not (mobjDiagnostics Is Nothing)) Then
			If (mobjDiagnostics.IsTraceOn) Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngError & ": '" & strError)
			End If
		End If

		' Continues with the statement after the one that raised the error.
		Resume Next

	End Function

	''' <summary>
	''' Mirror of PreviousDay that moves forward to the next calendar day, weekday or weekend day
	''' from strDate or from Now. It uses the same False/empty-string result for a bad date or an
	''' Unknown kind.
	''' </summary>
	Private Function NextDay(ByRef strResult As String, ByVal venmNextDay As GalvoTra.genmNextDay, Optional ByVal strDate As String = "") As Boolean
		'+++VERSION=1
		Dim lngWeekday As Integer
		Dim dtmDate As Date

		Const cintProcedureLevel As Integer = 0
		Const cenmProcedureColor As GalvoTra.genmTraceLineColor = GalvoTra.genmTraceLineColor.Gainsboro

		If (Not (mobjDiagnostics Is Nothing)) Then
			If (mobjDiagnostics.IsTraceOn) Then
				mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, cintProcedureLevel, cenmProcedureColor)
			End If
		End If

		On Error GoTo ProcError

		NextDay = False
		strResult = ""
		dtmDate = Now
		If Len(strDate) = 0 Then
			If (Not (mobjDiagnostics Is Nothing)) Then
				If (mobjDiagnostics.IsTraceOn) Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The date field was not provieded the current date is -> [" & dtmDate & "].")
				End If
			End If

		Else
			If IsDate(strDate) = False Then
				If (Not (mobjDiagnostics Is Nothing)) Then
					If (mobjDiagnostics.IsTraceOn) Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The provided value was not a date.")
					End If
				End If

				GoTo ExitProc
			End If
			dtmDate = CDate(strDate)
		End If

		Select Case venmNextDay
			Case genmNextDay.NextWeekDayName, genmNextDay.NextWeekDayDate, genmNextDay.NextWeekDayAbbreviation
				lngWeekday = Weekday(dtmDate)
				' Friday adds 3 and Saturday adds 2, both landing on Monday. Every other day adds
				' 1; for example, Sunday gives Monday and Thursday gives Friday.
				Select Case lngWeekday
					Case vbFriday
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, 3, dtmDate)))
						lngWeekday = Weekday(dtmDate)
					Case vbSaturday
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, 2, dtmDate)))
						lngWeekday = Weekday(dtmDate)
					Case Else
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, 1, dtmDate)))
						lngWeekday = Weekday(dtmDate)
				End Select
			Case genmNextDay.NextWeekendDayName, genmNextDay.NextWeekendDayDate, genmNextDay.NextWeekendDayAbbreviation
				lngWeekday = Weekday(dtmDate)
				' Sunday through Thursday move forward to the coming Saturday, for example Tuesday
				' plus 4. Friday and Saturday fall to Else and add 1, giving Saturday and Sunday.
				Select Case lngWeekday
					Case vbSunday
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, 6, dtmDate)))
						lngWeekday = Weekday(dtmDate)
					Case vbMonday
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, 5, dtmDate)))
						lngWeekday = Weekday(dtmDate)
					Case vbTuesday
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, 4, dtmDate)))
						lngWeekday = Weekday(dtmDate)
					Case vbWednesday
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, 3, dtmDate)))
						lngWeekday = Weekday(dtmDate)
					Case vbThursday
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, 2, dtmDate)))
						lngWeekday = Weekday(dtmDate)
					Case Else
						dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, 1, dtmDate)))
						lngWeekday = Weekday(dtmDate)
				End Select
			Case genmNextDay.NextDayName, genmNextDay.NextDayDate, genmNextDay.NextDayAbbreviation
				' The plain next day always adds exactly one day, whatever the weekday.
				dtmDate = DateValue(CStr(DateAdd(DateInterval.Day, 1, dtmDate)))
				lngWeekday = Weekday(dtmDate)
		End Select

		Select Case venmNextDay
			Case genmNextDay.NextWeekDayName, genmNextDay.NextWeekendDayName, genmNextDay.NextDayName
				strResult = WeekdayName(lngWeekday, False)
				If (Not (mobjDiagnostics Is Nothing)) Then
					If (mobjDiagnostics.IsTraceOn) Then
						If venmNextDay = genmNextDay.NextWeekDayName Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The next Weekday name is -> [" & strResult & "].")
						Else
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The next Weekend day name is -> [" & strResult & "].")
						End If
					End If
				End If
			Case genmNextDay.NextWeekDayDate, genmNextDay.NextWeekendDayDate, genmNextDay.NextDayDate
				' Implicit conversion formats the date-only value in the current culture.
				strResult = dtmDate
				If (Not (mobjDiagnostics Is Nothing)) Then
					If (mobjDiagnostics.IsTraceOn) Then
						If venmNextDay = genmNextDay.NextWeekDayDate Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The next Weekday date is -> [" & strResult & "].")
						Else
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The next Weekend day date is -> [" & strResult & "].")
						End If
					End If
				End If

			Case genmNextDay.NextWeekDayAbbreviation, genmNextDay.NextWeekendDayAbbreviation, genmNextDay.NextDayAbbreviation
				strResult = WeekdayName(lngWeekday, True)
				If (Not (mobjDiagnostics Is Nothing)) Then
					If (mobjDiagnostics.IsTraceOn) Then
						If venmNextDay = genmNextDay.NextWeekDayAbbreviation Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The next Weekday name is -> [" & strResult & "].")
						Else
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The next Weekend day name is -> [" & strResult & "].")
						End If
					End If
				End If
			Case genmNextDay.Unknown
				If (Not (mobjDiagnostics Is Nothing)) Then
					If (mobjDiagnostics.IsTraceOn) Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Unexpected next day value. (weekday Name, Weekday date, Weekday abbreviation, weekend day name, weekend Day date or weekend day abbreviation)")
					End If
				End If

				' Leaves NextDay at False with an empty strResult.
				GoTo ExitProc
		End Select

		NextDay = True

ExitProc:
		On Error Resume Next
		If (Not (mobjDiagnostics Is Nothing)) Then
			If (mobjDiagnostics.IsTraceOn) Then
				mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, cintProcedureLevel, cenmProcedureColor)
			End If
		End If
		Exit Function
ProcError:
		Dim lngError As Integer
		Dim strError As String

		lngError = Err.Number
		strError = Err.Description

		If (Not (mobjDiagnostics Is Nothing)) Then
			If (mobjDiagnostics.IsTraceOn) Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngError & ": '" & strError)
			End If
		End If

		Resume Next

	End Function

	''' <summary>
	''' Resolves a call such as "LOOKUP(a, b)" by finding its definition by name, translating each
	''' argument, and evaluating it. It returns the input unchanged when the name is unknown or
	''' evaluation fails. It returns an empty string when no parentheses are found or an argument
	''' translation raises an error.
	''' </summary>
	Private Function TranslateSpecialFunction(ByVal strFunction As String) As String
		'+++VERSION
		Dim objFunctionDef As JalriRel.CFunctionDef
		Dim lngPos1 As Integer
		Dim lngPos2 As Integer
		Dim strName As String
		Dim strRemaining As String
		Dim strParams As String
		Dim strParamArray() As String
		Dim strResult As String

		On Error GoTo ProcError


		objFunctionDef = Nothing
		lngPos1 = 0
		lngPos2 = 0
		strName = ""
		strRemaining = ""
		strParams = ""
		strResult = ""
		TranslateSpecialFunction = ""

		strRemaining = Trim(strFunction)

		' The first "(" ends the name and the last ")" ends the arguments, so nested parentheses
		' stay inside the argument text.
		lngPos1 = InStr(strRemaining, "(")

		lngPos2 = InStrRev(strRemaining, ")")

		' Without both parentheses nothing is assigned, and the function returns the empty string
		' set above.
		If (lngPos1 = 0) Or (lngPos2 = 0) Then

			'problem somewhere with the special function

		Else

			strName = Trim(Left(strRemaining, lngPos1 - 1))


			' For "Lookup(a, b)", lngPos1 is 7 and lngPos2 is 12, so Mid starts at 8 for 12 - 7 -
			' 1 = 4 characters and gives "a, b".
			strParams = Trim(Mid(strRemaining, lngPos1 + 1, lngPos2 - lngPos1 - 1))

			objFunctionDef = mobjFunctionDefs.GetFunctionDefByName(strName)

			If (Not objFunctionDef Is Nothing) Then

				Dim lngParamIndex As Integer
				Dim lngParamCount As Integer
				' The definition's parameter count, not the number of commas in the text, sets how
				' many entries ParseParameters returns and how many are translated.
				lngParamCount = objFunctionDef.ParamCount

				'Assign param string array, seting it to the proper size
				strParamArray = ParseParameters(strParams, lngParamCount)

				If lngParamCount > 0 Then

					For lngParamIndex = 1 To lngParamCount
						Dim objParamOffset As New JalriRel.CString

						' The array is zero-based while the loop counts from 1, hence the index
						' minus one.
						strParams = strParamArray(lngParamIndex - 1)

						'Translate each parameter
						strParamArray(lngParamIndex - 1) = TranslateEntireString(strParams, False)

						' An error in one argument stops the loop and skips evaluation, so the
						' function returns the empty string set at the start.
						If mobjRunSettings.Error_Action.ErrorOccurred Then
							GoTo CleanUp
						End If
					Next
				End If

				If EvaluateSpecialFunction(objFunctionDef, strParamArray, strResult) Then
					TranslateSpecialFunction = strResult
				Else
					' Returning the original text leaves an unevaluated call in place instead of
					' dropping it.
					TranslateSpecialFunction = strFunction
				End If
			Else
				TranslateSpecialFunction = strFunction
			End If

		End If

CleanUp:
		On Error Resume Next
		' Both the normal path and the error path reach CleanUp, where the definition reference is
		' released.
		objFunctionDef = Nothing

		Exit Function
ProcError:
		Resume Next

	End Function

	''' <summary>
	''' Returns vbNullString for a token that does not end in "]" or whose prefix matches no case
	''' below, and also when a handler reports an error.
	''' </summary>
	Private Function TranslateStringToken(ByVal strToken As String, Optional ByVal blnReplaceDoubleQuotes As Boolean = False) As String
		'Purpose:   Translate the provided token into it's appropriate string value.
		'Inputs:    strToken - The token to be resolved into its string (literal) value.

		Dim strValue As String

		Dim strTemp As String

		strValue = ""

		On Error GoTo ProcError

		TranslateStringToken = vbNullString
		strToken = Trim(strToken) 'get rid of the potential space the end user added
		If Not Right(strToken, 1) = "]" Then 'ensure the end user entered the token correctly
			GoTo ExitProc
		End If
		' The first two characters choose the handler; tokens are expected to start with "[" and
		' end with "]".
		Select Case Left(strToken, 2)
			Case "[!" 'handle fields ([!FieldName])
				strTemp = GetFieldTokenValue(strToken)
				If mobjRunSettings.Error_Action.ErrorOccurred Then GoTo ExitProc
				' Field, variable, special, lookup and formula values are passed through
				' ConvertLiteralStringToFormulaStringParam only when the caller asks. User-defined
				' and "[@" tokens never are.
				If blnReplaceDoubleQuotes Then strTemp = ConvertLiteralStringToFormulaStringParam(strTemp, True, False)
				TranslateStringToken = strTemp
			Case "[%" 'handle variables ([%VariableName%])
				strTemp = GetVariableTokenValue(strToken)
				If mobjRunSettings.Error_Action.ErrorOccurred Then GoTo ExitProc
				If blnReplaceDoubleQuotes Then strTemp = ConvertLiteralStringToFormulaStringParam(strTemp, True, False)
				TranslateStringToken = strTemp
			Case "[*" 'handle special tokens. [*CurrentDate]
				' Strips "[*" and the closing "]": "[*CurrentDate]" has length 14, so Mid(3, 11)
				' gives "CurrentDate".
				If Left(strToken, 2) = "[*" Then strToken = Mid(strToken, 3, Len(strToken) - 3)
				' This branch does not check Error_Action after the lookup, unlike the field and
				' variable branches.
				strTemp = GetSpecialTokenValue(strToken)

				If blnReplaceDoubleQuotes Then strTemp = ConvertLiteralStringToFormulaStringParam(strTemp, True, False)
				TranslateStringToken = strTemp
			Case "[#" 'handle user defined tokens. ([#UserToken])
				' A user-defined token is returned as its inner text, with no lookup and no quote
				' conversion.
				TranslateStringToken = Mid(strToken, 3, Len(strToken) - 3)
			Case "[@"
				' The whole token, brackets included, is handed to GetTokenValue.
				TranslateStringToken = GetTokenValue(strToken)
			Case "[?"
				' UCase makes the LOOKUP prefix case-insensitive; InStr = 1 requires it at the
				' very start of the token.
				If InStr(UCase(strToken), "[?LOOKUP(") = 1 Then
					' The brackets are removed, so TranslateSpecialFunction receives text such as
					' "LOOKUP(...)".
					strTemp = Mid(strToken, 3, Len(strToken) - 3)
					strValue = TranslateSpecialFunction(strTemp)
					If mobjRunSettings.Error_Action.ErrorOccurred Then GoTo ExitProc
					If blnReplaceDoubleQuotes Then strValue = ConvertLiteralStringToFormulaStringParam(strValue, True, False)
					TranslateStringToken = strValue
				Else
					' Any other "[?" token is a formula: it yields its evaluated value. One that
					' does not evaluate is reported as an unrecognized token.
					If Not EvaluateFormula(strToken, strValue) AndAlso Not mobjRunSettings.Error_Action.ErrorOccurred Then
						mobjRunSettings.Error_Action.SetError(genmActionErrorType.genmActionErrorTypeUNRECOGNIZED_TOKEN, System.Reflection.MethodBase.GetCurrentMethod, strToken)
					End If
					If mobjRunSettings.Error_Action.ErrorOccurred Then GoTo ExitProc
					If blnReplaceDoubleQuotes Then strValue = ConvertLiteralStringToFormulaStringParam(strValue, True, False)
					TranslateStringToken = strValue
				End If
		End Select

ExitProc:
		On Error Resume Next
		Exit Function
ProcError:
		' Re-raises the error with this method as its source, so the caller's handler sees it.
		Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod.ToString, Err.Description)
		GoTo ExitProc
	End Function

End Class
