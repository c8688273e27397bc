' Wraps Win32 window calls, file renaming, process launching and screenshot entry points as
' members of the CWin32Helper partial class. Most methods first set a failure value as the return,
' delegate the real work to the shared mobjFenreBex object or to helper methods of this class, and
' on any runtime error record the error number and text through mobjDiagnostics, but only while
' tracing is on. That leaves the failure value as the result. The two SaveScreenshot overloads
' turn a window handle or an explicit box into a RECT and pass every option on to the RECT-taking
' SaveScreenshot overload.
Option Strict Off
Option Explicit On

Imports FenreBex.modAPI_Windows

Namespace FTWin32
    Partial Public Class CWin32Helper

        ''' <summary>
        ''' Renames a file's copy in the virtual directory, not the file itself, by adding "_OLD" to
        ''' its base name. This happens only on operating systems that
        ''' IsRestrictedFolderOperatingSystem reports as restricted. It returns True only when the
        ''' mapped folder exists, the mapped file exists and RenameFile succeeds. Every other
        ''' outcome, including a runtime error, returns False.
        ''' </summary>
        Public Function RenameVirtualDirectoryFile(ByVal strFileToRename As String, Optional ByVal VirtualDirectoryExists As Boolean = False) As Boolean
            Dim strVirtualDirectory As String = String.Empty
            Dim strVirtualFilePath As String = String.Empty
            Dim strRelativePath As String = String.Empty
            Dim strFolder As String = String.Empty
            Dim strFileName As String = String.Empty
            Dim strExtension As String = String.Empty
            Dim intDrivePos As Integer = 0
            Dim intErrNumber As Integer
            Dim strErrDescription As String

            On Error GoTo ErrorHandler

            RenameVirtualDirectoryFile = False

            If IsRestrictedFolderOperatingSystem() Then
                strVirtualDirectory = GetVirtualDirectory()
                ' InStr is 1-based, so for "C:\Data\a.ini" the position is 2 and Right keeps Len-3
                ' characters, "Data\a.ini". A path without ":\" gives 0, and only its first
                ' character is dropped.
                intDrivePos = InStr(strFileToRename, ":\")
                strRelativePath = Right(strFileToRename, Len(strFileToRename) - (intDrivePos + 1))
                ' The virtual directory is joined by plain concatenation, so it has to end with a
                ' path separator for the result to be a valid path.
                strVirtualFilePath = strVirtualDirectory & strRelativePath

                ' GetPathElements splits the mapped path into its folder, base name and extension.
                ' The new name is rebuilt from the base name and extension, so the "_OLD" tag
                ' lands before the extension.
                GetPathElements(strVirtualFilePath, strFolder, strFileName, strExtension, "", False)
                strFileName = strFileName & "_OLD" & strExtension

                If System.IO.Directory.Exists(strFolder) Then
                    VirtualDirectoryExists = True
                    If FileExists(strVirtualFilePath, True, False) Then
                        ' RenameFile gets the full old path but only the new bare file name, so
                        ' the renamed file stays in the same folder.
                        If RenameFile(strVirtualFilePath, strFileName) Then
                            RenameVirtualDirectoryFile = True
                        End If
                    End If
                End If
            End If

ExitHandler:
            On Error Resume Next
            Exit Function

ErrorHandler:
            ' Err is copied at once, before the trace call can run other code that might reset it.
            intErrNumber = Err.Number
            strErrDescription = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
            End If
            GoTo ExitHandler
        End Function

        ''' <summary>
        ''' Rounds dblValue up to the next multiple of dblRoundIncrement. For (7, 5), 7 Mod 5 = 2,
        ''' 5-2 = 3, 3 Mod 5 = 3, giving 10.
        ''' </summary>
        Public Function RoundUp(ByVal dblValue As Double, ByVal dblRoundIncrement As Double) As Double
            On Error Resume Next

            ' The outer Mod keeps exact multiples unchanged: for (10, 5) the gap is 5 Mod 5 = 0,
            ' so the result stays 10 instead of becoming 15. With Double operands, a zero
            ' increment gives NaN rather than raising an error.
            RoundUp = dblValue + (dblRoundIncrement - dblValue Mod dblRoundIncrement) Mod dblRoundIncrement

            On Error Resume Next
        End Function

        ''' <summary>
        ''' Selects a GDI object into a device context through mobjFenreBex and returns the handle
        ''' it gives back. With tracing on, that handle is also logged in hexadecimal.
        ''' </summary>
        Public Function SelectObject(ByVal hDC As IntPtr, ByVal hgdiobj As IntPtr) As IntPtr
            On Error GoTo ErrorHandler

            SelectObject = mobjFenreBex.SelectObject_API(hDC, hgdiobj)
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Call to mobjFenreBex.SelectObject_API() Returned -> " & Hex(SelectObject.ToInt32()).ToString(), 1, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
            End If

            On Error Resume Next
            Exit Function

' This handler does not jump to an exit label. Control falls through to End Function, and the
' function returns whatever had been assigned before the error.
ErrorHandler:
            Dim intErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End Function

        ''' <summary>
        ''' Moves the cursor to the given screen coordinates through mobjFenreBex. Any error is
        ''' traced and returns False.
        ''' </summary>
        Public Function SetCursorPos(ByVal intScreenX As Integer, ByVal intScreenY As Integer) As Boolean
            On Error GoTo ErrorHandler

            ' The False default matters only when the call below raises an error, because that
            ' path leaves the result unassigned.
            SetCursorPos = False
            SetCursorPos = mobjFenreBex.SetCursorPos_API(intScreenX, intScreenY)

ExitHandler:
            On Error Resume Next
            Exit Function

ErrorHandler:
            Dim intErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
            End If
            GoTo ExitHandler
        End Function

        ''' <summary>
        ''' Gives keyboard focus to hwndTarget through mobjFenreBex and returns the handle it gives
        ''' back. IntPtr.Zero stands for both failure and an error.
        ''' </summary>
        Public Function SetFocus(ByVal hwndTarget As IntPtr) As IntPtr
            On Error GoTo ErrorHandler

            SetFocus = IntPtr.Zero
            SetFocus = mobjFenreBex.SetFocus_API(hwndTarget)

ExitHandler:
            On Error Resume Next
            Exit Function

ErrorHandler:
            Dim intErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
            End If
            GoTo ExitHandler
        End Function

        ''' <summary>
        ''' Brings hwndTarget to the foreground through mobjFenreBex. The Boolean comes straight
        ''' from the wrapper, and an error returns False.
        ''' </summary>
        Public Function SetForegroundWindow(ByVal hwndTarget As IntPtr) As Boolean
            On Error GoTo ErrorHandler

            SetForegroundWindow = False
            SetForegroundWindow = mobjFenreBex.SetForegroundWindow_API(hwndTarget)

ExitHandler:
            On Error Resume Next
            Exit Function

ErrorHandler:
            Dim intErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
            End If
            GoTo ExitHandler
        End Function

        ''' <summary>
        ''' Passes position, size, z-order anchor and the genmSetWindowPos flags to mobjFenreBex
        ''' unchanged. No coordinates are checked or converted here.
        ''' </summary>
        Public Function SetWindowPos(ByVal hwndTarget As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal intLeft As Integer, ByVal intTop As Integer, ByVal intWidth As Integer, ByVal intHeight As Integer, ByVal venmSetWindowPos As FenreBex.genmSetWindowPos) As Boolean
            On Error GoTo ErrorHandler

            SetWindowPos = False
            SetWindowPos = mobjFenreBex.SetWindowPos_API(hwndTarget, hWndInsertAfter, intLeft, intTop, intWidth, intHeight, venmSetWindowPos)

ExitHandler:
            On Error Resume Next
            Exit Function

ErrorHandler:
            Dim intErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
            End If
            GoTo ExitHandler
        End Function

        ''' <summary>
        ''' Shows, hides or changes the state of a window according to venmShowWindow and waits for
        ''' the wrapper's result.
        ''' </summary>
        Public Function ShowWindow(ByVal hwndTarget As IntPtr, ByVal venmShowWindow As FenreBex.genmShowWindow) As Boolean
            On Error GoTo ErrorHandler

            ShowWindow = False
            ShowWindow = mobjFenreBex.ShowWindow_API(hwndTarget, venmShowWindow)

ExitHandler:
            On Error Resume Next
            Exit Function

ErrorHandler:
            Dim intErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
            End If
            GoTo ExitHandler
        End Function

        ''' <summary>
        ''' Same as ShowWindow, but through the asynchronous wrapper. The Boolean reflects only what
        ''' that wrapper returns.
        ''' </summary>
        Public Function ShowWindowAsync(ByVal hwndTarget As IntPtr, ByVal venmShowWindow As FenreBex.genmShowWindow) As Boolean
            On Error GoTo ErrorHandler

            ShowWindowAsync = False
            ShowWindowAsync = mobjFenreBex.ShowWindowAsync_API(hwndTarget, venmShowWindow)

ExitHandler:
            On Error Resume Next
            Exit Function

ErrorHandler:
            Dim intErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
            End If
            GoTo ExitHandler
        End Function

        ''' <summary>
        ''' Makes sure Foxtrot64.exe is running, and only on 64-bit Windows, otherwise returning
        ''' False. If a running instance is found, it returns True without launching anything.
        ''' Otherwise it starts the exe from strDirectory, or from the folder of the executing
        ''' assembly when none is given. It then polls until the process is detected or about 30000
        ''' timer units pass.
        ''' </summary>
        Public Function StartFoxtrot64Exe(Optional ByVal strDirectory As String = "", Optional ByVal strArguments As String = "") As Boolean
            Dim objProcess As System.Diagnostics.Process = Nothing
            Dim strExePath As String = ""
            Dim hwndFoxtrot64 As IntPtr = IntPtr.Zero
            Dim strFileName As String = ""
            Dim strExtension As String = ""
            Dim intErrNumber As Integer
            Dim strErrDescription As String

            On Error GoTo ErrorHandler

            StartFoxtrot64Exe = False

            If mobjFenreBex.OperatingSystemBitness = GalvoTra.genmOperatingSystemBitness.Bit64 Then
                If strDirectory = "" Then
                    ' Only the folder part is used. strFileName and strExtension receive the
                    ' assembly's own name and are ignored afterwards.
                    GetPathElements(System.Reflection.Assembly.GetExecutingAssembly().Location, strDirectory, strFileName, strExtension, "", False)
                    If Not DirectoryExists(strDirectory) Then
                        GoTo ExitHandler
                    End If
                End If

                ' This first check uses the class's own IsFoxtrot64ExeRunning. The polling below
                ' uses mobjFenreBex's version, which takes a window handle argument.
                If Not IsFoxtrot64ExeRunning() Then
                    strExePath = FinishPath(strDirectory, "Foxtrot64.exe")
                    If FileExists(strExePath, True, False) Then
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Use System.Diagnostics.Process to Launch Application -> [" & strExePath & "] -> strArguments=[" & strArguments & "]", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                        End If

                        objProcess = New System.Diagnostics.Process
                        Dim objPauseTimer As FTTimer.CHighPerformanceTimer
                        Dim objElapsedTimer As FTTimer.CHighPerformanceTimer

                        With objProcess
                            .StartInfo.Arguments = strArguments
                            .StartInfo.FileName = strExePath
                            .StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal
                            ' UseShellExecute lets the shell start the exe, and the window style
                            ' takes effect through it. Arguments pass through unchanged.
                            .StartInfo.UseShellExecute = True
                            .Start()
                        End With

                        objPauseTimer = New FTTimer.CHighPerformanceTimer
                        objElapsedTimer = New FTTimer.CHighPerformanceTimer
                        objElapsedTimer.StartTimer()

                        ' Polls with 200-unit pauses while the elapsed timer reads 30000 or less.
                        ' The loop exits as soon as mobjFenreBex reports the exe running.
                        Do While objElapsedTimer.CalculateElapsedTime(False, "") <= 30000
                            If Not mobjFenreBex.IsFoxtrot64ExeRunning(hwndFoxtrot64) Then
                                objPauseTimer.Pause(200, 0)
                            Else
                                Exit Do
                            End If
                        Loop

                        ' The result comes from a fresh check after the loop, so a timeout and a
                        ' late start are told apart by this call alone.
                        If mobjFenreBex.IsFoxtrot64ExeRunning(hwndFoxtrot64) Then
                            StartFoxtrot64Exe = True
                        End If
                    Else
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "WARNING: Foxtrot64.exe does NOT exist -> Failed to LAUNCH Application -> [" & strExePath & "]", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                        End If
                    End If
                Else
                    ' An instance that is already running counts as success, so callers can call
                    ' this method again and again without starting duplicates.
                    StartFoxtrot64Exe = True
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Foxtrot64.exe is ALREADY Running!", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                    End If
                End If
            End If

