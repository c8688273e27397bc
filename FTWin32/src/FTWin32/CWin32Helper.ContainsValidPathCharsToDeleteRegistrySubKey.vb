Option Explicit On

Imports GalvoTra
Imports EvlaRo
Imports FenreBex
Imports Microsoft.VisualBasic
Imports Microsoft.Win32

Namespace FTWin32

Partial Public Class CWin32Helper

	''' <summary>This function will return a boolean value indicating whether
	''' a String is a valid Windows Path.</summary>
	''' <param name="strPath">Contains the path to check.</param>
	''' <returns>Boolean.</returns>
	Public Function ContainsValidPathChars(strPath As String) As Boolean

		Dim intErrNo As Integer
		Dim strErrDesc As String
		Dim elstrInvalidChars As Char()

		elstrInvalidChars = System.IO.Path.GetInvalidPathChars

		On Error GoTo Err_Handler

		ContainsValidPathChars = False

		For Each cPathChar In elstrInvalidChars

			If InStr(strPath, cPathChar) > 0 Then
				Exit Function
			End If

		Next

		ContainsValidPathChars = True

Exit_Function:

		On Error Resume Next

		Exit Function

Err_Handler:

		intErrNo = Err.Number
		strErrDesc = Err.Description

		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNo, strErrDesc, 0, genmTraceLineColor.TraceError)
			End If
		End If

		GoTo Exit_Function

	End Function

	Public Sub ConvertCoordsFromAnchorToTopLeftCoords(venmAnchor As Integer, ByRef lngX As Integer, ByRef lngY As Integer, lngWidth As Integer, lngHeight As Integer)

		On Error GoTo Err_Handler

		If venmAnchor = GalvoTra.genmAnchor.MiddleLeft Or venmAnchor = GalvoTra.genmAnchor.MiddleCenter Or venmAnchor = GalvoTra.genmAnchor.MiddleRight Then
			'Convert Y From the Middle to Top Left..
			lngY = lngY + (Fix(lngHeight / 2)) - 1
		End If

		If venmAnchor = GalvoTra.genmAnchor.BottomLeft Or venmAnchor = GalvoTra.genmAnchor.BottomCenter Or venmAnchor = GalvoTra.genmAnchor.BottomRight Then
			'Convert Y From the Bottom to Top Left..
			lngY = lngY + (lngHeight - 1)
		End If

		If venmAnchor = GalvoTra.genmAnchor.TopCenter Or venmAnchor = GalvoTra.genmAnchor.MiddleCenter Or venmAnchor = GalvoTra.genmAnchor.BottomCenter Then
			'Convert X From the Center to Top Left..
			lngX = lngX + Fix(lngWidth / 2)
		End If

		If venmAnchor = GalvoTra.genmAnchor.TopRight Or venmAnchor = GalvoTra.genmAnchor.MiddleRight Or venmAnchor = GalvoTra.genmAnchor.BottomRight Then
			'Convert X From the Right to Top Left..
			lngX = lngX + (lngWidth - 1)
		End If

		On Error Resume Next
		Exit Sub

Err_Handler:

		Dim lngErrNo As Integer = Err.Number
		Dim strErrDesc As String = Err.Description
		Resume Next

	End Sub

	''' <summary>This function will determine the locale's numeric format and convert it to US numeric format (XXXX.XXXX).</summary>
	''' <param name="strNumericVal">String containing the value in the locale's numeric format.</param>
	Public Sub ConvertNumericToUSFormat(ByRef strNumericVal As String)

		Dim strDecSeparator As String

		On Error GoTo HandleError

		strDecSeparator = GetRegionalSetting_DecimalChar(True)

		If strDecSeparator <> "." Then
			strNumericVal = (Replace(strNumericVal, strDecSeparator, "."))
		End If

		Exit Sub

