' Runs the main form's diagnostic and file-tool commands. These commands convert encrypted text
' files to plain text, one at a time or a whole folder at once. They also start and cancel the
' trace log, toggle session flags, open diagnostic view windows, refresh target collections and
' save botflow details to a text file. Each method follows one shape: the work, a cleanup label,
' and an error label that reports through FTDiag.modDiag.MyPrintErr (and, in some methods, the
' trace) before Resume Next carries on. Because of that, cleanup usually still runs after an
' error. The view commands keep their windows in form fields, so an open window is reused until it
' is disposed. All work goes through the form's mobjSession and mobjDiag objects.
Option Strict Off
Option Explicit On

Imports System.IO
Imports FTControls = FOXControls
Imports FTSession = FOXSession
'Imports GalvoTra = FOXEnum (FOXEnum is GalvoTra itself: Foxtrot.vbproj joins them)
'Imports FenreBex = FOXWin32API (FOXWin32API is FenreBex itself)
Imports FTDiag = EvlaRo
'Imports FTWin32 = FOXWin32 (FOXWin32 is FTWin32 itself)
Imports FTUtils = FOXCore.modUtils
Imports FTDialogs = FOXControls.modDialogs
Imports FOXCollection

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks the user for an encrypted text file and has the session's encryption engine write a
    ''' plain-text version of it. The outcome goes only to the trace, not to a message box.
    ''' </summary>
    Private Sub DoCmd_ConvertEncryptedFile()
        ' On any error, control jumps to L1, which logs the error and resumes at the statement
        ' after the one that failed.
        On Error GoTo L1

        Dim strSelectedFile As String = String.Empty
        Dim strFilter As String = String.Empty
        Dim strInitialDir As String = String.Empty
        Dim strDefExt As String = String.Empty
        Dim blnMultiSelect As Boolean = False
        Dim ptrOwner As IntPtr = IntPtr.Zero
        Dim intFilterIndex As Integer = 0

        ' Without a session, a Win32 helper or an encryption engine there is nothing to prompt
        ' with or convert with, so the command silently does nothing.
        If mobjSession Is Nothing OrElse mobjSession.FTWin32Helper Is Nothing OrElse mobjSession.Engine_Encryption Is Nothing Then Exit Sub

        strFilter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
        intFilterIndex = 1
        strSelectedFile = ""
        ' The dialog opens in the folder stored in the current user's encryption-folder
        ' preference.
        strInitialDir = CStr(mobjSession.CurrentUser.FTOPrefVal(GalvoTra.genmFTO.ftoGEN_ENCRYPTION_FOLDER))
        strDefExt = "txt"
        ' The same flag is passed in both multi-select positions of the prompt call below; the
        ' chosen path comes back through strSelectedFile.
        blnMultiSelect = True
        ptrOwner = Me.Handle

        With mobjSession.FTWin32Helper
            ' The owner handle is narrowed with ToInt32 because the helper takes an Integer window
            ' handle. A False return means the user picked nothing, and the command ends.
            If .PromptForOpenFileName(ptrOwner.ToInt32, "Open File", strInitialDir, strFilter, strSelectedFile, strDefExt, blnMultiSelect, blnMultiSelect, 1, intFilterIndex) Then

                ' The file is checked again after the dialog. A missing file is only traced, so
                ' with tracing off the user sees nothing.
                If Not mobjSession.FTWin32Helper.FileExists(strSelectedFile) Then
                    If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Could not locate file -> " & strSelectedFile)
                Else
                    With mobjSession.Engine_Encryption
                        .Win32Helper = mobjSession.FTWin32Helper 'Microsoft: 2584060 Declare WithEvents is not allowed on BASIC module variables in Visual Basic .NET Or in Visual Basic 2005
                        ' This single-file command passes True as the third argument and gives the
                        ' form's handle as owner, while the folder command below passes False.
                        If .ConvertEncryptedToPlainTextFile(strSelectedFile, ptrOwner, True) Then
                            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Successufully converted '" & strSelectedFile & "' to plain text.")
                        Else
                            ' The extra True argument is given only on the failure trace, which
                            ' sets failures apart from success entries in the trace.
                            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "FAILED to convert '" & strSelectedFile & "' to plain text.", , , True)
                        End If
                    End With
                End If
            End If
        End With

