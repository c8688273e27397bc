' Helpers on the class that turn raw strings into name-safe forms, forward window calls to
' mobjFenreBex, show folder, open and save dialogs owned by a raw window handle, run regular
' expressions and rename a file within its folder. Most methods use VB On Error handling: the
' error number and description go to mobjDiagnostics only when that object exists and tracing is
' on, and then control either jumps to the exit label or resumes at the next statement. The three
' dialog methods wrap the owner handle in a NativeWindow, and on their normal exit path they
' release that handle and dispose the dialog. RemoveSpaces is built on RemoveChar, and RenameFile
' depends on the class's IsValidPath, IsValidFileName, DirectoryExists and FileExists checks.
Option Strict Off
Option Explicit On

Imports GalvoTra
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.IntPtr
Imports System.Reflection.MethodBase
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Namespace FTWin32
Partial Public Class CWin32Helper


    ''' <summary>
    ''' Builds a copy of the name that skips thirteen punctuation characters and keeps everything
    ''' else in order, case unchanged. The period is among them, so "a:b.txt" becomes "abtxt". A
    ''' Nothing or empty input gives an empty loop and returns "".
    ''' </summary>
    Public Function LegalizeFileName2(ByVal strRawName As String) As String

        On Error GoTo PROC_ERR

        Dim strIn As String
        Dim strOut As String
        Dim strChar As String
        Dim intCtr As Integer
        Dim errName As Integer
        Dim errDesc As String

        strOut = ""
        strIn = ""

        ' Mid is 1-based, so the counter runs from the first character through Len.
        For intCtr = 1 To Len(strRawName)
            strChar = Mid(strRawName, intCtr, 1)
            Select Case strChar
                Case ":", "?", ",", ".", "/", ";", Chr(34), "\", "|", "%", "*", "<", ">"
                    ' Do nothing in these cases
                    ' just don't include those chars in the name

                Case Else
                    strIn = strIn & strChar
            End Select
        Next intCtr
        ' strOut is set only here, after the loop has finished, so an error raised inside the loop
        ' returns "" rather than a partial name.
        strOut = strIn

' The error path also reaches this exit, so the function returns whatever strOut holds at that
' point.
PROC_EXIT:
        On Error Resume Next
        LegalizeFileName2 = strOut
        Exit Function

PROC_ERR:
        errName = Err.Number
        errDesc = Err.Description

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(GetCurrentMethod(), errName, errDesc, 0, genmTraceLineColor.cTLCError)
        End If

        GoTo PROC_EXIT
    End Function

    ''' <summary>
    ''' Turns the raw text into a short upper-case token: it drops the listed punctuation and
    ''' spaces, puts "F" in front when the first raw character is numeric, and keeps 10 characters.
    ''' For example, "3d-model v2.txt" gives "F3" then "dmodel", "v2" and "txt", which is cut to
    ''' "F3DMODELV2".
    ''' </summary>
    Public Function LegalizeName(ByVal strRawName As String) As String

        On Error GoTo PROC_ERR

        Dim strIn As String
        Dim strOut As String
        Dim strChar As String
        Dim intCtr As Integer
        Dim errName As Integer
        Dim errDesc As String

        strOut = ""
        strIn = ""

        For intCtr = 1 To Len(strRawName)
            strChar = Mid(strRawName, intCtr, 1)
            ' The test looks at position 1 of the raw string, not of the cleaned result, so "
            ' 7abc" loses its space and comes out as "7ABC" with no prefix. The "F" is added
            ' before the Select, so the digit itself is still kept.
            If IsNumeric(strChar) And intCtr = 1 Then
                strIn = strIn & "F"
            End If
            Select Case strChar
                Case "~", "{", "}", ":", "?", "[", "]", ",", ".", "/", "<", ">", ";", Chr(34), "`", "\", "|", "+", ")", "(", "#", "$", "%", "^", "&", "*", "@", "!", "-", "=", " "
                    ' Do nothing in these cases
                    ' just don't include those chars in the name
                Case Else
                    strIn = strIn & strChar
            End Select
        Next intCtr

        ' Left returns the whole string when it is shorter than 10 characters, so short names pass
        ' through whole, only upper-cased.
        strOut = UCase(Left(strIn, 10))

PROC_EXIT:
        On Error Resume Next
        LegalizeName = strOut
        Exit Function

PROC_ERR:
        errName = Err.Number
        errDesc = Err.Description

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(GetCurrentMethod(), errName, errDesc, 0, genmTraceLineColor.cTLCError)
        End If

        GoTo PROC_EXIT
    End Function


    ''' <summary>
    ''' The result stays False for a zero handle, because the API wrapper is never called in that
    ''' case. It also stays False when the wrapper raises, since Resume Next then carries on to the
    ''' exit.
    ''' </summary>
    Public Function MoveWindow(ByRef hwndTarget As System.IntPtr, ByVal intX As Integer, ByVal intY As Integer, ByVal intWidth As Integer, ByVal intHeight As Integer, ByVal blnRepaint As Boolean) As Boolean

        On Error GoTo PROC_ERR

        MoveWindow = False

        If hwndTarget = IntPtr.Zero Then
        Else
            MoveWindow = mobjFenreBex.MoveWindow_API(hwndTarget, intX, intY, intWidth, intHeight, blnRepaint)
        End If

