' Menu command handlers for the main form: the diagnostics menu (trace logging, diagnostic tool
' windows, encrypted log viewing) and the file menu (log out, marking records, new project,
' opening a dropped database). Most tool-window commands share one pattern: a form field holds at
' most one live window of each kind, and it is rebuilt when missing or disposed, otherwise
' restored and focused. Handlers read the shared mobjSession and mobjDiag fields, and trace only
' when mobjDiag exists and tracing is on. Errors go to hErr, which reports through MyPrintErr and
' usually resumes at the next statement, so later steps still run after one fails.
Imports System.Drawing.Printing
Imports FOXClientLicense
Imports FOXClientLicense.modLicense
Imports FOXControls
Imports FOXCore
Imports FOXDiag
Imports FOXEnum
Imports FOXLicenseControls
Imports FOXProject
Imports FOXSession
Imports FOXConstants

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Form Variables "

    'Diag Window variables

    'Startup Routine pointer

#End Region

#Region " Diag Window Commands "

    ''' <summary>
    ''' Asks the user for a log file path and starts tracing to it. Nothing happens if the dialog is
    ''' cancelled. The dialog is disposed on every path, because the error handler's Resume Next
    ''' falls through to the cleanup block.
    ''' </summary>
    Private Sub DoCmd_DiagStartLogToFile()
        Dim strTraceFilePath As String = String.Empty
        Dim dlgSaveLogFil As SaveFileDialog = New SaveFileDialog

        On Error GoTo hErr

        With dlgSaveLogFil
            .Title = "Save Log As"
            .InitialDirectory = "C:\"
            .Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
            .FilterIndex = 1

            If .ShowDialog() = DialogResult.OK Then
                strTraceFilePath = .FileName
                ' Adds .txt only when the chosen name has no extension. For example, C:\Logs\run
                ' becomes C:\Logs\run.txt, while C:\Logs\run.log is kept as chosen. ToUpper has no
                ' effect on whether the extension is empty.
                If FileIO.FileSystem.GetFileInfo(strTraceFilePath).Extension.ToUpper = String.Empty Then
                    strTraceFilePath = strTraceFilePath & ".txt"
                End If
                mobjDiag.StartTrace(False, strTraceFilePath, True)
            End If
        End With

        ' From here on, errors are ignored so that disposing the dialog cannot send control back
        ' into hErr.
        On Error Resume Next
        If dlgSaveLogFil IsNot Nothing Then
            dlgSaveLogFil.Dispose()
            dlgSaveLogFil = Nothing
        End If
        Exit Sub

hErr:
        ' Err is copied into locals first, because later calls could reset it before it is
        ' reported.
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        ' Resumes after the failing statement, so a failure before disposal still reaches the
        ' cleanup block.
        Resume Next

    End Sub

    ''' <summary>
    ''' Turns diagnostic mode off and stops the trace. Does nothing if no diagnostics object exists.
    ''' </summary>
    Private Sub DoCmd_DiagStopLog()

        On Error GoTo hErr

        If mobjDiag Is Nothing Then
            Exit Sub
        End If

        ' The flag is cleared before StopTrace, so it stays off even if StopTrace raises and hErr
        ' resumes past it.
        mblnDiagMode = False
        mobjDiag.StopTrace(True, True)

        On Error Resume Next
        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Shows the single unlocker-status window, creating it on first use or after it has been
    ''' closed.
    ''' </summary>
    Private Sub DoCmd_DiagUnlockerStatus()

        On Error GoTo hErr

        ' Two cases need a new window: the field was never set, or it refers to a disposed form. A
        ' modeless form shown with Show is disposed when the user closes it, so the old reference
        ' cannot be shown again.
        If mobjUnlockerStatusForm Is Nothing Then

            mobjUnlockerStatusForm = New frmDiag_UnlockerStatus
            With mobjUnlockerStatusForm
                .Session = mobjSession
                .Show()
            End With

        Else
            If mobjUnlockerStatusForm.IsDisposed Then
                mobjUnlockerStatusForm = New frmDiag_UnlockerStatus
                With mobjUnlockerStatusForm
                    .Session = mobjSession
                    .Show()
                End With

            Else
                ' The window is still alive, so it is reused instead of opened a second time. A
                ' minimized window is restored first so that Focus brings it into view.
                With mobjUnlockerStatusForm

                    If (.WindowState = FormWindowState.Minimized) Then
                        .WindowState = FormWindowState.Normal
                    End If

                    .Focus()
                End With
            End If
        End If

        On Error Resume Next

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Shows the browsers diagnostic view. The Browsers, Emulators, Pdfs and Workbooks commands all
    ''' use frmDiag_View, but each keeps its own field and DisplayType, so all four can be open at
    ''' once, each limited to one instance.
    ''' </summary>
    Private Sub DoCmd_DiagViewBrowsers()

        On Error GoTo hErr

        If mobjViewBrowsersForm Is Nothing Then

            mobjViewBrowsersForm = New frmDiag_View
            With mobjViewBrowsersForm
                .DisplayType = genmDiagnosticViewDisplayType.Browsers
                .Session = mobjSession
                ' The view gets the session's DiagnosticView as well as the session itself, so the
                ' window shows that object's data.
                .DiagnosticView = mobjSession.DiagnosticView
                .Show()
            End With

        Else
            If mobjViewBrowsersForm.IsDisposed Then
                mobjViewBrowsersForm = New frmDiag_View
                With mobjViewBrowsersForm
                    .DisplayType = genmDiagnosticViewDisplayType.Browsers
                    .Session = mobjSession
                    .DiagnosticView = mobjSession.DiagnosticView
                    .Show()
                End With

            Else
                With mobjViewBrowsersForm

                    If (.WindowState = FormWindowState.Minimized) Then
                        .WindowState = FormWindowState.Normal
                    End If

                    .Focus()
                End With
            End If
        End If

        On Error Resume Next

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Shows the single emulator-dictionary window, using the same create, recreate or restore
    ''' pattern as the other tool windows.
    ''' </summary>
    Private Sub DoCmd_DiagViewEmulatorDictionary()

        On Error GoTo hErr

        If mobjEmulatorDictionaryForm Is Nothing Then
            mobjEmulatorDictionaryForm = New frmDiag_EmulatorDictionary
            With mobjEmulatorDictionaryForm
                .Session = mobjSession
                .Show()
            End With
        Else
            If mobjEmulatorDictionaryForm.IsDisposed Then
                mobjEmulatorDictionaryForm = New frmDiag_EmulatorDictionary
                With mobjEmulatorDictionaryForm
                    .Session = mobjSession
                    .Show()
                End With
            Else
                With mobjEmulatorDictionaryForm
                    If (.WindowState = FormWindowState.Minimized) Then
                        .WindowState = FormWindowState.Normal
                    End If
                    .Focus()
                End With
            End If
        End If

        On Error Resume Next

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Same as the browsers view, but with DisplayType Emulators and its own field.
    ''' </summary>
    Private Sub DoCmd_DiagViewEmulators()

        On Error GoTo hErr

        If mobjViewEmulatorsForm Is Nothing Then

            mobjViewEmulatorsForm = New frmDiag_View
            With mobjViewEmulatorsForm
                .DisplayType = genmDiagnosticViewDisplayType.Emulators
                .Session = mobjSession
                .DiagnosticView = mobjSession.DiagnosticView
                .Show()
            End With

        Else
            If mobjViewEmulatorsForm.IsDisposed Then
                mobjViewEmulatorsForm = New frmDiag_View
                With mobjViewEmulatorsForm
                    .DisplayType = genmDiagnosticViewDisplayType.Emulators
                    .Session = mobjSession
                    .DiagnosticView = mobjSession.DiagnosticView
                    .Show()
                End With
            Else
                With mobjViewEmulatorsForm
                    If (.WindowState = FormWindowState.Minimized) Then
                        .WindowState = FormWindowState.Normal
                    End If
                    .Focus()
                End With
            End If
        End If

        On Error Resume Next

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Lets the user pick a file and passes it to the encryption engine's DisplayCypheredDiag, then
    ''' opens a log viewer window. objLogViewer is a local set to Nothing just before the test, so
    ''' each call goes through the file prompt branch.
    ''' </summary>
    Private Sub DoCmd_DiagViewEncryptedFile()

        Dim objDiagEncrypter As FOXEncryptionHelper.CEngine_Encryption = New FOXEncryptionHelper.CEngine_Encryption
        Dim objLogViewer As frmDiag_LogViewer = Nothing
        Dim strOpenFileDlgCustFilter As String = String.Empty
        Dim strOpenFileDlgFilePath As String = String.Empty
        Dim strOpenFileDlgInitDir As String = String.Empty
        Dim strOpenFileDlgDefExt As String = String.Empty
        Dim blnValidateFileNames As Boolean = False
        Dim ptrOwnerHwnd As IntPtr = IntPtr.Zero
        Dim intFilterIndex As Integer = 0

        On Error GoTo hErr

        If objLogViewer Is Nothing OrElse objLogViewer.IsDisposed Then

            strOpenFileDlgCustFilter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
            intFilterIndex = 1
            strOpenFileDlgFilePath = String.Empty
            ' The dialog's starting folder is read from the current user's preference store,
            ' converted to a string.
            strOpenFileDlgInitDir = CStr(mobjSession.CurrentUser.FTOPrefVal(3502))
            strOpenFileDlgDefExt = "txt"
            blnValidateFileNames = True
            ' The form's window handle is passed as the dialog owner, so the native dialog stays
            ' modal over this form.
            ptrOwnerHwnd = Me.Handle

            With mobjSession.FTWin32Helper
                ' A False result from the prompt ends the command with no message. The steps that
                ' follow use strOpenFileDlgFilePath as the file the user chose.
                If Not .PromptForOpenFileName(ptrOwnerHwnd.ToInt32, "Open File", strOpenFileDlgInitDir, strOpenFileDlgCustFilter, strOpenFileDlgFilePath, strOpenFileDlgDefExt, blnValidateFileNames, blnValidateFileNames, 1, intFilterIndex, "", False) Then
                    Exit Sub
                End If
            End With

            ' A missing file is only recorded in the trace, when tracing is on. The user gets no
            ' message and no viewer is opened.
            If Not mobjSession.FTWin32Helper.FileExists(strOpenFileDlgFilePath, True, False) Then

                If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
                    mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Could not locate file -> " & strOpenFileDlgFilePath, 0, 0, False, genmTraceLineColor.Black, True, False, -1)
                End If

            Else

                ' The engine is given the session's Win32 helper and the diagnostics object before
                ' DisplayCypheredDiag runs, so both are set when the file is processed.
                With objDiagEncrypter
                    .Win32Helper = mobjSession.FTWin32Helper
                    .Diag = mobjDiag
                    .DisplayCypheredDiag(strOpenFileDlgFilePath)
                End With

                ' The viewer is created only after DisplayCypheredDiag has returned, and it
                ' receives only the session.
                objLogViewer = New frmDiag_LogViewer
                With objLogViewer
                    .Session = mobjSession
                    .Show()
                End With
            End If

        Else

            With objLogViewer

                If (.WindowState = FormWindowState.Minimized) Then
                    .WindowState = FormWindowState.Normal
                End If

                .Focus()

            End With

        End If

        On Error Resume Next

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        ' Unlike the simpler tool-window commands, this handler also writes the error to the trace
        ' in red before reporting it.
        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
            mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.Red, -1)
        End If

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub
    ''' <summary>
    ''' Shows the single history window, creating it on first use or after it has been closed.
    ''' </summary>
    Private Sub DoCmd_DiagViewHistory()

        On Error GoTo hErr

        If mobjHistoryForm Is Nothing Then
            mobjHistoryForm = New frmDiag_History
            With mobjHistoryForm
                .Session = mobjSession
                .Show()
            End With
        Else
            If mobjHistoryForm.IsDisposed Then
                mobjHistoryForm = New frmDiag_History
                With mobjHistoryForm
                    .Session = mobjSession
                    .Show()
                End With
            Else
                With mobjHistoryForm
                    If (.WindowState = FormWindowState.Minimized) Then
                        .WindowState = FormWindowState.Normal
                    End If
                    .Focus()
                End With
            End If
        End If

        On Error Resume Next

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Shows the single loop-trackers window, using the same create, recreate or restore pattern.
    ''' </summary>
    Private Sub DoCmd_DiagViewLoopTrackers()

        On Error GoTo hErr

        If mobjLoopTrackersForm Is Nothing Then
            mobjLoopTrackersForm = New frmDiag_LoopTrackers
            With mobjLoopTrackersForm
                .Session = mobjSession
                .Show()
            End With
        Else
            If mobjLoopTrackersForm.IsDisposed Then
                mobjLoopTrackersForm = New frmDiag_LoopTrackers
                With mobjLoopTrackersForm
                    .Session = mobjSession
                    .Show()
                End With
            Else
                With mobjLoopTrackersForm
                    If (.WindowState = FormWindowState.Minimized) Then
                        .WindowState = FormWindowState.Normal
                    End If
                    .Focus()
                End With
            End If
        End If

        On Error Resume Next

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Same as the browsers view, but with DisplayType Pdfs and its own field.
    ''' </summary>
    Private Sub DoCmd_DiagViewPdfs()

        On Error GoTo hErr

        If mobjViewPdfsForm Is Nothing Then

            mobjViewPdfsForm = New frmDiag_View
            With mobjViewPdfsForm
                .DisplayType = genmDiagnosticViewDisplayType.Pdfs
                .Session = mobjSession
                .DiagnosticView = mobjSession.DiagnosticView
                .Show()
            End With

        Else
            If mobjViewPdfsForm.IsDisposed Then
                mobjViewPdfsForm = New frmDiag_View
                With mobjViewPdfsForm
                    .DisplayType = genmDiagnosticViewDisplayType.Pdfs
                    .Session = mobjSession
                    .DiagnosticView = mobjSession.DiagnosticView
                    .Show()
                End With
            Else
                With mobjViewPdfsForm

                    If (.WindowState = FormWindowState.Minimized) Then
                        .WindowState = FormWindowState.Normal
                    End If

                    .Focus()

                End With

            End If

        End If

        On Error Resume Next

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Shows the run stack. It uses the same frmDiag_Stack class as the test stack but keeps a
    ''' separate field, so both stacks can be open together.
    ''' </summary>
    Private Sub DoCmd_DiagViewRunStack()

        On Error GoTo hErr

        If mobjRunStackForm Is Nothing Then

            mobjRunStackForm = New frmDiag_Stack
            With mobjRunStackForm
                ' StackType is set before Show, so the form knows which stack to display when it
                ' first appears.
                .StackType = genmStackType.Run
                .Session = mobjSession
                .Show()
            End With

        Else
            If mobjRunStackForm.IsDisposed Then
                mobjRunStackForm = New frmDiag_Stack
                With mobjRunStackForm
                    .StackType = genmStackType.Run
                    .Session = mobjSession
                    .Show()
                End With
            Else
                With mobjRunStackForm

                    If (.WindowState = FormWindowState.Minimized) Then
                        .WindowState = FormWindowState.Normal
                    End If

                    .Focus()
                End With
            End If
        End If

        On Error Resume Next

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Shows the test stack: the same form class as the run stack, with StackType Test and its own
    ''' field.
    ''' </summary>
    Private Sub DoCmd_DiagViewTestStack()

        On Error GoTo hErr

        If mobjTestStackForm Is Nothing Then

            mobjTestStackForm = New frmDiag_Stack
            With mobjTestStackForm
                .StackType = genmStackType.Test
                .Session = mobjSession
                .Show()
            End With

        Else
            If mobjTestStackForm.IsDisposed Then
                mobjTestStackForm = New frmDiag_Stack
                With mobjTestStackForm
                    .StackType = genmStackType.Test
                    .Session = mobjSession
                    .Show()
                End With
            Else
                With mobjTestStackForm

                    If (.WindowState = FormWindowState.Minimized) Then
                        .WindowState = FormWindowState.Normal
                    End If

                    .Focus()
                End With
            End If
        End If

        On Error Resume Next

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Same as the browsers view, but with DisplayType Workbooks and its own field.
    ''' </summary>
    Private Sub DoCmd_DiagViewWorkbooks()

        On Error GoTo hErr

        If mobjViewWorkbooksForm Is Nothing Then

            mobjViewWorkbooksForm = New frmDiag_View
            With mobjViewWorkbooksForm
                .DisplayType = genmDiagnosticViewDisplayType.Workbooks
                .Session = mobjSession
                .DiagnosticView = mobjSession.DiagnosticView
                .Show()
            End With

        Else
            If mobjViewWorkbooksForm.IsDisposed Then
                mobjViewWorkbooksForm = New frmDiag_View
                With mobjViewWorkbooksForm
                    .DisplayType = genmDiagnosticViewDisplayType.Workbooks
                    .Session = mobjSession
                    .DiagnosticView = mobjSession.DiagnosticView
                    .Show()
                End With
            Else
                With mobjViewWorkbooksForm
                    If (.WindowState = FormWindowState.Minimized) Then
                        .WindowState = FormWindowState.Normal
                    End If
                    .Focus()
                End With
            End If
        End If

        On Error Resume Next

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub

#End Region

#Region " File menu "
    ''' <summary>
    ''' Logs the current user out and returns the form to the splash and login state. Because hErr
    ''' resumes at the next statement, a failing step is reported and the remaining steps still run.
    ''' </summary>
    Private Sub DoCmd_LogOut()

        On Error GoTo hErr

        ' If CloseProject returns False, the whole logout stops here, before any window, database
        ' or user state has been changed.
        If CloseProject() = False Then
            Exit Sub
        End If

        ' The window position is saved before ResetWindow below changes the form size.
        SaveWindowPosition()

        'Close Database
        If mobjSession.DataEng.IsOpen Then
            ' The database is closed only when it is open, so logging out with no database open
            ' skips this step.
            DoCmd_CloseDatabase()
        End If

        'Write all Preference settings to disk
        mobjSession.CurrentUser.FTOPrefs.WriteAllPrefs(False, False, False, False, False)

        'Clear current user
        Dim strCurrentUser As String = String.Empty
        ' This runs after the preferences are written, so the write happens while the user who is
        ' logging out is still current.
        mobjSessionStarter.Users.SetCurrentUser(strCurrentUser)
        ' Switches to the gray monochrome theme used while no user is logged in.
        mobjTheme.SwitchTheme(genmAppThemes.aptGrayOnGrayMono, False)

        'Prevent main window mucking
        With pnlSplash
            ' The splash and activation-message panels are shown and enabled, while the main, home
            ' and project panels are hidden and disabled, so only login content can be used.
            .Visible = True
            .Enabled = True
        End With

        With pnlMain
            .Enabled = False
            .Visible = False
        End With

        With pnlHome
            .Enabled = False
            .Visible = False
        End With

        With pnlProject
            .Enabled = False
            .Visible = False
        End With

        With pnlActivationMessages
            .Enabled = True
            .Visible = True
        End With

        ' The splash is initialised before the window is reset and the splash is laid out for the
        ' new size.
        Init_Splash()

        'Reset form back to size defined in the registry
        ResetWindow()
        ' The splash layout is recalculated after ResetWindow has restored the registry-defined
        ' size.
        DoResize_Splash()

        'Show security login dialog if necessary
        mobjSessionStarter.SecurityLogin(mobjSessionStarter.LicActivationHelper.Edition)

        'Change focus
        mvenmStartupStep = menmStartupStep.LOGGING_IN
        ' After the startup step is set back to LOGGING_IN, diagnostic tools that need a session
        ' are locked again.
        LockSessionDependentDiagTools(True)

        'Create history record of the user logging out
        mobjSession.Core.HistoryLogger.LogHistory( _
            genmHistoryEventID.LogOutManually, "", "", "", "", "", "", "", "", "", False, "", False, "", 0)

        ' The session record is updated after the logout history entry has been written.
        mobjSessionStarter.UpdateSessionRecord(True, True)

        ' When licensing is not ignored, a security-validation-passed event is logged after
        ' SecurityLogin has returned.
        If mobjBuildDef.IgnoreLicensing = False Then
            mobjSession.Core.HistoryLogger.LogHistory(genmHistoryEventID.SecurityValidationPassed, "", "", "", "", "", "", "", "", "", False, "", False, "", 0)
        End If

        'Unlock Professional Plus License Resource
        If gptrSemaphoreFileHandle <> IntPtr.Zero Then
            ' The semaphore handle is closed and then set back to IntPtr.Zero, so a later logout
            ' or shutdown will not close the same handle again.
            modppAPI.pp_semclose(gptrSemaphoreFileHandle)
            gptrSemaphoreFileHandle = IntPtr.Zero
        End If

        On Error Resume Next

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then _
            mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.Red, -1)

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Asks the items view to mark every record, with trace enter and exit lines around the call.
    ''' </summary>
    Private Sub DoCmd_MarkAllRecords()

        On Error GoTo hErr

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then _
            mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)

        ucItemsView1.MarkAllRecords()

        On Error Resume Next

        ' The exit trace runs with errors ignored and is skipped when no diagnostics object
        ' exists.
        If mobjDiag Is Nothing Then Exit Sub

        If mobjDiag.IsTraceOn Then _
            mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then _
            mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.Red, -1)

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Asks the items view to mark every tagged record, wrapped in trace enter and exit lines.
    ''' </summary>
    Private Sub DoCmd_MarkAllTaggedRecords()

        On Error GoTo hErr

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then _
            mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)

        ucItemsView1.MarkAllTaggedRecords()

        On Error Resume Next

        If mobjDiag Is Nothing Then Exit Sub

        If mobjDiag.IsTraceOn Then _
            mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then _
            mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.Red, -1)

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Asks the items view to mark every untagged record, wrapped in trace enter and exit lines.
    ''' </summary>
    Private Sub DoCmd_MarkAllUntaggedRecords()

        On Error GoTo hErr

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then _
            mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)

        ucItemsView1.MarkAllUntaggedRecords()

        On Error Resume Next

        If mobjDiag Is Nothing Then Exit Sub

        If mobjDiag.IsTraceOn Then _
            mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then _
            mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.Red, -1)

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Asks the items view to mark the current record, wrapped in trace enter and exit lines.
    ''' </summary>
    Private Sub DoCmd_MarkRecord()

        On Error GoTo hErr

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)

        ucItemsView1.MarkRecord()

        On Error Resume Next

        If mobjDiag Is Nothing Then Exit Sub

        If mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.Red, -1)

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Starts a new project, resets its run settings to a single non-repeating run, and loads it
    ''' into the form.
    ''' </summary>
    Private Sub DoCmd_NewProject()

        On Error GoTo hErr

        ' Users with the WriteNoEditFlow access level get a warning, and nothing is created.
        If mobjSession.CurrentUser.UserAccessLevel = genmUserAccessLevel.WriteNoEditFlow Then
            MsgBox("Your account does not have permission to modify a botflow.", MsgBoxStyle.Exclamation, "Warning")
            Exit Sub
        End If

        ' When startup has finished, the form switches to the author step before the project is
        ' created.
        If mvenmStartupStep = menmStartupStep.DONE Then
            ShowStep(menmStartupStep.DONE_SHOW_AUTHOR)
        End If

        ' Everything below runs only when StartNewProject returns True. Otherwise the current
        ' project and settings are left as they were.
        If mobjSession.Project.StartNewProject(True, False) Then

            'set repeat on the flow
            With mobjSession.Run.RunSettings
                ' All three settings are set together for one pass: option Repeat1, a limit of 1,
                ' and repeat turned off.
                .RepeatOption = genmRunRepeatOpt.menmRunRepeatOpt_Repeat1
                .RepeatLimit = 1
                .Repeat = False
            End With

            ' The run settings panel is refreshed only if it exists, so it shows the reset values.
            If mobjRunSettingsPanel IsNot Nothing Then mobjRunSettingsPanel.UpdateRunSettingsPanel()

            ' Under the botflow license model, publish data is cleared and the botflow prepared
            ' only when a Publish object exists. The publish-changed handler is called in either
            ' case.
            If mblnBotFlowLicenseModel Then
                If mobjSession.Project.Publish IsNot Nothing Then
                    mobjSession.Project.Publish.Clear()
                    mobjSession.PrepBotflow()
                End If
                Call Handle_PublishValueChanged(True, True, False)
            End If

            LoadProject(-1)

        End If

        On Error Resume Next

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then _
            mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.Red, -1)

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Opens a database file dropped on the form through a CImport object. It traces entry and
    ''' exit, and restores the mouse cursor afterwards.
    ''' </summary>
    Private Sub DoCmd_OpenDatabaseFromDragDrop(ByVal strFullDatabasePath As String)

        Dim objImport As FOXControls.CImport = New FOXControls.CImport
        ' The cursor is saved so that hExit can restore it, whatever cursor the import leaves set.
        Dim objOldCursor As Cursor = Cursor.Current

        On Error GoTo hErr

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)

        ' These early exits come before the handler is attached and before any cursor change, so
        ' skipping the hExit cleanup is harmless. In VB a Nothing string equals String.Empty, so a
        ' null path also exits here.
        If mobjSession Is Nothing Then Exit Sub

        'Exit on empty string
        If strFullDatabasePath = String.Empty Then Exit Sub

        'Close current database to release disk access lock
        Call ucItemsView1.CloseDatabase(False)

        ' The importer gets the session, the current user, the data engine, the demo flag and the
        ' diagnostics object before OpenDatabase is called.
        With objImport
            .Session = mobjSession
            .StayOnTop = True
            .CurrentUser = mobjSession.CurrentUser
            .DataEng = mobjSession.DataEng
            .DemoMode = mobjSession.SessionSettings.DemoMode
            .Diag = mobjDiag
        End With

        ' Session errors raised by the importer are forwarded to the session's SessionError
        ' handler while the import runs.
        AddHandler objImport.SessionError, AddressOf mobjSession.SessionError

        'Pass the file to the file importer
        If objImport.OpenDatabase(strFullDatabasePath, Me) = False Then
            ' A False result is recorded only in the trace, in red. No message is shown to the
            ' user.
            If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objImport.OpenDatabase(" & strFullDatabasePath & ") => FALSE", 0, 0, False, genmTraceLineColor.Red, True, False, -1)
        End If

' Shared cleanup, reached both on the normal path and from hErr. It detaches the event handler and
' restores the cursor.
hExit:
        On Error Resume Next

        If objImport IsNot Nothing Then
            ' The handler is detached so the session's handler is no longer attached to the
            ' importer's event after this call.
            RemoveHandler objImport.SessionError, AddressOf mobjSession.SessionError
        End If

        Cursor.Current = objOldCursor

        If mobjDiag Is Nothing Then Exit Sub

        If mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)

        Exit Sub

hErr:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.Red, -1)

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        ' Unlike the other handlers, this one jumps to hExit instead of resuming. Any remaining
        ' import steps are skipped, but the handler removal and cursor restore still run.
        GoTo hExit

    End Sub

#End Region

End Class
