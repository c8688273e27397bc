' Wraps system, environment and window queries behind methods that log failures to the shared
' mobjDiagnostics trace instead of throwing. Native calls go through mobjFenreBex, which most of
' these methods delegate to and only post-process. Most methods use On Error GoTo errHand: the
' handler logs only when mobjDiagnostics exists and tracing is on, then resumes, jumps to
' exitHand, or falls to End Function, and that choice decides what a failed call returns. The
' folder helpers build on one another: GetDefaultPrefsPath and GetFTSessionControlPath both start
' from GetFoxtrotProgramDataFolder, which branches on GetOperatingSystem. GetExeInfoFromHwnd
' chooses a 32-bit or 64-bit lookup by OS bitness, falling back from 64-bit to 32-bit.
Imports Microsoft.Win32
Imports System.Reflection
Imports System.Windows.Forms

Namespace FTWin32
Partial Public Class CWin32Helper

#Region "Functions Private to This Class"

    ''' <summary>
    ''' Descends depth-first from objIPDDomNode toward the deepest descendant that NodeHitTest
    ''' reports as containing the screen point. It returns True when at least one child at the first
    ''' level was hit, and objBetterNode then holds the deepest hit found. When no child is hit,
    ''' objBetterNode is left untouched.
    ''' </summary>
    Private Function FindBetterPdfNodeAtPoint(ByRef objIPDDomNode As AcrobatAccessLib.IPDDomNode, ByVal intScreenX As Integer, ByVal intScreenY As Integer, ByRef objBetterNode As AcrobatAccessLib.IPDDomNode) As Boolean
        Dim intChildCount As Integer = 0
        Dim blnGotBetterNode As Boolean = False
        Dim i As Integer = 0
        Dim objChildNode As AcrobatAccessLib.IPDDomNode = Nothing

        On Error GoTo errHand

        intChildCount = objIPDDomNode.GetChildCount()
        ' Counts from 1 but indexes children from 0, so GetChild receives 0 through intChildCount
        ' - 1. When the count is 0 the loop body never runs and the result is False.
        For i = 1 To intChildCount
            objChildNode = objIPDDomNode.GetChild(i - 1)
            If NodeHitTest(objChildNode, intScreenX, intScreenY) = True Then

                objBetterNode = objChildNode
                blnGotBetterNode = True

                ' objBetterNode is passed both as the node to search and as the ByRef result. The
                ' recursive call therefore overwrites it only if a grandchild is also hit;
                ' otherwise it keeps this child. The recursive Boolean is ignored because True is
                ' already known at this level.
                FindBetterPdfNodeAtPoint(objBetterNode, intScreenX, intScreenY, objBetterNode)
                ' The first child that passes the hit test wins, so overlapping siblings later in
                ' the child order are never examined.
                Exit For
            End If
        Next i

        On Error Resume Next
        FindBetterPdfNodeAtPoint = blnGotBetterNode

        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
        ' Resume Next continues at the statement after the one that failed. A failing child lookup
        ' or hit test therefore skips only that step, and the search goes on with whatever
        ' objChildNode or objBetterNode currently hold.
        Resume Next

    End Function
    ''' <summary>
    ''' Returns the NetBIOS machine name from the runtime environment, not from a native call.
    ''' </summary>
    Public Overloads Function GetComputerName() As String

        On Error GoTo errHand

        GetComputerName = System.Environment.MachineName

        Exit Function
' This handler has no Resume, so after logging it falls to End Function and the caller receives
' Nothing in place of a name.
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If

    End Function
    ''' <summary>
    ''' Fills the two ByRef coordinates through mobjFenreBex and returns its success flag. On an
    ''' error the handler falls through, so the result is False and the coordinates are whatever the
    ''' delegate left in them.
    ''' </summary>
    Public Overloads Function GetCursorPos(ByRef intMouseX As Integer, ByRef intMouseY As Integer) As Boolean
        On Error GoTo errHand

        GetCursorPos = mobjFenreBex.GetCursorPos(intMouseX, intMouseY)

        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
    End Function
    ''' <summary>
    ''' Delegates to mobjFenreBex for a device context of hWnd. If the delegate call fails, the
    ''' handler ends the function with IntPtr.Zero as the result.
    ''' </summary>
    Public Overloads Function GetDC(ByVal hWnd As IntPtr) As IntPtr
        On Error GoTo errHand

        GetDC = mobjFenreBex.GetDC_API(hWnd)

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                ' ToInt32 throws OverflowException for a handle that does not fit in 32 bits. The
                ' error then only costs the trace line, because GetDC was already assigned before
                ' this point.
                Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to mobjFenreBex.GetDC_API() Returned -> " & Hex(GetDC.ToInt32()).ToString, 1, 0, False, GalvoTra.genmTraceLineColor.vbBlack, True, False)
            End If
        End If

        On Error Resume Next
        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the shared preferences folder after making sure it exists on disk. It returns an
    ''' empty string when the folder cannot be determined or created, and strError carries whatever
    ''' CreateFolderPath reports.
    ''' </summary>
    Public Function GetDefaultPrefsPath(Optional ByRef strError As String = "", Optional ByRef blnCreateSystemFolder As Boolean = False) As String
        GetDefaultPrefsPath = ""

        On Error GoTo errHand

        Dim lstrCommonAppDataPath As String = ""

        lstrCommonAppDataPath = GetFoxtrotProgramDataFolder()

        ' Any failure to create the base folder returns the empty string set at entry, so callers
        ' can test for "" rather than catching anything.
        If CreateFolderPath(lstrCommonAppDataPath, strError) = False Then
            Exit Function
        End If

        If blnCreateSystemFolder = True Then
            ' Plain concatenation works because the folder from GetFoxtrotProgramDataFolder ends
            ' with a backslash in each branch that returns one. That yields a System subfolder
            ' inside the preferences folder.
            If CreateFolderPath(lstrCommonAppDataPath & "System", strError) = False Then
                Exit Function
            End If
        End If

        GetDefaultPrefsPath = lstrCommonAppDataPath

exitHand:
        On Error Resume Next
        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
        Resume exitHand
    End Function
    ''' <summary>
    ''' Reads the theme only on WinXP. Every other operating system value, a missing registry key,
    ''' theming switched off, or an unrecognised ColorName all leave NoColor.
    ''' </summary>
    Public Overloads Function GetDesktopTheme() As GalvoTra.genmWindowsTheme

        '   Used to determine if Desktop Theme is:
        '       Not XP Aware
        '       NoColor
        '       XP Standard Blue Theme
        '       XP HomeStead Green Theme
        '       XP Metallic Silver Theme
        '   As of 20120723, Foxtrot does NOT support any other XP Related themes.

        Dim genmDesktopTheme As GalvoTra.genmWindowsTheme
        Dim strReadValue As String

        Try

            genmDesktopTheme = GalvoTra.genmWindowsTheme.NoColor

            If GetOperatingSystem() = GalvoTra.genmOperatingSystem.WinXP Then

                ' Windows stores theming information in the registry at
                ' HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\ThemeManager

                Using ThemeManagerKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\ThemeManager")

                ' ThemeActive = "1" if system theming is on, "0" if switched off.
                ' When themes are disabled in Windows Vista, the ColorName string value also changes
                ' to "NoColor".

                If Not ThemeManagerKey Is Nothing AndAlso "1" = CStr(ThemeManagerKey.GetValue("ThemeActive")) Then

                    ' Determine the color scheme.

                    strReadValue = CStr(ThemeManagerKey.GetValue("ColorName"))

                    ' A missing ColorName yields Nothing from CStr, so it is skipped. Comparisons
                    ' ignore case, and any value other than the three listed keeps NoColor.
                    If Not strReadValue Is Nothing Then
                        If String.Compare(strReadValue, "NormalColor", True) = 0 Then
                            ' Default selection, if not changed.
                            genmDesktopTheme = GalvoTra.genmWindowsTheme.WinVistaStandardBlue

                        ElseIf String.Compare(strReadValue, "HomeStead", True) = 0 Then
                            ' Chosen from rendering choices.
                            genmDesktopTheme = GalvoTra.genmWindowsTheme.WinVistaHomeSteadGreen

                        ElseIf String.Compare(strReadValue, "Metallic", True) = 0 Then
                            ' Chosen from rendering choices.
                            genmDesktopTheme = GalvoTra.genmWindowsTheme.WinVistaMetallicSilver

                        End If
                    End If
                Else
                    '   Have to assume NoColor theme here
                    genmDesktopTheme = GalvoTra.genmWindowsTheme.NoColor

                End If
                End Using
            End If

        Catch lobjException As System.Exception
            ' Exceptions are logged as a normal black trace item, not through AddTraceErr. The
            ' method then returns whatever theme had been assigned before the failure.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error = '" & lobjException.ToString & "'", 0, 0, False, GalvoTra.genmTraceLineColor.vbBlack, True, False)
                End If
            End If
        End Try

        GetDesktopTheme = genmDesktopTheme
    End Function

    ''' <summary>
    ''' Passes through to modAPI_Windows.GetDesktopWindow. On error it resumes at exitHand, so the
    ''' result is IntPtr.Zero.
    ''' </summary>
    Public Overloads Function GetDesktopWindowHandle() As IntPtr

        On Error GoTo errHand

        GetDesktopWindowHandle = modAPI_Windows.GetDesktopWindow()

exitHand:
        On Error Resume Next
        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
        Resume exitHand
    End Function
    ''' <summary>
    ''' Extracts the rightmost host label that is not a common suffix and returns it upper-cased in
    ''' strKeyword. The result is True only when an http or https URL yields such a label.
    ''' </summary>
    Function GetDomainKeywordFromURL(strURL As String, ByRef strKeyword As String) As Boolean
        On Error GoTo errHand

        Dim lblnReturn As Boolean = False
        ' The list is rebuilt on every call. Membership is an ordinal, case-sensitive Contains,
        ' which matches because Uri.Host is normalised to lower case for http and https.
        Dim lColCommonDomainSuffixes As List(Of String) = New List(Of String)
        Dim lUriURLToCheck As Uri = Nothing

        With lColCommonDomainSuffixes
            .Add("com")
            .Add("co")
            .Add("uk")
            .Add("net")
            .Add("edu")
            .Add("org")
            .Add("gov")
            .Add("ca")
            .Add("info")
            .Add("biz")
            .Add("de")
            .Add("mil")
            .Add("me")
            .Add("br")
            .Add("ru")
            .Add("jp")
            .Add("pl")
            .Add("cn")
            .Add("fr")
            .Add("it")
            .Add("in")
            .Add("nl")
            .Add("au")
            .Add("es")
            .Add("ir")
            .Add("eu")
            .Add("cz")
            .Add("ua")
            .Add("us")
        End With

        If Uri.TryCreate(strURL, UriKind.Absolute, lUriURLToCheck) AndAlso (lUriURLToCheck.Scheme = Uri.UriSchemeHttp Or lUriURLToCheck.Scheme = Uri.UriSchemeHttps) Then
            Dim lstrDomainArr As String() = lUriURLToCheck.Host.Split(".")
            Dim intA As Integer = 0

            For intA = 1 To lstrDomainArr.Length
                If Not (lColCommonDomainSuffixes.Contains(lstrDomainArr(lstrDomainArr.Length - intA))) Then
                    strKeyword = lstrDomainArr(lstrDomainArr.Length - intA)
                    lblnReturn = True
                    Exit For ' exit looking for how to get the Keyword
                End If
            Next intA
        End If

        ' This runs whether or not a label was found, so an unmatched call returns the caller's
        ' own strKeyword upper-cased and trimmed. If strKeyword is Nothing, ToUpper raises, the
        ' handler logs it, and Resume Next continues to the return.
        strKeyword = strKeyword.ToUpper().Trim()
        On Error Resume Next
        GetDomainKeywordFromURL = lblnReturn
        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
        ' Resume Next returns to the statement after the failing one. An error inside the loop or
        ' the TryCreate test therefore continues without aborting the function.
        Resume Next
    End Function


    ''' <summary>
    ''' Returns the enum member name for the boxed value via Enum.GetName. Values with no named
    ''' member yield Nothing. When objEnum is Nothing, GetType fails, and Resume Next lands on Exit
    ''' Function, so the result is again Nothing.
    ''' </summary>
    Public Function GetEnumName(objEnum As Object) As String
        On Error GoTo errHand

        Return [Enum].GetName(objEnum.GetType(), objEnum)

        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
        Resume Next
    End Function


    ''' <summary>
    ''' Delegates to mobjFenreBex for the focused window handle and traces it in hex. A failed
    ''' delegate call returns IntPtr.Zero, and a failed trace keeps the assigned handle.
    ''' </summary>
    Public Overloads Function GetFocus() As IntPtr
        On Error GoTo errHand

        GetFocus = mobjFenreBex.GetFocus_API()

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to mobjFenreBex.GetFocus_API() Returned -> " & Hex(GetFocus.ToInt32()).ToString, 1, 0, False, GalvoTra.genmTraceLineColor.vbBlack, True, False)
            End If
        End If

        On Error Resume Next
        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
    End Function


    ''' <summary>
    ''' Delegates to mobjFenreBex for the foreground window and traces it in hex, in the same way as
    ''' GetFocus. A failed delegate call returns IntPtr.Zero.
    ''' </summary>
    Public Overloads Function GetForegroundWindow() As IntPtr
        On Error GoTo errHand

        GetForegroundWindow = mobjFenreBex.GetForegroundWindow_API()

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to mobjFenreBex.GetForegroundWindow_API() Returned -> " & Hex(GetForegroundWindow.ToInt32()).ToString, 1, 0, False, GalvoTra.genmTraceLineColor.vbBlack, True, False)
            End If
        End If

        On Error Resume Next
        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the ProgramData Foxtrot Suite Preferences Folder
    ''' </summary>
    Public Function GetFoxtrotProgramDataFolder() As String
        '   Add the Foxtrot Program ID to the Windows ProgramData Folder in a UAC Sense for Vista,
        '   and in a compatible manner for any OS with a defined [Program Files Folder]
        '       Done as a Function since determining the OS and getting the Special Folder is a lot of code
        '       for the purpose of constructing the Foxtrot Application Identifier sub-Folder

        Dim strOSDriveFolder As String = String.Empty
        Dim strFoxtrotProgramDataFolder As String = String.Empty
        Dim lOS As GalvoTra.genmOperatingSystem
        Dim lstrTempFolderPath As String = ""

        '---------------------------------------------------------------------
        '   Windows PROGRAM DATA Local Special Folder used
        '       Parent Windows Users Profile Required for Current User
        '       Parent Public Windows Users Profile is NOT UAC Virtualized, if Windows Security Configured to do so

        On Error GoTo errHand

        ' Builds the machine-wide data folder path with a trailing backslash for the suite
        ' subfolder, or returns "" when the chosen base folder fails validation. Only the base
        ' folder is checked; the subfolder is not created or tested here.
        lOS = GetOperatingSystem() 'Get the OS Version

        GetFoxtrotProgramDataFolder = ""

        ' Only these three values use CommonApplicationData; every other operating system value
        ' takes a branch below (UNIX its own).
        If lOS = GalvoTra.genmOperatingSystem.WinVista OrElse lOS = GalvoTra.genmOperatingSystem.Win7 OrElse lOS = GalvoTra.genmOperatingSystem.Win10 Then
            '   Put the Foxtrot Control Program in the All User - Vista UAC Alternate

            strOSDriveFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

            strFoxtrotProgramDataFolder = strOSDriveFolder & "\Foxtrot Suite\"

            If IsValidPath(strOSDriveFolder, "", "", False) = True Then
                GetFoxtrotProgramDataFolder = strFoxtrotProgramDataFolder
            End If

        ElseIf lOS = GalvoTra.genmOperatingSystem.UNIX Then
            '   Mono: the all-users application data folder; the drive-letter checks of IsValidPath do not apply to its paths
            strOSDriveFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            ' Directory.Exists replaces IsValidPath in this branch, and the same backslash-joined
            ' suffix is appended to the base folder.
            If System.IO.Directory.Exists(strOSDriveFolder) Then GetFoxtrotProgramDataFolder = strOSDriveFolder & "\Foxtrot Suite\"

        Else
            '   Put the Foxtrot Control Program in the All User - OLDER OS's Alternate
            '       In fact, if we get here on any OS other than Windows[95,98,ME,NT4,2000,XP,Server], something is BROKEN

            strOSDriveFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.System)

            ' The system folder is validated first, and lstrTempFolderPath is passed as its second
            ' argument. FinishPath then joins that value with ProgramData\ and the suite
            ' subfolder, and the joined path must itself pass IsValidPath before it is returned.
            If IsValidPath(strOSDriveFolder, lstrTempFolderPath, "", False) = True Then
                strFoxtrotProgramDataFolder = FinishPath(lstrTempFolderPath, "ProgramData\Foxtrot Suite\")
                If IsValidPath(strFoxtrotProgramDataFolder, "", "", False) = True Then
                    GetFoxtrotProgramDataFolder = strFoxtrotProgramDataFolder
                End If
            End If
        End If

exitHand:
        On Error Resume Next
        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
        Resume exitHand
    End Function

    ''' <summary>
    ''' Chooses where session control files live. On WinVista, Win7 and Win10 an executable inside a
    ''' Windows restricted folder is redirected to the shared data folder. Every other case uses the
    ''' executable's own folder with a trailing backslash.
    ''' </summary>
    Public Function GetFTSessionControlPath() As String
        '   Add the Foxtrot Program ID to the Windows ProgramData Folder in a UAC Sense for Vista,
        '   and in a compatible manner for any OS with a defined [Program Files Folder]
        '       Done as a Function since determining the OS and getting the Special Folder is a lot of code
        '       for the purpose of constructing the Foxtrot Application Identifier sub-Folder

        Dim strProgramDataFolder As String = String.Empty
        Dim strCommonProgramFileSubFolder As String = String.Empty
        Dim strLocalPath As String = String.Empty
        Dim lOS As GalvoTra.genmOperatingSystem

        '---------------------------------------------------------------------
        '   Windows PROGRAM DATA Local Special Folder used
        '       Parent Windows Users Profile Required for Current User
        '       Parent Public Windows Users Profile is NOT UAC Virtualized, if Windows Security Configured to do so

        On Error GoTo errHand

        lOS = GetOperatingSystem() 'Get the OS Version

        GetFTSessionControlPath = ""

        ' The executable folder is read once and used by both branches and by the
        ' restricted-folder test.
        strLocalPath = GetLocalExePath

        If lOS = GalvoTra.genmOperatingSystem.WinVista OrElse lOS = GalvoTra.genmOperatingSystem.Win7 OrElse lOS = GalvoTra.genmOperatingSystem.Win10 Then
            '   If IsInWindowsRestrictedFolder() We Are Running in Windows Restricted Folder

            '---------------------------------------------------------------------
            '   Running on Windows with UAC Enabled

            If IsInWindowsRestrictedFolder(strLocalPath) = True Then

                ' This can be "" when GetFoxtrotProgramDataFolder fails its validation, and
                ' callers then receive "" as the session path.
                strProgramDataFolder = GetFoxtrotProgramDataFolder()
                GetFTSessionControlPath = strProgramDataFolder

            Else
                '   We Are NOT Running in Windows Restricted Folder
                '       Start FT.EXE from any Path not in the Windows Restricted Path
                '       This allows EXE program updating and data path and file access

                GetFTSessionControlPath = strLocalPath & "\"

            End If

        Else
            '   Foxtrot is Running in OLDER Than VISTA OS

            GetFTSessionControlPath = strLocalPath & "\"

        End If