' Normal exit path; On Error Resume Next keeps any late error from looping back into the handler.
L0:
        On Error Resume Next
        Exit Sub
L1:
        ' The error number and description are copied first, because later calls in the handler
        ' could reset Err.
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), ERR_NUMBER, ERR_DESCRIPTION)
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        ' Resume Next returns to the statement after the one that failed. For example, if the
        ' conversion call fails, execution continues with the next statement after that If line
        ' rather than leaving the method.
        Resume Next
    End Sub

    ''' <summary>
    ''' Converts every qualifying text file directly inside a folder the user picks, then shows one
    ''' message when the loop ends. Results for each file go only to the trace.
    ''' </summary>
    Private Sub DoCmd_ConvertEncryptedFilesInFolder()
        On Error GoTo L1

        Dim strPathToEncryptedFile As String = String.Empty
        ' This stays IntPtr.Zero and is passed as the owner to each conversion call.
        Dim ptrOwner As IntPtr = IntPtr.Zero
        Dim strDialogTitle As String = String.Empty
        Dim strFolderSelected As String = String.Empty
        Dim objDirInfo As System.IO.DirectoryInfo = Nothing
        Dim objFileInfoArray As IO.FileInfo() = Nothing
        Dim objFileInfo As FileInfo = Nothing
        Dim strExtension As String = Nothing

        ' Uses the same guard as the single-file command: it needs the session, the Win32 helper
        ' and the encryption engine.
        If mobjSession Is Nothing OrElse mobjSession.FTWin32Helper Is Nothing OrElse mobjSession.Engine_Encryption Is Nothing Then Exit Sub

        strDialogTitle = "Select Target Folder to Decrypt"
        With mobjSession.FTWin32Helper

            'Prompt for a folder that the user must select
            If Not .PromptForFolderPath(Me.Handle.ToInt32, mobjSession.FTWin32Helper.GetFoxtrotProgramDataFolder, strDialogTitle, strFolderSelected) Then Exit Sub

            'Get a collection of the files in the selected Folder
            objDirInfo = New System.IO.DirectoryInfo(strFolderSelected)
            ' DirectoryInfo.GetFiles with no arguments lists only the files at the top level of
            ' the folder; subfolders are not searched.
            objFileInfoArray = objDirInfo.GetFiles

            'Go through list of files in the Folder
            For Each objFileInfo In objFileInfoArray

                'Get full path
                strPathToEncryptedFile = String.Concat(strFolderSelected, "\", objFileInfo.Name)

                'Get the current file extension
                strExtension = System.IO.Path.GetExtension(strPathToEncryptedFile)

                'Check if it's a .TXT files
                If strExtension.ToUpper = ".TXT" AndAlso objFileInfo.Name.ToUpper.Contains("DECRYPTED_") = False Then
                    'file is a text file
                    If Not mobjSession.FTWin32Helper.FileExists(strPathToEncryptedFile) Then
                        ' Instead of continuing the loop, this path jumps to L0 and leaves the
                        ' method. The files after this one are not processed and the closing
                        ' message is not shown.
                        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Could not locate file -> " & strPathToEncryptedFile)
                        GoTo L0
                    End If

                    ' The engine's Win32Helper is set again on every pass, before each conversion
                    ' call.
                    With mobjSession.Engine_Encryption
                        .Win32Helper = mobjSession.FTWin32Helper 'Microsoft: 2584060 Declare WithEvents is not allowed on BASIC module variables in Visual Basic .NET Or in Visual Basic 2005
                        ' False is passed as the third argument here, where the single-file
                        ' command passes True.
                        If .ConvertEncryptedToPlainTextFile(strPathToEncryptedFile, ptrOwner, False) Then
                            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Successufully converted '" & strPathToEncryptedFile & "' to plain text.")
                        Else
                            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "FAILED to convert '" & strPathToEncryptedFile & "' to plain text.", , , True)
                        End If
                    End With

                End If
            Next

            ' This message is shown once the loop finishes, even if some conversions failed;
            ' failures appear only in the trace.
            MsgBox("All files decrypted.")
        End With

