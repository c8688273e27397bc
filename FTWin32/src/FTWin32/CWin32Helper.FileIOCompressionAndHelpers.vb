Option Strict On
Option Explicit On

Imports FenreBex
Imports FenreBex.API_Constants.StrUnsigned
Imports FenreBex.EnumTypes
Imports FenreBex.StructTypes

Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Text

Imports GalvoTra


Namespace FTWin32
Partial Public Class CWin32Helper

#Region "MODULE ATTRIBUTES"

#End Region

#Region "FILE IO"

    ' ------------------------------------------------------------------------------------------------------
    ' Writes a string -> strOutput -> to a text file -> strFullPathToTextFile ->
    '
    ' Parameters:
    ' 1) strFullPathToTextFile - The full path and file name of the Text file to write the output to.
    ' 2) strOutput - The string to write to the text file.
    ' 3) blnAppend - Writes the text to the end of an existing text file (Does not check if the file exists)
    ' 4) blnWriteNewLineBeforeAppend - Only has meaning if blnAppend is TRUE, in which case, when you set this to
    '    TRUE, it causes the function to write a NEWLINE after the last line of the file, before writing strOutput
    '    to the file.
    '
    ' Returns:
    ' Boolean - TRUE = SUCCESS, FALSE = FAILURE
    ' ------------------------------------------------------------------------------------------------------
    Public Function WriteStringToTextFile(ByVal strFullPathToTextFile As String, ByVal strOutput As String, ByVal blnAppend As Boolean, blnWriteNewLineBeforeAppend As Boolean) As Boolean

        Dim objFileStream As System.IO.FileStream
        Dim objStreamWriter As System.IO.StreamWriter

        objFileStream = Nothing
        objStreamWriter = Nothing

        On Error GoTo ErrorHandler

        ' Stays False unless every step through the write succeeds. Errors go through the handler
        ' to cleanup, which does not change it.
        WriteStringToTextFile = False

        ' An invalid path returns False without opening or creating any file.
        If Not IsValidFullPath(strFullPathToTextFile) Then GoTo LOCAL_CLEANUP

        ' CREATE a FileStream:
        If blnAppend Then
            ' FileMode.Append creates the file when it is missing and places writes at its end.
            objFileStream = New System.IO.FileStream(strFullPathToTextFile, System.IO.FileMode.Append, System.IO.FileAccess.Write)
        Else
            ' FileMode.Create truncates an existing file.
            objFileStream = New System.IO.FileStream(strFullPathToTextFile, System.IO.FileMode.Create, System.IO.FileAccess.Write)
        End If

        ' CREATE a New StreamWriter object instance and initialize it to
        ' write to our FileStream instance -> objFileStream ->
        objStreamWriter = New System.IO.StreamWriter(objFileStream)

        ' The newline goes out before strOutput whenever this flag is set. With blnAppend False it
        ' becomes the first line of the new file.
        If blnWriteNewLineBeforeAppend Then objStreamWriter.WriteLine("")

        ' WRITE strOutput to the open textstream object ->
        objStreamWriter.Write(strOutput)
        objStreamWriter.Flush()

        WriteStringToTextFile = True

LOCAL_CLEANUP:
        ' Cleanup ignores its own errors, so a failing Close cannot re-enter the handler and loop
        ' back here.
        On Error Resume Next
        ' CLEANUP:
        If Not objStreamWriter Is Nothing Then
            ' The writer is closed before the stream so its buffered text is flushed into the
            ' stream first.
            objStreamWriter.Close()
        End If
        If Not objFileStream Is Nothing Then
            objFileStream.Close()
        End If
        objFileStream = Nothing
        objStreamWriter = Nothing

        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If (Not mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn()) Then
                mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, strErrDesc, 0, genmTraceLineColor.Red)
            End If
        End If
        ' Falling into cleanup after a logged error still closes any stream that was opened, and
        ' the result stays False.
        GoTo LOCAL_CLEANUP

    End Function

#End Region

