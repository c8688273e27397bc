Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text
Namespace FTWin32
Partial Public Class CWin32Helper

#Region "Private Variables"
#End Region 'Private Variables

    Public Function GetTempPath() As String
        On Error GoTo ErrorHandler

        GetTempPath = ""

        'NOTE: In VB6 The GetTempPath() API call was used to get the
        '       path to the temp directory.  This function required that you pass in the maximum size
        '       of the string to returned, though VB6 requires a string to be a maximum of 64K in size.
        '       Now in VB.NET we have to worry about nothing, we simply call a function which is part
        '       of the System namespace that returns a string that is of a size to fit the passed in
        '       environment variable.  Everything is taken care of.

        ' We must now use the GetTempPath environment variable 
        GetTempPath = System.IO.Path.GetTempPath()

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        ' Execution continues after the failing statement, so the return value is whatever was
        ' assigned last, "" by default.
        Resume Next

    End Function

    Public Function GetTopAppWindow(ByVal hwndTarget As IntPtr) As IntPtr
        On Error GoTo ErrorHandler

        ' Set default return value
        GetTopAppWindow = hwndTarget

        ' A zero handle is returned as is, without calling GetAncestor.
        If hwndTarget.Equals(IntPtr.Zero) Then

        Else
            ' Get the root owner window of the passed in hwndTarget (GA_ROOTOWNER)
            GetTopAppWindow = GetAncestor(hwndTarget, 3)
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        Resume Next

    End Function

    Public Function GetTopParentWindow(ByVal hwndTarget As IntPtr) As IntPtr
        On Error GoTo ErrorHandler

        ' Declare local variables
        Dim hwndParentWindow As IntPtr

        ' Set default return value
        GetTopParentWindow = hwndTarget

        If hwndTarget.Equals(IntPtr.Zero) Then

        Else
            hwndParentWindow = MyGetParent(hwndTarget)
            ' Walks up until there is no parent and returns the last non-zero handle. A window
            ' with no parent returns itself.
            While Not hwndParentWindow.Equals(IntPtr.Zero)
                GetTopParentWindow = hwndParentWindow
                hwndParentWindow = MyGetParent(hwndParentWindow)
            End While
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        Resume Next

    End Function

    Public Function GetUNCPath(ByVal strDrive As String, Optional ByRef strMachineName As String = "") As String
        ' This function retreives the UNC Path from the current machine based on the passed in Drive/Path.  It
        ' also returns the Machine Name as a second (optional) Parameter (strMachineName).

        On Error GoTo ErrorHandler

        GetUNCPath = ""
        strMachineName = ""

        ' This function gets the UNC Path of ths passed in Drive/Path
        ' NOTE: The drive letter NEEDS to be included on this URL FROM THE ROOT LEVEL
        Dim drive As String = VB.Left(VB.Trim(strDrive), 2)
        Dim sb As StringBuilder
        Dim res As Integer
        sb = New StringBuilder(80)

        ' Get the UNC Path information
        res = WNetGetConnection(drive, sb, sb.Capacity)

        Dim intSlashIndex As Integer
        Dim intNextSlashIndex As Integer

        If res = NO_ERROR Then
            ' Parse off everything after the ending Null (ignore it)
            intSlashIndex = InStr(1, sb.ToString, vbNullChar)
            ' No terminating null found, so the whole buffer text is used.
            If intSlashIndex = 0 Then intSlashIndex = Len(sb.ToString) + 1
            GetUNCPath = Trim(Mid(sb.ToString, 1, intSlashIndex - 1))

            ' Set the machine name
            strMachineName = Mid(GetUNCPath, 3)
            ' Find the next '\' character in the string
            intNextSlashIndex = InStr(1, strMachineName, "\")
            ' From "\\server\share", skipping the leading "\\" leaves "server\share", and the text
            ' before the next backslash gives "server". Without a backslash after the server name,
            ' the machine name is cleared.
            If intNextSlashIndex > 1 Then
                ' Parse everything after the next backslash out (ignore it)
                strMachineName = Left(strMachineName, intNextSlashIndex - 1)

                Exit Function
            Else
                strMachineName = ""
                Exit Function
            End If
        End If
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        Exit Function

    End Function

    Public Function GetWindowScreenRect(ByVal hwndTarget As IntPtr, ByRef rectWindow As RECT) As Boolean
        Dim rectAPI As FenreBex.StructTypes.RECT
        On Error GoTo ErrorHandler

        GetWindowScreenRect = False

        ' A zero handle returns False without calling the API, and rectWindow is left as passed
        ' in.
        If hwndTarget.Equals(IntPtr.Zero) Then

        ElseIf mobjFenreBex.GetWindowScreenRect(hwndTarget, rectAPI) Then
            Call Copy_FenreBexRect_To_FTWin32Rect(rectAPI, rectWindow)
            GetWindowScreenRect = True
        End If
        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Outputs are uppercase with a trailing backslash, and are set only when both the Program
    ''' Files and System folders resolve. Otherwise all three stay "" and the result is False.
    ''' </summary>
    Public Function GetWindowsRestrictedFolder(ByRef strWindows As String, ByRef strProgramFiles As String, ByRef strProgramFilesX86 As String) As Boolean
        Dim strProgramFiles_Non_X86 As String = String.Empty
        Dim strProgramFiles_X86 As String = String.Empty
        Dim strSystemPath_TempString As String = String.Empty

        On Error GoTo ErrorHandler

        ' set any variables
        GetWindowsRestrictedFolder = False
        strProgramFilesX86 = ""
        strProgramFiles = ""
        strWindows = ""

        ' get the windows restricted directory name
        strProgramFiles_Non_X86 = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        strProgramFiles_Non_X86 = UCase(strProgramFiles_Non_X86)
        strProgramFiles_Non_X86 = Trim(strProgramFiles_Non_X86)

        ' NOTE: The Program Files folder returned in VB6 was always non-(x86).  
        '       In VB.NET it returns Program Files if the returned path is running as an x64 computer, 
        '       and Program Files (x86).  For this reason this functionality was changed

        strSystemPath_TempString = System.Environment.GetFolderPath(Environment.SpecialFolder.System)
        strSystemPath_TempString = UCase(strSystemPath_TempString)
        strSystemPath_TempString = Trim(strSystemPath_TempString)

        If Len(strProgramFiles_Non_X86) = 0 Then
            GoTo Exit_Function
        End If

        Dim intSlashLocation As Integer = 0

        ' Both paths were uppercased above, so the uppercase " (X86)" matches either case returned
        ' by the system.
        intSlashLocation = InStr(strProgramFiles_Non_X86, " (X86)")

        ' Derives the other Program Files folder from whichever one was returned, e.g. "C:\PROGRAM
        ' FILES (X86)" gives "C:\PROGRAM FILES", and "C:\PROGRAM FILES" gives "C:\PROGRAM FILES
        ' (X86)".
        If intSlashLocation > 0 Then
            strProgramFiles_X86 = strProgramFiles_Non_X86
            strProgramFiles_Non_X86 = Left(strProgramFiles_Non_X86, intSlashLocation - 1)
        Else
            strProgramFiles_X86 = strProgramFiles_Non_X86 & " (X86)"
        End If

        If Len(strSystemPath_TempString) = 0 Then
            GoTo Exit_Function
        End If

        intSlashLocation = InStr(strSystemPath_TempString, ":\WINDOWS")

        If intSlashLocation > 0 Then
            ' Keeps the first 10 characters, i.e. the drive letter plus ":\WINDOWS", e.g.
            ' "C:\WINDOWS\SYSTEM32" becomes "C:\WINDOWS". The match position found above is not
            ' used, so this assumes a one-letter drive.
            strSystemPath_TempString = Left(strSystemPath_TempString, Len(":\Windows") + 1)
            strProgramFilesX86 = strProgramFiles_X86 & "\"
            strProgramFiles = strProgramFiles_Non_X86 & "\"
            strWindows = strSystemPath_TempString & "\"
            GetWindowsRestrictedFolder = True
        End If

Exit_Function:
        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        On Error Resume Next
        Exit Function

    End Function


    Public Function GetWindowsDirectory() As String
        On Error GoTo ErrorHandler
        GetWindowsDirectory = ""
        GetWindowsDirectory = mobjFenreBex.GetWindowsDirectory

' This label is also reached by falling through after a successful call. Either way, the value set
' before any error is returned, and nothing is logged.
ErrorHandler:
        On Error Resume Next
        Exit Function

    End Function

    Public Function GetWindowsStartupPath() As String
        Try
            ' Returns the current user's Startup folder, or "" if the lookup throws. Where the system
            ' names none (Mono on Linux), it is the desktop session's autostart folder, the folder
            ' WScript.Shell's SpecialFolders("Startup") names.
            Dim strStartupPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Startup) 'Just the startup folder of the user
            If strStartupPath = "" Then strStartupPath = Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "autostart")
            Return strStartupPath
        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error = '" & ex.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.gTLC_Black, True, False)
                End If
            End If
            Return ""
        End Try

    End Function

    Public Function GetWindowThreadProcessId(ByVal hwndTargetWindow As IntPtr, ByRef intProcessID As Integer) As Integer
        On Error GoTo ErrorHandler

        Dim uintProcessID As UInteger = 0
        ' The function result is the thread id. The process id comes back only through
        ' intProcessID.
        GetWindowThreadProcessId = mobjFenreBex.GetWindowThreadProcessId_API(hwndTargetWindow, uintProcessID)
        ' Under Option Strict Off this narrows UInteger to Integer implicitly. A value above
        ' Integer.MaxValue raises an overflow, which is logged, and intProcessID keeps its
        ' previous value.
        intProcessID = uintProcessID

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        On Error Resume Next
        Exit Function
    End Function

    Public Function GetWindowsUserName() As String
        On Error GoTo ErrorHandler

        GetWindowsUserName = ""
        GetWindowsUserName = mobjFenreBex.GetUserName
        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        On Error Resume Next
        Exit Function
    End Function

    Public Function GetWndCaption(ByVal hwndTarget As IntPtr, Optional ByVal blnPasswordSensitive As Boolean = False, Optional ByVal venmGetWindowCaptionMethod As GalvoTra.genmGetWindowCaptionMethod = GalvoTra.genmGetWindowCaptionMethod.gWCap_InternalGetWindowText) As String
        On Error GoTo ErrorHandler
        Dim strWinCaption As String = String.Empty
        Dim lngValue As Integer
        Dim lngReturn As IntPtr
        Dim lngResult As IntPtr
        Dim lngStyles As Integer
        Dim blnSuccessful As Boolean
        GetWndCaption = ""

        ' Get the window caption
        Select Case venmGetWindowCaptionMethod
            Case GalvoTra.genmGetWindowCaptionMethod.gWCap_InternalGetWindowText
                strWinCaption = Get_WindowText(hwndTarget, blnSuccessful)
                If blnSuccessful = False Then
                    ' our method failed, try the old fashioned way
                    strWinCaption = mobjFenreBex.GetWindowCaption_InternalGetWindowText(hwndTarget)
                End If
            Case GalvoTra.genmGetWindowCaptionMethod.gWCap_InternalGetWindowTextLength
                ' use the internal method
                strWinCaption = mobjFenreBex.GetWindowCaption_InternalGetWindowText(hwndTarget)
        End Select

        ' Handle password-sensitive windows
        If blnPasswordSensitive = True Then
            ' in some versions password characters are returned, rather than the true window caption, 
            ' as a security precaution

            ' This code replaces the unknown characters, which represent the password
            lngResult = SendMessageTimeout(hwndTarget, &HD2, IntPtr.Zero, IntPtr.Zero, FenreBex.genmSendMessageTimeoutFlags.SMTO_BLOCK Or FenreBex.genmSendMessageTimeoutFlags.SMTO_ABORTIFHUNG Or FenreBex.genmSendMessageTimeoutFlags.SMTO_NOTIMEOUTIFNOTHUNG Or FenreBex.genmSendMessageTimeoutFlags.SMTO_ERRORONEXIT, 5000, lngReturn) ' EM_GETPASSWORDCHAR
            ' SendMessageTimeout returns zero on failure or timeout. With SMTO_ABORTIFHUNG and a
            ' 5000 ms limit, a hung target cannot block this call forever.
            If lngResult = IntPtr.Zero Then
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Call to SendMessageTimeout(" & Hex(hwndTarget.ToInt32) & ") FAILED -> Error code:" & Marshal.GetLastWin32Error.ToString, 0, 0, False, GalvoTra.genmTraceLineColor.gTLC_Black, True, False)
                    End If
                End If
                ' Jumping here skips the assignment below, so a failed password-character query
                ' returns "" even when a caption was already read.
                GoTo Exit_Function
            Else
                lngValue = lngReturn.ToInt32
                ' A zero reply means the control has no password character, so the caption read
                ' above is returned unchanged.
                If lngValue Then
                    ' we will assume the string is not Unicode

                    lngStyles = GetWindowLong(hwndTarget, GWL_STYLE)
                    ' Masking applies only to single-line edits. Every character is replaced by
                    ' the mask character, so the length is kept, e.g. a 6-character caption with
                    ' mask "*" becomes "******".
                    If (lngStyles And 4) = 0 Then ' ES_MULTILINE not set
                        ' replace the password characters with our user defined password-character (ie. the mask character, which is ALWAYS ascii)
                        strWinCaption = New String(Chr(lngValue), strWinCaption.Length)
                    End If
                End If
            End If
        End If

        GetWndCaption = strWinCaption