exitHand:
        On Error Resume Next
        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
        ' An error anywhere resumes at exitHand, returning "" or whatever path had already been
        ' assigned.
        Resume exitHand
    End Function
    ''' <summary>
    ''' Creates a throwaway WebBrowser control only to read its Version, and disposes it at End
    ''' Using. The result is the major version number, or 0 when the version cannot be read.
    ''' </summary>
    Public Overloads Function GetIEVersion() As Integer
        GetIEVersion = 0

        On Error GoTo errHand

        Using WebBrowser As New WebBrowser

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "IE Version = " & WebBrowser.Version.ToString(), 0, 0, False, GalvoTra.genmTraceLineColor.vbBlack, True, False)
                End If
            End If

            GetIEVersion = WebBrowser.Version.Major
        End Using

        On Error Resume Next
        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
        Resume Next

    End Function
    ''' <summary>
    ''' Wraps a 32-bit handle value in an IntPtr so it can be passed to the IntPtr-based methods of
    ''' this class.
    ''' </summary>
    Public Function GetIntPtr(intWindowHandle As Integer) As IntPtr
        On Error GoTo errHand
        Dim ptr As New IntPtr(intWindowHandle)

        GetIntPtr = ptr

        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
        Resume Next
    End Function
    ''' <summary>
    ''' Returns the number of screens Windows Forms reports, defaulting to 1 if reading
    ''' Screen.AllScreens fails.
    ''' </summary>
    Public Function GetMonitorCount() As Integer

        Dim lintMonitorCount As Integer = 1
        On Error GoTo errHand

        With Screen.AllScreens
            ' GetUpperBound(0) + 1 equals the array length. For two monitors the upper bound is 1,
            ' giving 2.
            lintMonitorCount = .GetUpperBound(0) + 1
        End With