ExitHandler:
            On Error Resume Next
            ' Disposing the Process object frees only this process's handle to it. The launched
            ' application keeps running.
            If objProcess IsNot Nothing Then objProcess.Dispose()
            objProcess = Nothing
            Exit Function

ErrorHandler:
            intErrNumber = Err.Number
            strErrDescription = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
            End If
            GoTo ExitHandler
        End Function

        ''' <summary>
        ''' Starts or stops the 64-bit message hook through mobjFenreBex, but only when the OS is
        ''' reported as Bit64. On Bit32, or any other value, it returns False and leaves
        ''' shrtReturnCode as the caller passed it.
        ''' </summary>
        Public Function StartMsgHook_64Bit(ByVal blnStartMsgHook As Boolean, ByRef shrtReturnCode As Short) As Boolean
            On Error GoTo ErrorHandler

            StartMsgHook_64Bit = False

            Select Case mobjFenreBex.OperatingSystemBitness
                Case GalvoTra.genmOperatingSystemBitness.Bit32
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjFenreBex.OperatingSystemBitness => FenreBex.genmOperatingSystemBitness.Bit32 (32 Bit Windows)", 1, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                    End If
                Case GalvoTra.genmOperatingSystemBitness.Bit64
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjFenreBex.OperatingSystemBitness => FenreBex.genmOperatingSystemBitness.Bit64 (64 Bit Windows)", 1, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                    End If
                    StartMsgHook_64Bit = mobjFenreBex.StartMsgHook_64Bit(blnStartMsgHook, shrtReturnCode)
            End Select

            ' Logs the request flag, the result and the return code together, after either branch,
            ' so 32-bit calls are traced as well.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "blnStartMsgHook=" & CStr(blnStartMsgHook) & " -> FunctionReturn=" & CStr(StartMsgHook_64Bit) & " -> shrtReturnCode=[" & CStr(shrtReturnCode) & "]", 1, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
            End If

            On Error Resume Next
            Exit Function

ErrorHandler:
            Dim intErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End Function

        ''' <summary>
        ''' Starts a program, document or URL by name through Process.Start. It returns True only
        ''' when a Process object comes back, and Process.Start returns Nothing when no new process
        ''' is started.
        ''' </summary>
        Public Function StartProcess(ByVal strProcessName As String) As Boolean
            Dim objProcess As System.Diagnostics.Process
            Dim blnResult As Boolean = False

            On Error GoTo ErrorHandler

            objProcess = System.Diagnostics.Process.Start(strProcessName)

            ' From here on, errors are ignored, so disposing the Process object cannot turn a
            ' successful start into an error.
            On Error Resume Next
            If objProcess IsNot Nothing Then
                blnResult = True
                objProcess.Dispose()
            End If
            StartProcess = blnResult
            Exit Function