Exit_Function:
        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        Resume Next

    End Function

    Public Function GetWndClassName(ByVal hwnd As IntPtr) As String
        On Error GoTo ErrorHandler
        Dim strClassName As StringBuilder

        ' GetClassName's result is ignored. On failure the buffer is empty and "" is returned.
        strClassName = New StringBuilder(255)
        GetClassName(hwnd, strClassName, strClassName.Capacity)
        GetWndClassName = strClassName.ToString

        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Returns GetLocalExePath unless the OS is Vista or Windows 7 and the exe sits under Program
    ''' Files (x86). In that case it returns the deepest mirrored folder it could find or create.
    ''' </summary>
    Public Function GetWritableOutputPath() As String
        'NOTE: This function tries to see if there is a writable output path.  
        '       If it cant get a path by default, it tries to find it in virtual store
        On Error GoTo ErrorHandler

        ' Init any variables
        GetWritableOutputPath = GetLocalExePath

        ' This logic is inadequate for VISTA, for this reason we must handle this differently
        Select Case GetOperatingSystem()
            Case GalvoTra.genmOperatingSystem.gOS_VistaX86, GalvoTra.genmOperatingSystem.gOS_VistaX64, GalvoTra.genmOperatingSystem.gOS_Win7x64 ' VISTA/7
                ' First we must create the necessary folder
                ' GET THE PROGRAM LOCATION (not the program files, we could be on 
                ' any local drive
                Dim strLocalExeDirectory As String = GetLocalExePath
                Dim strProgramFiles As String = GetSpecialFolderPath_DotNet(GalvoTra.genmSpecialFolderPath.gSFP_ProgramFiles_X86)

                ' Is the program located under the program files folder?
                If UCase(Left(strLocalExeDirectory, Len(strProgramFiles))) = UCase(strProgramFiles) Then
                    ' Get the proper folder
                    Dim strVirtualStore_Root As String = GetSpecialFolderPath_DotNet(GalvoTra.genmSpecialFolderPath.gSFP_UserProfile)
                    Dim lIndex As Integer = InStr(strProgramFiles, "Program Files", CompareMethod.Text)
                    Dim strVirtualStore_Drive As String
                    Dim strVirtualProgramFiles As String
                    Dim strVirtualExecutableDirectory As String
                    If lIndex > 0 Then
                        ' Drops the drive part, e.g. "C:\Program Files (x86)" gives "Program Files
                        ' (x86)", which is appended under the user profile's VirtualStore folder.
                        strVirtualStore_Drive = Mid(strProgramFiles, lIndex)    ' Drop the drive part
                        strVirtualExecutableDirectory = strVirtualStore_Root & "\VirtualStore\" & strVirtualStore_Drive
                        If DirectoryExists(strVirtualExecutableDirectory) Then
                            strVirtualProgramFiles = strVirtualExecutableDirectory
                        Else
                            strVirtualProgramFiles = strVirtualStore_Root
                        End If
                    Else
                        strVirtualProgramFiles = strVirtualStore_Root
                    End If


                    ' OK, Now we may have something and we may not.  We should be able to have
                    '   either the created folder or the root.  Lets create the folder if we can
                    Dim strPartialDirectory As String = Mid(strLocalExeDirectory, Len(strProgramFiles) + 2)
                    Dim lNextSlashpos As Integer
                    Dim strNextPartialFolderName As String
                    Dim strNextFullFolderName As String

                    ' Now work down the rest of the partial directory
                    Do Until strPartialDirectory = ""
                        lNextSlashpos = InStr(strPartialDirectory, "\")
                        If lNextSlashpos = 0 Then
                            strNextPartialFolderName = strPartialDirectory
                            strPartialDirectory = ""
                        Else
                            strNextPartialFolderName = Left(strPartialDirectory, lNextSlashpos - 1)
                            strPartialDirectory = Mid(strPartialDirectory, lNextSlashpos + 1)
                        End If
                        strNextFullFolderName = strVirtualProgramFiles & "\" & strNextPartialFolderName
                        If Not DirectoryExists(strNextFullFolderName) Then
                            ' Doesn't exists, try to create it
                            System.IO.Directory.CreateDirectory(strNextFullFolderName)
                            If DirectoryExists(strNextFullFolderName) Then
                                'It worked.  Continue
                                strVirtualProgramFiles = strNextFullFolderName
                            Else
                                ' Doesn't work, stop here
                                Exit Do
                            End If
                        Else
                            ' It does exists, move on
                            strVirtualProgramFiles = strNextFullFolderName
                        End If
                    Loop


                    ' Cant do anything more.  Return the deepest folder reached
                    GetWritableOutputPath = strVirtualProgramFiles
                End If

            Case Else   ' All Other OS'
                GetWritableOutputPath = GetLocalExePath
        End Select
        Exit Function

        ' Handle errors
ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        Resume Next

    End Function

    Public Function GetVirtualDirectory() As String
        ' NOTE:  THIS ENTIRE FUNCTION IS INADEQUATE and WORKS ONLY ON XP
        '       THIS SHOULD ONLY BE USED FOR XP or VISTA WITH UAC TURNED OFF

        On Error GoTo ErrorHandler
        Dim strProgramData As String = String.Empty
        Dim strVirtualStoreFolder As String = String.Empty

        GetVirtualDirectory = ""

        ' Get the local application data folder
        strProgramData = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)

        ' Now append the VirtualStore folder
        strVirtualStoreFolder = strProgramData & "\VirtualStore\"

        ' Test to see if the folder exists.  If it does, return it, otherwise return ""
        If IsValidPath(strVirtualStoreFolder, "", "", False) = True Then
            GetVirtualDirectory = strVirtualStoreFolder
        End If
        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        On Error Resume Next
        Exit Function

    End Function

    Public Function GetWindow(ByVal hwndTarget As IntPtr, ByVal venmGetWindowRelationship As FenreBex.genmGetWindowRelationship) As IntPtr
        On Error GoTo ErrorHandler

        GetWindow = IntPtr.Zero

        GetWindow = mobjFenreBex.GetWindow_API(hwndTarget, venmGetWindowRelationship)

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        On Error Resume Next
        Exit Function

    End Function

    Public Function HexStrToInt(ByVal strHex As String) As Integer
        On Error GoTo ErrorHandler

        ' Set default return value
        HexStrToInt = 0
        strHex = strHex.Trim
        ' Empty or all-whitespace input returns 0. Nothing makes Trim raise, which is logged, and
        ' 0 is returned.
        If strHex = "" Then Exit Function
        If UCase(VB.Left(strHex, 2)) = "&H" Then
        Else
            ' Must add the flag
            strHex = "&H" & strHex
        End If

        ' Could just use the val function
        HexStrToInt = CInt(strHex)

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        On Error Resume Next
        Exit Function

    End Function

    Public Function InvalidateRgn(ByVal hwndTarget As IntPtr, ByVal hRgn As IntPtr, ByVal blnErase As Boolean) As Boolean
        On Error GoTo ErrorHandler
        InvalidateRgn = False

        InvalidateRgn = mobjFenreBex.InvalidateRgn_API(hwndTarget, hRgn, blnErase)

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        On Error Resume Next
        Exit Function

    End Function

    Public Function IsLocalAdmin(Optional ByRef venmUserStatus As FenreBex.genmUserStatus = FenreBex.genmUserStatus.gusUnknown) As Boolean
        ' NOTE: This function just calls the appropriate function in the FenreBex.dll.
        '       It is kept for conveniece
        ' PURPOSE:
        '   DETERMINES IF THE USER IS A MEMBER OF THE LOCAL ADMINISTRATOR/POWERUSER GROUP
        '
        ' OUT: venmUserStatus       Status of current user for that setting
        '
        ' RETURNS: TRUE if passes required level

        On Error GoTo ErrorHandler

        IsLocalAdmin = False

        ' venmUserStatus is filled in by the API wrapper and passed back to the caller.
        IsLocalAdmin = mobjFenreBex.IsLocalAdmin(venmUserStatus)


