' Lays out the main form's panes around a draggable vertical divider and runs two startup gate
' checks: one against a hard expiration date and one against the processor core count. It also
' keeps the window title and the enabled state of toolbar and menu items in step as data and
' projects open and close, and sends a published project's details to the license object. A
' divider drag flows through three handlers in order. MouseDown sets mblnMovingMainDivider,
' MouseMove repositions pnlDivider and calls SnapFillDividerContent(True), and MouseUp clears the
' flag and calls RememberDividerLoc. The startup checks return False to stop startup and record
' the step they reached in mvenmStartupStep. Every method jumps to PROC_ERR on an error, reports
' it through MyPrintErr, and uses Resume Next to carry on with the statement after the failing
' one.
Imports FOXEnum
Imports FOXDiag.modDiag
Imports FOXConstants

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Places four panes against pnlDivider: the builder bar at the left, the task editor between
    ''' the builder bar and the divider, the project bar at the right edge, and the items view
    ''' between the divider and the project bar. When a divider drag triggers the call, only the
    ''' divider's Left has changed, so the two side bars are left alone. In that case only the two
    ''' content panes are resized and refreshed so they repaint during the drag.
    ''' </summary>
    Private Sub SnapFillDividerContent(Optional ByVal blnTriggerredByDividerMove As Boolean = False)

        Dim intContentLeft As Integer = 0
        Dim intContentWidth As Integer = 0

        On Error GoTo PROC_ERR

        ' The builder bar takes the divider's vertical extent and is hidden in bot mode whatever
        ' mblnShowSideBars says.
        If blnTriggerredByDividerMove = False Then
            With ucBuilderBar1
                If mblnBotMode = False Then
                    .Visible = mblnShowSideBars
                Else
                    .Visible = False
                End If
                .SetBounds(.Left, pnlDivider.Top, .Width, pnlDivider.Height)
            End With
        End If

        With ucTaskEditor1
            If mblnBotMode = False Then
                ' The task editor starts after the builder bar's collapsed width. Example: builder
                ' Left 0, CollapsedWidth 40 and divider Left 400 give x = 40 and width 400 - 40 =
                ' 360. Without side bars, or in bot mode, it starts at 0.
                intContentLeft = CInt(IIf(mblnShowSideBars = True, ucBuilderBar1.Left + ucBuilderBar1.CollapsedWidth, 0))
            Else
                intContentLeft = 0
            End If
            ' The top and height come from ucBuilderBar1, which the first block aligns to
            ' pnlDivider. During a drag that block is skipped, so the values from the last full
            ' layout are reused.
            .SetBounds(intContentLeft, ucBuilderBar1.Top, pnlDivider.Left - intContentLeft, ucBuilderBar1.Height)
            If blnTriggerredByDividerMove Then .Refresh()
        End With

        If blnTriggerredByDividerMove = False Then
            ' Unlike the builder bar, the project bar's visibility follows mblnShowSideBars even
            ' in bot mode.
            With ucProjectBar1
                .Visible = mblnShowSideBars
                ' Right-aligns the project bar: x = ClientSize.Width - Width.
                .SetBounds(Me.ClientSize.Width - .Width, pnlDivider.Top, .Width, pnlDivider.Height)
            End With
        End If

        With ucItemsView1
            ' The items view starts just past the divider. Example: divider Left 400 and Width 6
            ' give a left of 406.
            intContentLeft = pnlDivider.Left + pnlDivider.Width
            If mblnShowSideBars = True Then
                ' Continuing the example, a project bar Right of 1000 and CollapsedWidth 40 give a
                ' width of 1000 - 40 - 406 = 554. Without side bars the view runs to the client's
                ' right edge instead.
                intContentWidth = ucProjectBar1.Right - ucProjectBar1.CollapsedWidth - intContentLeft
            Else
                intContentWidth = Me.ClientSize.Width - intContentLeft
            End If
            .SetBounds(intContentLeft, pnlDivider.Top, intContentWidth, pnlDivider.Height)
            If blnTriggerredByDividerMove Then .Refresh()
        End With

        On Error Resume Next

        Exit Sub
PROC_ERR:
        Dim lngErrNo As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc)
        ' Resume Next continues with the statement after the failing one, so the remaining panes
        ' are still placed.
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns False only when the build definition applies a hard expiration and the current time
    ''' is past it. In that case the ByRef splash message is replaced with an ended-testing notice,
    ''' a message with a close button is shown, and the startup step becomes BETA_PERIOD_HAS_ENDED.
    ''' Otherwise it returns True. When the expiration is active and messages are not suppressed,
    ''' the expiry date is appended to the incoming message and shown with an OK button.
    ''' </summary>
    Private Function StartupCheck_HardExpirationDate(ByRef strSplashScreenMessage As String) As Boolean
        Dim blnResult As Boolean = True

        On Error GoTo PROC_ERR

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)

        If mobjBuildDef.ApplyHardExpirationDate Then

            '-- Hard Expiration date is active.
            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Enforce Hard Expiration Date:  Yes")

            ' Now carries the time of day. If HardExpirationDate holds midnight, any later moment
            ' on that same day already counts as past it. Only equality to the exact stored moment
            ' still allows start.
            If Now > mobjBuildDef.HardExpirationDate Then
                If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Today (" & Now.ToString & ") is ON order AFTER the Hard Expiration Date. Do NOT allow app to start.")

                strSplashScreenMessage = "Thank you for participating in the " & gstrPRODUCT_NAME_FOXTROT & " Beta Program." & vbCrLf & vbCrLf & "Your testing time has ended." & vbCrLf & vbCrLf & "Please send feedback to betafeedback@support.example"
                ShowStartupMsgWithCloseBtn(strSplashScreenMessage)
                ' Recording this step lets the caller tell why startup stopped.
                mvenmStartupStep = menmStartupStep.BETA_PERIOD_HAS_ENDED
                blnResult = False

            Else
                '-- Current date is less than or equal to hard expiration date. Allow app to start.
                If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Today (" & Now.ToString & ") is BEFORE the Hard Expiration Date. ALLOW app to start.")

                If mblnSuppressStartupMsgs = False Then
                    ' The "M/d/yyyy" format writes the month and day without leading zeros.
                    ' AppendMsg adds the sentence to whatever the caller already put in
                    ' strSplashScreenMessage.
                    mobjSessionStarter.LicActivationHelper.AppendMsg(strSplashScreenMessage, "This version of " & gstrPRODUCT_NAME_FOXTROT & " will expire on " & Format(mobjBuildDef.HardExpirationDate, "M/d/yyyy") & ".")
                    ShowStartupMsgWithOkBtn(strSplashScreenMessage, menmStartupStep.LICENSE_ACTIVATION_AUTOEMAIL)
                    ' The step becomes STARTUP_COMPLETED only on this path. In the suppressed and
                    ' no-expiration paths, mvenmStartupStep is left as it was.
                    mvenmStartupStep = menmStartupStep.STARTUP_COMPLETED
                Else
                    If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mblnSuppressStartupMsgs is 'True' continue to open with no message.", , , False, genmTraceLineColor.DarkGray)
                End If

            End If

        Else
            '-- There is no hard expiration date in effect.
            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Enforce Hard Expiration Date:  No")
        End If

        On Error Resume Next
        StartupCheck_HardExpirationDate = blnResult

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Returning -> (blnResult=" & blnResult.ToString & ")")
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
        End If

        Exit Function