PROC_EXIT:
        On Error Resume Next
        Exit Function

PROC_ERR:
        Dim intErrNum As Integer
        Dim strErrDesc As String

        intErrNum = Err.Number
        strErrDesc = Err.Description

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.cTLCError)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Returns the window's ancestor from GetAncestor with flag 1. When that ancestor is the
    ''' desktop window it returns IntPtr.Zero, so a top-level window reports no parent.
    ''' </summary>
    Public Function MyGetParent(ByVal hwndTarget As System.IntPtr) As System.IntPtr

        On Error GoTo PROC_ERR

        Dim hwndTmp As IntPtr = modAPI_Windows.GetAncestor(hwndTarget, 1)
        If modAPI_Windows.GetDesktopWindow() = hwndTmp Then
            MyGetParent = IntPtr.Zero
        Else
            MyGetParent = hwndTmp
        End If

PROC_EXIT:
        Exit Function

PROC_ERR:
        Dim intErrNum As Integer
        Dim strErrDesc As String

        intErrNum = Err.Number
        strErrDesc = Err.Description

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.cTLCError)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Passes the message straight to mobjFenreBex and returns its result. If that call raises, the
    ''' error is traced and the function returns False.
    ''' </summary>
    Public Function PostMessage(ByVal hwndTarget As System.IntPtr, ByVal venmWndMsg As FenreBex.genmWndMsg, ByVal wParam As System.IntPtr, ByVal lParam As System.IntPtr) As Boolean

        On Error GoTo PROC_ERR

        PostMessage = False

        PostMessage = mobjFenreBex.PostMessage_API(hwndTarget, venmWndMsg, wParam, lParam)

PROC_EXIT:
        On Error Resume Next
        Exit Function

