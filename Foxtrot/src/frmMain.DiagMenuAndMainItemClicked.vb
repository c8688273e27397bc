' Routes clicks from the diagnostics toolbar menu and the main toolbar to form commands by
' matching the clicked item's key string against key constants and literal keys. Each branch
' either calls a single command routine, flips a setting from the menu item's current check state,
' or guards an edit behind the user's access level and bot mode. The form state touched along the
' way is the decrypt scope flag, the new-search flag after undo and redo, and the account panel
' reference used as a toggle. Both handlers log unknown keys rather than raising, and share one
' error path that logs the failure and resumes.
Option Explicit On

Imports FOXDiag.modDiag
Imports FOXEnum
Imports FOXEnum.modEnumeration
Imports FOXTechPDF.modTechPDF
Imports FOXTechExcel.modTechExcel
Imports FOXTechImages.modTechImages
Imports FOXThemes.modThemes
Imports FOXWin32.modWin32

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Diag Menu Variables"
    'Menu
    '
    '
    '
#End Region

#Region "Menu Key Constants"
#End Region

    ''' <summary>
    ''' Dispatches on strKey alone, so adding a diagnostics menu item means adding a Case with its
    ''' key constant here; any key without one falls through to the log in Case Else.
    ''' </summary>
    Private Sub tbrDiag_MenuItemClicked(ByVal strKey As String, ByVal strDetail As String, ByRef blnKeyHandled As Boolean) Handles tbrDiag.MenuItemClicked
        On Error GoTo hError

        Select Case strKey
            '--------------
            ' Log Section
            '--------------
            Case mstrDIAGMENUKEY_LOG_STARTTOFILE
                Call DoCmd_DiagStartLogToFile()
            Case mstrDIAGMENUKEY_LOG_START
                Call DoCmd_DiagStartLog()
            Case mstrDIAGMENUKEY_LOG_STOP
                Call DoCmd_DiagStopLog()
            Case mstrDIAGMENUKEY_LOG_CANCEL
                Call DoCmd_DiagCancelLog()
                '-------------------
                ' Technology Section
                '-------------------
            Case mstrDIAGMENUKEY_TECHNOLOGY_REFRESHALL
                Call RefreshAll(True)
            Case mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_REFRESH
                Call DoCmd_DiagRefreshEmulators(False)
            Case mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_VIEWEMULATORS
                Call DoCmd_DiagViewEmulators()
            Case mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_DICTIONARY
                call DoCmd_DiagViewEmulatorDictionary()
            Case mstrDIAGMENUKEY_TECHNOLOGY_EXCEL_REFRESH
                Call DoCmd_DiagRefreshWorkbooks(False)
            Case mstrDIAGMENUKEY_TECHNOLOGY_EXCEL_VIEWWORKBOOKS
                Call DoCmd_DiagViewWorkbooks()
            Case mstrDIAGMENUKEY_TECHNOLOGY_IE_REFRESH
                Call DoCmd_DiagRefreshBrowsers(False)
            Case mstrDIAGMENUKEY_TECHNOLOGY_IE_VIEWIES
                Call DoCmd_DiagViewBrowsers()
            Case mstrDIAGMENUKEY_TECHNOLOGY_IE_OPENIEDETAILS
                Call DoCmd_DiagOpenBrowserDetails()
            Case mstrDIAGMENUKEY_TECHNOLOGY_IE_SAVEHTMLSOURCE
                Call DoCmd_DiagSaveHtmlSource()
            Case mstrDIAGMENUKEY_TECHNOLOGY_PDF_REFRESH
                Call DoCmd_DiagRefreshPdfs(False)
            Case mstrDIAGMENUKEY_TECHNOLOGY_PDF_VIEWPDFS
                Call DoCmd_DiagViewPdfs()
            Case mstrDIAGMENUKEY_TECHNOLOGY_SAP_REFRESH
                Call DoCmd_DiagRefreshSAP(False)
            Case mstrDIAGMENUKEY_TECHNOLOGY_SAP_INSPECT
                Call DoCmd_DiagOpenSapInspector()
            Case mstrDIAGMENUKEY_TECHNOLOGY_SAP_OPENFILE
                Call DoCmd_DiagOpenSAPFile()
            Case mstrDIAGMENUKEY_TECHNOLOGY_SAP_DISABLEONCE
                Call DoCmd_DiagDisableSAPTargeting()
            Case mstrDIAGMENUKEY_TECHNOLOGY_UIA_INSPECT
                Call DoCmd_DiagOpenUIAInspector()
            Case mstrDIAGMENUKEY_TECHNOLOGY_UIA_OPENFILE
                Call DoCmd_DiagOpenUIAFile()
            Case mstrDIAGMENUKEY_TECHNOLOGY_UIA_INSPECTDELAYED
                Call DoCmd_DiagOpenUIADelayInspector()
                '--------------
                ' Tools Section
                '--------------
            Case mstrDIAGMENUKEY_TOOLS_DECRYPTER_FILE
                ' The flag is assigned before ShowDecryptPassword so both the File and Folder
                ' items share the same password prompt, with the scope already set when the prompt
                ' opens.
                mblnDecryptAllFilesInFolder = False
                ShowDecryptPassword()
            Case mstrDIAGMENUKEY_TOOLS_DECRYPTER_FOLDER
                mblnDecryptAllFilesInFolder = True
                ShowDecryptPassword()
            Case mstrDIAGMENUKEY_TOOLS_ENCRYPTVIEWER
                Call DoCmd_DiagViewEncryptedFile()
            Case mstrDIAGMENUKEY_TOOLS_STACK
                Call DoCmd_DiagViewRunStack()
            Case mstrDIAGMENUKEY_TOOLS_LOOPTRACKERS
                Call DoCmd_DiagViewLoopTrackers()
            Case mstrDIAGMENUKEY_TOOLS_HISTORY
                Call DoCmd_DiagViewHistory()
            Case mstrDIAGMENUKEY_TOOLS_UNLOCKERSTATUS
                Call DoCmd_DiagUnlockerStatus()
            Case mstrDIAGMENUKEY_TOOLS_DISSECTLAYOUT
                Call DoCmd_DiagDissectLayout()
            Case mstrDIAGMENUKEY_TOOLS_SAVEPROJECTDETAILS
                Call DoCmd_DiagSaveProjectDetails()
            Case mstrDIAGMENUKEY_TOOLS_POWERTARGETING_OFF
                ' The three power targeting items map one-to-one onto the PTMOff, PTMSimple and
                ' PTMRobust values of genmPowerTargetingMode.
                Call SetDiagPowerTargetingSetting(genmPowerTargetingMode.PTMOff)
            Case mstrDIAGMENUKEY_TOOLS_POWERTARGETING_SIMPLE
                Call SetDiagPowerTargetingSetting(genmPowerTargetingMode.PTMSimple)
            Case mstrDIAGMENUKEY_TOOLS_POWERTARGETIN_ROBUST
                Call SetDiagPowerTargetingSetting(genmPowerTargetingMode.PTMRobust)
            Case mstrDIAGMENUKEY_TOOLS_SHOWFUTUREFEATURES
                ' Toggle items pass the inverse of the item's current Checked state: a checked
                ' item turns the setting off, and an unchecked one turns it on. The two test
                ' language items below follow the same pattern.
                Call SetDiagShowFutureFeaturesSetting(Not Me.tbrDiag.MenuItem(mstrDIAGMENUKEY_TOOLS_SHOWFUTUREFEATURES).Checked)
            Case mstrDIAGMENUKEY_TOOLS_CLEAREXPERIENCELEVEL
                ' Clearing the experience level is done by applying ELExpert rather than by
                ' resetting to an empty value.
                Call ApplyExperienceLevel(genmExperienceLevel.ELExpert)
            Case mstrDIAGMENUKEY_TOOLS_TESTLANGUAGEENGINE
                Call SetDiagTestLanguageEngineSetting(Not Me.tbrDiag.MenuItem(mstrDIAGMENUKEY_TOOLS_TESTLANGUAGEENGINE).Checked)
            Case mstrDIAGMENUKEY_TOOLS_TESTLANGUAGENUMBERED
                Call SetDiagTestLanguageNumberedSetting(Not Me.tbrDiag.MenuItem(mstrDIAGMENUKEY_TOOLS_TESTLANGUAGENUMBERED).Checked)
            Case mstrDIAGMENUKEY_TOOLS_AUDIT_RUNCOUNT
                Call ShowRunCountForm()

            Case Else
                ' Unknown keys are only logged with the current method, so a mistyped constant
                ' shows up in the log instead of as an error.
                Call MyPrintMsg(System.Reflection.MethodBase.GetCurrentMethod(), "UNKNOWN KEY: tbrDiag_MenuItemClicked -> " & strKey)
        End Select

