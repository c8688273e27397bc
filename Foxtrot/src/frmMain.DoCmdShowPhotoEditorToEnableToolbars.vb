' Runs a set of the main form's commands and its startup chain: modal image-editor and preferences
' dialogs, switching users after an offer to save a dirty botflow, toggling the search toolbar,
' unmarking records in the items view, and laying out the startup, home, project and splash panes.
' Startup flows from DoStartupStep_LogIn through DoStartupStep_GetLicense_StartSession and
' DoStartupStep_AfterSessionStarted to DoStartupStep_FinalStep, steered by the shared field
' mvenmStartupStep. The layout methods share mintDividerLocPercent and mvenmSearchToolsMode, and
' DoCmd_ToggleSearchToolbar changes the latter before calling DoResize_Project. Every handler
' prints the error through MyPrintErr, most also add it to the diagnostics trace when tracing is
' on, and Resume Next carries on with the following statement.
Imports FOXCommonControls
Imports FOXControls
Imports FOXCore
Imports FOXDiag
Imports FOXEnum
Imports FOXEncryptionHelper
Imports FOXProject
Imports FOXSession
Imports FOXClientLicense
Imports FOXLicenseControls
Imports FOXThemes
Imports FOXWin32
Imports System.ComponentModel


Partial Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' Shows the image editor modally in screenshot mode on the current session. The session's
    ''' Target_Images is given the editor's picture box as its PhotoEditorPictureBox before
    ''' ShowDialog is called, because ShowDialog blocks until the editor closes.
    ''' </summary>
    Private Sub DoCmd_ShowPhotoEditorForm()

        On Error GoTo ErrorHandler

        'BEGIN SET PHOTO EDITOR SESSION 
        mobjPhotoEditorForm = New frmImageEditor
        With mobjPhotoEditorForm
            .Session = mobjSession
            .Mode = frmImageEditor.menmImageEditorMode.TakeScreenShot
            With mobjSession.Target.Target_Images 'Set the session image editor picturebox
                .PhotoEditorPictureBox = mobjPhotoEditorForm.MyPicturebox
            End With
            .ShowDialog(Me) 'Show Photo Editor with screenshot - Handle User Input macro requires user to see a screenshot in order to take a screenshot.
        End With
        'END SET PHOTO EDITOR SESSION

        On Error Resume Next
        ' After the modal dialog returns, the form is disposed and the field cleared, so no later
        ' code in the form holds a disposed editor; errors here are ignored by the preceding
        ' Resume Next.
        If mobjPhotoEditorForm IsNot Nothing Then
            mobjPhotoEditorForm.Dispose()
            mobjPhotoEditorForm = Nothing
        End If

        Exit Sub

' Because of Resume Next, an error in any statement above is logged and execution continues with
' the statement after it rather than leaving the method; every handler below ends the same way.
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiag IsNot Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Shows the preferences dialog modally with the current session and theme. Without a session
    ''' it jumps straight to the cleanup, where objPrefForm is still Nothing, so nothing is shown or
    ''' disposed.
    ''' </summary>
    Private Sub DoCmd_ShowPreferencesForm()
        Dim objPrefForm As frmPreferences = Nothing
        On Error GoTo ErrorHandler
        If mobjSession Is Nothing Then GoTo skip
        objPrefForm = New frmPreferences
        With objPrefForm
            .Session = mobjSession
            .Theme = mobjTheme
            .ShowDialog(Me)
        End With