PROC_ERR:
        Dim intErrNum As Integer
        Dim strErrDesc As String

        intErrNum = Err.Number
        strErrDesc = Err.Description

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.cTLCError)
        End If

        GoTo PROC_EXIT
    End Function

    ''' <summary>
    ''' Shows a folder picker rooted at the desktop. The out parameter is cleared first, so a caller
    ''' that gets False also finds "" in strSelectedFolderPath.
    ''' </summary>
    Public Function PromptForFolderPath(ByVal intOwnerHandle As Integer, ByVal strStartingFolderPath As String, ByVal strInstruction As String, ByRef strSelectedFolderPath As String) As Boolean

        Dim objFolderDlg As FolderBrowserDialog = Nothing
        Dim nw As NativeWindow = Nothing
        Dim lResult As DialogResult
        Dim errName As Integer
        Dim errDesc As String

        On Error GoTo PROC_ERR

        PromptForFolderPath = False
        strSelectedFolderPath = ""

        objFolderDlg = New FolderBrowserDialog
        With objFolderDlg
            .RootFolder = Environment.SpecialFolder.Desktop
            ' A starting folder that does not exist falls back to the folder of the running
            ' executable, so the dialog never opens on a missing path.
            If DirectoryExists(strStartingFolderPath) = True Then
                .SelectedPath = strStartingFolderPath
            Else
                .SelectedPath = GetLocalExePath
            End If
            .Description = strInstruction
            ' A non-zero Integer handle is wrapped in a NativeWindow so that the dialog can take
            ' it as its IWin32Window owner. A zero handle shows the dialog without an owner.
            If Not intOwnerHandle = 0 Then
                nw = New NativeWindow
                'Make hwnd Owner of dialog
                nw.AssignHandle(New System.IntPtr(intOwnerHandle))
                lResult = .ShowDialog(nw)
            Else
                lResult = .ShowDialog()
            End If

            If lResult = DialogResult.OK Then
                ' An OK result with a blank path is treated like a cancel, and the function
                ' returns False.
                If Trim(.SelectedPath) = "" Then
                Else
                    strSelectedFolderPath = .SelectedPath
                    PromptForFolderPath = True
                End If
            End If

        End With ' objFolderDlg

        On Error Resume Next

        ' ReleaseHandle detaches the wrapper from the caller's window without destroying that
        ' window. This has to happen before the wrapper is dropped.
        If Not nw Is Nothing Then nw.ReleaseHandle()
        nw = Nothing
        If Not objFolderDlg Is Nothing Then objFolderDlg.Dispose()
        objFolderDlg = Nothing

        Exit Function

PROC_ERR:
        errName = Err.Number
        errDesc = Err.Description

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(GetCurrentMethod(), errName, errDesc, 0, genmTraceLineColor.cTLCError)
        End If

    End Function

    ''' <summary>
    ''' Reads a window handle typed in hex. The "&amp;h" prefix makes CInt parse the text as
    ''' hexadecimal, so "1A2B" becomes 6699.
    ''' </summary>
    Public Function PromptForHexWindowHandle() As IntPtr

        Dim strHandle As String
        Dim intHandle As Integer
        Dim ptrHandle As IntPtr

        On Error GoTo PROC_ERR

        strHandle = InputBox("Enter Window Handle (in Hex):")
        strHandle = "&h" & strHandle
        ' An empty entry or a cancelled box gives "&h", which CInt cannot parse. Resume Next then
        ' continues with intHandle still 0, and the function returns IntPtr.Zero without tracing
        ' anything.
        intHandle = CInt(strHandle)

        ptrHandle = New IntPtr(intHandle)
        PromptForHexWindowHandle = ptrHandle

        On Error Resume Next
        Exit Function

