Option Compare Binary
Option Explicit On
Option Strict On

Imports MiraRex.MiraRex
Imports EvlaRo
Imports JalriRel
Imports FTCollection
Imports GalvoTra
Imports MeltaRia.CTokenEnum

Imports System.Reflection
Imports FTScriptProject

Partial Public Class CEngine_Tokens

#Region " Classwide Declarations "

	' Diagnostic object reference.

#End Region

	''' <summary>
	''' Translates every bracketed token in the text and returns the result. On a translation error
	''' or an unexpected error it returns "" and leaves the error on mobjRunSettings.Error_Action.
	''' </summary>
	Public Function TranslateEntireString(ByVal strStringToTranslate As String, Optional ByVal blnReplaceDoubleQuotes As Boolean = False) As String

		'--- Declare variables.
		Dim blnInQuotedString As Boolean
		Dim strStartTokenText As String
		Dim intFirstTokenCharIndex As Integer
		Dim intLastTokenCharIndex As Integer
		Dim strTokenValue As String = String.Empty
		Dim strBeginningString As String
		Dim intErrorNumber As Integer
		Dim strErrorDescription As String
		Dim lngCounter As Integer

		On Error GoTo TranslateEntireString_Error

		TranslateEntireString = ""
		' Cleared first so the ErrorOccurred check after each TranslateStringToken call reports
		' only errors from this call.
		mobjRunSettings.Error_Action.ClearError()

		' Check for a NULL or BLANK string.
		If Trim(strStringToTranslate) = "" Then

			' Just return the string as BLANK.
			TranslateEntireString = strStringToTranslate
			' Input that is empty or only whitespace is returned as given, not trimmed.
			Exit Function

		End If

		'--- Look for any String Tokens "[" in the given string to translate.
		' A formula token "[?...]" is evaluated whole first, so the tokens inside it are
		' translated as its parameters (EvaluateFormula), not as plain text.
		intFirstTokenCharIndex = InStr(strStringToTranslate, "[" & "?", vbTextCompare)
		Do While intFirstTokenCharIndex > 0
			intLastTokenCharIndex = 0
			lngCounter = 0
			For intCharIndex As Integer = intFirstTokenCharIndex To Len(strStringToTranslate)
				Select Case Mid(strStringToTranslate, intCharIndex, 1)
					Case "[" : lngCounter += 1
					Case "]" : lngCounter -= 1
				End Select
				If lngCounter = 0 Then
					intLastTokenCharIndex = intCharIndex
					Exit For
				End If
			Next
			If intLastTokenCharIndex = 0 Then Exit Do
			strStartTokenText = TranslateStringToken(Mid(strStringToTranslate, intFirstTokenCharIndex, intLastTokenCharIndex - intFirstTokenCharIndex + 1), blnReplaceDoubleQuotes)
			If mobjRunSettings.Error_Action.ErrorOccurred Then GoTo TranslateEntireString_Exit
			strStringToTranslate = Left(strStringToTranslate, intFirstTokenCharIndex - 1) & strStartTokenText & Mid(strStringToTranslate, intLastTokenCharIndex + 1)
			intFirstTokenCharIndex = InStr(intFirstTokenCharIndex + Len(strStartTokenText), strStringToTranslate, "[" & "?", vbTextCompare)
		Loop

		' Keep processing the String Tokens until there are no more to process.
		Do While True

			' Initialize the integer variables used for examining the text looking for
			' String Tokens.
			' String Tokens are defined as:
			'   All text inside of square brackets "[" "]".
			'   Text that precedes a Quoted String and that is outside of other String Tokens.
			'   All text inside of double quotation marks """.
			' Explicitly declare the intFirstTokenCharIndex integer variable to capture and store the index
			' that represents the starting pointer of a String Token.
			' Explicitly declare the intLastTokenCharIndex integer variable to capture and store the index
			' that represents the ending pointer of a String Token.
			lngCounter = 1
			' Reset on every pass because each pass rescans the string after the previous splice.
			intFirstTokenCharIndex = 0
			intLastTokenCharIndex = 0

			' Loop through all the characters in the sTranslateThis string variable, character by character, until the
			' first String Token is evaluated and the intFirstTokenCharIndex and intLastTokenCharIndex indexes are
			' populated with TRUE values.
			For lngCounter = 1 To Len(strStringToTranslate)

				' Examine the character in the string at the lngCounter position and perform the following actions:
				Select Case CStr(Mid(strStringToTranslate, lngCounter, 1))

					' The character is an escape bracket "to mark the beginning of a string argument.
					Case CStr("[")

						' Check to see if this is the start of an escape bracket.
						Select Case Mid(strStringToTranslate, lngCounter, 2)
							' Each new opener replaces the previous one, so the innermost token is
							' translated first. In "[!a[!b]]" the start moves from 1 to 4, the
							' close is at 7, and "[!b]" goes first. Unlike TranslateNextTokenOnly,
							' "[@" is not an opener here.
							Case "[" & "!", "[" & "%", "[" & "*", "[" & "?", "[" & "#"

								' Check to see if the Start token signifies the start of any String token.
								intFirstTokenCharIndex = lngCounter

								' We are not processing String Tokens found within the start of a Quoted String.
								blnInQuotedString = False
						End Select

						' The character is an end after the first escape bracket "[".
					Case "]"

						' Check for the first end bracket "]".
						If intFirstTokenCharIndex <> 0 Then

							' Check for TWO consecutive brackets cin a row. This is a syntax error, thus,
							' reset the intFirstTokenCharIndex to 0 and restart the process all over again.
							If lngCounter <= (intFirstTokenCharIndex + 2) Then
								' A "]" at most two characters after the opener, as in "[!]",
								' leaves no token body. The opener is dropped and the scan goes
								' on, so a later opener can still start a token.
								intFirstTokenCharIndex = 0
							Else
								' Check for string token characters enclosed in brackets.
								If lngCounter > intFirstTokenCharIndex Then

									' Check for strings enclosed in quotes within brackets.
									If Not blnInQuotedString Then
										' We found the last bracket of a string token.
										intLastTokenCharIndex = lngCounter
										' A "]" is ignored while an odd number of double quotes
										' have been seen since the opener, so brackets inside
										' quoted text do not close the token.
										Exit For
									End If
								End If
							End If
						End If

						' The character is an quotation mark.
					Case Chr(34)

						' Determine if we are inside of quotation marks.
						blnInQuotedString = Not blnInQuotedString
				End Select
			Next


			' The token is spliced in place. For "ab[!x]cd" the start is 3 and the close is 6,
			' giving "ab" & value & "cd". The outer loop then rescans from the start, so a value
			' that itself holds a token is translated again. The loop stops when no token is found
			' or the value equals the raw token, which would otherwise loop forever.
			If intFirstTokenCharIndex > 0 And intLastTokenCharIndex > 0 And intLastTokenCharIndex > intFirstTokenCharIndex Then

				' Retrieve the next token from the string starting with the end bracket and ending with the start bracket.
				strStartTokenText = Mid(strStringToTranslate, intFirstTokenCharIndex, (intLastTokenCharIndex - intFirstTokenCharIndex) + 1)

				' Update the StartTokenText variable with the translated token text.
				strStartTokenText = TranslateStringToken(strStartTokenText, blnReplaceDoubleQuotes)

				' If a translation error occurred then get out of this function and EXIT.
				If mobjRunSettings.Error_Action.ErrorOccurred Then
					' The error object will be populated by the TranslateStringToken() function.
					GoTo TranslateEntireString_Exit

				End If

				'--- Replace the original substring token in the original string with the translated substring token.

				' Temporarily store the oriognal string
				strBeginningString = strStringToTranslate

				' Replace the token value in the original value.
				strStringToTranslate = CStr(Left(strStringToTranslate, intFirstTokenCharIndex - 1) & strStartTokenText & Right(strStringToTranslate, Len(strStringToTranslate) - intLastTokenCharIndex))

				' Any more substring tokens to translate?
				If strBeginningString = strStringToTranslate Then
					'No more substring tokens to translate.
					Exit Do
				End If

			Else
				' No more substring tokens to translate.
				Exit Do
			End If

		Loop

		'--- Provide the final expression value.
		'    The substring token text has been translated into values.
		TranslateEntireString = strStringToTranslate