HandleError:

		Dim lngErrNo As Integer = Err.Number

		Dim strErrDesc As String = Err.Description

		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNo, strErrDesc, 0, genmTraceLineColor.TraceError)
			End If
		End If
		Resume Next

	End Sub

	''' <summary>This function will convert a PNG image to a System.Drawing.Icon.</summary>
	Public Function ConvertPngToIcon(objPng As Drawing.Bitmap) As Drawing.Icon

		Try
			Return Drawing.Icon.FromHandle(objPng.GetHicon)
		Catch ex As Exception
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & ex.ToString & "'", 0, 0, False, genmTraceLineColor.TraceInformation, True, False)
				End If
			End If
			Return Nothing
		Finally

		End Try

	End Function

	''' <summary>This fucnction will convert the Passed Background Color to BW and return the value.</summary>
	''' <param name="lngColor">Contains the Background Color to convert.</param>
	''' <param name="lngSliderValue">Contains Value indicating if Color should be Dark or White.
	'''     0 = All Colors are True,
	'''     100 = All Colors are False,
	'''     50 = Convert Based on Shade Percent.</param>
	''' <returns>Long.</returns>
	Public Function ConvertToBW(ByVal lngColor As Integer, ByVal lngSliderValue As Integer) As Integer

		Dim lngTemp As Integer, lngRed As Integer, lngGreen As Integer, lngBlue As Integer

		On Error GoTo Err_Handler

		lngTemp = CInt(255 * (lngSliderValue / 100))

		lngBlue = lngColor And &HFF
		lngGreen = (lngColor And &HFF00) \ 256
		lngRed = (lngColor And &HFF0000) \ 65536

		lngBlue = CInt((30 * lngBlue + 59 * lngGreen + 11 * lngRed) / 100)

		If lngBlue <= lngTemp Then lngBlue = 0
		If lngBlue > lngTemp Then lngBlue = 255

		ConvertToBW = CInt(lngBlue * 65536 + lngBlue * 256 + lngBlue)

		On Error Resume Next
		Exit Function

Err_Handler:

		Dim lngErrNo As Integer = Err.Number
		Dim strErrDesc As String = Err.Description
		Resume Next

	End Function

	''' <summary>This function will convert a Bitmap to Grayscale.</summary>
	Public Function ConvertToGrayscale(ByRef bmImageToGrayscale As System.Drawing.Bitmap, Optional ByRef strReturnErr As String = "") As Boolean

		Dim lngX As Integer, lngY As Integer, lngErrNo As Integer, strErrDesc As String

		Dim srcColor As System.Drawing.Color
		Dim constGreyScaleIntensity As Double
		Dim constRedWeight As Double = 0.3
		Dim constGreenWeight As Double = 0.59
		Dim constBlueWeight As Double = 0.11

		On Error GoTo Err_Handler

		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.TraceInformation)
			End If
		End If

		ConvertToGrayscale = False

		For lngY = 0 To bmImageToGrayscale.Height - 1
			For lngX = 0 To bmImageToGrayscale.Width - 1

				srcColor = bmImageToGrayscale.GetPixel(lngX, lngY)

				'Commentary - this transform also handles
				'conversion of colors to B/W
				constGreyScaleIntensity = srcColor.R * constRedWeight + _
					srcColor.G * constGreenWeight + _
					srcColor.B * constBlueWeight

				bmImageToGrayscale.SetPixel( _
					lngX, lngY, _
					System.Drawing.Color.FromArgb(constGreyScaleIntensity, _
											constGreyScaleIntensity, _
											constGreyScaleIntensity))
			Next
		Next

		ConvertToGrayscale = True

Exit_Function:

		'Trap any Error but Don't Display anything...let process always continue...
		On Error Resume Next

		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.TraceInformation)
			End If
		End If


		Exit Function

Err_Handler:

		lngErrNo = Err.Number
		strErrDesc = Err.Description

		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNo, strErrDesc, 0, genmTraceLineColor.TraceError)
			End If
		End If

		GoTo Exit_Function


	End Function

	Public Sub ConvertTopLeftCoordsToAnchorCoords(venmAnchor As Integer, ByRef lngX As Integer, ByRef lngY As Integer, lngWidth As Integer, lngHeight As Integer)

		On Error GoTo Err_Handler

		If venmAnchor = GalvoTra.genmAnchor.MiddleLeft Or venmAnchor = GalvoTra.genmAnchor.MiddleCenter Or venmAnchor = GalvoTra.genmAnchor.MiddleRight Then
			'Convert Y From the Top Left to the Middle..
			lngY = lngY - (Fix(lngHeight / 2)) + 1
		End If

		If venmAnchor = GalvoTra.genmAnchor.BottomLeft Or venmAnchor = GalvoTra.genmAnchor.BottomCenter Or venmAnchor = GalvoTra.genmAnchor.BottomRight Then
			'Convert Y From the Top Left to the Bottom..
			lngY = lngY - lngHeight + 1
		End If

		If venmAnchor = GalvoTra.genmAnchor.TopCenter Or venmAnchor = GalvoTra.genmAnchor.MiddleCenter Or venmAnchor = GalvoTra.genmAnchor.BottomCenter Then
			'Convert X From the Top Left to the Center..
			lngX = lngX - Fix(lngWidth / 2)
		End If

		If venmAnchor = GalvoTra.genmAnchor.TopRight Or venmAnchor = GalvoTra.genmAnchor.MiddleRight Or venmAnchor = GalvoTra.genmAnchor.BottomRight Then
			'Convert X From the Top Left to the Right..
			lngX = lngX - lngWidth + 1
		End If

		On Error Resume Next
		Exit Sub

Err_Handler:

		Dim lngErrNo As Integer = Err.Number
		Dim strErrDesc As String = Err.Description
		Resume Next

	End Sub

	''' <summary>This function will Convert the Passed Number of Twips into equivalent Pixels for use in the Current Screen Resolution.</summary>
	''' <param name="intTwipsX">Number of Twips to convert to pixels.</param>
	''' <returns>Integer.</returns>
	Public Function ConvertTwipsToPixelsX(ByVal intTwipsX As Integer) As Integer

		On Error GoTo HandleError

		ConvertTwipsToPixelsX = CInt((intTwipsX * (1 / 1440)) * mintPixelsPerInchX)

		On Error Resume Next
		Exit Function

