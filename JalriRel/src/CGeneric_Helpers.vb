Option Strict Off
Option Explicit On

Imports EvlaRo

<ComClass()> Public Class CGeneric_Helpers

#Region "Private Variables"

#End Region

#Region "Public Methods"

	''' <summary>
	''' Automatically Generates a Random String, based on input flags.
	''' </summary>
	''' <param name="blnIncludeUpperLetters">IncludeUpperLetters</param>
	''' <param name="blnIncludeLowerLetters">IncludeLowerLetters</param>
	''' <param name="blnIncludeNumbers">IncludeNumbers</param>
	''' <returns>String: The Randomly generated string value.</returns>
	''' <remarks></remarks>
	Public Function GenerateRandomChar(ByVal blnIncludeUpperLetters As Boolean, blnIncludeLowerLetters As Boolean, ByVal blnIncludeNumbers As Boolean) As String
		On Error GoTo ErrorHandler

        ' Static keeps one Random for this instance across calls, so calls in quick succession
        ' don't reseed from the same clock tick and return the same character.
        Static objRandom As New System.Random()
		Dim strCharList As String
		Dim strChar As String
		Dim intRandom_Renamed As Integer

		Dim intErr As Integer, strErr As String

		strCharList = String.Empty
		strChar = String.Empty
		intRandom_Renamed = 0

		If blnIncludeUpperLetters = True Then
			strCharList = strCharList & "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
		End If
		
		If blnIncludeLowerLetters = True Then
			strCharList = strCharList & ("abcdefghijklmnopqrstuvwxyz")
		End If
		
		If blnIncludeNumbers = True Then
			strCharList = strCharList & ("0123456789")
		End If

		' With all three flags False the list is empty, nothing is picked and an empty string is
		' returned.
		If CBool(Len(strCharList)) Then
			' Mid is 1-based and Next excludes its upper bound, so the +1 gives 1..Len. With all
			' flags set the list has 62 characters and Next(1, 63) yields 1..62.
			intRandom_Renamed = objRandom.Next(1, CInt(Len(strCharList)) + 1)
			strChar = Mid(strCharList, intRandom_Renamed, 1)
		End If

ExitHere:
		On Error Resume Next
		GenerateRandomChar = strChar

		Exit Function

ErrorHandler:
		intErr = Err.Number
		strErr = Err.Description
		Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErr)

		Resume ExitHere

	End Function

	''' <summary>
	''' Automatically Generates a Random Number, based on the start and end number.
	''' </summary>
	''' <param name="intMinValue">StartNumber</param>
	''' <param name="intMaxValue">EndNumber</param>
	''' <returns>Integer: The Randomly generated number.</returns>
	''' <remarks></remarks>
	Public Function GenerateRandomNumber(ByVal intMinValue As Integer, ByVal intMaxValue As Integer) As Integer
        Static objRandom As New Random()
		On Error GoTo ErrorHandler

		' Next excludes its upper bound, so +1 makes intMaxValue reachable: (1, 6) returns 1..6.
		' If intMinValue is greater than intMaxValue, or intMaxValue is Integer.MaxValue, this
		' line raises. The error is logged and the function returns 0.
		GenerateRandomNumber = objRandom.Next(intMinValue, intMaxValue+1)

        Exit Function

ErrorHandler: 
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

        Resume Next


	End Function

#End Region

End Class