skip:
        'Make sure the Configuration Dialog is totally unloaded and destroyed
        'Before exiting the function so that we make sure no (stray / open) 
        'configuration dialogs are hanging around in the background.
        On Error Resume Next
        If objPrefForm IsNot Nothing Then
            ' Close and Dispose run after ShowDialog has returned, so the dialog is torn down
            ' before the method exits even though it is already hidden.
            objPrefForm.Close()
            If objPrefForm IsNot Nothing Then
                objPrefForm.Dispose()
                objPrefForm = Nothing
            End If
        End If

        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiag IsNot Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Saves the window position, offers to save an open, dirty botflow, writes the current user's
    ''' preferences and then shows the switch-user login. Users at the CodeX access level get
    ''' neither the prompt nor the save and go straight on to the login.
    ''' </summary>
    Private Sub DoCmd_SwitchUser()

        Dim intMBRResponse As MsgBoxResult = MsgBoxResult.No
        On Error GoTo ErrorHandler

        SaveWindowPosition()

        If mobjSession IsNot Nothing Then
            If mobjSession.Project.IsProjectOpen = True Then
                If mobjSession.Project.Dirty.Dirty = True Then
                    If mobjSession.CurrentUser.UserAccessLevel <> genmUserAccessLevel.CodeX Then
                        intMBRResponse = MsgBox("The botflow must be saved before switching users." & vbNewLine &
                        "Would you like to save now?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, _
                        "Warning")

                        ' Answering No jumps to skip, so preferences are not written and the login
                        ' is not shown; the whole user switch is abandoned, not just the save.
                        If intMBRResponse = MsgBoxResult.No Then
                            GoTo skip
                        End If

                        ' The second SaveProject argument is the inverse of mblnAutoSave: True
                        ' when auto-save is off, False when it is on. The other three arguments
                        ' are the same in both calls.
                        If mblnAutoSave = False Then
                            'Save the project
                            mobjSession.Project.SaveProject(False, True, True, True)
                        Else
                            'Save the project
                            mobjSession.Project.SaveProject(False, False, True, True)
                        End If
                    End If
                End If
            End If
        End If

        'Save preferences
        mobjSession.CurrentUser.FTOPrefs.WriteAllPrefs()

        'Show switch User login
        Dim strFTConfigPrjMDB As String = mobjSession.FTWin32Helper.FinishPath(mobjSessionStarter.Users.UserCfgPath,
                                                                               "FTConfiguration.mdb")

        ' The login receives the path built by FinishPath from the users' configuration folder and
        ' FTConfiguration.mdb, together with the edition reported by the licence activation
        ' helper.
        ShowSwitchUserLogin(strFTConfigPrjMDB, mobjSessionStarter.LicActivationHelper.Edition)

skip:
        On Error Resume Next
        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiag IsNot Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Flips the search tools between on and off. Toolbar and Pane both count as on, so either
    ''' becomes Off, and any other mode becomes Toolbar. For example, Pane gives blnActivate True,
    ''' negated to False, so the mode is set to Off and the toolbar is disabled and hidden.
    ''' </summary>
    Private Sub DoCmd_ToggleSearchToolbar()

        On Error GoTo ErrorHandler

        Dim blnActivate As Boolean

        If mvenmSearchToolsMode = menmSearchToolsMode.Toolbar OrElse mvenmSearchToolsMode = menmSearchToolsMode.Pane Then
            blnActivate = True
        Else
            blnActivate = False
        End If

        blnActivate = Not blnActivate

        If blnActivate = True Then
            mvenmSearchToolsMode = menmSearchToolsMode.Toolbar
        Else
            mvenmSearchToolsMode = menmSearchToolsMode.Off
        End If

        If blnActivate = True Then
            ' The dropdown is filled before the toolbar is enabled and made visible, so it has its
            ' entries when it first appears.
            PopulateSearchDropdown()
        End If

        With tbrSearch
            .Enabled = blnActivate
            .Visible = blnActivate
        End With

        If blnActivate = False Then
            'Reset subsequent searches forward
            mblnSearchForward = True
        End If

        'To fix bug 6152 - Text being cutoff in Canbus and RU-UA cultures
        DoResize_Project()

        ' Focus is set after the relayout, once the toolbar is visible and positioned;
        ' DoResize_Project places pnlProject below tbrSearch only while the mode is Toolbar.
        If blnActivate = True Then
            'Set the focus on the search dropbox textbox
            With tbrSearch.Item("txtSearch").Textbox
                .Focus()
            End With
        End If

        On Error Resume Next
        Exit Sub

