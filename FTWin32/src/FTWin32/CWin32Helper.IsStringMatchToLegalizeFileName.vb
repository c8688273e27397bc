' Groups yes/no checks and small utilities used across the helper class: matching strings,
' validating and comparing paths, querying and classifying windows, checking the workstation
' state, and starting, stopping or renaming things. Several checks build on each other:
' IsSubDirectory needs IsValidPath to accept both paths, and IsTopParentWindow needs IsWindow to
' accept the handle. Window and desktop queries are handed to mobjFenreBex. Each method sets its
' return to False or "" before doing any work. A failure is written to mobjDiagnostics, only when
' tracing is on, and the method then returns whatever value it had reached.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports GalvoTra
Imports FTTimer
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32
Imports FenreBex
Imports EvlaRo
Imports MiraRex
Namespace FTWin32
Partial Public Class CWin32Helper

#Region "Private Declares"



#End Region

#Region "Public Exposed Methods"

    ''' <summary>
    ''' Reports whether strTarget matches strMatch. The match text goes to
    ''' ConvertWildcardStringToRegExpPattern, together with the partial-match and wildcard options,
    ''' to build a regular expression, and RegExpIsMatch runs that expression against the target
    ''' with the case option.
    ''' </summary>
    Function IsStringMatch(ByVal strTarget As String, _
                           ByVal strMatch As String, _
                           ByVal blnIgnoreBegAndEndSpaces As Boolean, _
                           ByVal blnIgnoreCase As Boolean, _
                           ByVal blnAllowPartialMatch As Boolean, _
                           ByVal blnAllowWildcards As Boolean) As Boolean

        On Error GoTo ErrorHandler

        IsStringMatch = False

        Dim strRegExpPattern As String
        Dim strTestString As String

        ' Only the target is trimmed; strMatch goes into the pattern as given, so spaces at its
        ' ends still take part in the match.
        If blnIgnoreBegAndEndSpaces = True Then

            strTestString = Trim(strTarget)

        Else

            strTestString = strTarget

        End If

        ' The partial-match and wildcard options act only through this pattern, and the case
        ' option acts only in RegExpIsMatch.
        strRegExpPattern = ConvertWildcardStringToRegExpPattern(strMatch, blnAllowPartialMatch, blnAllowWildcards)

        If RegExpIsMatch(strRegExpPattern, strTestString, blnIgnoreCase) = True Then

            IsStringMatch = True

        End If

        On Error Resume Next

        Exit Function