' Cleanup clears the directory and file references on both the normal path and the early jump from
' the missing-file check.
L0:
        On Error Resume Next
        objDirInfo = Nothing
        objFileInfoArray = Nothing
        objFileInfo = Nothing
        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), ERR_NUMBER, ERR_DESCRIPTION)
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        ' After a failure inside the loop, Resume Next continues with the next statement, so the
        ' remaining files can still be processed.
        Resume Next
    End Sub

    ''' <summary>
    ''' Stops the trace log without saving it, after asking for confirmation when there is something
    ''' to lose.
    ''' </summary>
    Private Sub DoCmd_DiagCancelLog()
        On Error GoTo L1
        ' With no diagnostics object there is no log to cancel.
        If mobjDiag Is Nothing Then Exit Sub
        ' The prompt appears only when more than one trace item exists. With zero or one item the
        ' log is cancelled at once.
        If mobjDiag.TraceItems.Count > 1 Then
            ' DefaultButton2 makes No the default. Any answer other than Yes jumps past the reset,
            ' so the log keeps running.
            If MsgBox("Are you sure you want to cancel the log?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Warning") <> MsgBoxResult.Yes Then GoTo L0
        End If
        ' The form's diagnostic-mode flag is cleared before StopTrace is called with True.
        mblnDiagMode = False
        mobjDiag.StopTrace(True)

L0:
        On Error Resume Next
        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next
    End Sub

    ''' <summary>
    ''' Flips the session target's UseBasicTargeting flag each time it runs, in both directions,
    ''' then repaints the builder bar.
    ''' </summary>
    Private Sub DoCmd_DiagDisableSAPTargeting()
        On Error GoTo L1
        If mobjSession.Target.UseBasicTargeting Then
            mobjSession.Target.UseBasicTargeting = False
        Else
            mobjSession.Target.UseBasicTargeting = True
        End If
        ' Invalidate makes the builder bar repaint, so it shows the new targeting mode.
        ucBuilderBar1.Invalidate()
L0:
        On Error Resume Next
        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next
    End Sub

    ''' <summary>
    ''' Toggles the session's ExplodeFormLayoutEngines flag.
    ''' </summary>
    Private Sub DoCmd_DiagDissectLayout()

        On Error GoTo L1

        mobjSession.ExplodeFormLayoutEngines = Not mobjSession.ExplodeFormLayoutEngines
        ' The menu item's check mark is read back from the session flag after the toggle, so the
        ' menu and the flag stay in step.
        tbrDiag.MenuItem(mstrDIAGMENUKEY_TOOLS_DISSECTLAYOUT).Checked = mobjSession.ExplodeFormLayoutEngines

L0:
        On Error Resume Next
        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the browser-details view, or brings the existing one forward.
    ''' </summary>
    Private Sub DoCmd_DiagOpenBrowserDetails()
        On Error GoTo L1

        ' A new view is built only when none exists or the previous one was closed and disposed;
        ' otherwise the open window is restored and focused.
        If mobjViewBrowsersForm Is Nothing OrElse mobjViewBrowsersForm.IsDisposed Then
            mobjViewBrowsersForm = New FTControls.frmDiag_View
            With mobjViewBrowsersForm
                ' The display type is set before Show, together with the session and its
                ' diagnostic view, so the window opens already configured.
                .DisplayType = FOXEnum.genmDiagnosticViewDisplayType.ftdvBROWSERS
                .Session = mobjSession
                .DiagnosticView = mobjSession.DiagnosticView
                .Show()
            End With
        Else
            With mobjViewBrowsersForm
                ' A minimized window is restored first, because Focus alone would leave it
                ' minimized.
                If .WindowState = FormWindowState.Minimized Then .WindowState = FormWindowState.Normal
                .Focus()
            End With
        End If