ErrorHandler:
            Dim intErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
            End If
            ' Resume Next continues after the failed Start call with objProcess still Nothing, so
            ' the function returns False.
            Resume Next
        End Function

        ''' <summary>
        ''' Parses loosely formatted Boolean text. All "#" characters are removed first, so
        ''' "#FALSE#" becomes "FALSE" and returns False.
        ''' </summary>
        Public Function strBool(ByVal strNBool As String) As Boolean
            On Error GoTo ErrorHandler

            strBool = False
            strNBool = RemoveChar(strNBool, "#")
            ' False when the text starts with "fals" in any case, or equals "0", or is empty after
            ' the "#" removal. Everything else is True, including "no", "off" and " 0" with a
            ' leading space.
            If UCase(Mid(strNBool, 1, 4)) = "FALS" Or strNBool = "0" Or strNBool = "" Then
                strBool = False
            Else
                strBool = True
            End If

ExitHandler:
            On Error Resume Next
            Exit Function

ErrorHandler:
            Dim intErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
            End If
            GoTo ExitHandler
        End Function

        ''' <summary>
        ''' Returns the part of the string before the first null character. "abc" &amp; vbNullChar
        ''' &amp; "junk" gives "abc", and a string with no null comes back whole.
        ''' </summary>
        Public Function StripNulls(ByVal strStringToStrip As String) As String
            On Error GoTo ErrorHandler

            Dim strResult As String = ""
            Dim strChar As String
            Dim intErrNumber As Integer
            Dim strErrDescription As String

            ' Len of Nothing is 0, so a Nothing input skips the loop and returns an empty string.
            For intIndex As Integer = 1 To Len(strStringToStrip)
                strChar = Mid(strStringToStrip, intIndex, 1)
                If strChar = vbNullChar Then
                    Exit For
                End If
                strResult &= strChar
            Next

            StripNulls = strResult
            Exit Function