' Resume Next carries on at the statement after the one that failed, so the result stays False
' unless the match line had already set it to True.
ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn = True Then

                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & lngErrNum & ": '" & strErrDesc, 0, 0, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)

            End If

        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Returns True when strPath is strRoot itself or lies somewhere below it, comparing without
    ''' regard to case. For example, root "C:\Data" and path "C:\DataX" give False, because the text
    ''' after the root, "X", is not a folder separator.
    ''' </summary>
    Function IsSubDirectory(ByVal strRoot As String, _
                            ByVal strPath As String) As Boolean

        Dim strFullRoot As String = String.Empty
        Dim strFullPath As String = String.Empty
        Dim strPathName As String = String.Empty

        On Error GoTo ErrorHandler

        IsSubDirectory = False

        ' Relative, malformed or overlong paths make IsValidPath fail, so either kind of input
        ' gives False here.
        If IsValidPath(strRoot) = False Then Exit Function
        If IsValidPath(strPath) = False Then Exit Function

        ' Upper-casing both sides makes the prefix test ignore case. The trim is needed here
        ' because IsValidPath trims only its own copy of the argument.
        strFullRoot = UCase(strRoot)
        strFullPath = UCase(strPath)

        strFullRoot = Trim(strFullRoot)
        strFullPath = Trim(strFullPath)

        ' InStr returning 1 means the upper-cased path begins with the upper-cased root, and the
        ' root must end at a folder boundary. For example, root "c:\data" and path "C:\Data\Logs"
        ' give True.
        If InStr(strFullPath, strFullRoot) = 1 AndAlso _
           (Len(strFullPath) = Len(strFullRoot) OrElse _
            Right(strFullRoot, 1) Like "[\/]" OrElse _
            Mid(strFullPath, Len(strFullRoot) + 1, 1) Like "[\/]") Then IsSubDirectory = True

ExitHandler:

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn = True Then

                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Red)

            End If

        End If

        Resume ExitHandler

    End Function

    ''' <summary>
    ''' A window counts as top level when it is a live window and MyGetParent returns a zero handle
    ''' for it.
    ''' </summary>
    Function IsTopParentWindow(ByVal hwndTarget As System.IntPtr) As Boolean

        Dim hwndParent As System.IntPtr

        On Error GoTo ErrorHandler

        IsTopParentWindow = False

        If hwndTarget = IntPtr.Zero Or IsWindow(hwndTarget) = False Then Exit Function

        hwndParent = MyGetParent(hwndTarget)

        ' Any non-zero parent leaves the result False, as do a zero handle and a handle that
        ' IsWindow rejects.
        If hwndParent = IntPtr.Zero Then IsTopParentWindow = True

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn = True Then

                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Red)

            End If

        End If

        Resume Next

    End Function

    Function IsUnlockWorkstationRunnable() As Boolean

        '// Function that checks to determine if "Unlock Workstation" feature is available for execution,
        '// .. Parameter is set to TRUEis THREE conditions are met:
        '// .. -> Foxtrot Credential Providers have been copied to System32
        '// .. -> Foxtrot Credential Provider Registry Entries have been added
        '// .. -> Current User has local admin rights so can read/write to Windows Registry
        '// .. Otherwise, Parameter is set to False and feature is is NOT Runnable

        Dim venmUserStatus As FenreBex.genmUserStatus

        On Error GoTo ErrorHandler

        IsUnlockWorkstationRunnable = False

        If IsFoxtrotCredentialProviderInstalled() = True Then

            If mobjDiagnostics IsNot Nothing Then

                If mobjDiagnostics.IsTraceOn = True Then

                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "IsFoxtrotCredentialProviderInstalled -> Returned True -> Dlls INSTALLED in System32 Folder", 0, 0, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)

                End If

            End If

            If IsFoxtrotCredentialProviderRegistered() = True Then

                If mobjDiagnostics IsNot Nothing Then

                    If mobjDiagnostics.IsTraceOn = True Then

                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Foxtrot Credential Provider has been REGISTERED as a Windows Credential Provider", 0, 0, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)

                    End If

                End If

                ' Admin rights alone are not enough: the status must also be one of the two
                ' LocalSystem values. Any other status goes to the branch below and is logged as a
                ' number.
                If IsLocalAdmin(venmUserStatus) = True AndAlso _
                   (venmUserStatus = genmUserStatus.genmUserStatus_Locally_Administrator_LocalSystem Or _
                    venmUserStatus = genmUserStatus.genmUserStatus_Unknown_LocalSystem) Then

                    If mobjDiagnostics IsNot Nothing Then

                        If mobjDiagnostics.IsTraceOn = True Then

                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "IsLocalAdmin -> Returned True -> venmUserStatus = " & venmUserStatus.ToString & " -> User has Local Admin Rights and can Read and Write to Windows Registry", 0, 0, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)

                        End If

                    End If

                    IsUnlockWorkstationRunnable = True

                Else

                    If mobjDiagnostics IsNot Nothing Then

                        If mobjDiagnostics.IsTraceOn = True Then

                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "venmUserStatus = " & CUInt(venmUserStatus) & " -> User does NOT have rights to Read and Write to Windows Registry", 0, 0, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)

                        End If

                    End If

                End If

            Else

                If mobjDiagnostics IsNot Nothing Then

                    If mobjDiagnostics.IsTraceOn = True Then

                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Foxtrot Credential Provider has NOT been registered as a Windows Credential Provider", 0, 0, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)

                    End If

                End If

            End If

        Else

            If mobjDiagnostics IsNot Nothing Then

                If mobjDiagnostics.IsTraceOn = True Then

                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "IsFoxtrotCredentialProviderInstalled -> Returned False -> Dlls NOT installed in System32 Folder", 0, 0, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)

                End If

            End If

        End If

        ' The result is traced under Resume Next, so a failure while tracing cannot change the
        ' value already decided.
        On Error Resume Next

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn = True Then

                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Return => " & IsUnlockWorkstationRunnable, 0, 0, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)

            End If

        End If

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn = True Then

                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Black)

            End If

        End If

    End Function

    ''' <summary>
    ''' Accepts a bare file name of at most 248 characters that contains none of the characters .NET
    ''' reports as invalid in file names. For example, "report?.txt" gives False because of the "?".
    ''' An empty name passes both checks and returns True.
    ''' </summary>
    Function IsValidFileName(ByVal strFileName As String) As Boolean

        Dim astrInvalidChars() As Char

        astrInvalidChars = System.IO.Path.GetInvalidFileNameChars()

        On Error GoTo ErrorHandler

        IsValidFileName = False

        If Len(strFileName) > 248 Then Exit Function

        ' Each invalid character is looked up in the name, and the first one found ends the method
        ' with False.
        For Each strChar As Char In astrInvalidChars

            If InStr(strFileName, CStr(strChar)) > 0 Then

                Exit Function

            End If

        Next

        IsValidFileName = True