' Unlike most handlers here, this one only prints the error and adds nothing to the diagnostics
' trace.
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Delegates to the items view, writing trace enter and exit records around the call when a
    ''' diagnostics object exists and tracing is on.
    ''' </summary>
    Private Sub DoCmd_UnmarkAllRecords()

        On Error GoTo ErrorHandler

        If Not mobjDiag Is Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod)

        ucItemsView1.UnmarkAllRecords()

        On Error Resume Next
        ' Without a diagnostics object there is nothing to trace, so the method returns before the
        ' exit record.
        If mobjDiag Is Nothing Then Exit Sub

        If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod)

        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiag IsNot Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Same traced delegation as DoCmd_UnmarkAllRecords, limited to tagged records.
    ''' </summary>
    Private Sub DoCmd_UnmarkAllTaggedRecords()

        On Error GoTo ErrorHandler

        If Not mobjDiag Is Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod)

        ucItemsView1.UnmarkAllTaggedRecords()

        On Error Resume Next
        If mobjDiag Is Nothing Then Exit Sub

        If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod)

        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiag IsNot Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Same traced delegation, limited to untagged records.
    ''' </summary>
    Private Sub DoCmd_UnmarkAllUntaggedRecords()

        On Error GoTo ErrorHandler

        If Not mobjDiag Is Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod)

        ucItemsView1.UnmarkAllUntaggedRecords()

        On Error Resume Next
        If mobjDiag Is Nothing Then Exit Sub

        If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod)

        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiag IsNot Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Same traced delegation for a single record; the method takes no argument, so the items view
    ''' decides which record is unmarked.
    ''' </summary>
    Private Sub DoCmd_UnmarkRecord()

        On Error GoTo ErrorHandler

        If Not mobjDiag Is Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod)

        ucItemsView1.UnmarkRecord()

        On Error Resume Next
        If mobjDiag Is Nothing Then Exit Sub

        If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod)

        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiag IsNot Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Sizes and positions the main form from the saved window position and places the divider as a
    ''' percentage of the client width. It does nothing when there is no session or current user,
    ''' and it writes only an exit trace record, with no enter record.
    ''' </summary>
    Private Sub DoResize_FoxtrotStartup()

        Dim intDividerLeft As Integer = 0
        Dim intAppTop As Integer = 0
        Dim intAppLeft As Integer = 0
        Dim intAppWidth As Integer = 0
        Dim intAppHeight As Integer = 0
        Dim blnAppIsMaximized As Boolean = False

        On Error GoTo ErrorHandler
        If mobjSession Is Nothing Then GoTo skip

        'Do not do anything if the current user is nothing ..
        'Fault 19933 - NullReferenceException when switching users
        If mobjSession.CurrentUser Is Nothing Then GoTo skip

        ' ****** BEGIN - Position Foxtrot ******

        If GetAppWindowPosition(intAppLeft, intAppTop, intAppWidth, intAppHeight, blnAppIsMaximized) = False Then

            ' With no saved position the divider defaults to 58 percent. The division yields a
            ' Double that is converted to Integer on assignment: a client width of 1013 gives
            ' 10.13 × 58 = 587.54, stored as 588. That value then goes through
            ' EnforceDividerLocRules before it is applied.
            mintDividerLocPercent = 58
            With pnlDivider
                'Bug 26579
                intDividerLeft = ((Me.ClientSize.Width / 100) * mintDividerLocPercent)
                EnforceDividerLocRules(intDividerLeft)
                .Left = intDividerLeft
            End With

            SnapFillDividerContent(False)

        Else
            'Set FT size & position
            mintDividerLocPercent = mobjSession.CurrentUser.FTOPrefVal(genmFTO.Divider_Loc)

            ' A stored divider percentage of 0 is treated as unset and replaced by the 58 percent
            ' default.
            If mintDividerLocPercent = 0 Then mintDividerLocPercent = 58
            ' The form is returned to Normal first so that Size and Location set the restored
            ' bounds; a saved maximized state is reapplied afterwards, on top of those bounds.
            If Me.WindowState <> FormWindowState.Normal Then Me.WindowState = FormWindowState.Normal
            Me.Size = New Size(intAppWidth, intAppHeight)
            Me.Location = New Point(intAppLeft, intAppTop)
            If blnAppIsMaximized Then Me.WindowState = FormWindowState.Maximized

            With pnlDivider
                'Bug 26579
                intDividerLeft = ((Me.ClientSize.Width / 100) * mintDividerLocPercent)
                EnforceDividerLocRules(intDividerLeft)
                .Left = intDividerLeft
            End With
            SnapFillDividerContent(False)

        End If

        ' ****** END - Position Foxtrot ******

skip:
        On Error Resume Next
        If mobjDiag Is Nothing Then Exit Sub

        If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod)

        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiag IsNot Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Lays out the home screen from the top down between SuspendLayout and ResumeLayout: the
    ''' notification bar when it is displayed, the main toolbar below it, then pnlHome filling the
    ''' rest of pnlMain. For example, a notification bar ending at 30 and a toolbar StandardHeight
    ''' of 40 put the toolbar at 30 to 70, giving pnlHome top 70 and height pnlMain.Height minus 70.
    ''' </summary>
    Private Sub DoResize_Home()

        Dim lngTopLoc As Integer = 0
        On Error GoTo ErrorHandler

        Me.SuspendLayout()

        If mblnDisplayNotificationBar = True Then
            'Resize notificationbar
            With ucNotificationBar1
                .Width = Me.ClientSize.Width
                .Top = 0
            End With
        End If

        ' Under the botflow licence model the unpublished bar is always hidden on the home screen;
        ' otherwise its state is left unchanged.
        If mblnBotFlowLicenseModel = True Then
            'Hide the unpublished draft toolbar
            With UcUnpublishedBar1
                .Enabled = False
                .Visible = False
            End With
        End If

        'Resize main toolbar
        With tbrMain
            If mblnDisplayNotificationBar = True Then
                lngTopLoc = ucNotificationBar1.Bottom
            Else
                lngTopLoc = 0
            End If

            .SetBounds(0, lngTopLoc, Me.ClientSize.Width, .StandardHeight)
        End With

        'Resize the home pane
        With pnlHome
            lngTopLoc = tbrMain.Bottom
            .SetBounds(0, lngTopLoc, pnlMain.Width, pnlMain.Height - lngTopLoc)
        End With

        On Error Resume Next
        ' ResumeLayout balances the SuspendLayout above and is reached both normally and after an
        ' error, because the handler resumes forward into these lines.
        Me.ResumeLayout()
        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Stacks the project screen's bars from the top and then fits pnlProject, the run bar, the
    ''' info panel and the divider into the remaining space. Unlike DoResize_Home, the notification
    ''' bar is resized whether or not it is displayed, and the search toolbar gets bounds even when
    ''' it is hidden.
    ''' </summary>
    Private Sub DoResize_Project()

        Dim lngTopLoc As Integer = 0
        Dim lngLeftLoc As Integer = 0

        On Error GoTo ErrorHandler

        Me.SuspendLayout()

        'Resize the notification bar
        With ucNotificationBar1
            .Width = Me.ClientSize.Width
            .Top = 0
        End With

        'Resize main toolbar
        With tbrMain
            If mblnDisplayNotificationBar = True Then
                lngTopLoc = ucNotificationBar1.Bottom
            Else
                lngTopLoc = 0
            End If


            .SetBounds(0, lngTopLoc, Me.ClientSize.Width, .StandardHeight)

        End With
        'Resize search/filter toolbar
        With tbrSearch

            .SetBounds(0, tbrMain.Bottom, Me.ClientSize.Width, .StandardHeight)
        End With

        With pnlProject
            ' pnlProject starts below the lowest shown bar. In Toolbar mode the unpublished bar
            ' goes under tbrSearch; in Pane or Off mode the search toolbar is left out and the
            ' unpublished bar goes under tbrMain. The unpublished bar appears only outside bot
            ' mode, when publishing is required under the botflow licence model. Example: tbrMain
            ' ending at 70, a search height of 30 and an unpublished height of 25 give pnlProject
            ' a top of 125.
            If mvenmSearchToolsMode = menmSearchToolsMode.Toolbar Then
                If mblnBotMode = False AndAlso mblnBotFlowRequiresPublishing = True AndAlso mblnBotFlowLicenseModel = True Then
                    With UcUnpublishedBar1
                        .Visible = True
                        .Enabled = True
                        .PublishBarVisible = True
                        'set location & dimensions
                        .SetBounds(0, tbrSearch.Bottom, Me.ClientSize.Width, .StandardHeight)
                    End With

                    lngTopLoc = UcUnpublishedBar1.Bottom
                Else
                    'Hide the unpublished draft toolbar
                    With UcUnpublishedBar1
                        .Visible = False
                        .Enabled = False
                        .PublishBarVisible = False
                    End With

                    lngTopLoc = tbrSearch.Bottom

                End If
            Else
                If mblnBotMode = False AndAlso mblnBotFlowRequiresPublishing = True AndAlso mblnBotFlowLicenseModel = True Then
                    With UcUnpublishedBar1
                        .Visible = True
                        .Enabled = True
                        .PublishBarVisible = True
                        'set location & dimensions
                        .SetBounds(0, tbrMain.Bottom, Me.ClientSize.Width, .StandardHeight)
                    End With

                    lngTopLoc = UcUnpublishedBar1.Bottom
                Else
                    'Hide the unpublished draft toolbar
                    With UcUnpublishedBar1
                        .Visible = False
                        .Enabled = False
                        .PublishBarVisible = False
                    End With

                    lngTopLoc = tbrMain.Bottom

                End If
            End If


            'Set Rule Editor Top - Controls Tree, Settings Tree, and Other Items top
            .SetBounds(0, lngTopLoc, pnlMain.Width, pnlMain.Height - lngTopLoc)

        End With

        'Resize the runbar
        With ucRunBar1
            ' The run bar keeps its Left and Height. It is pinned so its bottom edge equals
            ' pnlProject's height, and it takes pnlProject's full width.
            .SetBounds(.Left, pnlProject.Height - .Height, pnlProject.Width, .Height)
        End With

        'Resize botflow step comments
        With ccInfoPanel1
            ' The info panel sits directly above the run bar, using its own RequiredHeight and the
            ' run bar's width.
            .SetBounds(.Left, ucRunBar1.Top - .RequiredHeight, ucRunBar1.Width, .RequiredHeight)
        End With

        'Resize divider
        With pnlDivider
            'Bug 26579
            lngLeftLoc = ((pnlProject.Width / 100) * mintDividerLocPercent)
            ' The divider's left is the stored percentage of pnlProject's width, converted to
            ' Integer as in DoResize_FoxtrotStartup and passed through EnforceDividerLocRules. It
            ' runs from top 0 down to the info panel's top.
            EnforceDividerLocRules(lngLeftLoc)
            lngTopLoc = 0

            .SetBounds(lngLeftLoc, lngTopLoc, .Width, ccInfoPanel1.Top - lngTopLoc)
        End With

        Me.SnapFillDividerContent(False)

        On Error Resume Next
        Me.ResumeLayout()

        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Handles resizing and positioning of the splash pane.
    ''' </summary>
    Private Sub DoResize_Splash()

        On Error GoTo ErrorHandler

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        ' The trial countdown bar takes precedence. The splash pane starts below it when it is
        ' displayed; otherwise it starts below the diagnostics toolbar when diagnostic tools are
        ' not Off; otherwise it fills the whole client area.
        With pnlSplash
            If mblnDisplayTrialCountdownBar = True Then
                .Location = New Point(0, ucTrialCountdownBar1.Bottom)
                .Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height - ucTrialCountdownBar1.Bottom)
            ElseIf mobjDiag IsNot Nothing AndAlso mobjDiag.DiagToolsMode <> genmDiagToolsMode.Off Then
                .Location = New Point(0, tbrDiag.Bottom)
                .Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height - tbrDiag.Bottom)
            Else
                .Location = New Point(0, 0)
                .Size = Me.ClientSize
            End If
        End With

        'Set the initial position to the center
        If mblnLogoIsMoving = True Then

            ' While the logo is moving only Left is recentred and Top is left alone. For example,
            ' an 800-pixel pane and a 200-pixel logo give 300 minus
            ' mintCYTEMEX_FOXTROT_LOGO_LEFT_ADJUST.
            With picFoxtrotLogo
                .Left = CInt((pnlSplash.ClientSize.Width - .Width) / 2) - mintCYTEMEX_FOXTROT_LOGO_LEFT_ADJUST
            End With
        Else

            With picFoxtrotLogo

                ' When the logo is not moving, both coordinates are set. Left is centred as in the
                ' moving case. Top is a fraction of the pane height, using the middle-position
                ' factor for Middle and the top-position factor for any other position.
                If mvenmCurrentFoxtrotLogoPosition = menmFoxtrotLogoPosition.Middle Then
                    .Location = New Point(CInt((pnlSplash.ClientSize.Width - .Width) / 2) - mintCYTEMEX_FOXTROT_LOGO_LEFT_ADJUST, pnlSplash.ClientSize.Height * mdblLOGOTOPPERCENT_MIDDLEPOS)
                Else
                    .Location = New Point(CInt((pnlSplash.ClientSize.Width - .Width) / 2) - mintCYTEMEX_FOXTROT_LOGO_LEFT_ADJUST, pnlSplash.ClientSize.Height * mdblLOGOTOPPERCENT_TOPPOS)
                End If
            End With

        End If

        With lblStartupStatus
            .AutoSize = False
            ' The status label starts 60 pixels below the logo, spans the pane's width and uses
            ' mintCYTEMEX_FOXTROT_LOGO_LEFT_ADJUST as its height. AutoSize is turned off first so
            ' those bounds are kept.
            .SetBounds(0, picFoxtrotLogo.Bottom + 60, pnlSplash.ClientSize.Width, mintCYTEMEX_FOXTROT_LOGO_LEFT_ADJUST)
        End With

        With pnlActivationMessages
            ' The activation messages panel is inset 20 pixels from the left, begins 20 pixels
            ' below the logo and leaves a 20-pixel bottom margin. With a 600-pixel pane and the
            ' logo ending at 250, its top is 270 and its height is 600 - 270 - 20 = 310.
            .SetBounds(20, picFoxtrotLogo.Bottom + 20, pnlSplash.ClientSize.Width - mintCYTEMEX_FOXTROT_LOGO_LEFT_ADJUST, pnlSplash.ClientSize.Height - (picFoxtrotLogo.Bottom + 20) - 20)
        End With

        On Error Resume Next
        Exit Sub