L0:
        On Error Resume Next
        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the SAP file view. It stores the window in mobjSAPInspectorForm, the same field the
    ''' SAP inspector command uses.
    ''' </summary>
    Private Sub DoCmd_DiagOpenSAPFile()

        On Error GoTo L1

        ' Because the field is shared, if the SAP inspector window is still open this command only
        ' restores and focuses it. It does not switch it to the file display.
        If mobjSAPInspectorForm Is Nothing OrElse mobjSAPInspectorForm.IsDisposed Then
            mobjSAPInspectorForm = New FTControls.frmDiag_View
            With mobjSAPInspectorForm
                .DisplayType = FOXEnum.genmDiagnosticViewDisplayType.ftdvSAP_File
                .Session = mobjSession
                .DiagnosticView = mobjSession.DiagnosticView
                .Show()
            End With
        Else
            With mobjSAPInspectorForm
                If .WindowState = FormWindowState.Minimized Then .WindowState = FormWindowState.Normal
                .Focus()
            End With
        End If

L0:
        On Error Resume Next
        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), ERR_NUMBER, ERR_DESCRIPTION)
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next

    End Sub

    ''' <summary>
    ''' Opens the SAP inspector view in the shared SAP form field, recording entry and exit in the
    ''' trace.
    ''' </summary>
    Private Sub DoCmd_DiagOpenSapInspector()

        ' The thread id is captured before the error handler is set up, so the entry and exit
        ' trace items carry the same id.
        Dim ENTRY_TID As Integer = Threading.Thread.CurrentThread.ManagedThreadId

        On Error GoTo L1

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), , , ENTRY_TID)

        If mobjSAPInspectorForm Is Nothing OrElse mobjSAPInspectorForm.IsDisposed Then
            mobjSAPInspectorForm = New FTControls.frmDiag_View
            With mobjSAPInspectorForm
                .DisplayType = FOXEnum.genmDiagnosticViewDisplayType.ftdvSAP_Inspector
                .Session = mobjSession
                .DiagnosticView = mobjSession.DiagnosticView
                .Show()
            End With
        Else
            With mobjSAPInspectorForm
                If .WindowState = FormWindowState.Minimized Then .WindowState = FormWindowState.Normal
                .Focus()
            End With
        End If

' Both the normal path and the path after Resume Next reach this label, so an exit trace item
' follows every entry item written while tracing was on.
L0:
        On Error Resume Next

        ' With no diagnostics object there is nothing to trace, so the method returns straight
        ' away.
        If mobjDiag Is Nothing Then Exit Sub
        If mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(),,, ENTRY_TID)
        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), ERR_NUMBER, ERR_DESCRIPTION)
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next
    End Sub

    ''' <summary>
    ''' Waits a set delay, then opens the UIA delay-inspector view and refreshes it before it is
    ''' shown.
    ''' </summary>
    Private Sub DoCmd_DiagOpenUIADelayInspector()

        Dim ENTRY_TID As Integer = Threading.Thread.CurrentThread.ManagedThreadId
        Dim objTimer As FOXTimer.CHighPerformanceTimer = New FOXTimer.CHighPerformanceTimer()
        Dim intGlobalDiagUIADelay As Integer = 0

        On Error GoTo L1

        ' The delay falls back to 5 when there is no diagnostics object or its UIA_Delay_Inspect
        ' setting is not numeric. For example, a setting of "3" gives 3, while "abc" gives 5.
        If mobjDiag Is Nothing Then
            intGlobalDiagUIADelay = 5
        ElseIf IsNumeric(mobjDiag.UIA_Delay_Inspect) Then
            intGlobalDiagUIADelay = mobjDiag.UIA_Delay_Inspect
        Else
            intGlobalDiagUIADelay = 5
        End If

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), , , ENTRY_TID)

        'Start stopwatch
        If objTimer IsNot Nothing Then objTimer.StartTimer() : objTimer.Pause(intGlobalDiagUIADelay)

        If mobjUIAInspectorForm Is Nothing OrElse mobjUIAInspectorForm.IsDisposed Then
            mobjUIAInspectorForm = New FTControls.frmDiag_View
            With mobjUIAInspectorForm
                .DisplayType = FOXEnum.genmDiagnosticViewDisplayType.ftdvUIA_DelayInspector
                .Session = mobjSession
                .DiagnosticView = mobjSession.DiagnosticView
                ' The delayed UIA data is refreshed before Show, but only for a newly built
                ' window; an existing window is focused without a refresh.
                .DoCmd_Refresh_DelayUIA()
                .Show()
            End With
        Else
            With mobjUIAInspectorForm
                If .WindowState = FormWindowState.Minimized Then .WindowState = FormWindowState.Normal
                .Focus()
            End With
        End If