ExitHandler:

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn = True Then

                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Red)

            End If

        End If

        Resume ExitHandler

    End Function

    ''' <summary>
    ''' Returns True when the path splits into a root that exists as a folder and a non-empty path
    ''' part. The file name part that GetPathElements returns is never checked.
    ''' </summary>
    Function IsValidFullPath(ByVal strPath As String) As Boolean

        Dim strRoot As String = String.Empty
        Dim strPathName As String = String.Empty
        Dim strFileName As String = String.Empty

        On Error GoTo ErrorHandler

        IsValidFullPath = False

        If Trim(strPath) = "" Then Exit Function

        ' The split fills strRoot, strPathName and strFileName, which are then tested one by one
        ' below.
        GetPathElements(strPath, strRoot, strPathName, strFileName, "", False)

        If Trim(strRoot) = "" Then Exit Function

        ' When the first root is not an existing folder, the path is split again with the last
        ' argument True, and that second root must exist instead.
        If System.IO.Directory.Exists(strRoot) = False Then

            GetPathElements(strPath, strRoot, strPathName, strFileName, "", True)

            If System.IO.Directory.Exists(strRoot) = False Then Exit Function

        End If

        '// All we are checking is that the last element of the path is NOT empty, 
        '// .. it may or may NOT contain an actual file name (only when userr asks)
        If Trim(strPathName) = "" Then Exit Function

        IsValidFullPath = True

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn = True Then

                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Red)

            End If

        End If

    End Function

    ''' <summary>
    ''' Checks the form of an absolute path without touching the disk. On success it returns the
    ''' root, the computer name and a UNC flag through the ByRef arguments; on failure those
    ''' arguments are left as they were. For example, "C:\Data\Logs" gives root "C:\", and
    ''' "\\srv\share\dir" gives root "\\srv\share", computer "srv" and UNC True.
    ''' </summary>
    Function IsValidPath(ByVal strPath As String, _
                         Optional ByRef strRoot As String = "", _
                         Optional ByRef strComputerName As String = "", _
                         Optional ByRef blnIsUNC As Boolean = False) As Boolean

        Dim strPathName As String = String.Empty
        Dim strMachineDir As String = String.Empty
        Dim strSourceDir As String = String.Empty
        Dim strComputer As String = String.Empty
        Dim strRemainder As String = String.Empty
        Dim strTemp As String = String.Empty
        Dim intTemp As Integer
        Dim blnPathIsUNC As Boolean = False

        On Error GoTo ErrorHandler

        IsValidPath = False

        ' Trimming changes only this copy; callers that compare paths must trim their own.
        strPath = Trim(strPath)

        ' Paths longer than 248 characters, counted after trimming, are rejected before any
        ' parsing.
        If Len(strPath) > 248 Then Exit Function

        ' The first character picks the form: "/" is a rooted path, a letter must be followed by
        ' ":\", and a backslash must start "\\" for UNC. Anything else returns False.
        strTemp = Left(strPath, 1)

        '// Determine if Path is either a standard DOS or UNC format, quit if neither
        If strTemp = "/" Then

            ' A rooted path of this machine: its root is "/", and either separator parts its names.
            strMachineDir = strTemp

            strRemainder = Replace(Mid(strPath, 2), "/", "\")

        ElseIf InStr(strTemp, "\") = 0 Then

            ' A drive path must start with exactly a letter, a colon and a backslash, so "C:/x"
            ' and "C:x" are both rejected.
            If IsAlpha(strTemp) = False Then Exit Function

            strTemp = Mid(strPath, 2, 1)

            If InStr(strTemp, ":") = 0 Then Exit Function

            strTemp = Mid(strPath, 3, 1)

            If InStr(strTemp, "\") = 0 Then Exit Function

            ' The root keeps its trailing backslash, for example "C:\", and everything after it is
            ' checked as folder names below.
            strMachineDir = Mid(strPath, 1, 3)

            strRemainder = Right(strPath, Len(strPath) - 3)

        Else

            '// This could be a UNC path so look for Computer Name and Share
            strTemp = Mid(strPath, 2, 1)

            ' A single leading backslash, such as "\Data", is not accepted as either form.
            If InStr(strTemp, "\") = 0 Then Exit Function

            strMachineDir = Mid(strPath, 1, 2)

            strRemainder = Right(strPath, Len(strPath) - 2)

            ' For UNC, the text up to the next backslash is the computer, and the next segment is
            ' the share. "\\srv" with no backslash after the computer, "\\srv\" with an empty
            ' share, and "\\\share" with an empty computer all return False.
            intTemp = InStr(strRemainder, "\")

            If intTemp > 0 Then

                '// We can extract the remainder of the root as the UNC COMPUTER Name
                strComputer = Left(strRemainder, intTemp - 1)

                strSourceDir = Right(strRemainder, Len(strRemainder) - intTemp)

                If Len(strComputer) > 0 Then

                    If Len(strSourceDir) > 0 Then

                        intTemp = InStr(strSourceDir, "\")

                        If intTemp > 0 Then

                            strSourceDir = Left(strSourceDir, intTemp - 1)

                            If Len(strSourceDir) = 0 Then

                                Exit Function

                            End If

                            ' When more folders follow the share, only the share is kept in the
                            ' root. Without more folders, the whole rest of the path is the share.
                            strMachineDir = strMachineDir & strComputer & "\" & strSourceDir

                            blnPathIsUNC = True

                        Else

                            strMachineDir = strMachineDir & strComputer & "\" & strSourceDir

                            blnPathIsUNC = True

                        End If

                    Else

                        Exit Function

                    End If

                Else

                    Exit Function

                End If

            Else

                Exit Function

            End If

        End If

        '// We have weeded out the bad roots, now make sure that the remainder contains legal characters
        Do While Len(strRemainder) <> 0

            ' A remainder made of a lone backslash means the path ended with a doubled separator,
            ' as in "C:\Data\\", so the path is rejected.
            If Len(strRemainder) = 1 Then

                If InStr(strRemainder, "\") > 0 Then Exit Function

            End If

            ' Segments are cut off one backslash at a time. A single trailing backslash, as in
            ' "C:\Data\", empties the remainder without leaving an empty segment, so it is
            ' accepted.
            intTemp = InStr(strRemainder, "\")

            If intTemp > 0 Then

                strPathName = Left(strRemainder, intTemp - 1)

                strRemainder = Right(strRemainder, Len(strRemainder) - intTemp)

            Else

                strPathName = strRemainder

                strRemainder = ""

            End If

            ' An empty segment, caused by back-to-back separators inside the path, fails. Every
            ' other segment must pass ContainsValidPathChars. For UNC paths the computer and share
            ' names are checked here too, because the remainder still starts with them.
            If Len(strPathName) > 0 Then

                If ContainsValidPathChars(strPathName) = False Then Exit Function

            Else

                Exit Function

            End If

        Loop

        ' The out values are assigned only after every segment has passed.
        strRoot = strMachineDir

        strComputerName = strComputer

        blnIsUNC = blnPathIsUNC

        IsValidPath = True

ExitHandler:

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn = True Then

                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Red)

            End If

        End If

        Resume ExitHandler

    End Function

    Function IsWorkstationUnlocked() As Boolean

        '// Purpose: To determine whether a desktop is active or if the desktop is hidden, locked or a screensaver

        On Error GoTo ErrorHandler

        IsWorkstationUnlocked = False

        ' The answer comes straight from mobjFenreBex. If the call fails, the handler logs it and
        ' the preset False is returned.
        IsWorkstationUnlocked = mobjFenreBex.IsWorkstationUnlocked

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn = True Then

                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Red)

            End If

        End If

    End Function

    Function IsWindow(ByVal hwndTarget As System.IntPtr) As Boolean

        On Error GoTo ErrorHandler

        IsWindow = False

        ' The answer comes from mobjFenreBex.WindowExists, and a failure returns the preset False.
        IsWindow = mobjFenreBex.WindowExists(hwndTarget)

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn = True Then

                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Red)

            End If

        End If

    End Function

    Function IsWindowVisible(ByVal hwndTarget As System.IntPtr) As Boolean

        On Error GoTo ErrorHandler

        IsWindowVisible = False

        ' The answer comes from mobjFenreBex.WindowIsVisible, and a failure returns the preset
        ' False.
        IsWindowVisible = mobjFenreBex.WindowIsVisible(hwndTarget)

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn = True Then

                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Red)

            End If

        End If

    End Function

    ''' <summary>
    ''' Sorts a window by its style bits. Popup windows and top-level windows give True. Child
    ''' windows give True only when one of the listed frame-related style bits is set. If reading
    ''' the style throws, the error is traced and False is returned.
    ''' </summary>
    Function IsWindowWithTitleBar(ByVal hwndTarget As System.IntPtr) As Boolean

        Dim lngWindowStyle As Integer = 0

        Try

            Const GWL_STYLE As Int32 = (-16)
            Const WS_POPUP As Integer = &H80000000
            Const WS_CHILD = &H40000000

            ' A handle that is not a window makes GetWindowLong return 0, which has neither the
            ' popup nor the child bit set, so it falls to the top-level branch and gives True.
            lngWindowStyle = GetWindowLong(hwndTarget, GWL_STYLE)

            If (lngWindowStyle And WS_POPUP) = WS_POPUP Then

                'This window is an override-redirect window, which means it bypasses the window manager completely.
                'Probably menu or tooltip
                IsWindowWithTitleBar = True
                Exit Function

            End If

            ' The popup test above runs first, so a style carrying both bits is classed as a
            ' popup.
            If (lngWindowStyle And WS_CHILD) = WS_CHILD Then

                'This window is has a parent, and is clipped by it.
                'Check if it's a dialog.
                ' WS_OVERLAPPED is 0, so it is tested as neither WS_POPUP nor WS_CHILD set.

                If (lngWindowStyle And &H800000) = &H800000 Or _
                   (lngWindowStyle And &HC00000) = &HC00000 Or _
                   (lngWindowStyle And &H400000) = &H400000 Or _
                   (lngWindowStyle And (WS_POPUP Or WS_CHILD)) = 0 Or _
                   (lngWindowStyle And &H80000) = &H80000 Or _
                   (lngWindowStyle And &H40000) = &H40000 Then

                    ' Any one of the listed bits is enough to give True; a child with none of them
                    ' gives False.
                    IsWindowWithTitleBar = True
                    Exit Function

                Else

                    IsWindowWithTitleBar = False
                    Exit Function

                End If

            Else

                '//This window is toplevel, with a titlebar (most apps)
                IsWindowWithTitleBar = True
                Exit Function

            End If

        Catch objEx As Exception

            If mobjDiagnostics IsNot Nothing Then

                If mobjDiagnostics.IsTraceOn = True Then

                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & objEx.ToString & "'", 0, 0, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)

                End If

            End If

        End Try

    End Function

    Function IsXPTheme() As Boolean

        On Error GoTo ErrorHandler

        Dim lngRet As Integer

        Dim sThemeFile As StringBuilder = New StringBuilder(255)
        Dim sColor As StringBuilder = New StringBuilder(255)
        Dim sSize As StringBuilder = New StringBuilder(255)

        ' Each buffer passes its own capacity of 255 characters, so the call knows how much it may
        ' write.
        lngRet = GetCurrentThemeName(sThemeFile, sThemeFile.Capacity, sColor, sColor.Capacity, sSize, sSize.Capacity)

        ' A zero return is taken as success, meaning a current theme name was read; any other code
        ' gives False.
        If lngRet = 0 Then

            IsXPTheme = True

        Else

            IsXPTheme = False

        End If

        On Error Resume Next

        sThemeFile = Nothing
        sColor = Nothing
        sSize = Nothing

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn = True Then

                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Red)

            End If

        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Kills every running process whose name matches; GetProcessesByName expects the name without
    ''' a file extension. No matching process still returns True.
    ''' </summary>
    Function KillProcess(ByVal strProcessName As String) As Boolean

        Dim arrProcess() As Process
        Dim pThis As Process

        Dim blnTemp As Boolean

        blnTemp = True

        On Error GoTo ErrorHandler

        arrProcess = System.Diagnostics.Process.GetProcessesByName(strProcessName)

        ' When one kill fails, the handler sets the result to False and Resume Next moves on, so
        ' the remaining processes are still killed.
        For Each pThis In arrProcess

            pThis.Kill()

        Next

        KillProcess = blnTemp

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn = True Then

                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Red)

            End If

        End If

        blnTemp = False

        Resume Next

    End Function


    ''' <summary>
    ''' Starts the program through the shell, with the given arguments and a normal window. It
    ''' returns True as soon as Start succeeds and does not wait for the program. A missing file or
    ''' a failed start returns False.
    ''' </summary>
    Function LaunchApp(ByVal strFullExePath As String, _
                       Optional ByVal strArguments As String = "") As Boolean

        Dim objProcess As Process = Nothing

        On Error GoTo ErrorHandler

        LaunchApp = False

        ' If FileExists rejects the path, only a warning is traced and the method returns False
        ' without starting anything.
        If FileExists(strFullExePath, True, False) = True Then

            If mobjDiagnostics IsNot Nothing Then

                If mobjDiagnostics.IsTraceOn = True Then


                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Use System.Diagnostics.Process to Launch Application -> [" & strFullExePath & "] ->" & _
                                                                                                  " strArguments=[" & strArguments & "]", 0, 0, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)

                End If

            End If

            objProcess = New Process

            With objProcess

                .StartInfo.Arguments = strArguments
                .StartInfo.FileName = strFullExePath
                .StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal
                ' Because UseShellExecute is True, the start goes through the shell rather than
                ' creating the process directly.
                .StartInfo.UseShellExecute = True

                .Start()

            End With

            LaunchApp = True

        Else

            If mobjDiagnostics IsNot Nothing Then

                If mobjDiagnostics.IsTraceOn = True Then

                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "WARNING: Application File does NOT exist -> Failed to LAUNCH Application -> " & _
                                                                                                  "[" & strFullExePath & "]", 0, 0, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
                End If

            End If

        End If

ExitHandler:

        On Error Resume Next

        ' Dispose frees this Process component only; the program that was started keeps running.
        If objProcess IsNot Nothing Then objProcess.Dispose()

        objProcess = Nothing

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn = True Then

                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Red)

            End If

        End If

        Resume ExitHandler

    End Function


    ''' <summary>
    ''' Builds an upper-case name from the input. It drops every listed punctuation character and
    ''' every space, and skips digits until the first other character is kept. For example, "2024
    ''' sales-total" becomes "SALESTOTAL", and "1A2" becomes "A2". Empty input or input of only
    ''' digits and punctuation returns "".
    ''' </summary>
    Function LegalizeFieldName(ByVal strName As String) As String

        On Error GoTo ErrorHandler

        LegalizeFieldName = ""

        Dim intLen As Integer

        Dim strChar As String
        Dim strTemp As String

        Dim blnIsExcelHeader As Boolean

        blnIsExcelHeader = False

        strTemp = ""

        intLen = Len(strName)

        For intIndx As Integer = 1 To intLen

            strChar = Mid(strName, intIndx, 1)

            ' Each listed character has an empty Case, so it is dropped. Only characters reaching
            ' Case Else can be kept.
            Select Case strChar

                Case "~"

                Case "{"

                Case "}"

                Case ":"

                Case "?"

                Case "["

                Case "]"

                Case ","

                Case "."

                Case "/"

                Case "<"

                Case ">"

                Case ";"

                Case """"

                Case "`"

                Case "\"

                Case "|"

                Case "+"

                Case ")"

                Case "("

                Case "#"

                Case "$"

                Case "%"

                Case "^"

                Case "&"

                Case "*"

                Case "@"

                Case "!"
                Case "-"

                Case "="

                Case " " '// ACTUALLY a BlankSpace

                Case Else

                    ' The flag switches on at the first kept character that IsNumeric does not
                    ' accept and never switches off, so later digits are kept.
                    If blnIsExcelHeader = False Then

                        If IsNumeric(strChar) = False Then

                            blnIsExcelHeader = True

                        End If

                    End If

                    If blnIsExcelHeader = True Then strTemp = strTemp & strChar

            End Select

        Next

        ' Upper-casing happens once, after filtering, so case does not affect which characters are
        ' kept.
        LegalizeFieldName = UCase(strTemp)

ExitHandler:

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn = True Then

                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Red)

            End If

        End If

        Resume ExitHandler

    End Function

    ''' <summary>
    ''' Passes the raw name through LegalizeName, then keeps at most its first 8 characters in upper
    ''' case. For example, if LegalizeName yields "monthlyReport", the result is "MONTHLYR".
    ''' </summary>
    Function LegalizeFileName(ByVal strRawName As String) As String

        On Error GoTo ErrorHandler

        LegalizeFileName = ""

        Dim strTemp As String

        strTemp = ""

        strTemp = LegalizeName(strRawName)
        ' Cutting to 8 characters after LegalizeName means the limit applies to the cleaned name,
        ' not to the raw input.
        strTemp = UCase(Left(strTemp, 8))
        LegalizeFileName = strTemp

ExitHandler:

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn = True Then

                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColor_Red)

            End If

        End If

        Resume ExitHandler

    End Function

#End Region

End Class
End Namespace