' Reached by the normal path, by a translation error and by the error handler. Only the normal
' path assigns the translated text, so the other two return the "" set at the top.
TranslateEntireString_Exit:
		On Error Resume Next
		Exit Function

TranslateEntireString_Error:

		' Err is copied before any other call, because later calls can reset it.
		intErrorNumber = Err.Number
		strErrorDescription = Err.Description

		' .. Add trace message about error
		If Not (mobjDiagnostics Is Nothing) Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & CStr(intErrorNumber) & ": '" & strErrorDescription, 0, 0)
			End If
		End If

		' Set the unexpected error.
		If Not (mobjRunSettings Is Nothing) Then
			' Callers see this error through Error_Action.ErrorOccurred, not as an exception.
			mobjRunSettings.Error_Action.SetUnexpectedError(intErrorNumber, strErrorDescription, MethodBase.GetCurrentMethod())
		End If

		GoTo TranslateEntireString_Exit

	End Function

	''' <summary>
	''' Inlining is blocked so MethodBase.GetCurrentMethod in the error handler names this method,
	''' not its caller.
	''' </summary>
	<System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
	Public Function TranslateNextTokenOnly(ByVal strStringToTranslate As String, ByRef strRawToken As String, ByRef strTokenValue As String, ByRef intTokenStartIndex As Integer, ByRef intTokenLength As Integer) As Boolean

		'--- Declare variables.
		Dim blnInQuotedString As Boolean
		Dim blnTokenTranslated As Boolean
		Dim lngCounter As Integer
		Dim intLastTokenCharIndex As Integer
		Dim strBeginningString As String

		' Initiate the variable.
		blnTokenTranslated = False
		lngCounter = 0
		strBeginningString = String.Empty

		' Initialize variables.
		intLastTokenCharIndex = 0

		On Error GoTo Err_TranslateNextTokenOnly

		' Check for NULL or BLANK string.
		If Trim(strStringToTranslate) = "" Then

			' Just return the string as BLANK.
			' Return that no token was translated.
			GoTo Exit_TranslateNextTokenOnly

		End If

		' Initialize the integer variables used for examining the text looking for String Tokens.
		' String Tokens are defined as:
		' All text inside of square brackets "[" "]".
		' Text that precedes a Quoted String and that is outside of other String Tokens.
		' All text inside of double quotation marks """.
		lngCounter = 1

		intTokenStartIndex = 0

		'step01 Loop through all the characters in the sTranslateThis string variable, character by character, until the
		' first String Token is evaluated and the intTokenStartIndex and intLastTokenCharIndex indexes are
		' populated with TRUE values.
		intLastTokenCharIndex = 0
		intTokenLength = 0
		For lngCounter = 1 To Len(strStringToTranslate)

			' Examine the character in the string at the lngCounter position and perform the following actions:
			Select Case CStr(Mid(strStringToTranslate, lngCounter, 1))

				' The character is an escape bracket "to mark the beginning of a string argument.
				Case CStr("[")

					' Check to see if this is the start of an escape bracket.
					Select Case Mid(strStringToTranslate, lngCounter, 2)
						' Accepts "[@" as an opener in addition to the five openers used by
						' TranslateEntireString.
						Case "[" & "!", "[" & "%", "[" & "*", "[" & "?", "[" & "#", "[" & "@"

							' Check to see if the Start token signifies the start of any String token.
							intTokenStartIndex = lngCounter

							' We are not processing String Tokens found within the start of a Quoted String.
							blnInQuotedString = False
					End Select

					' The character is an end after the first escape bracket "[".
				Case "]"

					' Check for the first end bracket "]".
					If intTokenStartIndex <> 0 Then

						' Check for TWO consecutive brackets cin a row. This is a syntax error, thus,
						' reset the intTokenStartIndex to 0 and restart the process all over again.
						If lngCounter <= (intTokenStartIndex + 2) Then
							intTokenStartIndex = 0
						Else
							' Check for string token characters enclosed in brackets.
							If lngCounter > intTokenStartIndex Then

								' Check for strings enclosed in quotes within brackets.
								If Not blnInQuotedString Then
									' We found the last bracket of a string token.
									intLastTokenCharIndex = lngCounter
									' The length counts both brackets. A start of 3 and a close of
									' 6 give 4.
									intTokenLength = intLastTokenCharIndex - intTokenStartIndex + 1
									Exit For
								End If
							End If
						End If
					End If

					' The character is an quotation mark.
				Case Chr(34)

					' Determine if we are inside of quotation marks.
					blnInQuotedString = Not blnInQuotedString
			End Select
		Next


		'step02
		If intTokenStartIndex > 0 And intLastTokenCharIndex > 0 And intLastTokenCharIndex > intTokenStartIndex Then

			' Retrieve the next token from the string starting with the end bracket and ending with the start bracket.
			strRawToken = Mid(strStringToTranslate, intTokenStartIndex, (intLastTokenCharIndex - intTokenStartIndex) + 1)

			' Update the StartTokenText variable with the translated token text.
			strTokenValue = TranslateStringToken(strRawToken, False)

			'step03 Replace the original substring token in the original string with the translated substring token.

			' Temporarily store the oriognal string
			strBeginningString = strStringToTranslate

			' Replace the token value in the original value.
			strStringToTranslate = CStr(Left(strStringToTranslate, intTokenStartIndex - 1) & strTokenValue & Right(strStringToTranslate, Len(strStringToTranslate) - intLastTokenCharIndex))

			'step04 Any more substring tokens to translate?
			If strBeginningString = strStringToTranslate Then
				'No more substring tokens to translate.
				GoTo Exit_TranslateNextTokenOnly

			End If

			' Return that a token has been translated.
			blnTokenTranslated = True

		End If