PROC_ERR:
        Resume Next
    End Function

    ''' <summary>
    ''' Shows an open-file dialog. intPrefsFilterIndex picks the starting filter, and the filter the
    ''' user ends on is written back through intFileFilterIndex. strReturnedFullPath is written only
    ''' on success, so after a cancel it still holds the caller's value.
    ''' </summary>
    Public Function PromptForOpenFileName(ByVal intOwnerHandle As Integer, ByVal strDlgBoxTitle As String, ByVal strInitialDirectory As String, ByVal strFileFilter As String, ByRef strReturnedFullPath As String, Optional ByVal strGuaranteedFileExt As String = "", Optional ByVal blnCheckFileExists As Boolean = True, Optional ByVal blnCheckPathExists As Boolean = True, Optional ByVal intPrefsFilterIndex As Integer = 1, Optional ByRef intFileFilterIndex As Integer = 1, Optional ByRef strDefaultFileName As String = "", Optional ByVal blnShowReadOnly As Boolean = False) As Boolean

        Dim dlg As OpenFileDialog = Nothing
        Dim nw As System.Windows.Forms.NativeWindow = Nothing

        On Error GoTo PROC_ERR

        Dim lResult As System.Windows.Forms.DialogResult
        Dim errName As Integer
        Dim errDesc As String

        PromptForOpenFileName = False

        dlg = New OpenFileDialog

        ' An empty filter falls back to a single all-files entry, so the dialog always has at
        ' least one filter to show.
        If strFileFilter = "" Then
            strFileFilter = "All Files (*.*)|*.*"
        End If

        With dlg

            .Title = strDlgBoxTitle
            .InitialDirectory = strInitialDirectory
            .Filter = strFileFilter
            .FilterIndex = intPrefsFilterIndex
            .CheckFileExists = blnCheckFileExists
            .CheckPathExists = blnCheckPathExists
            .FileName = strDefaultFileName
            .ShowReadOnly = blnShowReadOnly
            If Not intOwnerHandle = 0 Then
                nw = New NativeWindow
                'Make hwnd Owner of dialog
                nw.AssignHandle(New System.IntPtr(intOwnerHandle))
                lResult = .ShowDialog(nw)
            Else
                lResult = .ShowDialog()
            End If

            If lResult = DialogResult.OK Then
                If .FileName = "" Then
                Else
                    strReturnedFullPath = .FileName
                    intFileFilterIndex = .FilterIndex
                    ' The extension check ignores case and appends only when it is missing. With
                    ' ".csv", "C:\a\data.CSV" stays as it is, while "C:\a\data" becomes
                    ' "C:\a\data.csv".
                    If strGuaranteedFileExt <> "" Then
                        If UCase(Right(strReturnedFullPath, strGuaranteedFileExt.Length)) <> UCase(strGuaranteedFileExt) Then
                            strReturnedFullPath = strReturnedFullPath & strGuaranteedFileExt
                        End If
                    End If
                    PromptForOpenFileName = True
                End If
            End If

        End With ' dlg

        On Error Resume Next

        If Not nw Is Nothing Then nw.ReleaseHandle()
        nw = Nothing
        If Not dlg Is Nothing Then dlg.Dispose()
        dlg = Nothing

        Exit Function

' Resume Next continues after the failing statement, so the cleanup below still runs once an error
' has been traced.
PROC_ERR:
        errName = Err.Number
        errDesc = Err.Description

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(GetCurrentMethod(), errName, errDesc, 0, genmTraceLineColor.cTLCError)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Shows a save dialog that starts on the first filter and asks before overwriting an existing
    ''' file. The guaranteed extension is set as DefaultExt and is also checked again on the name
    ''' that comes back.
    ''' </summary>
    Public Function PromptForSaveFileName(ByVal intOwnerHandle As Integer, ByVal strDlgBoxTitle As String, ByVal strInitialDirectory As String, ByVal strFileFilter As String, ByRef strReturnedFileName As String, Optional ByVal strGuaranteedFileExt As String = "", Optional ByVal blnCheckFileExists As Boolean = False, Optional ByVal blnCheckPathExists As Boolean = True, Optional ByVal strInitialFileName As String = "") As Boolean

        Dim dlg As SaveFileDialog = Nothing
        Dim nw As System.Windows.Forms.NativeWindow = Nothing

        On Error GoTo PROC_ERR

        Dim lResult As System.Windows.Forms.DialogResult
        Dim errName As Integer
        Dim errDesc As String

        PromptForSaveFileName = False

        dlg = New SaveFileDialog

        If strFileFilter = "" Then
            strFileFilter = "All Files (*.*)|*.*"
        End If

        With dlg

            .FileName = strInitialFileName
            .Title = strDlgBoxTitle
            .InitialDirectory = strInitialDirectory
            .Filter = strFileFilter
            .FilterIndex = 1
            .CheckFileExists = blnCheckFileExists
            .CheckPathExists = blnCheckPathExists
            .OverwritePrompt = True
            If strGuaranteedFileExt <> "" Then .DefaultExt = strGuaranteedFileExt
            If Not intOwnerHandle = 0 Then
                nw = New NativeWindow
                'Make hwnd Owner of dialog
                nw.AssignHandle(New System.IntPtr(intOwnerHandle))
                lResult = .ShowDialog(nw)
            Else
                lResult = .ShowDialog()
            End If

            If lResult = DialogResult.OK Then
                If .FileName = "" Then
                Else
                    strReturnedFileName = .FileName
                    ' This check looks only at the end of the returned name. With ".xml",
                    ' "report.txt" becomes "report.txt.xml", while "report.XML" is left as it is.
                    If strGuaranteedFileExt <> "" Then
                        If UCase(Right(strReturnedFileName, strGuaranteedFileExt.Length)) <> UCase(strGuaranteedFileExt) Then
                            strReturnedFileName = strReturnedFileName & strGuaranteedFileExt
                        End If
                    End If
                    PromptForSaveFileName = True
                End If
            End If

        End With ' dlg

        On Error Resume Next

        If Not nw Is Nothing Then nw.ReleaseHandle()
        nw = Nothing
        If Not dlg Is Nothing Then dlg.Dispose()
        dlg = Nothing

        Exit Function