exitHand:
        On Error Resume Next
        GetMonitorCount = lintMonitorCount
        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
        Resume exitHand
    End Function
    ''' <summary>
    ''' Delegates to mobjFenreBex for the colour value at a device-context coordinate. A failed
    ''' delegate call leaves the result 0.
    ''' </summary>
    Public Overloads Function GetPixel(ByVal hDC As IntPtr, ByVal nXPos As Integer, ByVal nYPos As Integer) As UInteger
        On Error GoTo errHand

        GetPixel = mobjFenreBex.GetPixel_API(hDC, nXPos, nYPos)

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                ' The colour value is traced in decimal, unlike the hex handle traces in GetDC and
                ' GetFocus.
                Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to mobjFenreBex.GetPixel_API() Returned -> " & GetPixel.ToString, 1, 0, False, GalvoTra.genmTraceLineColor.vbBlack, True, False)
            End If
        End If

        On Error Resume Next
        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
    End Function
    ''' <summary>
    ''' Reads one INI value through mobjFenreBex, returning "" without calling it when the file
    ''' path, section or key is empty.
    ''' </summary>
    Public Overloads Function GetPrivateProfileString(strSection As String, strKey As String, strDefault As String, strFullIniFilePath As String) As String
        GetPrivateProfileString = ""

        On Error GoTo errHand

        ' VB string equality treats Nothing as "", so Nothing arguments are also rejected here.
        ' strDefault may be empty and is passed through as given.
        If strFullIniFilePath = "" Or strSection = "" Or strKey = "" Then
            Exit Function
        End If

        GetPrivateProfileString = mobjFenreBex.GetPrivateProfileString(strSection, strKey, strDefault, strFullIniFilePath)

        On Error Resume Next
        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Fills vstructProcInfo for a process ID and returns True only when the resolved executable
    ''' directory exists. Failure paths clear the structure fields, except when an error occurs
    ''' midway through the success path, which leaves them partially filled.
    ''' </summary>
    Public Function GetProcessInfo(intProcessID As Integer, ByRef vstructProcInfo As modAPI_Windows.structProcInfo) As Boolean

        '   INPUT:  intProcessID    ProcessID for desired ExeFile Information

        '   SETS:   vstructProcInfo.ExeFileName     Name of Desired Exe Module , ie Foxtrot.exe
        '                           .ExeDirectory       Directory file located in
        '                           .FileDescription    File Description from FileVersionInfo

        Dim lblnReturnValue As Boolean
        Dim objProcess As Process = Nothing
        Dim objModule As System.Diagnostics.ProcessModule = Nothing
        Dim lstrFullExeFilePath As String = String.Empty
        Dim lstrWindowsSystemPath As String = String.Empty
        Dim pstrExeDirectory As String = ""
        Dim pstrExeFileName As String = ""
        Dim pstrExeFileExtension As String = ""
        Dim lintErrorNumber As Integer
        Dim lstrErrorDescription As String

        On Error GoTo errHand

        lblnReturnValue = False

        ' GetProcessById throws for an unknown or exited process. The handler then resumes at the
        ' next statement, the Nothing test below, where objProcess is still Nothing, so the fields
        ' are cleared and the result stays False.
        objProcess = Process.GetProcessById(processId:=intProcessID)
        '   Error if not found:  "Process has exited, so the requested information is not available"

        If objProcess Is Nothing Then
            vstructProcInfo.ProcessID = ""
            vstructProcInfo.ExeFileName = ""
            vstructProcInfo.FileDescription = ""
            vstructProcInfo.ExeDirectory = ""
            vstructProcInfo.FileVersion = ""

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to Process.GetProcessById(intProcessID=" & intProcessID & ") Returned Failed -> objProcess is NOTHING -> Did NOT find Process by Process ID", 0, 0, False, GalvoTra.genmTraceLineColor.vbBlack, True, False)
                End If
            End If
        Else

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to Process.GetProcessById(intProcessID=" & intProcessID & ") Returned SUCCESS -> objProcess is NOT Nothing -> FOUND Process by Process ID", 0, 0, False, GalvoTra.genmTraceLineColor.vbBlack, True, False)
                End If
            End If

            On Error Resume Next
            ' Reading another process's modules can fail, for example across 32-bit and 64-bit
            ' boundaries or when access is refused. Resume Next is switched on here so that this
            ' failure is caught inline and reported as a trace item rather than a red error.
            objModule = objProcess.Modules(0)
            If Err.Number Then
                lintErrorNumber = Err.Number
                lstrErrorDescription = Err.Description

                vstructProcInfo.ProcessID = ""
                vstructProcInfo.ExeFileName = ""
                vstructProcInfo.FileDescription = ""
                vstructProcInfo.ExeDirectory = ""
                vstructProcInfo.FileVersion = ""

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to -> objProcess.Modules.Item(0) -> intProcessID=" & intProcessID & " -> Returned -> ERROR " & lintErrorNumber & ": [" & lstrErrorDescription & "]", 0, 0, False, GalvoTra.genmTraceLineColor.vbBlack, True, False)
                    End If
                End If
            Else

                ' Normal error handling is restored before the module fields are read, so later
                ' failures go to errHand and resume statement by statement.
                On Error GoTo errHand

                vstructProcInfo.ProcessID = intProcessID.ToString
                vstructProcInfo.ExeFileName = objModule.ModuleName
                vstructProcInfo.FileDescription = objModule.FileVersionInfo.FileDescription
                vstructProcInfo.FileVersion = objModule.FileVersionInfo.FileVersion

                lstrFullExeFilePath = objModule.FileName

                '   ON XP, this value starts with:
                '       \SYSTEMROOT\         -- pstrExeDirectory = [%SystemRoot%]

                '   ON VISTA, this value starts with:
                '       \??\C:\windows\r.exe    -- pstrExeDirectory = [C:\Windows]
                '       \??\C:\Windows\Explorer.exe

                If InStr(1, lstrFullExeFilePath, "\SYSTEMROOT\SYSTEM32", Microsoft.VisualBasic.CompareMethod.Text) = 1 Then
                    '   Is a path to a Common System Library, such as MSVBVM60.DLL
                    '       Use %SystemRoot%\System32 as the returned folder
                    lstrWindowsSystemPath = Environment.SystemDirectory
                    pstrExeDirectory = lstrWindowsSystemPath
                Else
                    If InStr(1, lstrFullExeFilePath, "\??\", Microsoft.VisualBasic.CompareMethod.Text) = 1 Then
                        ' Drops the four-character \??\ prefix. For example,
                        ' \??\C:\Windows\Explorer.exe becomes C:\Windows\Explorer.exe before it is
                        ' split.
                        lstrFullExeFilePath = Mid(lstrFullExeFilePath, Len("\??\") + 1)
                    End If
                    ' Only pstrExeDirectory is used from the split. The file name and extension
                    ' outputs are discarded because ExeFileName was already set from the module.
                    GetPathElements(lstrFullExeFilePath, pstrExeDirectory, pstrExeFileName, pstrExeFileExtension, "", True)
                End If

                vstructProcInfo.ExeDirectory = pstrExeDirectory

                ' Success means the directory exists on disk. A directory that was resolved but is
                ' missing leaves the fields filled and still returns False.
                If DirectoryExists(pstrExeDirectory) = True Then
                    lblnReturnValue = True
                End If

            End If
        End If

        On Error Resume Next
        objModule = Nothing
        objProcess = Nothing
        GetProcessInfo = lblnReturnValue

        Exit Function
errHand:
        lintErrorNumber = Err.Number
        lstrErrorDescription = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Resolves the executable behind a window through its top application window, found by
    ''' GetTopAppWindow. It returns False for a zero or invalid handle and for any bitness other
    ''' than Bit32 or Bit64. All tracing here waits on LogHookedMsgs or blnForceDiagnostics as well
    ''' as IsTraceOn.
    ''' </summary>
    Public Function GetExeInfoFromHwnd(hwndRootOwnerWindow As IntPtr, ByRef strExeDirectory As String, ByRef strExeFileName As String, Optional ByRef strFileDescription As String = "", Optional ByRef strFileVersion As String = "", Optional ByRef strExceptionError As String = "", Optional ByVal blnForceDiagnostics As Boolean = False) As Boolean
        Dim lblnReturnValue As Boolean = False

        On Error GoTo errHand

        GetExeInfoFromHwnd = False

        ' Or evaluates both sides, so IsWindow is called even for IntPtr.Zero. Either condition
        ' returns False before any lookup.
        If (hwndRootOwnerWindow = IntPtr.Zero) Or (IsWindow(hwndRootOwnerWindow) = False) Then
            '   Hidden dialogs:     hwndRootOwnerWindow = 0 or -1 (TRUE WinAPI IntPtr.Zero)
            Exit Function
        End If

        ' The bitness comes from mobjFenreBex. A value matching neither case skips both lookups
        ' and reports False through the final trace.
        Select Case mobjFenreBex.OperatingSystemBitness

            Case GalvoTra.genmOperatingSystemBitness.Bit32

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn = True And (mobjDiagnostics.LogHookedMsgs = True Or blnForceDiagnostics = True) Then
                        Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mobjFenreBex.OperatingSystemBitness => FenreBex.genmOperatingSystemBitness.Bit32 (32 Bit Windows)", 1, 0, False, GalvoTra.genmTraceLineColor.vbBlack, True, False)
                    End If
                End If
                lblnReturnValue = Me.GetExeInfoFromHwnd_32Bit(Me.GetTopAppWindow(hwndRootOwnerWindow), strExeDirectory, strExeFileName, strFileDescription, strFileVersion, blnForceDiagnostics)

            Case GalvoTra.genmOperatingSystemBitness.Bit64

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn = True And (mobjDiagnostics.LogHookedMsgs = True Or blnForceDiagnostics = True) Then
                        Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mobjFenreBex.OperatingSystemBitness => FenreBex.genmOperatingSystemBitness.Bit64 (64 Bit Windows)", 1, 0, False, GalvoTra.genmTraceLineColor.vbBlack, True, False)
                    End If
                End If
                ' The 64-bit lookup is the only one that fills strExceptionError. If it fails, the
                ' 32-bit routine below is tried with the same top window, and strExceptionError
                ' keeps the 64-bit message even if the retry succeeds.
                lblnReturnValue = mobjFenreBex.GetExeInfoFromHwnd_64Bit(Me.GetTopAppWindow(hwndRootOwnerWindow), strExeDirectory, strExeFileName, strFileDescription, strFileVersion, strExceptionError, blnForceDiagnostics)

                If lblnReturnValue = False Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn = True And (mobjDiagnostics.LogHookedMsgs = True Or blnForceDiagnostics = True) Then
                            Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "GetExeInfoFromHwnd_64Bit() FAILED -> strExceptionError=[" & strExceptionError & "] -> Try GetExeInfoFromHwnd_32Bit().", 1, 0, False, GalvoTra.genmTraceLineColor.vbBlack, True, False)
                        End If
                    End If
                    ' GetTopAppWindow is evaluated again for the retry rather than reusing the
                    ' earlier result.
                    lblnReturnValue = Me.GetExeInfoFromHwnd_32Bit(Me.GetTopAppWindow(hwndRootOwnerWindow), strExeDirectory, strExeFileName, strFileDescription, strFileVersion, blnForceDiagnostics)
                Else
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn = True And (mobjDiagnostics.LogHookedMsgs = True Or blnForceDiagnostics = True) Then
                            Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "GetExeInfoFromHwnd_64Bit() SUCCEEDED!", 1, 0, False, GalvoTra.genmTraceLineColor.vbBlack, True, False)
                        End If
                    End If
                End If

        End Select

        ' The final trace records either the exception text or all four outputs, which helps when
        ' comparing the 32-bit and 64-bit paths.
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True And (mobjDiagnostics.LogHookedMsgs = True Or blnForceDiagnostics = True) Then
                If lblnReturnValue = False Then
                    Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Return False -> strExceptionError=[" & strExceptionError & "]", 1, 0, False, GalvoTra.genmTraceLineColor.vbBlack, True, False)

                Else
                    Call mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Return True -> strExeDirectory=[" & strExeDirectory & "] -> strExeFileName=[" & strExeFileName & "] -> strFileDescription=[" & strFileDescription & "] -> strFileVersion=[" & strFileVersion & "]", 1, 0, False, GalvoTra.genmTraceLineColor.vbBlack, True, False)
                End If
            End If
        End If

exitHand:
        On Error Resume Next
        GetExeInfoFromHwnd = lblnReturnValue

        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True And (mobjDiagnostics.LogHookedMsgs = True Or blnForceDiagnostics = True) Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
        ' Resuming at exitHand returns lblnReturnValue as it stood when the error occurred.
        Resume exitHand
    End Function ' WinAPI [GetProcess from Window Handle]

    ''' <summary>
    ''' Returns the Excel interop Window for a native handle through mobjFenreBex, or Nothing for a
    ''' zero handle.
    ''' </summary>
    Public Function GetExcelWindowFromHandle(intExcelWindowHandle As IntPtr) As Excel.Window
        On Error GoTo errHand

        Dim lobjExcelWindow As Excel.Window = Nothing

        ' Exit Function here returns Nothing, the default for the reference return type.
        If intExcelWindowHandle = IntPtr.Zero Then

            Exit Function
        End If

        lobjExcelWindow = mobjFenreBex.GetExcelWindowFromHandle(intExcelWindowHandle)

        GetExcelWindowFromHandle = lobjExcelWindow

        On Error Resume Next
        Exit Function
errHand:
        Dim lintErrorNumber As Integer = Err.Number
        Dim lstrErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lintErrorNumber, lstrErrorDescription, 0, GalvoTra.genmTraceLineColor.vbRed)
            End If
        End If
        Resume Next
    End Function


#End Region

End Class
End Namespace