L0:
        On Error Resume Next

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), , , ENTRY_TID)
        ' The timer is stopped and released here, on both the normal and the error paths.
        If objTimer IsNot Nothing Then objTimer.StopTimer() : objTimer = Nothing
        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), ERR_NUMBER, ERR_DESCRIPTION)
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the UIA file view in mobjUIAInspectorForm. This field is shared with the UIA inspector
    ''' and delay-inspector commands, so an open window of either kind is only focused.
    ''' </summary>
    Private Sub DoCmd_DiagOpenUIAFile()

        On Error GoTo L1

        If mobjUIAInspectorForm Is Nothing OrElse mobjUIAInspectorForm.IsDisposed Then
            mobjUIAInspectorForm = New FTControls.frmDiag_View
            With mobjUIAInspectorForm
                .DisplayType = FOXEnum.genmDiagnosticViewDisplayType.ftdvUIA_File
                .Session = mobjSession
                .DiagnosticView = mobjSession.DiagnosticView
                .Show()
            End With
        Else
            With mobjUIAInspectorForm
                If .WindowState = FormWindowState.Minimized Then .WindowState = FormWindowState.Normal
                .Focus()
            End With
        End If

L0:
        On Error Resume Next
        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), ERR_NUMBER, ERR_DESCRIPTION)
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the UIA inspector view in the shared UIA form field, tracing entry and exit with the
    ''' thread id in the same way as the SAP inspector command.
    ''' </summary>
    Private Sub DoCmd_DiagOpenUIAInspector()

        Dim ENTRY_TID As Integer = Threading.Thread.CurrentThread.ManagedThreadId

        On Error GoTo L1

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), , , ENTRY_TID)

        If mobjUIAInspectorForm Is Nothing OrElse mobjUIAInspectorForm.IsDisposed Then
            mobjUIAInspectorForm = New FTControls.frmDiag_View
            With mobjUIAInspectorForm
                .DisplayType = FOXEnum.genmDiagnosticViewDisplayType.ftdvUIA_Inspector
                .Session = mobjSession
                .DiagnosticView = mobjSession.DiagnosticView
                .Show()
            End With
        Else
            With mobjUIAInspectorForm
                If .WindowState = FormWindowState.Minimized Then .WindowState = FormWindowState.Normal
                .Focus()
            End With
        End If

L0:
        On Error Resume Next

        If mobjDiag Is Nothing Then Exit Sub
        If mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(),,, ENTRY_TID)
        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), ERR_NUMBER, ERR_DESCRIPTION)
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next
    End Sub

    ''' <summary>
    ''' Has the browser target rebuild its list of browsers. Unless blnSilent is True, a wait cursor
    ''' and a status message are shown meanwhile.
    ''' </summary>
    Private Sub DoCmd_DiagRefreshBrowsers(Optional ByVal blnSilent As Boolean = False)

        Dim ptrOldCursor As Cursor = Nothing
        On Error GoTo L1

        If Not blnSilent Then
            ' The current cursor is saved so that L0 can restore it afterwards.
            ptrOldCursor = Me.Cursor
            Me.Cursor = Cursors.WaitCursor
            ccInfoPanel1.UpdateStatusText("Refreshing Browsers... Please wait.", True)
        End If

        ' If this refresh raises an error, the handler resumes at the next statement, which
        ' reaches L0, so the cursor and status text are still restored.
        mobjSession.Target.Target_Browser.RefreshBrowsers()