hExit:
        On Error Resume Next
        Exit Sub
hError:
        ' Number and description are copied into locals first, so the values logged are those of
        ' the failing statement.
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        ' Resume Next continues with the statement after the one that failed. For a failed command
        ' call inside a Case branch, that means leaving the Select and exiting the sub, so the
        ' error never propagates to the toolbar control.
        Resume Next
    End Sub

    ''' <summary>
    ''' Handles the main toolbar and dispatches on strKey only. The item type and item rectangle are
    ''' not consulted.
    ''' </summary>
    Private Sub tbrMain_ItemClicked(venmItemType As FOXCommonControls.ccToolbar.genmToolbarItemType,
                                    strKey As String,
                                    rectItemLoc As Rectangle) Handles tbrMain.ItemClicked
        On Error GoTo hError

        Select Case strKey
            Case "HOME"
                ' HOME returns to the smActive startup step, while the return-to-project key goes
                ' to smReadyToRun.
                Call ShowStep(menmStartupStep.smActive)
            Case mstrMENUKEY_RETURNTOPROJECT
                Call ShowStep(menmStartupStep.smReadyToRun)

            Case "SAVE"
                ' Save checks read-only access first and bot mode second, and only reaches
                ' DoCmd_SaveProject when neither applies. A read-only user in bot mode therefore
                ' sees the permission warning.
                If mobjSession.CurrentUser.UserAccessLevel = genmUserAccessLevel.ualReadOnly Then
                    MsgBox("Your account does not have permission to modify a botflow.", vbExclamation, "Warning")
                Else
                    If mobjSession.BotMode Then
                        MsgBox("Botflows can only be created or modified in Foxtrot RPA.", vbExclamation, "Warning")
                    Else
                        Call DoCmd_SaveProject()
                    End If
                End If
            Case "UNDO"
                If mobjSession.CurrentUser.UserAccessLevel = genmUserAccessLevel.ualReadOnly Then
                    MsgBox("Your account does not have permission to modify a botflow.", vbExclamation, "Warning")
                Else
                    ' Undo and redo are guarded only by access level, not by bot mode. After
                    ' either one, mblnNewSearch is set True, since the project contents may have
                    ' changed since the last search.
                    mobjSession.Project.Command.Undo()
                    mblnNewSearch = True
                End If

            Case "REDO"
                If mobjSession.CurrentUser.UserAccessLevel = genmUserAccessLevel.ualReadOnly Then
                    MsgBox("Your account does not have permission to modify a botflow.", vbExclamation, "Warning")
                Else
                    mobjSession.Project.Command.Execute()
                    mblnNewSearch = True
                End If

            Case "SEARCH"
                ' Search is refused in bot mode; otherwise the search toolbar is toggled.
                If mobjSession.BotMode Then
                    MsgBox("Botflows can only be created or modified in Foxtrot RPA.", vbExclamation, "Warning")
                Else
                    Call DoCmd_ToggleSearchToolbar()
                End If

            ' These menu header keys are accepted with no action, so clicking them does not reach
            ' the unexpected-key log in Case Else.
            Case mstrMENUKEY_PROJECT, mstrMENUKEY_DATA, "mnuTools", mstrMENUKEY_REPORTS, mstrMENUKEY_VIEW, mstrMENUKEY_HELP
                ' NOP

            Case mstrMENUKEY_ACCOUNT
                ' A Nothing reference means the account panel is not shown, so the same item both
                ' opens and closes it.
                If mobjAccountPanel Is Nothing Then
                    Call ShowAccountPanel()
                Else
                    Call HideAccountPanel()
                End If

            Case "WARNINGSYSTEM"
                'Note, this is a secret feature for development to alert customers of important things on the top toolbar
                MsgBox("Warning System!")

            Case Else
                ' The key is wrapped in quotes in the log message, so an empty key or one with
                ' stray spaces is still visible.
                Call MyPrintMsg(System.Reflection.MethodBase.GetCurrentMethod(), "Unexpected key -> (strKey=""" & strKey & """)")
        End Select

hExit:
        On Error Resume Next
        Exit Sub
hError:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        ' This uses the same error path as the diagnostics handler: the failure is logged and
        ' execution resumes after the failing statement.
        Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

End Class