' Every False result, including blank input and a value equal to its raw token, clears all the
' ByRef outputs.
Exit_TranslateNextTokenOnly:
		' Address the EXIT procedure of the function.
		On Error Resume Next

		'--- Cleanup object references and exit from the function.

		' If the token was not translated successfully then remove the token parameter default values.
		If Not blnTokenTranslated Then
			' Reset the variables.
			strTokenValue = ""
			strRawToken = ""
			intTokenStartIndex = 0
			intLastTokenCharIndex = 0
			intTokenLength = 0
		End If

		' Return the token translation results.
		TranslateNextTokenOnly = blnTokenTranslated
		Exit Function

' Errors are raised again with this method as the source, so callers get an exception instead of
' False.
Err_TranslateNextTokenOnly:

		' The error handling classes prevent the return of a value from a function,
		' so the error is raised manually here.
		Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod.ToString, Err.Description)

	End Function

	' DAY & DATE TOKEN FUNCTIONS
	Private Function DayDateInMonth(ByRef strResult As String, ByVal venmDayInMonth As genmDayInMonth, Optional ByVal strDate As String = "") As Boolean

		'--- Declare variables.

		Dim datCurrentDateTime As Date = Now()
		Dim strMonthDate As String = String.Empty
		Dim strMonthName As String = String.Empty
		Dim intDayOfMonth As Integer = 0
		Dim strYear As String = String.Empty

		Dim aryFullWeeks(4) As Integer
		Dim intDayOfTheWeek As Integer = 0
		Dim strFirstDayOfMonth As String = String.Empty
		Dim strLastDayOfMonth As String = String.Empty
		Dim strDaysInTheMonth As String = String.Empty

		Dim strTemp As String = ""

		Dim intLocalErrNbr As Integer
		Dim strLocalErrDesc As String

		Dim intTraceIndent As Integer = 0
		Dim lngTraceItemColor As genmTraceLineColor = CType(201, genmTraceLineColor)

		' Add trace enter entry.
		If Not (mobjDiagnostics Is Nothing) Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, intTraceIndent, lngTraceItemColor)
			End If
		End If

		'--- Setup error handling.
		On Error GoTo DayDate_Error

		'--- Configure variables.
		DayDateInMonth = False
		' Cleared before any check, so every early exit leaves strResult as "".
		strResult = ""

		'--- Check parameter.
		If Len(strDate) = 0 Then

			If Not (mobjDiagnostics Is Nothing) Then
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The date field was not provieded.")
				End If
			End If

			' Date parameter not provided so use the current date/time.
			strDate = CStr(datCurrentDateTime)

		Else
			' Text that IsDate rejects ends the call with False and no call to GetMonthInfo.
			If Not IsDate(strDate) Then
				If Not (mobjDiagnostics Is Nothing) Then
					If mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The provided value was not a date.")
					End If
				End If
				GoTo Exit_DayDate

			End If
		End If

		' The results are read back with CInt. strFirstDayOfMonth and strLastDayOfMonth must hold
		' weekday numbers from 1 to 7, and strDaysInTheMonth must be numeric.
		If GetMonthInfo(strDate, strMonthDate, strMonthName, intDayOfMonth, strYear, aryFullWeeks, intDayOfTheWeek, strFirstDayOfMonth, strLastDayOfMonth, strDaysInTheMonth) = False Then
			If Not (mobjDiagnostics Is Nothing) Then
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to GetMonthInfo() FAILED." _
					 & vbNewLine & "strDate -> [" & strDate & "]" _
					 & vbNewLine & "strMonthDate -> [" & strMonthDate & "]" _
					 & vbNewLine & "strMonthName -> [" & strMonthName & "]" _
					 & vbNewLine & "intDayOfMonth -> [" & CStr(intDayOfMonth) & "]" _
					 & vbNewLine & "strYear -> [" & strYear & "]" _
					 & vbNewLine & "aryFullWeeks length -> [" & CStr(aryFullWeeks.Length()) & "]" _
					 & vbNewLine & "intDayOfTheWeek -> [" & CStr(intDayOfTheWeek) & "]" _
					 & vbNewLine & "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" _
					 & vbNewLine & "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" _
					 & vbNewLine & "strDaysInTheMonth -> [" & strDaysInTheMonth & "]")
				End If
			End If
			GoTo Exit_DayDate
		Else
			If Not (mobjDiagnostics Is Nothing) Then
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to GetMonthInfo()  returned TRUE." _
					 & vbNewLine & "strDate -> [" & strDate & "]" _
					 & vbNewLine & "strMonthDate -> [" & strMonthDate & "]" _
					 & vbNewLine & "strMonthName -> [" & strMonthName & "]" _
					 & vbNewLine & "intDayOfMonth -> [" & CStr(intDayOfMonth) & "]" _
					 & vbNewLine & "strYear -> [" & strYear & "]" _
					 & vbNewLine & "aryFullWeeks length -> [" & CStr(aryFullWeeks.Length()) & "]" _
					 & vbNewLine & "intDayOfTheWeek -> [" & CStr(intDayOfTheWeek) & "]" _
					 & vbNewLine & "strFirstDayOfMonth -> [" & strFirstDayOfMonth & "]" _
					 & vbNewLine & "strLastDayOfMonth -> [" & strLastDayOfMonth & "]" _
					 & vbNewLine & "strDaysInTheMonth -> [" & strDaysInTheMonth & "]")
				End If
			End If
		End If

		If Not (mobjDiagnostics Is Nothing) Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The current date is -> [" & CStr(datCurrentDateTime) & "]." _
					 & vbNewLine & "The number of days in the month is -> (" & strDaysInTheMonth & ").")
			End If
		End If

		' Get the values between two dates.
		Select Case venmDayInMonth

			' The date text is returned as given, or as the current date text, not reformatted.
			Case genmDayInMonth.CompareToStringDate

				If Not (mobjDiagnostics Is Nothing) Then
					If mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Retun the day for the specific date provided. (This can be the current date.)")
					End If
				End If

				strTemp = strDate

			Case genmDayInMonth.FirstInMonth

				If Not (mobjDiagnostics Is Nothing) Then
					If mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Return the first weekday date in the month.")
					End If
				End If

				' Find the first weekday in the current month.
				Select Case CInt(strFirstDayOfMonth)
					' A month that starts on Sunday has its first weekday on the 2nd, and one that
					' starts on Saturday has it on the 3rd. Any other start is already a weekday.
					Case vbSunday
						strTemp = strMonthDate & "/" & "02" & "/" & strYear
					Case vbMonday
						strTemp = strMonthDate & "/" & "01" & "/" & strYear
					Case vbTuesday
						strTemp = strMonthDate & "/" & "01" & "/" & strYear
					Case vbWednesday
						strTemp = strMonthDate & "/" & "01" & "/" & strYear
					Case vbThursday
						strTemp = strMonthDate & "/" & "01" & "/" & strYear
					Case vbFriday
						strTemp = strMonthDate & "/" & "01" & "/" & strYear
					Case vbSaturday
						strTemp = strMonthDate & "/" & "03" & "/" & strYear
					Case Else
						If Not (mobjDiagnostics Is Nothing) Then
							If mobjDiagnostics.IsTraceOn Then
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Unexpected value.")
							End If
						End If
						GoTo Exit_DayDate

				End Select


			Case genmDayInMonth.LastInMonth

				If Not (mobjDiagnostics Is Nothing) Then
					If mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Return the Last weekday date in the month.")
					End If
				End If

				' Find the last weekday in the current month.
				Select Case CInt(strLastDayOfMonth)
					' A month ending on Sunday steps back two days to Friday, and one ending on
					' Saturday steps back one day. A 30-day month ending on Sunday gives 28.
					Case vbSunday
						strTemp = strMonthDate & "/" & CStr(CInt(strDaysInTheMonth) - 2) & "/" & strYear
					Case vbMonday
						strTemp = strMonthDate & "/" & strDaysInTheMonth & "/" & strYear
					Case vbTuesday
						strTemp = strMonthDate & "/" & strDaysInTheMonth & "/" & strYear
					Case vbWednesday
						strTemp = strMonthDate & "/" & strDaysInTheMonth & "/" & strYear
					Case vbThursday
						strTemp = strMonthDate & "/" & strDaysInTheMonth & "/" & strYear
					Case vbFriday
						strTemp = strMonthDate & "/" & strDaysInTheMonth & "/" & strYear
					Case vbSaturday
						strTemp = strMonthDate & "/" & CStr(CInt(strDaysInTheMonth) - 1) & "/" & strYear
					Case Else
						If Not (mobjDiagnostics Is Nothing) Then
							If mobjDiagnostics.IsTraceOn Then
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Unexpected value.")
							End If
						End If
						GoTo Exit_DayDate

				End Select

			Case genmDayInMonth.FirstWeekendInMonth

				If Not (mobjDiagnostics Is Nothing) Then
					If mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Return the First weekend day date in the month.")
					End If
				End If

				' Find the first weekend day in the current month.
				Select Case CInt(strFirstDayOfMonth)
					' The day is the offset to the first Saturday or Sunday. A month starting on
					' Monday has its first Saturday on the 6th, and one starting on Friday has it
					' on the 2nd.
					Case vbSunday
						strTemp = strMonthDate & "/" & "01" & "/" & strYear
					Case vbMonday
						strTemp = strMonthDate & "/" & "06" & "/" & strYear
					Case vbTuesday
						strTemp = strMonthDate & "/" & "05" & "/" & strYear
					Case vbWednesday
						strTemp = strMonthDate & "/" & "04" & "/" & strYear
					Case vbThursday
						strTemp = strMonthDate & "/" & "03" & "/" & strYear
					Case vbFriday
						strTemp = strMonthDate & "/" & "02" & "/" & strYear
					Case vbSaturday
						strTemp = strMonthDate & "/" & "01" & "/" & strYear
					Case Else
						If Not (mobjDiagnostics Is Nothing) Then
							If mobjDiagnostics.IsTraceOn Then
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Unexpected value.")
							End If
						End If
						GoTo Exit_DayDate

				End Select

			Case genmDayInMonth.LastWeekendInMonth

				If Not (mobjDiagnostics Is Nothing) Then
					If mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Return the Last weekend day date in the month.")
					End If
				End If

				' Find the last weekend day in the current month.
				Select Case CInt(strLastDayOfMonth)
					' The day steps back to the last Sunday when the month ends on a weekday. A
					' 31-day month ending on Friday gives 31 - 5 = 26.
					Case vbSunday
						strTemp = strMonthDate & "/" & strDaysInTheMonth & "/" & strYear
					Case vbMonday
						strTemp = strMonthDate & "/" & CStr(CInt(strDaysInTheMonth) - 1) & "/" & strYear
					Case vbTuesday
						strTemp = strMonthDate & "/" & CStr(CInt(strDaysInTheMonth) - 2) & "/" & strYear
					Case vbWednesday
						strTemp = strMonthDate & "/" & CStr(CInt(strDaysInTheMonth) - 3) & "/" & strYear
					Case vbThursday
						strTemp = strMonthDate & "/" & CStr(CInt(strDaysInTheMonth) - 4) & "/" & strYear
					Case vbFriday
						strTemp = strMonthDate & "/" & CStr(CInt(strDaysInTheMonth) - 5) & "/" & strYear
					Case vbSaturday
						strTemp = strMonthDate & "/" & strDaysInTheMonth & "/" & strYear
					Case Else
						If Not (mobjDiagnostics Is Nothing) Then
							If mobjDiagnostics.IsTraceOn Then
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Unexpected value.")
							End If
						End If
						GoTo Exit_DayDate

				End Select

		End Select


		If Not (mobjDiagnostics Is Nothing) Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The strResult is [" & strTemp & "].")
			End If
		End If

		' Store the result.
		strResult = strTemp

		' Return a value that indicates that everything worked.
		DayDateInMonth = True

' The exit trace always runs, so it pairs with the enter trace even on early exits.
Exit_DayDate:
		'-- Cleanup object references and exit from function.
		On Error Resume Next

		' Add trace exit entry.
		If Not (mobjDiagnostics Is Nothing) Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, intTraceIndent, lngTraceItemColor)
			End If
		End If

		' Exit from the procedure.
		Exit Function


' Resume Next continues after the failing statement, so an error inside a branch does not by
' itself make the function return False.
DayDate_Error:

		'--- Provide error information to the user, if possible.
		' Capture and store the error description.
		intLocalErrNbr = Err.Number
		strLocalErrDesc = Err.Description

		If Not (mobjDiagnostics Is Nothing) Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & CStr(intLocalErrNbr) & ": '" & strLocalErrDesc)
			End If
		End If

		Resume Next

	End Function

End Class