L0:
        On Error Resume Next
        ' Restoring is skipped in silent mode, because nothing was changed there.
        If Not blnSilent Then
            Me.Cursor = ptrOldCursor
            ccInfoPanel1.UpdateStatusText("", False)
        End If
        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next

    End Sub

    ''' <summary>
    ''' Works like the browser refresh, but for the HLLAPI target's emulator collection.
    ''' </summary>
    Private Sub DoCmd_DiagRefreshEmulators(Optional ByVal blnSilent As Boolean = False)

        Dim ptrOldCursor As Cursor = Nothing
        On Error GoTo L1

        If Not blnSilent Then
            ptrOldCursor = Me.Cursor
            Me.Cursor = Cursors.WaitCursor
            ccInfoPanel1.UpdateStatusText("Refreshing Emulators... Please wait.", True)
        End If

        mobjSession.Target.Target_HLLAPI.RefreshEmulatorCollection()

L0:
        On Error Resume Next
        If Not blnSilent Then
            Me.Cursor = ptrOldCursor
            ccInfoPanel1.UpdateStatusText("", False)
        End If
        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next

    End Sub

    ''' <summary>
    ''' Works like the browser refresh, but for the PDF target's documents.
    ''' </summary>
    Private Sub DoCmd_DiagRefreshPdfs(Optional ByVal blnSilent As Boolean = False)

        Dim ptrOldCursor As Cursor = Nothing
        On Error GoTo L1

        If Not blnSilent Then
            ptrOldCursor = Me.Cursor
            Me.Cursor = Cursors.WaitCursor
            ccInfoPanel1.UpdateStatusText("Refreshing PDFs... Please wait.", True)
        End If

        mobjSession.Target.Target_PDF.RefreshPdfDocs()

L0:
        On Error Resume Next

        If Not blnSilent Then
            Me.Cursor = ptrOldCursor
            ccInfoPanel1.UpdateStatusText("", False)
        End If
        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next

    End Sub

    ''' <summary>
    ''' Works like the browser refresh, but re-initializes the SAP target's wrapper instead of
    ''' refreshing a collection.
    ''' </summary>
    Private Sub DoCmd_DiagRefreshSAP(Optional ByVal blnSilent As Boolean = False)

        Dim ptrOldCursor As Cursor = Nothing
        On Error GoTo L1

        If Not blnSilent Then
            ptrOldCursor = Me.Cursor
            Me.Cursor = Cursors.WaitCursor
            ccInfoPanel1.UpdateStatusText("Refreshing SAP... Please wait.", True)
        End If

        mobjSession.Target.Target_SAP.SapWrapper.ReInit()