ErrorHandler:

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)

        Resume Next

    End Sub

    ''' <summary>
    ''' Handles displaying of the main form and processes the command line if present.
    ''' </summary>
    Private Sub DoStartupStep_FinalStep()

        On Error GoTo ErrorHandler

        ' The steps run in a fixed order: initialise, switch theme, restore the window and
        ' divider, show the current startup step, process the startup page and command line, and
        ' only then mark the bot run state Idle. With Resume Next, a failure in one step is logged
        ' and the later steps still run.
        Init_Main()

        ' Through the theme engine's change event, which the toolbars follow as well as ApplyTheme.
        mobjTheme.SwitchTheme(mobjTheme.ThemeType, True)

        DoResize_FoxtrotStartup()

        ShowStep(mvenmStartupStep)

        Init_StartupPage_And_ProcessCommandLine()

        'Foxtrot is ready to respond to the user. It is now in an Idle state
        mobjBotRunState.BotRunState = genmBotRunState.Idle
        mobjBotRunState.BotRunState_Detail = genmBotRunState_Detail.Idle_Default

        On Error Resume Next
        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiag IsNot Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next
    End Sub
    ''' <summary>
    ''' Gets the license, starts the session and goes to the next startup step.
    ''' </summary>
    Private Sub DoStartupStep_GetLicense_StartSession()
        Dim strMSG As String = ""
        On Error GoTo ErrorHandler


        ' On True the session is running, and the flow moves on with strMSG. On False the outcome
        ' is read from mvenmStartupStep; only a LicenseError shows strMSG with a close button, and
        ' then the step is displayed.
        If Init_App_DuringSplashScreen_GetLicense_StartSession(strMSG, mvenmStartupStep) = True Then

            DoStartupStep_AfterSessionStarted(strMSG)

        Else

            'Changes made in Init_App_DuringSplashScreen_LogOn has determined whether the message is to only show the message in the message box or a message box and quit the app.
            If mvenmStartupStep = menmStartupStep.LicenseError Then

                ShowStartupMsgWithCloseBtn(strMSG)

            End If

            ShowStep(mvenmStartupStep)

        End If