PROC_ERR:
        errName = Err.Number
        errDesc = Err.Description

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(GetCurrentMethod(), errName, errDesc, 0, genmTraceLineColor.cTLCError)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' With blnForceWrap at its default of True, the text is always wrapped, even when it is
    ''' already quoted. When False, the text is wrapped only if it is not already enclosed in double
    ''' quotes.
    ''' </summary>
    Public Function QuoteWrap(ByVal strIn As String, Optional ByVal blnForceWrap As Boolean = True) As String

        On Error GoTo PROC_ERR

        QuoteWrap = strIn

        If blnForceWrap = True Then
            QuoteWrap = Chr(34) & strIn & Chr(34)
            Exit Function
        End If

        ' A lone quote character is both the first and the last character, so without this length
        ' check it would count as already wrapped. Here it becomes three quote characters.
        If Len(strIn) < 2 Then
            QuoteWrap = Chr(34) & strIn & Chr(34)
            Exit Function
        End If

        ' The text counts as already wrapped only when both ends are quotes. "\"abc" has no
        ' closing quote, so it is still wrapped.
        If Mid(strIn, 1, 1) <> Chr(34) Or Mid(strIn, Len(strIn), 1) <> Chr(34) Then
            QuoteWrap = Chr(34) & strIn & Chr(34)
            Exit Function
        Else
            QuoteWrap = strIn
            Exit Function
        End If

PROC_ERR:
        Dim intErrNum As Integer
        Dim strErrDesc As String

        intErrNum = Err.Number
        strErrDesc = Err.Description

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.cTLCError)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Compiles a new Regex on each call and tests it once. An invalid pattern or a Nothing test
    ''' string raises; the error is traced and the function returns False.
    ''' </summary>
    Public Function RegExpIsMatch(ByVal strPattern As String, ByVal strTestString As String, Optional ByVal blnIgnoreCase As Boolean = False) As Boolean

        On Error GoTo PROC_ERR

        Dim rx As Regex
        Dim errName As Integer
        Dim errDesc As String

        If blnIgnoreCase = True Then
            rx = New Regex(strPattern, RegexOptions.IgnoreCase)
        Else
            rx = New Regex(strPattern, RegexOptions.None)
        End If

        RegExpIsMatch = rx.IsMatch(strTestString)

PROC_EXIT:
        On Error Resume Next
        Exit Function

PROC_ERR:
        errName = Err.Number
        errDesc = Err.Description

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(GetCurrentMethod(), errName, errDesc, 0, genmTraceLineColor.cTLCError)
        End If

        GoTo PROC_EXIT
    End Function

    ''' <summary>
    ''' Replaces every match of strPattern. Normal .NET substitution tokens such as $1 in
    ''' strReplacementString are expanded.
    ''' </summary>
    Public Function RegExpReplace(ByVal strPattern As String, ByVal strSourceString As String, ByVal strReplacementString As String) As String

        Dim rx As Regex = Nothing

        On Error GoTo PROC_ERR

        Dim errName As Integer
        Dim errDesc As String

        ' If the pattern fails to compile, Resume Next moves to the Replace call on a Nothing rx,
        ' which raises and is traced a second time. The function then returns Nothing.
        rx = New Regex(strPattern)
        RegExpReplace = rx.Replace(strSourceString, strReplacementString)

PROC_EXIT:
        On Error Resume Next
        rx = Nothing
        Exit Function

PROC_ERR:
        errName = Err.Number
        errDesc = Err.Description

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(GetCurrentMethod(), errName, errDesc, 0, genmTraceLineColor.cTLCError)
        End If

        Resume Next

    End Function
    ''' <summary>
    ''' A blank or whitespace-only name returns 0 without calling mobjFenreBex. Any other name
    ''' returns the wrapper's registered message number.
    ''' </summary>
    Public Function RegisterWndMsg(ByVal strCustomMessage As String) As UInteger

        On Error GoTo PROC_ERR

        RegisterWndMsg = 0

        If strCustomMessage.Trim() = "" Then
        Else
            RegisterWndMsg = mobjFenreBex.RegisterWndMsg(strCustomMessage)
        End If

PROC_EXIT:
        On Error Resume Next
        Exit Function

PROC_ERR:
        Dim intErrNum As Integer
        Dim strErrDesc As String

        intErrNum = Err.Number
        strErrDesc = Err.Description

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.cTLCError)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Walks each character position and compares a window as long as strRemove against it. Windows
    ''' that do not match are appended. With a one-character strRemove, this drops every occurrence,
    ''' so "a b c" with " " gives "abc".
    ''' </summary>
    Public Function RemoveChar(ByVal strSource As String, ByVal strRemove As String) As String

        On Error GoTo PROC_ERR

        Dim intPos As Integer
        Dim strTest As String
        Dim strOut As String
        Dim errName As Integer
        Dim errDesc As String

        strOut = ""

        For intPos = 1 To Len(strSource)
            strTest = Mid(strSource, intPos, Len(strRemove))
            If strTest <> strRemove Then
                strOut = strOut & strTest
            End If
        Next

        RemoveChar = strOut