#Region "COMPRESSION RELATED FUNCTIONS"


    ''' <summary>
    ''' Splits strFilepath into folder and name for the underlying zip call. Returns that call's
    ''' result, or 0 when it raises an error.
    ''' </summary>
    Public Function ZipFile(ByVal strZipFilepath As String,  '(Ex. "C:\MyTestDirectory\TestFile.zip")
                           ByVal strFilepath As String, '(Ex. "C:\MyTestDirectory\TestFile.txt")
                           Optional ByVal blnOverwrite As Boolean = False,
                           Optional ByVal venmDuplicates As genmZipDuplicatesMode = genmZipDuplicatesMode.zIgnoreAllDuplicates) As Integer

        Dim strDirectory As String '(Ex. "C:\MyTestDirectory\")
        Dim strFilename As String '(Ex. "TestFile.txt")

        On Error GoTo ErrorHandler

        ' GetDirectoryName drops the trailing separator, so one is added back.
        ' "C:\MyTestDirectory\TestFile.txt" gives "C:\MyTestDirectory\" and "TestFile.txt".
        strDirectory = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(strFilepath)) & "\"
        strFilename = System.IO.Path.GetFileName(strFilepath)

        ZipFile = mobjFenreBex.ZipFile(strZipFilepath, strDirectory, strFilename, blnOverwrite, venmDuplicates) 'NOTE-> venmDuplicates defaults to zIgnoreAllDuplicates if unspecified by the calller.

        On Error Resume Next

        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If (Not mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn()) Then
                mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, strErrDesc, 0, genmTraceLineColor.Red)
            End If
        End If
        ' Resume Next continues after the failing statement. If the zip call itself fails, the
        ' function returns 0, the default for Integer.
        Resume Next


    End Function

    ''' <summary>
    ''' Passes straight through to the underlying zip call. Returns its result, or 0 when it raises
    ''' an error.
    ''' </summary>
    Public Function ZipDirectory(ByVal strZipFilepath As String, '(Ex. "C:\MyTestDirectory\TestZip.zip")
                                 ByVal strDirectory As String,   '(Ex. "C:\MyTestDirectory\")
                                 Optional ByVal blnOverwrite As Boolean = False,
                                 Optional ByVal venmDuplicates As genmZipDuplicatesMode = genmZipDuplicatesMode.zIgnoreAllDuplicates) As Integer

        On Error GoTo ErrorHandler

        ZipDirectory = mobjFenreBex.ZipDirectory(strZipFilepath, strDirectory, blnOverwrite, venmDuplicates) 'NOTE-> venmDuplicates defaults to zIgnoreAllDuplicates if unspecified by the calller.

        On Error Resume Next

        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If (Not mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn()) Then
                mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, strErrDesc, 0, genmTraceLineColor.Red)
            End If
        End If
        Resume Next

    End Function