PROC_ERR:
        Dim lngErrNo As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc)
        Resume Next
    End Function

    ''' <summary>
    ''' Blocks startup only when the processor count can be read as a number below 2. A failed
    ''' query, an empty string or a non-numeric string all let the app start. The minimum of 2
    ''' appears in three places here: the trace text, the comparison and the Init call.
    ''' </summary>
    Private Function StartupCheck_UnsupportedCoreCount() As Boolean

        Dim blnResult As Boolean = True
        Dim strResult As String = String.Empty
        Dim intAvailCores As Integer = 0

        On Error GoTo PROC_ERR

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
            mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
            mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Minimum required processor cores: " & 2)
        End If

        ' AndAlso short-circuits, so IsNumeric runs only on a non-empty result from a successful
        ' query. CInt runs only when all three tests pass, for example turning "4" into 4.
        If mobjSessionStarter.FTWin32Helper.GetSystemManagementInfo(strResult, genmSystemManagementInfo.NumberOfProcessors) AndAlso strResult <> "" AndAlso IsNumeric(strResult) Then
            intAvailCores = CInt(strResult)
            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Available processor cores: " & intAvailCores)

            If intAvailCores < 2 Then
                If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, gstrPRODUCT_NAME_FOXTROT & " is NOT allowed to start.")

                ' Builds a message control that fills pnlActivationMessages and is anchored on all
                ' four sides, so it resizes with the panel. The instance is kept in
                ' mobjStartupMsg_UnsupportedCoreCount.
                SlideLogoUp()
                mobjStartupMsg_UnsupportedCoreCount = New FOXControls.ucStartupMsg_UnsupportedCoreCount
                With mobjStartupMsg_UnsupportedCoreCount
                    .BotMode = mblnBotMode
                    .Theme = mobjTheme
                    ' Init takes the required count and then the available count, for example
                    ' Init(2, 1) on a single-core machine.
                    .Init(2, intAvailCores)
                    .SetBounds(0, 0, pnlActivationMessages.Width, pnlActivationMessages.Height)
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                End With
                pnlActivationMessages.Controls.Add(mobjStartupMsg_UnsupportedCoreCount)
                ' Like the expiration check, a block records its own startup step before returning
                ' False.
                mvenmStartupStep = menmStartupStep.UNSUPPORTED_CORECOUNT
                blnResult = False
            Else
                If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, gstrPRODUCT_NAME_FOXTROT & " is ALLOWED to start.")
            End If
        Else
            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Available processor cores: Indeterminate")
                mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, gstrPRODUCT_NAME_FOXTROT & " is ALLOWED to start.")
            End If
        End If

        On Error Resume Next
        StartupCheck_UnsupportedCoreCount = blnResult

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Returning -> (blnResult=" & blnResult.ToString & ")")
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
        End If

        Exit Function

PROC_ERR:
        Dim lngErrNo As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc)
        Resume Next

    End Function

    Private Sub SwitchViewCenterView(ByVal venmNewView As genmViewCenterView)

        On Error GoTo PROC_ERR

        ' Delegates straight to the items view and passes False as its second argument.
        ucItemsView1.SwitchView(venmNewView, False)

        On Error Resume Next

        Exit Sub
PROC_ERR:
        Dim lngErrNo As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Restores the main window from the saved run settings before showing it. WindowState is
    ''' applied before Bounds, and Show comes last, so the form appears already in its restored
    ''' state and position.
    ''' </summary>
    Private Sub UnhideMeAfterTinyMode()
        Dim objRunSettings As FOXCore.CRunSettings
        On Error GoTo PROC_ERR

        With mobjRun
            objRunSettings = .RunSettings
            Me.WindowState = objRunSettings.MainFormWindowState
            Me.Bounds = objRunSettings.MainFormBounds
        End With

        Me.Show()

        On Error Resume Next

        Exit Sub