HandleError:

		Dim lngErrNo As Integer = Err.Number

		Dim strErrDesc As String = Err.Description

		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNo, strErrDesc, 0, genmTraceLineColor.TraceError)
			End If
		End If

	End Function

	''' <summary>This function will Convert the Passed Number of Twips into equivalent Pixels for use in the Current Screen Resolution.</summary>
	''' <param name="intTwipsY">Number of Twips to convert to pixels.</param>
	''' <returns>Integer.</returns>
	Public Function ConvertTwipsToPixelsY(ByVal intTwipsY As Integer) As Integer

		On Error GoTo HandleError

		ConvertTwipsToPixelsY = CInt((intTwipsY * (1 / 1440)) * mintPixelsPerInchY)

		On Error Resume Next
		Exit Function

HandleError:

		Dim lngErrNo As Integer = Err.Number

		Dim strErrDesc As String = Err.Description

		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNo, strErrDesc, 0, genmTraceLineColor.TraceError)
			End If
		End If

	End Function

	''' <summary>This function will convert a Wildcard search string to a Regular
	''' Expression search string.</summary>
	''' <param name="strSearchString">String to convert.</param>
	''' <param name="blnPartialMatch">Indicates whether the ultimate Regular Expression should match the whole string, or only find matches within the string.</param>
	''' <param name="blnAllowWildcards">Indicates whether to allow Wildcards in the search string.</param>
	Public Function ConvertWildcardStringToRegExpPattern(ByVal strSearchString As String, Optional ByVal blnPartialMatch As Boolean = False, Optional ByVal blnAllowWildcards As Boolean = False) As String

		Dim lngPos As Integer, strPattern As String, lngErrNo As Integer, strErrDesc As String

		On Error GoTo Err_Handler

		ConvertWildcardStringToRegExpPattern = ""

		strPattern = strSearchString

		'Insert a Backslash before each of the RegExp special characters..
		'We Need to do this first so that we don't wind up Inserting the additional
		'backslashes needed by the Wildcards that follow...
		strPattern = Replace(strPattern, "\", "\\")
		strPattern = Replace(strPattern, "[", "\[")
		strPattern = Replace(strPattern, "]", "\]")
		strPattern = Replace(strPattern, "^", "\^")
		strPattern = Replace(strPattern, "$", "\$")
		strPattern = Replace(strPattern, ".", "\.")
		strPattern = Replace(strPattern, "|", "\|")
		strPattern = Replace(strPattern, "(", "\(")
		strPattern = Replace(strPattern, ")", "\)")
		strPattern = Replace(strPattern, "+", "\+")

		If blnPartialMatch = False Then
			strPattern = "^(" & strPattern & ")$"
		End If

		If blnAllowWildcards = True Then

			lngPos = InStr(1, strPattern, "{")

			Do While lngPos > 0

				If InStr(lngPos, strPattern, "}") > lngPos Then

					If InStr(lngPos, strPattern, "!") = lngPos + 1 Then

						strPattern = Replace(strPattern, "{!", "[^", 1, 1)
						strPattern = Replace(strPattern, "}", "]", 1, 1)

					Else

						strPattern = Replace(strPattern, "{", "[", 1, 1)
						strPattern = Replace(strPattern, "}", "]", 1, 1)

					End If

					lngPos = InStr(lngPos, strPattern, "{")

				Else

					lngPos = 0

				End If

			Loop

		End If

		'Need to Preserve the character sequences '["' and '{!"
		'Looking at the Above Code that Changes the '{' to '[' and the '{!' to '[^'
		'During this conversion we would introduce extra backslashes
		'into the above character sequences which would mean that we would not be
		'able to substitute those extra backslashes out in our code below (which
		'leaves the '[' and '{' alone...
		strPattern = Replace(strPattern, "{", "\{")
		strPattern = Replace(strPattern, "}", "\}")

		If blnAllowWildcards = True Then

			'Single Character Match
			strPattern = Replace(strPattern, "?", ".")

			'Single Digit Match
			strPattern = Replace(strPattern, "#", "\d")

			'Zero + Character Match
			strPattern = Replace(strPattern, "*", "(.)*")

		Else

			'Single Character Match
			strPattern = Replace(strPattern, "?", "\?")

			'Zero + Character Match
			strPattern = Replace(strPattern, "*", "\*")

			'Any Hyphen Characters must be "Escaped" as well
			strPattern = Replace(strPattern, "-", "\-")

		End If

		'Return the Converted String...
		ConvertWildcardStringToRegExpPattern = strPattern

Exit_Function:

		On Error Resume Next

		Exit Function

Err_Handler:

		lngErrNo = Err.Number
		strErrDesc = Err.Description

		If mobjDiagnostics Is Nothing Then
		Else
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNo, strErrDesc, 0, genmTraceLineColor.TraceError)
			End If
		End If

		GoTo Exit_Function

	End Function

	''' <summary>This function will Copy the file Passed in the Full Path and File Name Passed.
	'''     Note: Only the File Name is Considered in the Copy Process...
	'''         A File with the same name in the Same Directory will be overwritten if Specified.</summary>
	''' <param name="strSourcePath">Contains the full Path and Filename of the File to Copy.</param>
	''' <param name="strDestPath">Contains the full Path  of the Destination. ONLY THE PATH IS CONSIDERED</param>
	''' <param name="blnOverWrite">Indicates if a file of the same name should be overwritten...</param>
	''' <returns>Boolean.</returns>
	Public Function CopyFile(ByVal strSourcePath As String, ByVal strDestPath As String, Optional ByVal blnOverWrite As Boolean = False) As Boolean

		Dim strDestinationFolder As String = String.Empty
		Dim strFileName As String = String.Empty
		Dim intIndex As Integer = 0

		On Error GoTo HandleError

		CopyFile = False

		'Check that We Have a valid path...
		If IsValidPath(strSourcePath, "", "", False) Then
		Else
			Exit Function
		End If

		'Check that the Path Contains Valid Chars....
		If IsValidPath(strDestPath, "", "", False) Then
		Else
			Exit Function
		End If

		If FileExists(strSourcePath, True, False) Then

			'Get Just the Folder Name of the Destination to verify that
			'it exists so that we can copy the Passed File to the new folder...
			intIndex = InStrRev(Replace(strDestPath, "/", "\"), "\")

			strDestinationFolder = Left(strDestPath, intIndex - 1)

			'Check that the Destination Directory exists and Copy the File to it...
			If DirectoryExists(strDestinationFolder) Then

				'Once we know that the Target Location is there, Check if there is
				'A file in the Target Location and if it is, whether we should overwrite...
				If blnOverWrite Then
				Else
					If FileExists(strDestPath, True, False) Then
						Exit Function
					End If
				End If

				'Perform the Required File Copy based on the Overwrite State...
				My.Computer.FileSystem.CopyFile(strSourcePath, strDestPath, blnOverWrite)

				If FileExists(strDestPath, True, False) Then
					CopyFile = True
				End If

			End If

		End If

Exit_Function:

		On Error Resume Next

		Exit Function

HandleError:

		Dim lngErrNo As Integer = Err.Number

		Dim strErrDesc As String = Err.Description

		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNo, strErrDesc, 0, genmTraceLineColor.TraceError)
			End If
		End If

		GoTo Exit_Function

	End Function

	Public Function Create64BitSubKey(strKey As String, Optional RemoteBaseKey As Microsoft.Win32.RegistryHive = RegistryHive.LocalMachine) As Microsoft.Win32.RegistryKey

		Dim intErrNo As Integer = 0
		Dim strErrDesc As String = ""

		On Error GoTo HandleError

		Return mobjFenreBex.Create64BitSubKey(strKey, RemoteBaseKey)

HandleError:

		intErrNo = Err.Number
		strErrDesc = Err.Description

		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNo, strErrDesc, 0, genmTraceLineColor.TraceError)
			End If
		End If

	End Function

	''' <summary>Creates a memory device context (DC) compatible with the specified device.</summary>
	''' <param name="hDC">Handle to an existing DC. If this handle is NULL, the function creates a memory DC compatible with the application's current screen.</param>
	''' <returns>If the function succeeds, the return value is the handle to a memory DC. If the function fails, the return value is NULL.</returns>
	Public Function CreateCompatibleDC(hDC As System.IntPtr) As System.IntPtr

		Dim hdcReturn As System.IntPtr

		On Error GoTo HandleError

		hdcReturn = mobjFenreBex.CreateCompatibleDC_API(hDC)

		If mobjDiagnostics Is Nothing = False Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Call to mobjFenreBex.CreateCompatibleDC_API() Returned -> " & Hex(hdcReturn.ToInt32).ToString, 1, 0, False, genmTraceLineColor.TraceInformation, True, False)
			End If
		End If

		'Return the Value that the Underlying Function Returned...
		On Error Resume Next
		Return hdcReturn

HandleError:

		Dim lngErrNo As Integer = Err.Number
		Dim strErrDesc As String = Err.Description

		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNo, strErrDesc, 0, genmTraceLineColor.TraceError)
			End If
		End If

		Return hdcReturn

	End Function

	''' <summary>This function will verify the existence of the Passed Folder Path and Create the Path if it does not exist.
	''' Otherwise it will return False.</summary>
	''' <param name="strPath">String containing the Root path to validate.</param>
	''' <param name="strError">String for Returning an Error Message</param>
	''' <returns>Boolean.</returns>
	Public Function CreateFolderPath(ByVal strPath As String, Optional ByRef strError As String = "") As Boolean

		Dim dirTemp As System.IO.DirectoryInfo = Nothing

		On Error GoTo HandleError

		CreateFolderPath = False

		strPath = Trim(strPath)

		'Check that the Path Contains Valid Chars....
		If IsValidPath(strPath, "", "", False) Then
		Else
			Exit Function
		End If

		'First Check if the Passed Path Already Exists (Note: Also Ensures a fully Qualified Path)...
		If System.IO.Directory.Exists(strPath) = False Then

			dirTemp = System.IO.Directory.CreateDirectory(strPath)

			'Check that the Path Exists now...
			If dirTemp.Exists = False Then
				Exit Function
			End If

		End If

		CreateFolderPath = True

Exit_Function:

		On Error Resume Next

		dirTemp = Nothing

		Exit Function

HandleError:

		Dim lngErrNo As Integer = Err.Number
		Dim strErrDesc As String = Err.Description

		strError = "Error " & CStr(lngErrNo) & ": '" & strErrDesc & "'"

		If mobjDiagnostics Is Nothing Then
		Else
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNo, strErrDesc, 0, genmTraceLineColor.TraceError)
			End If
		End If

		GoTo Exit_Function

	End Function

	Public Function CreateRegistrySubKey(strKey As String, Optional RemoteBaseKey As Microsoft.Win32.RegistryHive = RegistryHive.LocalMachine) As Microsoft.Win32.RegistryKey

		'We Need to our own wrapper function here to do the Needed Registry Access because
		'for some strange reason the Microsoft Code does not work right here...but does work
		'if we call out to REG.EXE on the system which we avoid because of Admin Reasons...

		Dim objRegKey As Microsoft.Win32.RegistryKey = Nothing

		On Error GoTo HandleError

		'In this function we just call out to our own functions to Manage the Registry
		'Setting because there are some Alternate Rules apply because of the bitness of
		'the Operating System...

		If GetOperatingSystemBitness() = genmOperatingSystemBitness.m64Bit Then

			objRegKey = Create64BitSubKey(strKey, RegistryHive.LocalMachine)

		ElseIf GetOperatingSystemBitness() = genmOperatingSystemBitness.m32Bit Then

			objRegKey = Registry.LocalMachine.CreateSubKey(strKey, RegistryKeyPermissionCheck.ReadWriteSubTree)

		End If

		Return objRegKey

HandleError:

		Dim lngErrNo As Integer = Err.Number

		Dim strErrDesc As String = Err.Description

		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNo, strErrDesc, 0, genmTraceLineColor.TraceError)
			End If
		End If

	End Function

	''' <summary>Decrypts a String that was encrypted with EncryptText().</summary>
	''' <param name="strText">String to decrypt.</param>
	''' <returns>String.</returns>
	Public Function DecryptText(ByRef strText As String) As String

		Dim intEncKey As Integer, i As Integer
		Dim ctr As Integer, strEncKey As String
		Dim lngErrNo As Integer, strErrDesc As String
		Dim intTextLength As Integer, strString As String

		On Error GoTo HandleError

		DecryptText = strText

		strString = ""
		intTextLength = Len(strText)
		strEncKey = Trim(Str((Val("ENCRYPTION_KEY_PLACEHOLDER") * intTextLength) * 2))
		ctr = Len(strEncKey)

		For i = 1 To ctr
			If (Mid(strEncKey, i) = "0") Then
				strEncKey = Left(strEncKey, i - 1) & Mid(strEncKey, i + 1)
			End If
		Next i

		ctr = Len(strEncKey)

		For i = 1 To intTextLength
			intEncKey = Asc(Mid(strText, i, 1))
			intEncKey = intEncKey - Val(Mid(strEncKey, ctr, 1))
			strString = strString & Chr(intEncKey)
			ctr = ctr - 1
			If (ctr < 2) Then
				ctr = Len(strEncKey)
			End If
		Next i

		DecryptText = strString

Exit_Function:

		Exit Function

HandleError:

		lngErrNo = Err.Number
		strErrDesc = Err.Description

		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNo, strErrDesc, 0, genmTraceLineColor.TraceError)
			End If
		End If

		DecryptText = strText

		GoTo Exit_Function

	End Function

	''' <summary>This procedure deletes the Windows Registry Key based on the RegistryKey Name Passed.</summary>
	''' <param name="strKey">Contains the Key to Delete.</param>
	''' <param name="RemoteBaseKey">Contains The Base Key to Access.</param>
	''' <returns>Boolean.</returns>
	Public Overloads Function Delete64BitSubKey(ByVal strKey As String, Optional ByVal RemoteBaseKey As Microsoft.Win32.RegistryHive = Microsoft.Win32.RegistryHive.LocalMachine) As Boolean

		Dim intErrNo As Integer = 0
		Dim strErrDesc As String = ""

		On Error GoTo HandleError

		Return mobjFenreBex.Delete64BitSubKey(strKey, RemoteBaseKey)

HandleError:

		intErrNo = Err.Number
		strErrDesc = Err.Description

		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNo, strErrDesc, 0, genmTraceLineColor.TraceError)
			End If
		End If

	End Function

	''' <summary>This Function will Validate if the File Exists and if so Delete it..
	'''     Also Returns if the File Exists or Not...Does not Need Write Permissions...</summary>
	Public Function DeleteFile(strFullPath As String) As Boolean

		Try

			If FileExists(strFullPath, True, False) Then

				Try

					System.IO.File.Delete(strFullPath)

				Catch objIOEx As System.IO.IOException

					If mobjDiagnostics Is Nothing Then
					Else
						If mobjDiagnostics.IsTraceOn = True Then

							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & objIOEx.ToString & "'", 0, 0, False, genmTraceLineColor.TraceInformation, True, False)

						End If

					End If

				End Try

				If FileExists(strFullPath, True, False) = False Then
					Return True
				Else
					Return False
				End If

			Else
				'If File Never existed to begin with, then return True...
				Return True

			End If

		Catch ex As Exception

			If mobjDiagnostics Is Nothing Then
			Else
				If mobjDiagnostics.IsTraceOn = True Then

					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & ex.ToString & "'", 0, 0, False, genmTraceLineColor.TraceInformation, True, False)

				End If

			End If

		End Try

	End Function

	''' <summary>This Function will Validate if the Folder Exists and if so Delete it and its contents..
	'''     Also Returns if the Folder Exists or Not...</summary>
	Public Function DeleteFolder(strFolderPath As String) As Boolean

		Try

			If Microsoft.VisualBasic.FileIO.FileSystem.DirectoryExists(strFolderPath) Then

				Try

					Microsoft.VisualBasic.FileIO.FileSystem.DeleteDirectory(strFolderPath, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)

				Catch objIOEx As System.IO.IOException

					If mobjDiagnostics Is Nothing Then
					Else
						If mobjDiagnostics.IsTraceOn = True Then

							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & objIOEx.ToString & "'", 0, 0, False, genmTraceLineColor.TraceInformation, True, False)

						End If

					End If

				End Try

				If Microsoft.VisualBasic.FileIO.FileSystem.DirectoryExists(strFolderPath) = False Then
					Return True
				Else
					Return False
				End If

			Else
				'If Folder Never existed to begin with, then return True...
				Return True

			End If

		Catch ex As Exception

			If mobjDiagnostics Is Nothing Then
			Else
				If mobjDiagnostics.IsTraceOn = True Then

					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & ex.ToString & "'", 0, 0, False, genmTraceLineColor.TraceInformation, True, False)

				End If

			End If

		End Try

	End Function

	''' <summary>This function deletes the specified device context (DC).</summary>
	''' <param name="hDC">Handle to the device context.</param>
	''' <returns>If the function succeeds, the return value is Boolean true. If the function fails, the return value is Boolean false.
	'''     If The hDC was not obtained by using the GetDC or CreateCompatibleDC function function fails. A call of GetLastError returns the error code 
	'''     (ERROR_INVALID_HANDLE). This error occurs if hDC was not obtained by using the GetDC or CreateCompatibleDC function or if a handle
	'''     was created by using the Win32 CreateDC function, the application called the Win32 ReleaseDC function, and then called the DeleteDC function.</returns>
	Public Function DeleteDC(hDC As System.IntPtr) As Boolean

		Dim blnReturn As Boolean

		On Error GoTo HandleError

		blnReturn = mobjFenreBex.DeleteDC_API(hDC)

		If mobjDiagnostics Is Nothing Then
		Else
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Call to mobjFenreBex.DeleteDC_API() Returned -> " & blnReturn.ToString, 1, 0, False, genmTraceLineColor.TraceInformation, True, False)
			End If
		End If

		On Error Resume Next
		Return blnReturn