#End Region

    ''' <summary>
    ''' The two RECT types have the same four fields but are distinct types, so values move field by
    ''' field. rectDestination is ByRef so the caller's structure receives them.
    ''' </summary>
    Private Sub Copy_FTWin32Rect_To_FenreBexRect(ByVal rectSource As modAPI_Windows.RECT, ByRef rectDestination As FenreBex.StructTypes.RECT)

        On Error GoTo ErrorHandler

        rectDestination.Left = rectSource.Left
        rectDestination.Top = rectSource.Top
        rectDestination.Right = rectSource.Right
        rectDestination.Bottom = rectSource.Bottom

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If (Not mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn()) Then
                mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, strErrDesc, 0, genmTraceLineColor.Red)
            End If
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' Reverse of the copy above, with the same field-by-field rule.
    ''' </summary>
    Private Sub Copy_FenreBexRect_To_FTWin32Rect(ByVal rectSource As FenreBex.StructTypes.RECT, ByRef rectDestination As modAPI_Windows.RECT)

        On Error GoTo ErrorHandler

        rectDestination.Left = rectSource.Left
        rectDestination.Top = rectSource.Top
        rectDestination.Right = rectSource.Right
        rectDestination.Bottom = rectSource.Bottom

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If (Not mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn()) Then
                mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, strErrDesc, 0, genmTraceLineColor.Red)
            End If
        End If
        Resume Next

    End Sub

    ' @Method:      Get_WindowText
    ' @Inputs:      hwndTarget - Handle to the target window
    '               blnSuccess - an OPTIONAL VariantType Boolean-> Indicates whether the call succeeded
    ' @Returns     VariantType String containing the window text (or caption text) of the target window
    ' ------------------------------------------------------------------------
    ' @Description: Gets the window text (or caption text) associated with a
    '               given window handle (hwndTarget)
    '
    '               The window text length is first retrieved with SendMessageTimeout,
    '               then the window text itself is retrieved with SendMessage.
    ' ------------------------------------------------------------------------
    Private Function Get_WindowText(ByVal hwndTarget As IntPtr, Optional ByRef blnSuccess As Boolean = False) As String

        Dim strSBuffer As StringBuilder
        Dim intMessageReturnValue As IntPtr
        Dim intResult As IntPtr 'Indicates the number of characters in the window text.

        On Error GoTo ErrorHandler

        Get_WindowText = ""
        blnSuccess = False

        ' The length query waits at most 5000 ms, and SMTO_ABORTIFHUNG returns at once for a hung
        ' target, so this thread cannot block on a frozen window. The character count, without the
        ' null, comes back in intResult.
        intMessageReturnValue = modAPI_Windows.SendMessageTimeout(hwndTarget,
                                                   WM_GETTEXTLENGTH,
                                                   CType(0, IntPtr),
                                                   CType(0, IntPtr),
                                                   FenreBex.genmSendMessageTimeoutFlags.SMTO_BLOCK Or
                                                   FenreBex.genmSendMessageTimeoutFlags.SMTO_ABORTIFHUNG Or
                                                   FenreBex.genmSendMessageTimeoutFlags.SMTO_NOTIMEOUTIFNOTHUNG Or
                                                   FenreBex.genmSendMessageTimeoutFlags.SMTO_ERRORONEXIT,
                                                   CType(5000, UInt32),
                                                   intResult)

        ' A zero return means failure or timeout. The function then returns "" and blnSuccess
        ' stays False.
        If intMessageReturnValue = IntPtr.Zero Then

            ' The function failed or timed out.
            ' Suggest using GetLastError() to diagnose the problem.
            If (Not mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn()) Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Call to SendMessageTimeout(" & Hex(hwndTarget.ToInt32) & ") FAILED -> Error code:" & Marshal.GetLastWin32Error.ToString, 0, 0, False, genmTraceLineColor.Black, True, False)
                End If
            End If

        Else

            ' Allocate a buffer large enough to fit the window text
            ' (plus the terminating null character).
            strSBuffer = New StringBuilder(intResult.ToInt32 + 1)

            ' This second message is sent without a timeout. If the caption grew after the length
            ' query, WM_GETTEXT copies only what fits in the buffer, less the null.
            modAPI_Windows.SendMessage(hwndTarget, WM_GETTEXT, CType(intResult.ToInt32 + 1, Integer), strSBuffer)

            Get_WindowText = strSBuffer.ToString

            blnSuccess = True

        End If

        On Error Resume Next

        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If (Not mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn()) Then
                mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, strErrDesc, 0, genmTraceLineColor.Red)
            End If
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Returns True and fills the four outputs when module info is found for the window's process.
    ''' Results and errors are traced only under the same conditions.
    ''' </summary>
    Private Function GetExeInfoFromHwnd_32Bit(ByVal hwndTargetWindow As IntPtr,
                                              ByRef strExeDirectory As String,
                                              ByRef strExeFileName As String,
                                              ByRef strFileDescription As String,
                                              ByRef strFileVersion As String,
                                              Optional ByVal blnForceDiagnostics As Boolean = False) As Boolean

        Dim vstructProcInfo As modAPI_Windows.structProcInfo

        On Error GoTo ErrorHandler

        ' Outputs are cleared first so a failed lookup returns empty strings rather than the
        ' caller's earlier values.
        strExeDirectory = ""
        strExeFileName = ""
        strFileDescription = ""
        strFileVersion = ""

        vstructProcInfo = New modAPI_Windows.structProcInfo

        ' The process is looked up from the window returned by GetTopParentWindow, not from
        ' hwndTargetWindow itself.
        If GetModuleInfo(GetTopParentWindow(hwndTargetWindow), vstructProcInfo, blnForceDiagnostics) Then

            strExeDirectory = vstructProcInfo.ExeDirectory
            strExeFileName = vstructProcInfo.ExeFileName
            strFileDescription = vstructProcInfo.FileDescription
            strFileVersion = vstructProcInfo.FileVersion

            GetExeInfoFromHwnd_32Bit = True

            If (Not mobjDiagnostics Is Nothing) Then
                ' Besides tracing being on, success and failure are traced only when LogHookedMsgs
                ' is on or the caller forces it.
                If (mobjDiagnostics.IsTraceOn()) And (mobjDiagnostics.LogHookedMsgs() Or blnForceDiagnostics) Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Call to GetModuleInfo(" & Hex(hwndTargetWindow.ToInt32) & ") SUCCEEDED -> Return True " &
                                                                              "-> strExeDirectory='" & strExeDirectory & "' -> " &
                                                                              "strExeFileName='" & strExeFileName & "' -> " &
                                                                              "strFileDescription='" & strFileDescription & "' -> " &
                                                                              "strFileVersion='" & strFileVersion & "'", 0, 0, False, genmTraceLineColor.Black, True, False)
                End If
            End If

        Else

            If (Not mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn()) And (mobjDiagnostics.LogHookedMsgs() Or blnForceDiagnostics) Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Call to GetModuleInfo(" & Hex(hwndTargetWindow.ToInt32) & ") FAILED -> Return False", 0, 0, False, genmTraceLineColor.Black, True, False)
                End If
            End If

        End If

        On Error Resume Next

        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If (Not mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn()) And (mobjDiagnostics.LogHookedMsgs() Or blnForceDiagnostics) Then
                mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, strErrDesc, 0, genmTraceLineColor.Red)
            End If
        End If
        ' This handler exits instead of resuming. An error returns False unless it came after the
        ' result was set to True, and the outputs keep whatever was copied before the error.
        Exit Function


    End Function

    Public Function GetExistingFilePath(ByVal strFileName As String, ByVal strStartingSearchDirectory As String, ByVal blnEncloseInDoubleQuotes As Boolean) As String

        ' **********************************************************************************************************************************
        'Sub Name:       GetExistingFilePath
        'Description:    Returns the existing path to a given file name passed to the sub, starting from the strStartingSearchDirectory
        ' **********************************************************************************************************************************
        Dim strErrDesc As String
        Dim lngErrNumber As Integer
        Dim strResultingPath As String
        '-------------------------------------------------------------------------------------------------------------------------------------=
        'LOCAL VARIABLES:
        'lngPosition:   Used to store the return value position of the InStrRev function (the last "\" character in the path).
        'blnFound:      Boolean value used for testing whether the target file has been found.
        'strCurrPath:   String variable used for storing the partial paths to test during the subdirectory testing processing.
        '-------------------------------------------------------------------------------------------------------------------------------------
        Dim lngPosition As Integer
        Dim blnFound As Boolean
        Dim strCurrPath As String

        strResultingPath = ""

        On Error GoTo processError

        '-----------------------------------------------------------------------------------------
        ' PART A:
        ' Validate that "strStartingSearchDirectory" even exists.  If it doesn't there is no need
        ' to continue processing.
        '-----------------------------------------------------------------------------------------
        GetExistingFilePath = ""

        ' A missing start folder returns "" at once, with nothing traced.
        If DirectoryExists(strStartingSearchDirectory) = False Then
            Exit Function
        End If

        'REMOVE TRAILING BACKSLASH IF ONE EXISTS:
        If strStartingSearchDirectory.EndsWith("\") Then
            ' Removing the trailing backslash keeps the joined path from doubling it. It also
            ' makes the first InStrRev in the loop cut off a real folder name instead of an empty
            ' tail.
            strStartingSearchDirectory = strStartingSearchDirectory.Remove(strStartingSearchDirectory.Length - 1, 1)
        End If

        '-----------------------------------------------------------------------------------------
        ' PART B:
        ' Test in the "strStartingSearchDirectory" passed in to the sub if the "strFileName" file
        ' parameter passed in to the sub exists.  If it doesn't exist in the "strStartingSearchDirectory"
        ' directory, begin walking the search-path upward until one is found, but stop the
        ' search at the drive root level (ex. C:\).
        '-----------------------------------------------------------------------------------------
        If FileExists(strStartingSearchDirectory & "\" & strFileName, True, False) Then
            'USE THIS PATH TO <<strFileName>>
            If blnEncloseInDoubleQuotes Then
                ' Quotes are added only to a found path, which keeps a path with spaces together
                ' as one argument. A file that is not found gives "" without quotes.
                strResultingPath = Chr(34) & strStartingSearchDirectory & "\" & strFileName & Chr(34)
            Else
                strResultingPath = strStartingSearchDirectory & "\" & strFileName
            End If

            If (Not mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn()) Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "FOUND Target File (" & strFileName & ") in Search Directory -> [" & strStartingSearchDirectory & "]", 0, 0, False, genmTraceLineColor.Black, True, False)
                End If
            End If
        Else

            blnFound = False
            lngPosition = 0
            strCurrPath = strStartingSearchDirectory

            If (Not mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn()) Then
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Look for Target File (" & strFileName & ") in any Folder in Search Path -> [" & strStartingSearchDirectory & "]", 0, 0, False, genmTraceLineColor.Black, True, False)
                End If
            End If

            ' Walk from the start folder up to the drive root. Example: "C:\A\B\" is tested as
            ' C:\A\B, then C:\A, then C:, where the search stops whether or not the file is found.
            ' The loop ends only through Exit While, and blnFound is set just before one of them.
            While (blnFound = False)
                ' A position of 0 means no backslash is left, which ends the walk for paths that
                ' never reach a drive letter.
                lngPosition = InStrRev(strCurrPath, "\")
                If lngPosition = 0 Then
                    If (Not mobjDiagnostics Is Nothing) Then
                        If (mobjDiagnostics.IsTraceOn()) Then
                            mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "WARNING: Could NOT locate Target File (" & strFileName & ") -> strCurrentPath = [" & strCurrPath & "]", 0, 0, False, genmTraceLineColor.Black, True, False)
                        End If
                    End If

                    Exit While
                End If

                ' Keeps everything before the last backslash, so "C:\A\B" becomes "C:\A".
                strCurrPath = Mid(strCurrPath, 1, lngPosition - 1)

                If DirectoryExists(strCurrPath) = False Then
                    If (Not mobjDiagnostics Is Nothing) Then
                        If (mobjDiagnostics.IsTraceOn()) Then
                            mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "WARNING: Could NOT locate Target File (" & strFileName & ") -> strCurrentPath = [" & strCurrPath & "]", 0, 0, False, genmTraceLineColor.Black, True, False)
                        End If
                    End If

                    Exit While
                End If

                ' "C:" (two characters ending in a colon) is the drive root. It is searched as
                ' "C:\" plus the file name and is always the last folder tried.
                If ((Len(strCurrPath) = 2) And (Right(strCurrPath, 1) = ":")) Then
                    'WE'VE FINISHED SEARCHING THIS LAST (DRIVE ROOT NODE) FOLDER POSITION VALUE, AND IT IS THE LAST WE NEED TO SEARCH, IE. STOP THE SEARCH->
                    'UNLESS WE FIND THE TARGET FILE AT THAT LEVEL IN THIS FINAL FOLDER BEING EXAMINED:
                    If FileExists(strCurrPath & "\" & strFileName, True, False) Then
                        'USE THIS PATH TO <<strFileName>>
                        If blnEncloseInDoubleQuotes Then
                            strResultingPath = Chr(34) & strCurrPath & "\" & strFileName & Chr(34)
                        Else
                            strResultingPath = strCurrPath & "\" & strFileName
                        End If

                        If (Not mobjDiagnostics Is Nothing) Then
                            If (mobjDiagnostics.IsTraceOn()) Then
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "FOUND Target File (" & strFileName & ") in current Folder Path being examined!! -> strCurrentPath = [" & strCurrPath & "]", 0, 0, False, genmTraceLineColor.Black, True, False)
                            End If
                        End If

                        blnFound = True
                        'EXIT LOOP:
                        Exit While
                    End If

                    If (Not mobjDiagnostics Is Nothing) Then
                        If (mobjDiagnostics.IsTraceOn()) Then
                            mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "WARNING: Could NOT locate Target File (" & strFileName & ") -> strCurrentPath = [" & strCurrPath & "]", 0, 0, False, genmTraceLineColor.Black, True, False)
                        End If
                    End If

                    'EXIT LOOP:
                    Exit While
                Else
                    If FileExists(strCurrPath & "\" & strFileName, True, False) Then
                        'USE THIS PATH TO <<strFileName>>
                        If blnEncloseInDoubleQuotes Then
                            strResultingPath = Chr(34) & strCurrPath & "\" & strFileName & Chr(34)
                        Else
                            strResultingPath = strCurrPath & "\" & strFileName
                        End If

                        If (Not mobjDiagnostics Is Nothing) Then
                            If (mobjDiagnostics.IsTraceOn()) Then
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "FOUND Target File (" & strFileName & ") in current Folder Path being examined!! -> strCurrentPath = [" & strCurrPath & "]", 0, 0, False, genmTraceLineColor.Black, True, False)
                            End If
                        End If

                        blnFound = True
                        'EXIT LOOP:
                        Exit While
                    Else
                        If (Not mobjDiagnostics Is Nothing) Then
                            If (mobjDiagnostics.IsTraceOn()) Then
                                'STILL LOOKING:
                                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Could NOT locate Target File (" & strFileName & ") in current Folder being examined -> strCurrentPath = [" & strCurrPath & "] -> CONTINUE the search with the NEXT Folder ABOVE this one", 0, 0, False, genmTraceLineColor.Black, True, False)
                            End If
                        End If
                    End If
                End If
            End While
        End If

        If (Not mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn()) Then
                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "RETURN Resulting Path for the Target File (" & strFileName & ") -> [" & strResultingPath & "]", 0, 0, False, genmTraceLineColor.Black, True, False)
            End If
        End If
        GetExistingFilePath = strResultingPath

        On Error Resume Next

        Exit Function

processError:
        strErrDesc = Err.Description
        lngErrNumber = Err.Number

        '-----------------------------------------------------------------------------------------------------------
        ' Errors here are only logged.  If a problem occurs, then the caller to this sub
        ' will be repsonsible for catching errors if any need to be displayed for the user.
        ' ----------------------------------------------------------------------------------------------------------
        If (Not mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn()) Then
                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDesc & "'", 0, 0, False, genmTraceLineColor.Black, True, False)
            End If
        End If

        ' Resume Next continues after the failing statement, so the function still reaches its end
        ' and returns whatever path was set before the error.
        Resume Next

    End Function


    ''' <summary>
    ''' Maps a window to its process ID and hands that to GetProcessInfo, whose result is returned.
    ''' </summary>
    Private Function GetModuleInfo(ByVal hwndTarget As IntPtr,
                                   ByRef vstructProcInfo As modAPI_Windows.structProcInfo,
                                   Optional ByVal blnForceDiagnostics As Boolean = False) As Boolean

        Dim lngThreadID As Integer
        Dim lngProcessID As Integer

        On Error GoTo ErrorHandler

        GetModuleInfo = False

        lngProcessID = 1 '(We want both of these id's)

        ' GetWindowThreadProcessId returns the thread ID and writes the process ID back through
        ' its second argument. Only the process ID is used below.
        lngThreadID = GetWindowThreadProcessId(hwndTarget, lngProcessID)

        If (Not mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn()) And (mobjDiagnostics.LogHookedMsgs() Or blnForceDiagnostics) Then
                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Call to GetWindowThreadProcessId(" & Hex(hwndTarget.ToInt32) & ") " &
                        "Returned -> intThreadID=" & lngThreadID & " -> intProcessID=" & lngProcessID, 0, 0, False, genmTraceLineColor.Black, True, False)
            End If
        End If

        GetModuleInfo = GetProcessInfo(lngProcessID, vstructProcInfo)

        If (Not mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn()) And (mobjDiagnostics.LogHookedMsgs() Or blnForceDiagnostics) Then
                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Call to GetProcessInfo(intProcessID=" & lngProcessID & ") " &
                        "Returned -> GetModuleInfo=" & GetModuleInfo, 0, 0, False, genmTraceLineColor.Black, True, False)
            End If
        End If

        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If (Not mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn()) And (mobjDiagnostics.LogHookedMsgs() Or blnForceDiagnostics) Then
                mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, strErrDesc, 0, genmTraceLineColor.Red)
            End If
        End If
        ' Resume Next continues with the statement after the one that failed. The result stays
        ' False unless GetProcessInfo returned True.
        Resume Next


    End Function

    Private Sub InitializePixelsPerInchValues()
        Dim obj_Graphics As Graphics

        obj_Graphics = Nothing

        On Error GoTo ErrorHandler

        ' A Graphics for handle zero measures the screen. Its DpiX and DpiY are Single and CInt
        ' rounds them, for example 96.0 to 96 or 144.0 to 144.
        obj_Graphics = Graphics.FromHwnd(System.IntPtr.Zero)
        mintPixelsPerInchX = CInt(obj_Graphics.DpiX)
        mintPixelsPerInchY = CInt(obj_Graphics.DpiY)

        ' The Graphics holds a device context, so it is disposed as soon as both values are read.
        On Error Resume Next
        If Not obj_Graphics Is Nothing Then
            obj_Graphics.Dispose()
            obj_Graphics = Nothing
        End If

        Exit Sub

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If (Not mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn()) Then
                mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrNumber, strErrDesc, 0, genmTraceLineColor.Red)
            End If
        End If
        ' Resume Next skips each failing step. If the Graphics cannot be created, both fields keep
        ' their earlier values, 0 before the first success.
        Resume Next


    End Sub

End Class
End Namespace