Exit_Function:
        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Return -> " & CStr(IsLocalAdmin), 0, 0, False, GalvoTra.genmTraceLineColor.gTLC_Black, True, False)
            End If
        End If

        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        ' Errors go back to Exit_Function so the return value, False after a failure, is always
        ' traced.
        GoTo Exit_Function

    End Function

    Public Function IsAlpha(ByVal strPath As String) As Boolean
        On Error GoTo ErrorHandler

        Dim i As Integer
        IsAlpha = False


        ' An empty string or Nothing skips the loop and returns True.
        For i = 0 To Len(strPath) - 1
            If Char.IsLetter(strPath, i) = False Then
                Exit Function
            End If
        Next

        IsAlpha = True

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        On Error Resume Next
        Exit Function

    End Function

    Public Function IsChildOf(ByVal hwndTarget As IntPtr, ByVal hParentWnd As IntPtr) As Boolean
        On Error GoTo ErrorHandler

        ' Init any variables
        Dim hwndParentWindow As IntPtr
        IsChildOf = False

        ' Loop through all possible parents, checking against all passed in parents
        hwndParentWindow = MyGetParent(hwndTarget)
        ' Only ancestors count. Passing the target itself, or IntPtr.Zero, as hParentWnd returns
        ' False.
        While Not hwndParentWindow.Equals(IntPtr.Zero)
            If hwndParentWindow.Equals(hParentWnd) Then
                IsChildOf = True
                Exit While
            Else
                hwndParentWindow = MyGetParent(hwndParentWindow)
            End If
        End While

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        On Error Resume Next
        Exit Function

    End Function

    Public Function IsCurrency(ByRef strSource As String) As Boolean
        On Error GoTo ErrorHandler
        Dim strTestValue As String

        ' Init any variable
        IsCurrency = False

        ' Is it a valid currency string?
        ' Look for currency sign
        strTestValue = Mid(strSource, 1, 1)
        ' Only a leading "$" is recognised as a currency sign.
        If strTestValue <> "$" Then
            Exit Function
        End If

        strTestValue = Mid(strSource, 2)    ' Test for value NOTE: This should be a value of some sort
        ' IsNumeric follows the current culture. "$" alone leaves "", which is not numeric, so the
        ' result is False.
        If IsNumeric(strTestValue) = True Then
            IsCurrency = True
            Exit Function
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        Resume Next

    End Function

    Public Function IsEqualValue(ByVal objValue1 As Object, ByVal objValue2 As Object, ByVal blnIgnoreDataType As Boolean) As Boolean
        On Error GoTo ErrorHandler

        IsEqualValue = False
        If blnIgnoreDataType = False Then
            ' Test the data type of both
            If objValue1.GetType.FullName <> objValue2.GetType.FullName Then Exit Function
        End If


        ' Test the value based on the first data type
        Dim blnReturn As Boolean = False
        ' The second value is converted to the first value's type. With blnIgnoreDataType True,
        ' Int32 5 and String "5" compare equal, and a failed conversion logs an error and returns
        ' False.
        Select Case objValue1.GetType.FullName
            Case "System.Boolean"
                If CBool(objValue1) = CBool(objValue2) Then blnReturn = True
            Case "System.String"
                ' Ordinal, case-sensitive comparison, since no Option Compare Text is set.
                If objValue1.ToString = objValue2.ToString Then blnReturn = True
            Case "System.Int16"
                If CShort(objValue1) = CShort(objValue2) Then blnReturn = True
            Case "System.Int32" ' "LongInteger"
                If CInt(objValue1) = CInt(objValue2) Then blnReturn = True
            Case "System.Double" ' "Double"
                If CDbl(objValue1) = CDbl(objValue2) Then blnReturn = True
            Case "System.DateTime" ' "Date"
                If CDate(objValue1) = CDate(objValue2) Then blnReturn = True
            Case "System.Single" ' "Single"
                If CSng(objValue1) = CSng(objValue2) Then blnReturn = True
            Case "System.Byte" ' "Byte"
                If CByte(objValue1) = CByte(objValue2) Then blnReturn = True
            ' Any other type is compared by its ToString text.
            Case Else
                If objValue1.ToString = objValue2.ToString Then blnReturn = True
        End Select

        ' Set return value
        IsEqualValue = blnReturn
        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If
        On Error Resume Next
        Exit Function

    End Function

    Public Function IsFoxtrot64ExeRunning() As Boolean

        ' Declare local variables
        Dim HWND_BroadcastMessage As IntPtr = IntPtr.Zero

        On Error GoTo ErrorHandler

        ' On error the result stays False, and the error is logged if tracing is on.
        IsFoxtrot64ExeRunning = mobjFenreBex.IsFoxtrot64ExeRunning(HWND_BroadcastMessage)

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Call to mobjFenreBex.IsFoxtrot64ExeRunning() Returned -> " & CStr(IsFoxtrot64ExeRunning), 1, 0, False, GalvoTra.genmTraceLineColor.gTLC_Black, True, False)
            End If
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngLastDLLError As Integer = Err.Number
        Dim strLastDLLError As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngLastDLLError, strLastDLLError, 0, GalvoTra.genmTraceLineColor.gTLC_Red)
            End If
        End If

    End Function

End Class 'CWin32Helper
End Namespace