PROC_ERR:
        Dim lngErrNo As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' The title is the base product text, plus "  -  " and a project name when one is known.
    ''' </summary>
    Private Sub UpdateAppTitleText(Optional ByVal strProjectName As String = "")

        Dim strText As String = "Cytemex " & gstrPRODUCT_NAME_FOXTROT

        On Error GoTo PROC_ERR

        ' The passed name is used only while a session with a project exists. Without one, the
        ' title is just the base text even if a name was passed.
        If mobjSession IsNot Nothing Then
            If mobjSession.Project IsNot Nothing Then
                ' An empty argument falls back to the project's own name. Example: "" with project
                ' "Orders" gives the base text & "  -  Orders". If both are empty, no separator is
                ' added.
                If strProjectName = "" Then strProjectName = mobjSession.Project.ProjectName
                If strProjectName <> "" Then
                    strText = strText & "  -  " & strProjectName
                End If
            End If
        End If

        Me.Text = strText

        On Error Resume Next

        Exit Sub
PROC_ERR:
        Dim lngErrNo As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc, , genmTraceLineColor.Navy)
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Sets the close, turn-on and turn-off data menu items as a group, all enabled or all
    ''' disabled.
    ''' </summary>
    Private Sub UpdateControls_DataOpenedChange(ByVal blnDataOpened As Boolean)

        Dim blnRedrawSave As Boolean
        Dim lngErrNo As Integer
        Dim strErrDesc As String

        On Error GoTo PROC_ERR

        '============================================
        '== BEGIN STANDAR BLOCK
        With tbrMain
            ' The current Redraw value is saved and restored rather than forced to True, so a
            ' caller that already had redraw off keeps it off after this block.
            blnRedrawSave = .Redraw
            .Redraw = False

            If blnDataOpened Then
                .MenuItem(mstrMENUKEY_DATA_CLOSEDATA).Enabled = True
                .MenuItem(mstrMENUKEY_DATA_TURNON).Enabled = True
                .MenuItem(mstrMENUKEY_DATA_TURNOFF).Enabled = True
            Else
                .MenuItem(mstrMENUKEY_DATA_CLOSEDATA).Enabled = False
                .MenuItem(mstrMENUKEY_DATA_TURNON).Enabled = False
                .MenuItem(mstrMENUKEY_DATA_TURNOFF).Enabled = False
            End If

            .Redraw = blnRedrawSave
        End With
        'END STANDARD BLOCK
        '============================================

        On Error Resume Next

        Exit Sub
PROC_ERR:
        lngErrNo = Err.Number
        strErrDesc = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc)
        Resume Next
    End Sub


    ''' <summary>
    ''' Refreshes toolbar items, menu items, diagnostic menu items and the side panels for an opened
    ''' or closed project. Many items are touched only outside bot mode.
    ''' </summary>
    Private Sub UpdateControls_ProjectOpenedChange(ByVal blnProjectOpened As Boolean)

        Dim blnRedrawSave As Boolean
        Dim lngErrNo As Integer
        Dim strErrDesc As String

        On Error GoTo PROC_ERR

        '============================================
        '== BEGIN STANDAR BLOCK
        With tbrMain
            blnRedrawSave = .Redraw
            .Redraw = False

            ' Save, Undo and Redo are only ever disabled here, on close. Opening a project does
            ' not enable them in this method.
            If Not blnProjectOpened Then
                If Not mblnBotMode Then
                    .Item("SAVE").Enabled = False
                    .Item("UNDO").Enabled = False
                    .Item("REDO").Enabled = False
                End If
            End If

            If Not mblnBotMode Then .Item("SEARCH").Enabled = blnProjectOpened
            .MenuItem(mstrMENUKEY_PROJECT_CLOSEPROJECT).Enabled = blnProjectOpened

            ' Guests can never create a new project, whether or not one is open.
            If mobjSession.CurrentUser.UserAccessLevel = genmUserAccessLevel.Guest Then
                If Not mblnBotMode Then .MenuItem(mstrMENUKEY_PROJECT_NEWPROJECT).Enabled = False
            Else
                If Not mblnBotMode Then .MenuItem(mstrMENUKEY_PROJECT_NEWPROJECT).Enabled = True
            End If

            If Not blnProjectOpened Then
                If Not mblnBotMode Then .MenuItem(mstrMENUKEY_PROJECT_SAVE).Enabled = False
            End If
            ' Save As is set twice. The guest check below runs later and decides the final state:
            ' disabled for guests, otherwise following blnProjectOpened.
            If Not mblnBotMode Then .MenuItem(mstrMENUKEY_PROJECT_SAVEAS).Enabled = blnProjectOpened

            If mobjSession.CurrentUser.UserAccessLevel = genmUserAccessLevel.Guest Then
                If Not mblnBotMode Then .MenuItem(mstrMENUKEY_PROJECT_SAVEAS).Enabled = False
            Else
                If Not mblnBotMode Then .MenuItem(mstrMENUKEY_PROJECT_SAVEAS).Enabled = blnProjectOpened
            End If

            ' These data and tools items are null-checked before use. The SQL item is changed only
            ' while it is visible.
            If .MenuItem(mstrMENUKEY_DATA_OPENDATA) IsNot Nothing Then .MenuItem(mstrMENUKEY_DATA_OPENDATA).Enabled = blnProjectOpened
            If .MenuItem(mstrMENUKEY_DATA_OPENSQL) IsNot Nothing Then
                If .MenuItem(mstrMENUKEY_DATA_OPENSQL).Visible Then .MenuItem(mstrMENUKEY_DATA_OPENSQL).Enabled = blnProjectOpened
            End If

            ' The close and on/off data items are only disabled here, when a project closes.
            ' Enabling them is left to UpdateControls_DataOpenedChange.
            If Not blnProjectOpened Then
                If .MenuItem(mstrMENUKEY_DATA_CLOSEDATA) IsNot Nothing Then .MenuItem(mstrMENUKEY_DATA_CLOSEDATA).Enabled = False
                If .MenuItem(mstrMENUKEY_DATA_TURNON) IsNot Nothing Then .MenuItem(mstrMENUKEY_DATA_TURNON).Enabled = False
                If .MenuItem(mstrMENUKEY_DATA_TURNOFF) IsNot Nothing Then .MenuItem(mstrMENUKEY_DATA_TURNOFF).Enabled = False
            End If

            If .MenuItem(mstrMENUKEY_TOOLS_IMAGEEDITOR) IsNot Nothing Then .MenuItem(mstrMENUKEY_TOOLS_IMAGEEDITOR).Enabled = blnProjectOpened
            If Not mblnBotMode Then
                If .MenuItem(mstrMENUKEY_TOOLS_RECORDMOUSE) IsNot Nothing Then .MenuItem(mstrMENUKEY_TOOLS_RECORDMOUSE).Enabled = blnProjectOpened
            End If

            .Redraw = blnRedrawSave
        End With
        'END STANDARD BLOCK
        '============================================

        '============================================
        '== BEGIN STANDAR BLOCK
        With tbrDiag
            ' The same save, disable and restore Redraw pattern is applied to the diagnostic
            ' toolbar.
            blnRedrawSave = .Redraw
            .Redraw = False

            .MenuItem(mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_CONNECTIONDETAILS).Enabled = blnProjectOpened
            .MenuItem(mstrDIAGMENUKEY_TOOLS_SAVEPROJECTDETAILS).Enabled = blnProjectOpened

            .Redraw = blnRedrawSave
        End With
        'END STANDARD BLOCK
        '============================================

        ucBuilderBar1.Enabled = blnProjectOpened
        ' With the builder bar above, all four side and content panels are disabled while no
        ' project is open.
        ucTaskEditor1.Enabled = blnProjectOpened
        ucProjectBar1.Enabled = blnProjectOpened
        ucRunBar1.Enabled = blnProjectOpened

        On Error Resume Next

        Exit Sub
PROC_ERR:
        lngErrNo = Err.Number
        strErrDesc = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Sends the current project's publish details to the license object through UpdateBotflow. The
    ''' values sent come from mobjSession.Project.Publish. Only when that call succeeds is
    ''' SaveAfterPublishedChanged run, and any missing object in the chain skips straight to
    ''' PROC_EXIT.
    ''' </summary>
    Private Sub UpdatePublishedBotfowSignature(ByVal intBotflowID As Integer, ByVal intProductKeyId As Integer)
        Dim strCurrentUserDomain As String = String.Empty
        Dim strCurrentUserMachineName As String = String.Empty
        Dim strCurrentProjectFile As String = String.Empty
        Dim strCurrentProjectSignature As String = String.Empty
        Dim intErrNo As Integer = 0
        Dim strErrDesc As String = String.Empty
        Dim strDuration As String = String.Empty
        Dim strTimestamp As String = String.Empty
        Dim strLastChanged As String = String.Empty
        ' The en-US culture with the "d" format gives a fixed month/day/year short date, whatever
        ' the user's regional settings.
        Dim objCultureInfo As Globalization.CultureInfo = Globalization.CultureInfo.GetCultureInfo("en-US")

        On Error GoTo PROC_ERR

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)

        ' OrElse stops at the first missing object, so the deeper members are never read through a
        ' null. The skip still goes through PROC_EXIT, which writes the trace exit.
        If mobjSession Is Nothing OrElse
            mobjSession.LicenseActivationHelper Is Nothing OrElse
            mobjSession.LicenseActivationHelper.LicenseActivation Is Nothing OrElse
            mobjSession.Project Is Nothing OrElse
            mobjSession.Project.Publish Is Nothing Then
            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Object 91 Error for Session, LicenseActivation or Project", , , True)
            GoTo PROC_EXIT
        End If
        strLastChanged = Now.ToString("d", objCultureInfo)
        Dim objLicense As FOXClientLicense.CLicense
        With mobjSession.LicenseActivationHelper
            Dim intLicenseKeyId As Integer = .ProductKey
        End With
        With mobjSession.Project.Publish
            strCurrentProjectFile = .ProjectPath
        End With
        objLicense = mobjSession.LicenseActivationHelper.LicenseActivation

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef Call UpdateBotflowSignature ( intBotflowId -> " & intBotflowID.ToString & ", strProjectFullPath -> " & strCurrentProjectFile & ", dtDateLastChanged -> " & Now & ", strNewSignature -> " & strCurrentProjectSignature & ",  strMachineName -> " & strCurrentUserMachineName & ", strDomainName -> " & strCurrentUserDomain & ") ")
        ' On False, the error details are read back from intErrNo and strErrDesc for the trace.
        ' The project's post-publish save is then not attempted.
        If objLicense.UpdateBotflow(mobjSession.Project.Publish.CurrentBotflowID, mobjSession.Project.Publish.ProjectPath, strLastChanged, "", mobjSession.Project.Publish.MachineName, mobjSession.Project.Publish.Domain, mobjSession.Project.Publish.Published, intErrNo, strErrDesc) Then
            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Call UpdateBotflow Returning -> SUCCESS")

            '= Must run SaveBotflowSignature to mark it ONLY after 
            '= signature was saved successfully to registry.
            If mobjSession.Project.SaveAfterPublishedChanged() Then
                ' A failed SaveAfterPublishedChanged is only traced; it does not undo the update
                ' that has already succeeded.
                If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Call mobjSession.Project.SaveBotfowSignature() -> SUCCESS")
            Else
                If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Call mobjSession.Project.SaveBotfowSignature() -> FAILED", , , True)
            End If
        Else
            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Call UpdateBotflow Returning -> (ErrNo=" & intErrNo & ") (ErrDes=" & strErrDesc & ")", , , True)
        End If
        objLicense = Nothing

' Reached both after a normal run and after the early missing-object skip, so a trace enter always
' gets its matching exit.
PROC_EXIT:
        On Error Resume Next
        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)

        Exit Sub
PROC_ERR:
        Dim lngErrNo As Integer = Err.Number
        Dim strProcErrDesc As String = Err.Description
        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strProcErrDesc, , genmTraceLineColor.Navy)
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strProcErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Expanding or collapsing the info panel changes the space available to the project area, so
    ''' the project layout is recomputed.
    ''' </summary>
    Private Sub ccInfoPanel1_ExpandedStateChanged() Handles ccInfoPanel1.ExpandedStateChanged

        On Error GoTo PROC_ERR

        Me.DoResize_Project()

        On Error Resume Next

        Exit Sub
PROC_ERR:
        Dim lngErrNo As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc)
        Resume Next
    End Sub

    Private Sub pnlDivider_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlDivider.MouseDown

        On Error GoTo PROC_ERR

        ' Focus is taken only for a left click on an enabled form. The drag flag below is set for
        ' any button, though.
        If Me.Enabled AndAlso e.Button = MouseButtons.Left Then
            Me.Focus()
        End If

        mblnMovingMainDivider = True

        On Error Resume Next

        Exit Sub
PROC_ERR:
        Dim lngErrNo As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc, , genmTraceLineColor.Navy)
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc)
        Resume Next
    End Sub

    Private Sub pnlDivider_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlDivider.MouseMove

        Dim intNewDividerLeft As Integer = 0

        On Error GoTo PROC_ERR

        ' Moves without a prior MouseDown are ignored. The flag set at MouseDown is what turns
        ' hover moves into a drag.
        If Not mblnMovingMainDivider Then Exit Sub

        ' Centers the divider on the cursor. PointToClient turns the screen position into form
        ' coordinates. Example: x 500 and width 6 give 497. With width 7 the result is 496.5,
        ' which CInt rounds to the even number 496.
        intNewDividerLeft = CInt(Me.PointToClient(MousePosition).X - (pnlDivider.Width / 2))
        ' EnforceDividerLocRules receives the candidate Left before it is applied to pnlDivider.
        EnforceDividerLocRules(intNewDividerLeft)
        pnlDivider.Left = intNewDividerLeft

        ' True limits the re-layout to the two content panes and repaints them at once.
        SnapFillDividerContent(True)

        On Error Resume Next

        Exit Sub
PROC_ERR:
        Dim lngErrNo As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc, , genmTraceLineColor.Navy)
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc)
        Resume Next
    End Sub

    Private Sub pnlDivider_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlDivider.MouseUp

        On Error GoTo PROC_ERR

        ' Clearing the flag ends the drag, so later moves no longer reposition the divider.
        mblnMovingMainDivider = False

        ' The divider position is stored only once, on release, not on every move.
        RememberDividerLoc()

        On Error Resume Next

        Exit Sub
PROC_ERR:
        Dim lngErrNo As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc, , genmTraceLineColor.Navy)
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Dispatches diagnostic toolbar clicks by key. Unknown keys fall through the Select Case and
    ''' do nothing.
    ''' </summary>
    Private Sub tbrDiag_ItemClicked(ByVal venmItemType As FOXCommonControls.ccToolbar.genmToolbarItemType, ByVal strKey As String, ByVal rectItemLoc As System.Drawing.Rectangle) Handles tbrDiag.ItemClicked

        On Error GoTo PROC_ERR

        Select Case strKey
            Case "SETTINGS"
                Me.DoCmd_DiagShowSettings()
            Case "START"
                ' START acts as a toggle: it starts logging when tracing is off and stops it when
                ' tracing is on.
                If mobjDiag.IsTraceOn = False Then
                    Me.DoCmd_DiagStartLog()
                Else
                    Me.DoCmd_DiagStopLog()
                End If
            Case "CANCEL"
                Me.DoCmd_DiagCancelLog()
            Case "CLOSE"
                ' CLOSE returns the diagnostic tools to Standard mode.
                ShowDiagTools(genmDiagToolsMode.Standard)
        End Select

        On Error Resume Next

        Exit Sub
PROC_ERR:
        Dim lngErrNo As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNo, strErrDesc)
        Resume Next
    End Sub

End Class