skip:
        On Error Resume Next
        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiag IsNot Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next
    End Sub
    ''' <summary>
    ''' The start's next step once the session has started (the licence granted): a licence warning
    ''' waits for its OK, a user who has not chosen an experience level gets the welcome page, else
    ''' the final step (home screen).
    ''' </summary>
    Private Sub DoStartupStep_AfterSessionStarted(ByVal strMSG As String)
        On Error GoTo ErrorHandler

        If mvenmStartupStep = menmStartupStep.LicenseWarning Then

            ' The OK button is given FinalStep as the step to continue with. On this path the
            ' method does not call DoStartupStep_FinalStep itself.
            ShowStartupMsgWithOkBtn(strMSG, menmStartupStep.FinalStep)

            ShowStep(mvenmStartupStep)
        Else

            'Show the welcome page if the experience level has not yet been set.
            If DirectCast(mobjSession.CurrentUser.FTOPrefVal(genmFTO.Experience_Level), genmExperienceLevel) = genmExperienceLevel.BeginnerXPLvl Then

                ' Command() returns the command-line arguments, trimmed here so that whitespace
                ' alone counts as none. A beginner level with arguments is raised to expert, skips
                ' the welcome page and goes straight on to DoStartupStep_FinalStep, which
                ' processes the command line.
                If Not Command().Trim = String.Empty Then

                    ApplyExperienceLevel(genmExperienceLevel.ExpertXPLvl)
                Else
                    ' The welcome page is shown and the method returns before
                    ' DoStartupStep_FinalStep.
                    ShowStep(menmStartupStep.Welcome)

                    Exit Sub
                End If
            End If

            DoStartupStep_FinalStep()
        End If

        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiag IsNot Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Handles the Login username password screen.
    ''' </summary>
    Private Sub DoStartupStep_LogIn()

        On Error GoTo ErrorHandler

        '2FA check not required at start of foxtrot - the client shall take care of session
        'Perform Login process (prompt username and password).
        Init_App_DuringSplashScreen_Logon()

        ' After the logon routine, mvenmStartupStep decides the next move. LogOn redisplays the
        ' logon step; GetLicense records a LogIn history event and runs the licence and session
        ' chain; any other value leaves the screen as it is.
        If mvenmStartupStep = menmStartupStep.LogOn Then
            ShowStep(mvenmStartupStep)
        ElseIf mvenmStartupStep = menmStartupStep.GetLicense Then
            'Log the logon success
            mobjSessionStarter.HistoryLogger.LogHistory(FOXEnum.genmHistoryEventID.LogIn, "", "", "", "", "", "", "", "", "", False, "", False, "", 0)

            DoStartupStep_GetLicense_StartSession()
            ' The run bar is updated only after the whole licence, session and final-step chain
            ' has returned. It receives the stored run-speed preference plus one, so a stored 2
            ' becomes 3.
            ucRunBar1.UpdateRunSpeed(CInt(mobjSessionStarter.Session.CurrentUser.FTOPrefVal(FOXEnum.genmFTO.RunSpeed)) + 1)
        End If


        On Error Resume Next
        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiag IsNot Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Enables or disables the diagnostics and main toolbars together with one flag; the search
    ''' toolbar and the unpublished bar are not touched. Entry and exit are traced with the same
    ''' pattern as the unmark commands.
    ''' </summary>
    Private Sub EnableMainToolbars(ByVal blnEnable As Boolean)

        On Error GoTo ErrorHandler

        If mobjDiag IsNot Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod)


        tbrDiag.Enabled = blnEnable
        tbrMain.Enabled = blnEnable

        On Error Resume Next
        If mobjDiag Is Nothing Then Exit Sub

        If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod)

        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiag IsNot Nothing Then If mobjDiag.IsTraceOn = True Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next

    End Sub

End Class