HandleError:

		Dim lngErrNo As Integer = Err.Number
		Dim strErrDesc As String = Err.Description

		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNo, strErrDesc, 0, genmTraceLineColor.TraceError)
			End If
		End If

		Return blnReturn

	End Function

	''' <summary>This function deletes a logical Graphical Windows pen, brush, font, bitmap, region, or palette, freeing all system resources associated with the object.</summary>
	''' <param name="hObject">Handle to the graphic object.</param>
	''' <returns>Boolean.</returns>
	Public Function DeleteObject(hObject As System.IntPtr) As Boolean

		Dim blnReturn As Boolean

		On Error GoTo HandleError

		blnReturn = mobjFenreBex.DeleteObject_API(hObject)

		If mobjDiagnostics Is Nothing Then
		Else
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Call to mobjFenreBex.DeleteObject_API() Returned -> " & blnReturn.ToString, 1, 0, False, genmTraceLineColor.TraceInformation, True, False)
			End If
		End If

		On Error Resume Next
		Return blnReturn

HandleError:

		Dim lngErrNo As Integer = Err.Number
		Dim strErrDesc As String = Err.Description

		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNo, strErrDesc, 0, genmTraceLineColor.TraceError)
			End If
		End If

		Return blnReturn

	End Function

	''' <summary>This procedure deletes the Windows Registry Key based on the RegistryKey Name Passed.</summary>
	''' <param name="strKey">Contains the Key to Delete.</param>
	''' <param name="RemoteBaseKey">Contains The Base Key to Access.</param>
	''' <returns>Boolean.</returns>
	Public Function DeleteRegistrySubKey(strKey As String, Optional RemoteBaseKey As RegistryHive = Microsoft.Win32.RegistryHive.LocalMachine) As Boolean

		Dim blnReturn As Boolean
		Dim enmTraceColor As genmTraceLineColor = genmTraceLineColor.TraceInformation


		On Error GoTo HandleError

		blnReturn = False

		If GetOperatingSystemBitness() = genmOperatingSystemBitness.m64Bit Then

			blnReturn = Delete64BitSubKey(strKey, RegistryHive.LocalMachine)

			If mobjDiagnostics Is Nothing Then
			Else
				If mobjDiagnostics.IsTraceOn = True Then

					If blnReturn = False Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "FAILED to Delete 64Bit Registry Key!", 0, 0, False, enmTraceColor, True, False)
					Else
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "SUCCESSFULLY Deleted 64Bit Registry Key!", 0, 0, False, enmTraceColor, True, False)
					End If

				End If
			End If

		ElseIf GetOperatingSystemBitness() = genmOperatingSystemBitness.m32Bit Then

			Registry.LocalMachine.DeleteSubKey(strKey, throwOnMissingSubKey:=False)
			blnReturn = True

			If mobjDiagnostics Is Nothing Then
			Else
				If mobjDiagnostics.IsTraceOn = True Then

					If blnReturn = False Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "FAILED to Delete 32Bit Registry Key!", 0, 0, False, enmTraceColor, True, False)
					Else
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "SUCCESSFULLY Deleted 32Bit Registry Key!", 0, 0, False, enmTraceColor, True, False)
					End If

				End If
			End If

		End If

Exit_Function:

		On Error Resume Next

		DeleteRegistrySubKey = blnReturn

		Exit Function

HandleError:


		Dim lngErrNo As Integer = Err.Number
		Dim strErrDesc As String = Err.Description

		If mobjDiagnostics Is Nothing Then
		Else
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNo, strErrDesc, 0, genmTraceLineColor.TraceError)
			End If
		End If

		GoTo Exit_Function

	End Function

End Class

End Namespace