L0:
        On Error Resume Next
        If Not blnSilent Then
            Me.Cursor = ptrOldCursor
            ccInfoPanel1.UpdateStatusText("", False)
        End If
        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next

    End Sub

    ''' <summary>
    ''' Works like the browser refresh, but reloads the Excel target's applications and workbooks.
    ''' </summary>
    Private Sub DoCmd_DiagRefreshWorkbooks(Optional ByVal blnSilent As Boolean = False)

        Dim ptrOldCursor As Cursor = Nothing
        On Error GoTo L1

        If Not blnSilent Then
            ptrOldCursor = Me.Cursor
            Me.Cursor = Cursors.WaitCursor
            ccInfoPanel1.UpdateStatusText("Refreshing Workbooks... Please wait.", True)
        End If

        mobjSession.Target.Target_Excel.RefreshExcelAppsAndWorkbooks()

L0:
        On Error Resume Next

        If Not blnSilent Then
            Me.Cursor = ptrOldCursor
            ccInfoPanel1.UpdateStatusText("", False)
        End If

        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next
    End Sub

    ''' <summary>
    ''' Shows a message box and does nothing else; it follows the same error-handling shape as the
    ''' other commands.
    ''' </summary>
    Private Sub DoCmd_DiagSaveHtmlSource()

        On Error GoTo L1

        MsgBox("TODO: DoCmd_DiagSaveHtmlSource()")

L0:
        On Error Resume Next
        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next

    End Sub

    ''' <summary>
    ''' Asks for a text file path, with its own overwrite check, and writes the project's diagnostic
    ''' details there.
    ''' </summary>
    Private Sub DoCmd_DiagSaveProjectDetails()

        Dim ptrSaveFileDialog As SaveFileDialog = Nothing
        Dim strFilter As String = String.Empty
        Dim strPathToTextFile As String = String.Empty
        Dim objMsgBoxResult As MsgBoxResult = MsgBoxResult.Cancel
        Dim strDrive As String = String.Empty
        Dim strDirectory As String = String.Empty
        Dim strFile As String = String.Empty

        ' Here L2 is the error label, and L1 is the plain exit used when the user cancels.
        On Error GoTo L2
        ptrSaveFileDialog = New SaveFileDialog
        strFilter = "Text File (*.txt)|*.txt|All Files (*.*)|*.*"

        With ptrSaveFileDialog
            .Title = "Save As"
            .Filter = strFilter
            .FilterIndex = 1
            .CheckFileExists = False
            .CheckPathExists = True
            ' The dialog's own overwrite prompt is turned off, because the loop below asks a
            ' Yes/No/Cancel question instead.
            .OverwritePrompt = False
            ' The suggested file name is built from the current project's name.
            .FileName = "Botflow Details - " & mobjSession.Project.ProjectName
        End With

        Do

            With ptrSaveFileDialog
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' An empty FileName leaves strPathToTextFile holding its earlier value.
                    If Not .FileName = "" Then strPathToTextFile = .FileName
                    If mobjSession.FTWin32Helper.FileExists(strPathToTextFile) Then
                        ' vbDefaultButton2 makes No the default, so pressing Enter asks for
                        ' another name rather than overwriting the file.
                        objMsgBoxResult = MsgBox(Chr(34) & strPathToTextFile & Chr(34) & " already exists." & vbCrLf & "Would you like to overwrite this file?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNoCancel + vbDefaultButton2, "Warning")
                        ' Cancel leaves without saving; Yes ends the loop and keeps the existing
                        ' path; No runs the loop again.
                        If objMsgBoxResult = MsgBoxResult.Cancel Then
                            GoTo L1
                        ElseIf objMsgBoxResult = MsgBoxResult.No Then
                            'ask for another new file name
                        Else 'MsgBoxResult.Yes
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                Else
                    ' Cancelling the dialog itself also leaves without saving.
                    GoTo L1
                End If
            End With

            'get the new correct file path
            mobjSession.FTWin32Helper.GetPathElements(strPathToTextFile, strDrive, strDirectory, strFile)
            ' Before the dialog reopens after a No, its FileName is set to the directory and file
            ' parts of the rejected path.
            ptrSaveFileDialog.FileName = strDirectory & strFile
        Loop

        ccInfoPanel1.UpdateStatusText("Saving botflow details...", True)

        ' The status text is set before the dump and cleared afterwards. If the dump raises an
        ' error, Resume Next still reaches the line that clears it.
        mobjSession.Project.DiagnosticDump_SaveProjectDetails(strPathToTextFile, , , , , True, True, True, True, True, True, True)

        ccInfoPanel1.UpdateStatusText("", False)

L1:
        On Error Resume Next
        Exit Sub
L2:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next
    End Sub

    ''' <summary>
    ''' Shows the diagnostic settings dialog modally, with this form as its owner.
    ''' </summary>
    Private Sub DoCmd_DiagShowSettings()

        Dim ptrfrmDiag_Settings As FTControls.frmDiag_Settings = New FTControls.frmDiag_Settings

        On Error GoTo L1

        With ptrfrmDiag_Settings
            .Session = mobjSession
            .ShowDialog(Me)
        End With

L0:
        On Error Resume Next
        If Not ptrfrmDiag_Settings Is Nothing Then
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' on both the normal and the error paths.
            ptrfrmDiag_Settings.Dispose()
            ptrfrmDiag_Settings = Nothing
        End If
        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next

    End Sub

    ''' <summary>
    ''' Starts the diagnostics trace with the arguments True, "" and True. Any error is printed
    ''' through MyPrintErr.
    ''' </summary>
    Private Sub DoCmd_DiagStartLog()
        On Error GoTo L1
        mobjDiag.StartTrace(True, "", True)
L0:
        On Error Resume Next
        Exit Sub
L1:
        Dim ERR_NUMBER As Integer = Err.Number
        Dim ERR_DESCRIPTION As String = Err.Description
        Call FTDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, ERR_NUMBER, ERR_DESCRIPTION)
        Resume Next
    End Sub

End Class