ErrorHandler:
            intErrNumber = Err.Number
            strErrDescription = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
            End If
            ' After an error, Resume Next carries on from the next statement, so the loop keeps
            ' building the result.
            Resume Next
        End Function

        ''' <summary>
        ''' Converts decimal text to upper-case hexadecimal text. "255" gives "FF" and "-1" gives
        ''' "FFFFFFFF", because CInt makes it a 32-bit Integer.
        ''' </summary>
        Public Function StrToHexStr(ByVal strInt As String) As String
            On Error GoTo ErrorHandler

            ' The input is stored as the result first. If CInt fails on non-numeric or
            ' out-of-range text, the handler runs and the original string is returned unchanged.
            StrToHexStr = strInt
            ' CInt rounds fractional text half to even, so "2.5" gives "2" and "3.5" gives "4".
            Return Hex(CInt(strInt))

ErrorHandler:
            Dim intErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End Function

        ''' <summary>
        ''' Captures a window by reading its screen rectangle and passing it, with every option, to
        ''' the RECT overload. objImageVeiwerBitmap is passed on ByRef, so a bitmap the inner
        ''' overload assigns comes back to this caller.
        ''' </summary>
        Public Function SaveScreenshot(ByVal hwndTarget As IntPtr, ByVal strFullFilePath As String, ByVal venmImageFormat As GalvoTra.genmScreenshotFileFormat, Optional ByVal blnAddNoteSection As Boolean = False, Optional ByVal strNotes As String = "", Optional ByVal intResizeScale As Integer = 100, Optional ByVal blnAddWatermark As Boolean = False, Optional ByVal strWatermarkText As String = "", Optional ByVal venmWatermarkFontColor As GalvoTra.genmScreenshotWatermarkFontColor = GalvoTra.genmScreenshotWatermarkFontColor.Black, Optional ByVal strWatermarkFontName As String = "Verdana", Optional ByVal intWatermarkFontSize As Integer = 26, Optional ByVal intWatermarkVisibility As Integer = 18, Optional ByVal intWatermarkRotation As Integer = -7, Optional ByVal blnConvertToGrayscale As Boolean = False, Optional ByVal intDelayMilliseconds As Integer = 0, Optional ByVal blnOpenInImageViewer As Boolean = False, Optional ByRef objImageVeiwerBitmap As System.Drawing.Bitmap = Nothing) As Boolean
            Dim udtRect As RECT
            Dim blnResult As Boolean = False
            Dim intErrNumber As Integer
            Dim strErrDescription As String

            On Error GoTo ErrorHandler

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.Black)
            End If

            ' If the rectangle cannot be read, no capture is attempted and blnResult stays False.
            ' The failure is only traced.
            If Not GetWindowScreenRect(hwndTarget, udtRect) Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Call to GetWindowScreenRect() FAILED!", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                End If
            Else
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Call to GetWindowScreenRect() successful.", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                End If
                blnResult = SaveScreenshot(udtRect, strFullFilePath, venmImageFormat, blnAddNoteSection, strNotes, intResizeScale, blnAddWatermark, strWatermarkText, venmWatermarkFontColor, strWatermarkFontName, intWatermarkFontSize, intWatermarkVisibility, intWatermarkRotation, blnConvertToGrayscale, intDelayMilliseconds, blnOpenInImageViewer, objImageVeiwerBitmap)
            End If

' Both normal completion and the error handler end here, so every call gets a matching return
' trace and exit trace.
ExitHandler:
            On Error Resume Next
            udtRect = Nothing
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & blnResult.ToString() & " -> (blnResult = " & blnResult.ToString() & ")", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.Black)
            End If
            Return blnResult

ErrorHandler:
            intErrNumber = Err.Number
            strErrDescription = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
            End If
            GoTo ExitHandler
        End Function

        ''' <summary>
        ''' Captures a screen area given as origin and size by turning it into a RECT and passing it
        ''' on with all options unchanged.
        ''' </summary>
        Public Function SaveScreenshot(ByVal intScreenX As Integer, ByVal intScreenY As Integer, ByVal intWidth As Integer, ByVal intHeight As Integer, ByVal strFullFilePath As String, ByVal venmImageFormat As GalvoTra.genmScreenshotFileFormat, Optional ByVal blnAddNoteSection As Boolean = False, Optional ByVal strNotes As String = "", Optional ByVal intResizeScale As Integer = 100, Optional ByVal blnAddWatermark As Boolean = False, Optional ByVal strWatermarkText As String = "", Optional ByVal venmWatermarkFontColor As GalvoTra.genmScreenshotWatermarkFontColor = GalvoTra.genmScreenshotWatermarkFontColor.Black, Optional ByVal strWatermarkFontName As String = "Verdana", Optional ByVal intWatermarkFontSize As Integer = 26, Optional ByVal intWatermarkVisibility As Integer = 18, Optional ByVal intWatermarkRotation As Integer = -7, Optional ByVal blnConvertToGrayscale As Boolean = False, Optional ByVal intDelayMilliseconds As Integer = 0, Optional ByVal blnOpenInImageViewer As Boolean = False, Optional ByRef objImageViewerBitmap As System.Drawing.Bitmap = Nothing) As Boolean
            Dim udtRect As RECT
            Dim blnResult As Boolean = False
            Dim intErrNumber As Integer
            Dim strErrDescription As String

            On Error GoTo ErrorHandler

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.Black)
            End If

            udtRect.Left = intScreenX
            udtRect.Top = intScreenY
            ' RECT stores edges, not sizes. For (100, 50, 640, 480) the rectangle is Left 100, Top
            ' 50, Right 740, Bottom 530.
            udtRect.Right = udtRect.Left + intWidth
            udtRect.Bottom = udtRect.Top + intHeight

            ' The result and any assigned bitmap come entirely from the RECT overload. This
            ' overload adds only the conversion and the tracing.
            blnResult = SaveScreenshot(udtRect, strFullFilePath, venmImageFormat, blnAddNoteSection, strNotes, intResizeScale, blnAddWatermark, strWatermarkText, venmWatermarkFontColor, strWatermarkFontName, intWatermarkFontSize, intWatermarkVisibility, intWatermarkRotation, blnConvertToGrayscale, intDelayMilliseconds, blnOpenInImageViewer, objImageViewerBitmap)

ExitHandler:
            On Error Resume Next
            ' The RECT is reset before leaving. It is a local value and is not passed back to the
            ' caller.
            udtRect = Nothing
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & blnResult.ToString() & " -> (blnResult = " & blnResult.ToString() & ")", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.Black)
            End If
            Return blnResult

' Errors here are only traced, then control goes to ExitHandler, so the method returns blnResult,
' which stays False unless the inner call has already finished.
ErrorHandler:
            intErrNumber = Err.Number
            strErrDescription = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
            End If
            GoTo ExitHandler
        End Function

    End Class

End Namespace
