' Evaluates one built-in function of the expression engine: it upper-cases the function
' definition's name, dispatches on it, writes the text result into the ByRef strResult and returns
' True on success. Parameters arrive as strings in aryFunctionParams. They are converted to
' literal strings before dispatch and converted back at CleanUp on every exit, so those two calls
' must stay paired. Many functions hand off to EvaluateSpecialFunction_* helpers, while string,
' date and lookup functions run inline, some evaluating optional arguments through
' mobjEngine_ScriptControl. A runtime error is traced through mobjDiagnostics when tracing is on
' and ends at CleanUp with a False return.
Option Strict Off
Option Explicit On

Imports JalriRel
Imports EvlaRo.CTraceStack

Partial Public Class CEngine_Tokens
	
	
	'********************************************************************************************
	'*
	'* Function:             EvaluateSpecialFunction
	'*
	'* Description:          Evaluate a Special Function
	'*
	'********************************************************************************************
	Private Function EvaluateSpecialFunction(ByRef objFunctionDef As CFunctionDef, ByRef aryFunctionParams() As String, ByRef strResult As String) As Boolean
		
		Const cstrCurrentMethod As String = "EvaluateSpecialFunction"
		Const cstrThisFunctionArguments As String = "(ByRef objFunctionDef As CFunctionDef, ByRef aryFunctionParams() As String, ByRef strResult As String)"
		
		Dim intFunctionParamIndex As Integer
		Dim objNewResult As Object = Nothing
		Dim intCount As Integer
		Dim boolAppendJoin As Boolean
		Dim boolPrependJoin As Boolean
		Dim intN As Integer
		Dim strWork As String = String.Empty
		Dim lngErrNumber As Integer
		Dim strErrDescription As String
		
		' Any failing conversion from here on jumps to ErrorHandler, which traces the error and
		' resumes at CleanUp, so the parameter conversion is still undone.
		On Error GoTo ErrorHandler
		
		' The return stays False on every early GoTo CleanUp; only a case that runs to the end of
		' the Select reaches the True assignment after it.
		EvaluateSpecialFunction = False
		
		' intN is the highest index, not the count: three parameters give 2. The optional-argument
		' checks below compare it with the index they are about to read, such as intN >= 2 before
		' touching aryFunctionParams(2).
		intN = UBound(aryFunctionParams)
		
		'Convert any string Formula params to literal, if needed
		Call ConvertFormulaStringParamsToLiteralStrings(aryFunctionParams, objFunctionDef)
		
		'Determine which function we are dealing with
		With objFunctionDef
			' Matching ignores case because the name is upper-cased. A name with no Case falls
			' through the Select, so the call returns True with strResult as it came in.
			Select Case UCase(.FunctionName)
				Case "ADD"
					'Evaluate the function
					If Not EvaluateSpecialFunction_Add(aryFunctionParams, strResult) Then GoTo CleanUp
				Case "AND"
					'Evaluate the function
					If Not EvaluateSpecialFunction_And(aryFunctionParams, strResult) Then GoTo CleanUp
				' For AVERAGE, and for the other helpers followed by strResult = "", a failing
				' helper also clears the result; the plain GoTo CleanUp cases leave whatever the
				' helper wrote.
				Case "AVERAGE"
					'Evaluate the function
					If Not EvaluateSpecialFunction_Average(aryFunctionParams, strResult) Then strResult = "" : GoTo CleanUp
				' BETWEEN and BETWEENREV share one helper and differ only in the Boolean flag; it
				' returns the result directly and has no failure path here.
				Case "BETWEEN"
					'Evaluate the function
					strResult = EvaluateSpecialFunction_Between(aryFunctionParams, False)
				Case "BETWEENREV"
					'Evaluate the function
					strResult = EvaluateSpecialFunction_Between(aryFunctionParams, True)
				Case "CLEAN"
					'Evaluate the function
					If Not EvaluateSpecialFunction_Clean(aryFunctionParams, strResult) Then GoTo CleanUp
				' The CONTAINS* scans start at False and stop at the first matching character.
				' Only the listed ASCII characters count, so accented letters never match, and an
				' empty string gives False.
				Case "CONTAINSALPHA"
					'Evaluate the function
					strResult = CStr(False)
					For intCount = 1 To Len(aryFunctionParams(0))
						strWork = Mid(aryFunctionParams(0), intCount, 1)
						Select Case strWork
							Case "a", "b", "c", "d", "e", "f", "g", "h", "i", "j", "k", "l", "m", "n", "o", "p", "q", "r", "s", "t", "u", "v", "w", "x", "y", "z", "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"
								strResult = CStr(True)
								Exit For
						End Select
					Next intCount
				Case "CONTAINSLCASE"
					'Evaluate the function
					strResult = CStr(False)
					For intCount = 1 To Len(aryFunctionParams(0))
						strWork = Mid(aryFunctionParams(0), intCount, 1)
						Select Case strWork
							Case "a", "b", "c", "d", "e", "f", "g", "h", "i", "j", "k", "l", "m", "n", "o", "p", "q", "r", "s", "t", "u", "v", "w", "x", "y", "z"
								strResult = CStr(True)
								Exit For
						End Select
					Next intCount
				Case "CONTAINSNUMBER"
					'Evaluate the function
					strResult = CStr(False)
					For intCount = 1 To Len(aryFunctionParams(0))
						strWork = Mid(aryFunctionParams(0), intCount, 1)
						Select Case strWork
							Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0"
								strResult = CStr(True)
								Exit For
						End Select
					Next intCount
				Case "CONTAINSUCASE"
					'Evaluate the function
					strResult = CStr(False)
					For intCount = 1 To Len(aryFunctionParams(0))
						strWork = Mid(aryFunctionParams(0), intCount, 1)
						Select Case strWork
							Case "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"
								strResult = CStr(True)
								Exit For
						End Select
					Next intCount
				Case "CONTAINS"
					'Evaluate the function
					If Not EvaluateSpecialFunction_Contains(aryFunctionParams, strResult) Then GoTo CleanUp
				Case "DIVIDE"
					'Evaluate the function
					If Not EvaluateSpecialFunction_Divide(aryFunctionParams, strResult) Then GoTo CleanUp
				' DROP removes lngDropCount characters from the end by default, or from the start.
				' The script engine evaluates the count and the direction as expressions. A blank
				' count aborts with False, while a failed evaluation keeps the default 0. Example:
				' "Hello" with 2 gives "Hel"; with a third argument of False it gives "llo".
				Case "DROP"
					'Evaluate the function
					Dim lngDropCount As Integer
					Dim strDropWorkString As String
					Dim boolDropEndFrom As Boolean
					
					lngDropCount = 0
					strDropWorkString = ""
					boolDropEndFrom = True
					
					strDropWorkString = aryFunctionParams(0)
					If intN >= 1 Then
						If Trim(aryFunctionParams(1)) <> vbNullString Then
							If mobjEngine_ScriptControl.Evaluate(aryFunctionParams(1), objNewResult) Then lngDropCount = CInt(objNewResult)
						Else
							GoTo CleanUp
						End If
					End If
					If intN >= 2 Then
						If Trim(aryFunctionParams(2)) <> vbNullString Then
							If mobjEngine_ScriptControl.Evaluate(aryFunctionParams(2), objNewResult) Then boolDropEndFrom = CBool(objNewResult)
						End If
					End If
					
					' A count longer than the text gives an empty result, so Left and Right never
					' get a negative length.
					If lngDropCount > Len(strDropWorkString) Then
						strResult = ""
					Else
						If boolDropEndFrom Then
							strResult = Left(strDropWorkString, Len(strDropWorkString) - lngDropCount)
						Else
							strResult = Right(strDropWorkString, Len(strDropWorkString) - lngDropCount)
						End If
					End If
				Case "FALSE"
					'Evaluate the function
					strResult = "False"
				' CBool converts the condition text, so "True", "False" or a number works; other
				' text raises an error and the call returns False. Only the chosen branch is read,
				' so with just two parameters a true condition still works.
				Case "IF"
					'Evaluate the function
					If CBool(aryFunctionParams(0)) Then
						strResult = aryFunctionParams(1)
					Else
						strResult = aryFunctionParams(2)
					End If
				' ISALPHA and ISALPHANUMERIC start at True and fail on the first character outside
				' the list. Spaces are allowed, and an empty string stays True because the loop
				' never runs.
				Case "ISALPHA"
					'Evaluate the function
					strResult = CStr(True)
					For intCount = 1 To Len(aryFunctionParams(0))
						strWork = Mid(aryFunctionParams(0), intCount, 1)
						Select Case strWork
							Case "a", "b", "c", "d", "e", "f", "g", "h", "i", "j", "k", "l", "m", "n", "o", "p", "q", "r", "s", "t", "u", "v", "w", "x", "y", "z", "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z", " "
							Case Else
								strResult = CStr(False)
								Exit For
						End Select
					Next intCount
				Case "ISALPHANUMERIC"
					'Evaluate the function
					strResult = CStr(True)
					For intCount = 1 To Len(aryFunctionParams(0))
						strWork = Mid(aryFunctionParams(0), intCount, 1)
						Select Case strWork
							Case "a", "b", "c", "d", "e", "f", "g", "h", "i", "j", "k", "l", "m", "n", "o", "p", "q", "r", "s", "t", "u", "v", "w", "x", "y", "z", "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z", " ", "1", "2", "3", "4", "5", "6", "7", "8", "9", "0"
							Case Else
								strResult = CStr(False)
								Exit For
						End Select
					Next intCount
				Case "ISBLANK"
					'Evaluate the function
					If Not EvaluateSpecialFunction_IsBlank(aryFunctionParams, strResult) Then GoTo CleanUp
				' A blank value is True at once; only non-blank input is tested for spaces, and a
				' failing space test clears the result.
				Case "ISBLANKORSPACES"
					'Evaluate the function
					If Not EvaluateSpecialFunction_IsBlank(aryFunctionParams, strResult) Then GoTo CleanUp
					If CBool(strResult) Then
					Else
						If Not EvaluateSpecialFunction_IsSpace(aryFunctionParams, strResult) Then strResult = "" : GoTo CleanUp
					End If
				' CLng rounds a fractional value before the Mod test, and non-numeric text raises
				' an error that ends the call with False.
				Case "ISEVEN"
					'Evaluate the function
					If CLng(aryFunctionParams(0)) Mod 2 = 0 Then
						strResult = CStr(True)
					Else
						strResult = CStr(False)
					End If
				Case "ISEQUAL"
					'Evaluate the function
					If Not EvaluateSpecialFunction_IsEqual(aryFunctionParams, strResult) Then GoTo CleanUp
				Case "ISGREATER"
					'Evaluate the function
					If Not EvaluateSpecialFunction_IsGreaterThan(aryFunctionParams, strResult) Then GoTo CleanUp
				' Greater-or-equal is the negation of the less-than helper, so both comparison
				' helpers must agree on how they order values. ISLESSOREQUAL and ISNOTEQUAL below
				' use the same inversion of IsGreaterThan and IsEqual.
				Case "ISGREATEROREQUAL"
					'Evaluate the function
					If Not EvaluateSpecialFunction_IsLessThan(aryFunctionParams, strResult) Then GoTo CleanUp
					If CBool(strResult) Then
						strResult = "False"
					Else
						strResult = "True"
					End If
				' ISLCASE and ISUCASE reject only on a letter of the opposite case. Digits, spaces
				' and punctuation pass, so "abc1!" counts as lower case and an empty string counts
				' as both.
				Case "ISLCASE"
					'Evaluate the function
					strResult = CStr(True)
					For intCount = 1 To Len(aryFunctionParams(0))
						strWork = Mid(aryFunctionParams(0), intCount, 1)
						Select Case strWork
							Case "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"
								strResult = CStr(False)
								Exit For
						End Select
					Next intCount
				Case "ISLESS"
					'Evaluate the function
					If Not EvaluateSpecialFunction_IsLessThan(aryFunctionParams, strResult) Then GoTo CleanUp
				Case "ISLESSOREQUAL"
					'Evaluate the function
					If Not EvaluateSpecialFunction_IsGreaterThan(aryFunctionParams, strResult) Then GoTo CleanUp
					If CBool(strResult) Then
						strResult = "False"
					Else
						strResult = "True"
					End If
				Case "ISNEGATIVE"
					'Evaluate the function
					If Not EvaluateSpecialFunction_IsNegative(aryFunctionParams, strResult) Then GoTo CleanUp
				Case "ISNOTEQUAL"
					'Evaluate the function
					If Not EvaluateSpecialFunction_IsEqual(aryFunctionParams, strResult) Then GoTo CleanUp
					If CBool(strResult) Then
						strResult = "False"
					Else
						strResult = "True"
					End If
				' ISODD rounds and fails like ISEVEN; a negative odd number gives -1 from Mod,
				' which still differs from 0, so it is reported as odd.
				Case "ISODD"
					'Evaluate the function
					If CLng(aryFunctionParams(0)) Mod 2 <> 0 Then
						strResult = CStr(True)
					Else
						strResult = CStr(False)
					End If
				Case "ISPOSITIVE"
					'Evaluate the function
					If Not EvaluateSpecialFunction_IsPositive(aryFunctionParams, strResult) Then GoTo CleanUp
				Case "ISPROPER"
					'Evaluate the function
					If Not EvaluateSpecialFunction_IsProper(aryFunctionParams, strResult) Then GoTo CleanUp
				Case "ISQUOTEWRAPPED"
					'Evaluate the function
					If Not EvaluateSpecialFunction_IsQuoteWrapped(aryFunctionParams, strResult) Then GoTo CleanUp
				Case "ISSPACES"
					'Evaluate the function
					If Not EvaluateSpecialFunction_IsSpace(aryFunctionParams, strResult) Then GoTo CleanUp
				Case "ISUCASE"
					'Evaluate the function
					strResult = CStr(True)
					For intCount = 1 To Len(aryFunctionParams(0))
						strWork = Mid(aryFunctionParams(0), intCount, 1)
						Select Case strWork
							Case "a", "b", "c", "d", "e", "f", "g", "h", "i", "j", "k", "l", "m", "n", "o", "p", "q", "r", "s", "t", "u", "v", "w", "x", "y", "z"
								strResult = CStr(False)
								Exit For
						End Select
					Next intCount
				' With Sunday as the first day, Weekday numbers Sunday 1 through Saturday 7, so 2
				' to 6 are Monday to Friday. CDate errors on text that is not a date, ending the
				' call with False.
				Case "ISWEEKDAY"
					'Evaluate the function
					Select Case Weekday(CDate(aryFunctionParams(0)), FirstDayOfWeek.Sunday)
						Case 2, 3, 4, 5, 6
							strResult = "True"
						Case Else
							strResult = "False"
					End Select
				Case "ISWEEKENDDAY"
					'Evaluate the function
					Select Case Weekday(CDate(aryFunctionParams(0)), FirstDayOfWeek.Sunday)
						Case 2, 3, 4, 5, 6
							strResult = "False"
						Case Else
							strResult = "True"
					End Select
				Case "ISWHOLENUMBER"
					'Evaluate the function
					If Not EvaluateSpecialFunction_IsWholeNumber(aryFunctionParams, strResult) Then GoTo CleanUp
				Case "ISZERO"
					'Evaluate the function
					If Not EvaluateSpecialFunction_IsZero(aryFunctionParams, strResult) Then GoTo CleanUp
				' JOIN needs at least two parameters and appends each one to strResult in order,
				' with no separator. strResult is not cleared first, so it must arrive empty for
				' the output to hold only the joined values.
				Case "JOIN"
					'Evaluate the function
					If intN < 1 Then GoTo CleanUp
					boolAppendJoin = True
					boolPrependJoin = True
					For intFunctionParamIndex = 0 To intN
						strResult = strResult & aryFunctionParams(intFunctionParamIndex)
					Next intFunctionParamIndex
				' LEFTOF returns the text before a match of parameter 1 in parameter 0. Indexes 0
				' to 3 are all read once the first two are non-empty, so callers must supply all
				' four slots. An empty input string aborts with False; an empty search text or no
				' match returns True with an empty result.
				Case "LEFTOF"
					'Evaluate the function
					'* Parameters = 1. String to manipulate
					'*             2. Text to search for
					'*             3. Occurance number
					'*             4. Binary or Text search?
					
					'* Local store.
					Dim strLeftOfInputString As String = System.String.Empty
					Dim strLeftOfStringToFind As String = System.String.Empty
					Dim intLeftOfFindLen As Integer = 0
					Dim intLeftOfOccurenceNumb As Integer = 1
					Dim intLeftOfLastChar As Integer = -1
					Dim boolLeftOfBinaryCompare As Boolean = True
					
					strResult = ""
					'* Check we have some data. Can't evaluate 'strings' or a 'null' string.
					If Len(aryFunctionParams(0)) > 0 Then
						strLeftOfInputString = aryFunctionParams(0)
						
						If Len(aryFunctionParams(1)) > 0 Then
							
							'*Get the Occurance
							If Len(aryFunctionParams(2)) > 0 Then
								' The occurrence value goes to InStr as its start position, not as
								' a match count; non-numeric text keeps the default 1.
								If IsNumeric(aryFunctionParams(2)) Then intLeftOfOccurenceNumb = CInt(aryFunctionParams(2))
							End If
							
							'* Comparison type
							If Len(aryFunctionParams(3)) > 0 Then
								boolLeftOfBinaryCompare = CBool(aryFunctionParams(3))
							End If
							
							'* Get the 'string to find'.
							strLeftOfStringToFind = aryFunctionParams(1)
							
							' With the flag True, the first match at or after the start position
							' is used; with False, InStrRev searches backwards. Both paths compare
							' case-sensitively.
							If boolLeftOfBinaryCompare Then
								'* Case Senstive search.
								intLeftOfLastChar = InStr(intLeftOfOccurenceNumb, strLeftOfInputString, strLeftOfStringToFind, CompareMethod.Binary)
							Else
								'* Reverse search
								
								'* Correct the 'start' offset is required.
								If intLeftOfOccurenceNumb > 1 Then intLeftOfLastChar = (Len(strLeftOfInputString) - (intLeftOfOccurenceNumb - 1))
								'* Search the string in reverse order, starting at the specified character OR
								'*      start if the specified character is less than the required ocurrence.
								'*      e.g. the required character may not exist.
								intLeftOfLastChar = InStrRev(strLeftOfInputString, strLeftOfStringToFind, intLeftOfLastChar, CompareMethod.Binary)
							End If
							
							' Example: "a=b=c" searched for "=" finds position 2 going forward,
							' giving "a", or position 4 in reverse, giving "a=b".
							If intLeftOfLastChar > 0 Then
								strResult = Left(aryFunctionParams(0), intLeftOfLastChar - 1)
							End If
						End If
					Else
						GoTo CleanUp
					End If
				' LOOKUP reads a list name and three trimmed values: the search value, the column
				' to search and the column to return. Surrounding double quotes are stripped from
				' the list name only when it is longer than two characters, so a name of just two
				' quotes is kept. An unknown list skips everything and returns True with strResult
				' unchanged; a lookup miss clears the result and returns False.
				Case "LOOKUP"
					'Evaluate the function
					
					'* Local store.
					Dim strLookupListName As String = System.String.Empty
					Dim strLookupSearchValue As String = System.String.Empty
					Dim strLookupColumnToSearch As String = System.String.Empty
					Dim strLookupColumnToReturn As String = System.String.Empty
					Dim strLookupResult As String
					
					strLookupListName = Trim(aryFunctionParams(0))
					If Len(strLookupListName) > 2 Then
						If Left(strLookupListName, 1) = """" And Right(strLookupListName, 1) = """" Then strLookupListName = Mid(strLookupListName, 2, Len(strLookupListName) - 2)
					End If
					If mobjLookupLists.LookupListExists(strLookupListName) Then
						strLookupSearchValue = Trim(aryFunctionParams(1))
						strLookupColumnToSearch = Trim(aryFunctionParams(2))
						strLookupColumnToReturn = Trim(aryFunctionParams(3))
						strLookupResult = String.Empty
						' The trace entries before and after the call record GetLookupValue's
						' arguments and outcome, and are written only when diagnostics exist and
						' tracing is on.
						If Not (mobjDiagnostics Is Nothing) Then
							If mobjDiagnostics.IsTraceOn Then
								Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef Call -> GetLookupValue(strLookupSearchValue='" & strLookupSearchValue & "', strLookupColumnToSearch='" & strLookupColumnToSearch & "', strLookupColumnToReturn='" & strLookupColumnToReturn & "', strLookupResult='" & strLookupResult & "')")
							End If
						End If
						If mobjLookupLists.LookupList(strLookupListName).GetLookupValue(strLookupSearchValue, strLookupColumnToSearch, strLookupColumnToReturn, strLookupResult) Then
							strResult = strLookupResult
							If Not (mobjDiagnostics Is Nothing) Then
								If mobjDiagnostics.IsTraceOn Then
									Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Call -> GetLookupValue(strLookupSearchValue='" & strLookupSearchValue & "', strLookupColumnToSearch='" & strLookupColumnToSearch & "', strLookupColumnToReturn='" & strLookupColumnToReturn & "', strLookupResult='" & strLookupResult & "') -> RETURNED TRUE -> RESULT='" & strLookupResult & "'")
								End If
							End If
						Else
							strResult = ""
							If Not (mobjDiagnostics Is Nothing) Then
								If mobjDiagnostics.IsTraceOn Then
									Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Call -> GetLookupValue(strLookupSearchValue='" & strLookupSearchValue & "', strLookupColumnToSearch='" & strLookupColumnToSearch & "', strLookupColumnToReturn='" & strLookupColumnToReturn & "', strLookupResult='" & strLookupResult & "') -> RETURNED FALSE -> RESULT=''")
								End If
							End If
							GoTo CleanUp
						End If
					End If
				' MIN and MAX share one helper; a leading flag of True selects the minimum.
				Case "MAX"
					'Evaluate the function
					If Not EvaluateSpecialFunction_MinMax(False, aryFunctionParams, strResult) Then strResult = "" : GoTo CleanUp
				Case "MEDIAN"
					'Evaluate the function
					If Not EvaluateSpecialFunction_Median(aryFunctionParams, strResult) Then strResult = "" : GoTo CleanUp
				Case "MIN"
					'Evaluate the function
					If Not EvaluateSpecialFunction_MinMax(True, aryFunctionParams, strResult) Then strResult = "" : GoTo CleanUp
				Case "MULTIPLY"
					'Evaluate the function
					If Not EvaluateSpecialFunction_Multiply(aryFunctionParams, strResult) Then GoTo CleanUp
				Case "NONE"
					'Evaluate the function
					If Not EvaluateSpecialFunction_None(aryFunctionParams, strResult) Then GoTo CleanUp
				' Only the text TRUE, in any case, becomes False; every other value, including
				' empty or numeric text, gives True.
				Case "NOT"
					'Evaluate the function
					If UCase(aryFunctionParams(0)) = "TRUE" Then
						strResult = CStr(False)
					Else
						strResult = CStr(True)
					End If
				Case "OR"
					'Evaluate the function
					If Not EvaluateSpecialFunction_Or(aryFunctionParams, strResult) Then GoTo CleanUp
				' PADTEXT needs at least four parameters: the text, the pad character, the target
				' length and the append flag; a fifth sets the side. The script engine evaluates
				' the length, and the value is written back into aryFunctionParams(2), a change
				' the caller's array also sees. Only the first character of the pad text is used.
				Case "PADTEXT"
					'Evaluate the function
					Dim intPadTextLength As Integer
					
					If intN < 3 Then GoTo CleanUp
					
					'Pad length (parameter 3)
					If Not mobjEngine_ScriptControl.Evaluate(aryFunctionParams(2), objNewResult) Then
						GoTo CleanUp
					Else
						aryFunctionParams(2) = CStr(objNewResult)
						boolAppendJoin = True
						boolPrependJoin = True
						
						If intN >= 3 Then
							If Trim(aryFunctionParams(3)) <> vbNullString Then
								If Not mobjEngine_ScriptControl.Evaluate(aryFunctionParams(3), objNewResult) Then
									GoTo CleanUp
								Else
									boolAppendJoin = CBool(objNewResult)
								End If
							End If
						End If
						If intN >= 4 Then
							If Trim(aryFunctionParams(4)) <> vbNullString Then
								If Not mobjEngine_ScriptControl.Evaluate(aryFunctionParams(4), objNewResult) Then
									GoTo CleanUp
								Else
									boolPrependJoin = CBool(objNewResult)
								End If
							End If
						End If
						'Pad text (parameter 2)
						strResult = Left(aryFunctionParams(1), 1)
						
						' With the append flag, the padding tops the text up to the target length;
						' without it, the full length is added whatever the text length. Example:
						' text "42", pad "0" and length 5 give "000" and then "00042"; with the
						' flag False they give "0000042".
						If boolAppendJoin Then
							intPadTextLength = CInt(aryFunctionParams(2)) - Len(aryFunctionParams(0))
							If intPadTextLength <= 0 Then
								strResult = vbNullString
							Else
								strResult = StrDup(intPadTextLength, strResult)
							End If
						Else
							strResult = StrDup(CInt(aryFunctionParams(2)), strResult)
						End If
						
						' A True prepend flag puts the padding in front of the text; False puts it
						' after, so "42" becomes "42000".
						If boolPrependJoin Then
							'Add to Front
							strResult = strResult & aryFunctionParams(0)
						Else
							'Add to Back
							strResult = aryFunctionParams(0) & strResult
						End If
					End If
				Case "PI"
					'Evaluate the function
					If Not EvaluateSpecialFunction_Pi(aryFunctionParams, strResult) Then strResult = "" : GoTo CleanUp
				Case "POWER"
					'Evaluate the function
					If Not EvaluateSpecialFunction_Power(aryFunctionParams, strResult) Then strResult = "" : GoTo CleanUp
				Case "PROPER"
					'Evaluate the function
					If Not EvaluateSpecialFunction_Proper(aryFunctionParams, strResult) Then GoTo CleanUp
				Case "QUOTEWRAP"
					'Evaluate the function
					Dim boolQuoteWrapEnd As Boolean
					
					boolQuoteWrapEnd = True
					' The second parameter is read even when empty, so it must exist; a blank
					' value keeps the default True for the flag passed to QuoteWrap.
					If Len(aryFunctionParams(1)) > 0 Then boolQuoteWrapEnd = CBool(aryFunctionParams(1))
					strResult = mobjFTWin32.QuoteWrap(aryFunctionParams(0), boolQuoteWrapEnd)
				Case "RANGE"
					'Evaluate the function
					If Not EvaluateSpecialFunction_Range(aryFunctionParams, strResult) Then strResult = "" : GoTo CleanUp
				Case "REMAINDER"
					'Evaluate the function
					If Not EvaluateSpecialFunction_Remainder(aryFunctionParams, strResult) Then GoTo CleanUp
				' REMOVE drops characters by class: letters, digits, spaces and all others. Each
				' class is switched on by an evaluated flag in parameters 1 to 4, which defaults
				' to False. Parameter 5 is read directly and lists characters that are kept
				' whatever their class.
				Case "REMOVE"
					'Evaluate the function
					Dim boolRemoveLetters As Boolean
					Dim boolRemoveNumerals As Boolean
					Dim boolRemoveSpaces As Boolean
					Dim boolRemoveOthers As Boolean
					Dim strRemoveCustomCharacters As String = String.Empty
					Dim intRemoveCount2 As Integer
					Dim boolRemoveCheckDefault As Boolean
					
					boolRemoveLetters = False
					boolRemoveNumerals = False
					boolRemoveSpaces = False
					boolRemoveOthers = False
					
					If intN >= 1 Then
						If Trim(aryFunctionParams(1)) <> vbNullString Then
							If mobjEngine_ScriptControl.Evaluate(aryFunctionParams(1), objNewResult) Then boolRemoveLetters = CBool(objNewResult)
						End If
					End If
					If intN >= 2 Then
						If Trim(aryFunctionParams(2)) <> vbNullString Then
							If mobjEngine_ScriptControl.Evaluate(aryFunctionParams(2), objNewResult) Then boolRemoveNumerals = CBool(objNewResult)
						End If
					End If
					If intN >= 3 Then
						If Trim(aryFunctionParams(3)) <> vbNullString Then
							If mobjEngine_ScriptControl.Evaluate(aryFunctionParams(3), objNewResult) Then boolRemoveSpaces = CBool(objNewResult)
						End If
					End If
					If intN >= 4 Then
						If Trim(aryFunctionParams(4)) <> vbNullString Then
							If mobjEngine_ScriptControl.Evaluate(aryFunctionParams(4), objNewResult) Then boolRemoveOthers = CBool(objNewResult)
						End If
					End If
					strRemoveCustomCharacters = aryFunctionParams(5)
					
					' Each character is first checked against the keep list, and a match is copied
					' straight to the result, which is built by appending to strResult. Example:
					' "a1 b-2" with letters and others removed and the keep list "b" gives "1 b2".
					For intCount = 1 To Len(aryFunctionParams(0))
						strWork = Mid(aryFunctionParams(0), intCount, 1)
						boolRemoveCheckDefault = False
						For intRemoveCount2 = 1 To Len(strRemoveCustomCharacters)
							If Mid(strRemoveCustomCharacters, intRemoveCount2, 1) = strWork Then
								boolRemoveCheckDefault = True
								Exit For
							End If
						Next intRemoveCount2
						If boolRemoveCheckDefault Then
							'Default character - don't remove
							strResult = strResult & strWork
						Else
							Select Case strWork
								Case "a", "b", "c", "d", "e", "f", "g", "h", "i", "j", "k", "l", "m", "n", "o", "p", "q", "r", "s", "t", "u", "v", "w", "x", "y", "z", "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"
									'Found a letter
									If Not boolRemoveLetters Then
										strResult = strResult & strWork
									End If
								Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0"
									'Found a number
									If Not boolRemoveNumerals Then
										strResult = strResult & strWork
									End If
								Case " "
									'Found a space
									If Not boolRemoveSpaces Then
										strResult = strResult & strWork
									End If
								Case Else
									'Found any other character
									If Not boolRemoveOthers Then
										strResult = strResult & strWork
									End If
							End Select
						End If
					Next intCount
				' RIGHTOF mirrors LEFTOF but returns the text after the match, so it also needs
				' the length of the search text.
				Case "RIGHTOF"
					'Evaluate the function
					'* Parameters = 1. String to manipulate
					'*             2. Text to search for
					'*             3. Occurance number
					'*             4. Binary or Text search?
					'* Local store.
					Dim strRightOfInputString As String = System.String.Empty
					Dim strRightOfStringToFind As String = System.String.Empty
					Dim intRightOfFindLen As Integer = 0
					Dim intRightOfOccurenceNumb As Integer = 1
					Dim intRightOfLastChar As Integer = -1
					Dim boolRightOfBinaryCompare As Boolean = True
					
					strResult = ""
					
					'* Check we have some data. Can't evaluate 'strings' or a 'null' string.
					If Len(aryFunctionParams(0)) > 0 Then
						strRightOfInputString = aryFunctionParams(0)
						
						If Len(aryFunctionParams(1)) > 0 Then
							
							'*Get the Occurance
							If Len(aryFunctionParams(2)) > 0 Then
								If IsNumeric(aryFunctionParams(2)) Then intRightOfOccurenceNumb = CInt(aryFunctionParams(2))
							End If
							
							'* Comparison type
							If Len(aryFunctionParams(3)) > 0 Then
								boolRightOfBinaryCompare = CBool(aryFunctionParams(3))
							End If
							
							'* Get the 'string to find'.
							strRightOfStringToFind = aryFunctionParams(1)
							intRightOfFindLen = Len(strRightOfStringToFind)
							
							If boolRightOfBinaryCompare Then
								'* Case Senstive search.
								intRightOfLastChar = InStr(intRightOfOccurenceNumb, strRightOfInputString, strRightOfStringToFind, CompareMethod.Binary)
							Else
								'* Reverse search
								
								'* Correct the 'start' offset is required.
								If intRightOfOccurenceNumb > 1 Then intRightOfLastChar = (Len(strRightOfInputString) - (intRightOfOccurenceNumb - 1))
								'* Search the string in reverse order, starting at the specified character OR
								'*      start if the specified character is less than the required ocurrence.
								'*      e.g. the required character may not exist.
								intRightOfLastChar = InStrRev(strRightOfInputString, strRightOfStringToFind, intRightOfLastChar, CompareMethod.Binary)
								
							End If
							
							If intRightOfLastChar > 0 Then
								' The kept length is the total length minus the end of the match.
								' For "a=b=c" and "=" found at 2, 5 - (2 + 1 - 1) = 3 gives "b=c";
								' found at 4 in reverse, it gives "c".
								strResult = Right(aryFunctionParams(0), Len(aryFunctionParams(0)) - (intRightOfLastChar + intRightOfFindLen - 1))
							End If
						End If
					Else
						GoTo CleanUp
					End If
				' STATEABBREV removes periods, double quotes and all spaces, then upper-cases, so
				' "New York" and "new york." both become NEWYORK. Parameter 1 must exist: blank
				' means True, which returns the two-letter code, while False returns the longer
				' dotted form. An unmatched name returns an empty string and still succeeds.
				Case "STATEABBREV"
					'Evaluate the function
					'* Parameters = 1. String to manipulate
					Dim strState As String
					Dim boolAbbrev As Boolean
					strState = aryFunctionParams(0)
					strState = Replace(strState, ".", "")
					strState = Replace(strState, """", "")
					strState = UCase(Replace(strState, " ", ""))
					If aryFunctionParams(1) = "" Then
						boolAbbrev = True
					Else
						boolAbbrev = CBool(aryFunctionParams(1))
					End If
					If boolAbbrev Then
						Select Case strState
							Case "ALASKA"
								strResult = "AK"
							Case "ALABAMA"
								strResult = "AL"
							Case "ARKANSAS"
								strResult = "AR"
							Case "ARIZONA"
								strResult = "AZ"
							Case "CALIFORNIA"
								strResult = "CA"
							Case "COLORADO"
								strResult = "CO"
							Case "CONNECTICUT"
								strResult = "CT"
							Case "DELAWARE"
								strResult = "DE"
							Case "FLORIDA"
								strResult = "FL"
							Case "GEORGIA"
								strResult = "GA"
							Case "HAWAII"
								strResult = "HI"
							Case "IDAHO"
								strResult = "ID"
							Case "ILLINOIS"
								strResult = "IL"
							Case "INDIANA"
								strResult = "IN"
							Case "IOWA"
								strResult = "IA"
							Case "KANSAS"
								strResult = "KS"
							Case "KENTUCKY"
								strResult = "KY"
							Case "LOUISIANA"
								strResult = "LA"
							Case "MAINE"
								strResult = "ME"
							Case "MARYLAND"
								strResult = "MD"
							Case "MASSACHUSETTS"
								strResult = "MA"
							Case "MICHIGAN"
								strResult = "MI"
							Case "MINNESOTA"
								strResult = "MN"
							Case "MISSISSIPPI"
								strResult = "MS"
							Case "MISSOURI"
								strResult = "MO"
							Case "MONTANA"
								strResult = "MT"
							Case "NEBRASKA"
								strResult = "NE"
							Case "NEVADA"
								strResult = "NV"
							Case "NEWHAMPSHIRE"
								strResult = "NH"
							Case "NEWJERSEY"
								strResult = "NJ"
							Case "NEWMEXICO"
								strResult = "NM"
							Case "NEWYORK"
								strResult = "NY"
							Case "NORTHCAROLINA"
								strResult = "NC"
							Case "NORTHDAKOTA"
								strResult = "ND"
							Case "OHIO"
								strResult = "OH"
							Case "OKLAHOMA"
								strResult = "OK"
							Case "OREGON"
								strResult = "OR"
							Case "PENNSYLVANIA"
								strResult = "PA"
							Case "RHODEISLAND"
								strResult = "RI"
							Case "SOUTHCAROLINA"
								strResult = "SC"
							Case "SOUTHDAKOTA"
								strResult = "SD"
							Case "TENNESSEE"
								strResult = "TN"
							Case "TEXAS"
								strResult = "TX"
							Case "UTAH"
								strResult = "UT"
							Case "VERMONT"
								strResult = "VT"
							Case "VIRGINIA"
								strResult = "VA"
							Case "WASHINGTON"
								strResult = "WA"
							Case "WESTVIRGINIA"
								strResult = "WV"
							Case "WISCONSIN"
								strResult = "WI"
							Case "WYOMING"
								strResult = "WY"
							Case "AMERICANSAMOA"
								strResult = "AS"
							Case "DISTRICTOFCOLUMBIA"
								strResult = "DC"
							Case "FEDERATEDSTATESOFMICRONESIA"
								strResult = "FM"
							Case "GUAM"
								strResult = "GU"
							Case "MARSHALLISLANDS"
								strResult = "MH"
							Case "NORTHERNMARIANAISLANDS"
								strResult = "MP"
							Case "PALAU"
								strResult = "PW"
							Case "PUERTORICO"
								strResult = "PR"
							Case "VIRGINISLANDS"
								strResult = "VI"
							Case Else
								strResult = ""
						End Select
					Else
						' The dotted-form table has no entries for American Samoa, the Marshall
						' Islands or the Northern Mariana Islands, so these give an empty result
						' on this path.
						Select Case strState
							Case "ALASKA"
								strResult = "Alaska"
							Case "ALABAMA"
								strResult = "Ala."
							Case "ARKANSAS"
								strResult = "Ark."
							Case "ARIZONA"
								strResult = "Ariz."
							Case "CALIFORNIA"
								strResult = "Calif."
							Case "COLORADO"
								strResult = "Colo."
							Case "CONNECTICUT"
								strResult = "Conn."
							Case "DELAWARE"
								strResult = "Del."
							Case "FLORIDA"
								strResult = "Fla."
							Case "GEORGIA"
								strResult = "Ga."
							Case "HAWAII"
								strResult = "Hawaii"
							Case "IDAHO"
								strResult = "Idaho"
							Case "ILLINOIS"
								strResult = "Ill."
							Case "INDIANA"
								strResult = "Ind."
							Case "IOWA"
								strResult = "Iowa"
							Case "KANSAS"
								strResult = "Kans."
							Case "KENTUCKY"
								strResult = "Ky."
							Case "LOUISIANA"
								strResult = "La."
							Case "MAINE"
								strResult = "Maine"
							Case "MARYLAND"
								strResult = "Md."
							Case "MASSACHUSETTS"
								strResult = "Mass."
							Case "MICHIGAN"
								strResult = "Mich."
							Case "MINNESOTA"
								strResult = "Minn."
							Case "MISSISSIPPI"
								strResult = "Miss."
							Case "MISSOURI"
								strResult = "Mo."
							Case "MONTANA"
								strResult = "Mont."
							Case "NEBRASKA"
								strResult = "Nebr."
							Case "NEVADA"
								strResult = "Nev."
							Case "NEWHAMPSHIRE"
								strResult = "N.H."
							Case "NEWJERSEY"
								strResult = "N.J."
							Case "NEWMEXICO"
								strResult = "N.M."
							Case "NEWYORK"
								strResult = "N.Y."
							Case "NORTHCAROLINA"
								strResult = "N.C."
							Case "NORTHDAKOTA"
								strResult = "N.D."
							Case "OHIO"
								strResult = "Ohio"
							Case "OKLAHOMA"
								strResult = "Okla."
							Case "OREGON"
								strResult = "Ore."
							Case "PENNSYLVANIA"
								strResult = "Pa."
							Case "RHODEISLAND"
								strResult = "R.I."
							Case "SOUTHCAROLINA"
								strResult = "S.C."
							Case "SOUTHDAKOTA"
								strResult = "S.D."
							Case "TENNESSEE"
								strResult = "Tenn."
							Case "TEXAS"
								strResult = "Tex."
							Case "UTAH"
								strResult = "Utah"
							Case "VERMONT"
								strResult = "Vt."
							Case "VIRGINIA"
								strResult = "Va."
							Case "WASHINGTON"
								strResult = "Wash."
							Case "WESTVIRGINIA"
								strResult = "W.Va."
							Case "WISCONSIN"
								strResult = "Wis."
							Case "WYOMING"
								strResult = "Wyo."
							Case "DISTRICTOFCOLUMBIA"
								strResult = "D.C."
							Case "FEDERATEDSTATESOFMICRONESIA"
								strResult = "FSM"
							Case "GUAM"
								strResult = "Guam"
							Case "PALAU"
								strResult = "Palau"
							Case "PUERTORICO"
								strResult = "P.R."
							Case "VIRGINISLANDS"
								strResult = "V.I."
							Case Else
								strResult = ""
						End Select
					End If
				' STATENAME trims only the outer spaces, so inner spaces remain. After periods and
				' quotes are removed, "n.y." becomes NY and maps to New York. Parameter 1 must
				' exist; blank means False.
				Case "STATENAME"
					'Evaluate the function
					'* Parameters = 1. String to manipulate
					Dim strState As String
					Dim boolAbbrev As Boolean
					strState = aryFunctionParams(0)
					strState = Replace(strState, ".", "")
					strState = Replace(strState, """", "")
					strState = UCase(Trim(strState))
					If aryFunctionParams(1) = "" Then
						boolAbbrev = False
					Else
						boolAbbrev = CBool(aryFunctionParams(1))
					End If
					Select Case strState
						Case "AL"
							strResult = "Alabama"
						Case "AK"
							strResult = "Alaska"
						Case "AZ"
							strResult = "Arizona"
						Case "AR"
							strResult = "Arkansas"
						Case "CA"
							strResult = "California"
						Case "CO"
							strResult = "Colorado"
						Case "CT"
							strResult = "Connecticut"
						Case "DE"
							strResult = "Delaware"
						Case "FL"
							strResult = "Florida"
						Case "GA"
							strResult = "Georgia"
						Case "HI"
							strResult = "Hawaii"
						Case "ID"
							strResult = "Idaho"
						Case "IL"
							strResult = "Illinois"
						Case "IN"
							strResult = "Indiana"
						Case "IA"
							strResult = "Iowa"
						Case "KS"
							strResult = "Kansas"
						Case "KY"
							strResult = "Kentucky"
						Case "LA"
							strResult = "Louisiana"
						Case "ME"
							strResult = "Maine"
						Case "MD"
							strResult = "Maryland"
						Case "MA"
							strResult = "Massachusetts"
						Case "MI"
							strResult = "Michigan"
						Case "MN"
							strResult = "Minnesota"
						Case "MS"
							strResult = "Mississippi"
						Case "MO"
							strResult = "Missouri"
						Case "MT"
							strResult = "Montana"
						Case "NE"
							strResult = "Nebraska"
						Case "NV"
							strResult = "Nevada"
						Case "NH"
							strResult = "New Hampshire"
						Case "NJ"
							strResult = "New Jersey"
						Case "NM"
							strResult = "New Mexico"
						Case "NY"
							strResult = "New York"
						Case "NC"
							strResult = "North Carolina"
						Case "ND"
							strResult = "North Dakota"
						Case "OH"
							strResult = "Ohio"
						Case "OK"
							strResult = "Oklahoma"
						Case "OR"
							strResult = "Oregon"
						Case "PA"
							strResult = "Pennsylvania"
						Case "RI"
							strResult = "Rhode Island"
						Case "SC"
							strResult = "South Carolina"
						Case "SD"
							strResult = "South Dakota"
						Case "TN"
							strResult = "Tennessee"
						Case "TX"
							strResult = "Texas"
						Case "UT"
							strResult = "Utah"
						Case "VT"
							strResult = "Vermont"
						Case "VA"
							strResult = "Virginia"
						Case "WA"
							strResult = "Washington"
						Case "WV"
							strResult = "West Virginia"
						Case "WI"
							strResult = "Wisconsin"
						Case "WY"
							strResult = "Wyoming"
						Case "AS"
							strResult = "American Samoa"
						Case "DC"
							strResult = "District of Columbia"
						Case "FM"
							strResult = "Federated States of Micronesia"
						Case "GU"
							strResult = "Guam"
						Case "MH"
							strResult = "Marshall Islands"
						Case "MP"
							strResult = "Northern Mariana Islands"
						Case "PW"
							strResult = "Palau"
						Case "PR"
							strResult = "Puerto Rico"
						Case "VI"
							strResult = "Virgin Islands"
						Case Else
							strResult = ""
					End Select
					' The second table runs only when the two-letter lookup found nothing and the
					' flag is True. It maps dotted abbreviations with the periods already removed,
					' so "Calif." arrives as CALIF and "W.Va." as WVA.
					If strResult = "" And boolAbbrev Then
						'* Translate an abbreviated name to the full name
						Select Case strState
							Case "ALASKA"
								strResult = "Alaska"
							Case "ALA"
								strResult = "Alabama"
							Case "ARK"
								strResult = "Arkansas"
							Case "ARIZ"
								strResult = "Arizona"
							Case "CALIF"
								strResult = "California"
							Case "COLO"
								strResult = "Colorado"
							Case "CONN"
								strResult = "Connecticut"
							Case "DEL"
								strResult = "Delaware"
							Case "FLA"
								strResult = "Florida"
							Case "HAWAII"
								strResult = "Hawaii"
							Case "IDAHO"
								strResult = "Idaho"
							Case "ILL"
								strResult = "Illinois"
							Case "IND"
								strResult = "Indiana"
							Case "IOWA"
								strResult = "Iowa"
							Case "KANS"
								strResult = "Kansas"
							Case "MAINE"
								strResult = "Maine"
							Case "MASS"
								strResult = "Massachusetts"
							Case "MICH"
								strResult = "Michigan"
							Case "MINN"
								strResult = "Minnesota"
							Case "MISS"
								strResult = "Mississippi"
							Case "MONT"
								strResult = "Montana"
							Case "NEBR"
								strResult = "Nebraska"
							Case "NEV"
								strResult = "Nevada"
							Case "OHIO"
								strResult = "Ohio"
							Case "OKLA"
								strResult = "Oklahoma"
							Case "ORE"
								strResult = "Oregon"
							Case "TENN"
								strResult = "Tennessee"
							Case "TEX"
								strResult = "Texas"
							Case "UTAH"
								strResult = "Utah"
							Case "WASH"
								strResult = "Washington"
							Case "WVA"
								strResult = "West Virginia"
							Case "WIS"
								strResult = "Wisconsin"
							Case "WYO"
								strResult = "Wyoming"
							Case "FSM"
								strResult = "Federated States of Micronesia"
							Case "GUAM"
								strResult = "Guam"
							Case "PALAU"
								strResult = "Palau"
							Case Else
								strResult = ""
						End Select
					End If
				Case "SUBTRACT"
					'Evaluate the function
					If Not EvaluateSpecialFunction_Subtract(aryFunctionParams, strResult) Then GoTo CleanUp
				Case "TRUE"
					'Evaluate the function
					strResult = "True"
				' ZEROFILL needs two numeric parameters, the value and the required total length;
				' anything non-numeric returns False.
				Case "ZEROFILL"
					'Evaluate the function
					Dim intZeroFillLength As Integer
					
					'Expects TWO parameters - another 'expects' any others are optional
					If intN < 1 Then GoTo CleanUp
					
					If Not IsNumeric(aryFunctionParams(0)) Then GoTo CleanUp      'Check the first parameter second parameter is a LENGTH evulation
					If Not IsNumeric(aryFunctionParams(1)) Then GoTo CleanUp      'Check the second parameter a LENGTH evulation
					
					'Length of text, the return string MUST be
					intZeroFillLength = CInt(aryFunctionParams(1)) - Len(aryFunctionParams(0))
					
					' A value already at or beyond the length is returned unchanged and never
					' truncated; for example, "42" with length 5 gets three zeros and becomes
					' "00042".
					If intZeroFillLength <= 0 Then
						strResult = aryFunctionParams(0)       'EXIT - we already have enough characters.... 'know' result is a string.
					Else
						' Negative values are padded after the sign: "-7" with length 4 gets 2
						' zeros and becomes "-007". The digits come from CStr of the absolute
						' value rather than from the input text.
						If CDbl(aryFunctionParams(0)) >= 0 Then
							'Is Positive so pad with leading zeros.
							strResult = StrDup(intZeroFillLength, "0")
							strResult = strResult & aryFunctionParams(0)
						Else
							'Is Negative so 'move' the negative to beginning of the string and prepad value with Zeros.
							strResult = StrDup(intZeroFillLength, "0")
							strResult = "-" & strResult & CStr(Math.Abs(CDbl(aryFunctionParams(0))))
						End If
					End If
				' The input must pass IsDate, and DateValue then drops any time part. Month, day
				' and year come out as numbers, and the month and day are padded to two digits.
				Case "ZEROFILLDATE"
					'Evaluate the function
					'* Parameters = 1. Zerofill Date Value
					'*             2. Separator (e.g. '/', '\')
					'*             3. Use a 2 char year? (default True)
					'*             4. If not a 2 char year, the century to prefix (e.g. if 20 -> 2005)
					
					'* Zerofill Month, Day then Year.
					
					'* Working Stores.
					Dim datInputDate As Date
					Dim strZeroFillMonth As String = String.Empty
					Dim strZeroFillDay As String = String.Empty
					Dim strZeroFillYear As String = String.Empty
					Dim boolShortYear As Boolean = True
					Dim strSeperator As String = "/"
					
					strResult = ""
					
					' Parameters 1 to 3 are tested against Nothing, not for emptiness, before use.
					If Not aryFunctionParams(0) Is Nothing Then
						
						'* Only bother if we have a month and day.
						If Len(aryFunctionParams(0)) > 0 Then
							
							'* We have data - a month and day but we cannot 'bodge'
							'*                this to 'be' a date.
							
							If Not IsDate(aryFunctionParams(0)) Then
								'* We have a test ... 4/4 or 4.4 which can be confusing.
								'* Therefore cannot 'assume' an input Month/Day/Year.
								GoTo CleanUp
							End If
							
							'* Get the parts.
							datInputDate = DateValue(aryFunctionParams(0))
							
							strZeroFillYear = CStr(Year(datInputDate))
							strZeroFillMonth = CStr(DatePart(DateInterval.Month, datInputDate))
							strZeroFillDay = CStr(DatePart(DateInterval.Day, datInputDate))
							
							'* Overide the default '2 char year'?
							If Not aryFunctionParams(2) Is Nothing Then boolShortYear = CBool(aryFunctionParams(2))
							
							' Both branches keep only the last two digits of the year; a
							' four-character year comes from putting the century text of parameter
							' 3 in front of them. If parameter 3 is Nothing, the full year is
							' kept. Example: month 3, day 7 and year 2005 give "03/07/05", or
							' "03/07/2005" with century 20.
							If Not boolShortYear Then
								'* 4 Char year.
								
								'* Prefix the given century to the 2 char year
								If Not aryFunctionParams(3) Is Nothing Then strZeroFillYear = aryFunctionParams(3) & Mid(strZeroFillYear, 3, 2)
							Else
								'* 2 Char Year
								strZeroFillYear = Mid(strZeroFillYear, 3, 2)
							End If
							
							'* Separator override (default / )
							If Not aryFunctionParams(1) Is Nothing Then strSeperator = aryFunctionParams(1)
							
							'* Do the 'padding of the day'.
							If Len(strZeroFillDay) = 1 Then strZeroFillDay = "0" & strZeroFillDay
							If Len(strZeroFillMonth) = 1 Then strZeroFillMonth = "0" & strZeroFillMonth
							
							strResult = strZeroFillMonth & strSeperator & strZeroFillDay & strSeperator & strZeroFillYear
						Else
							GoTo CleanUp
						End If
					End If
			End Select
		End With
		
		' Reached only when a case finishes without an early exit.
		EvaluateSpecialFunction = True
		
CleanUp: 
		' Errors are ignored from here on so that a failure while tracing or converting back
		' cannot jump into ErrorHandler and run CleanUp a second time.
		On Error Resume Next
		' The final trace records the return flag and the result for every exit path, errors
		' included.
		If Not (mobjDiagnostics Is Nothing) Then
			If mobjDiagnostics.IsTraceOn Then
				Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Return = " & EvaluateSpecialFunction & " -> objFunctionDef.ReturnType = genmParameterType.Text -> strResult='" & strResult & "'")
			End If
		End If
		' Undoes the conversion made before dispatch, so the parameter array gets back its
		' formula-string form after success, failure and error alike.
		Call ConvertLiteralStringsToFormulaStringParams(aryFunctionParams, objFunctionDef)
		Exit Function
		
ErrorHandler: 
		' The error details are captured before any further call is made.
		lngErrNumber = Err.Number
		strErrDescription = Err.Description
		
		If Not (mobjDiagnostics Is Nothing) Then
			If mobjDiagnostics.IsTraceOn Then
				Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, , )
			End If
		End If
		
		' A failed statement is traced and the call then goes to CleanUp. A bad CBool, CDate or
		' CInt therefore ends the call, and the return value stays False.
		Resume CleanUp
	End Function
End Class