PROC_EXIT:
        On Error Resume Next
        Exit Function

PROC_ERR:
        errName = Err.Number
        errDesc = Err.Description

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(GetCurrentMethod(), errName, errDesc, 0, genmTraceLineColor.cTLCError)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Only the ordinary space character is removed, so tabs and other whitespace stay in the
    ''' string.
    ''' </summary>
    Public Function RemoveSpaces(ByVal strSource As String) As String

        On Error GoTo PROC_ERR

        RemoveSpaces = RemoveChar(strSource, " ")

PROC_EXIT:

        Exit Function

PROC_ERR:
        Dim intErrNum As Integer
        Dim strErrDesc As String

        intErrNum = Err.Number
        strErrDesc = Err.Description

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.cTLCError)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Renames a file inside its current folder. strNewFileName must be a bare name, because
    ''' My.Computer.FileSystem.RenameFile does not accept a path there. Returns True only when a
    ''' file exists at the new path after the rename.
    ''' </summary>
    Public Function RenameFile(ByVal strFilePath As String, ByVal strNewFileName As String) As Boolean

        Dim strPath As String = String.Empty
        Dim strNewPath As String = String.Empty
        Dim intPos As Integer = 0
        Dim errName As Integer
        Dim errDesc As String

        On Error GoTo PROC_ERR

        RenameFile = False

        ' Both checks jump to PROC_EXIT with the result still False, so a rejected path or name
        ' never reaches the rename.
        If IsValidPath(strFilePath, "", "", False) = False Then GoTo PROC_EXIT
        If IsValidFileName(strNewFileName) = False Then GoTo PROC_EXIT

        ' Forward slashes are changed only to find the last separator, and Left then cuts the
        ' original string. For "C:/data/old.txt" the position is 8, so strPath is "C:/data/" and
        ' strNewPath is "C:/data/new.txt".
        intPos = InStrRev(Replace(strFilePath, "/", "\"), "\")
        strPath = Left(strFilePath, intPos)
        strNewPath = strPath & strNewFileName

        If DirectoryExists(strPath) = True Then
            ' A rename that raises, for example because the new name is already taken, is traced
            ' by PROC_ERR and returns False.
            If FileExists(strFilePath, True, False) = True Then
                My.Computer.FileSystem.RenameFile(strFilePath, strNewFileName)
                If FileExists(strNewPath, True, False) = True Then
                    RenameFile = True
                End If
            End If
        End If

PROC_EXIT:
        On Error Resume Next
        Exit Function

PROC_ERR:
        errName = Err.Number
        errDesc = Err.Description

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(GetCurrentMethod(), errName, errDesc, 0, genmTraceLineColor.cTLCError)
        End If

        GoTo PROC_EXIT
    End Function

End Class
End Namespace
