Option Strict On
Option Explicit On
Imports FOXControls
Imports FOXDiag.modDiag
Imports FOXEnum
Imports System.Security.Cryptography
Imports System.ComponentModel
Imports System.Drawing.Text

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Constants "

#End Region

#Region " Fields "

#End Region

#Region " Event Handlers "
    ''' <summary>
    ''' If Focus fails, the error is logged and SetBlackout still runs, so the blackout regions
    ''' always follow the new visibility.
    ''' </summary>
    Private Sub AnimateProjectBar(ByVal blnShowProjectBar As Boolean)
        'PURPOSE: If showing the Project Bar, we slide it into
        '           view from the left and focus it; if hiding it
        '           we slide it from view to the left and focus
        '           on the last selected bar in the Built Bar
        'PARAMETERS:
        '           blnShowProjectBar - Boolean:
        '               True = Slide the Project Bar into view and focus it
        '               False = Slide the Project Bar from view and focus
        '                       on the last Build Bar
        'RETURNS:   N/A
        'MODIFIED:  11/15/06

        On Error GoTo ErrorHandler

        'Show/hide projet bar
        ucProjectBar1.Visible = blnShowProjectBar

        'If showing the Project bar, focus it
        If blnShowProjectBar Then
            ' Focus is called only after Visible is set to True, because Windows Forms does not
            ' give focus to a hidden control. When hiding, focus is not moved here.
            ucProjectBar1.Focus()
        End If

        'blackout regions
        SetBlackout(blnShowProjectBar, True, True, False)

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription)
        ' Resume Next carries on at the statement after the one that failed. A failing step is
        ' logged, the remaining steps still run, and no error reaches the caller.
        Resume Next
    End Sub
    Private Sub ApplyDiagShowFutureFeaturesSetting()
        'PURPOSE: Apply the user's diag menu show future features
        '           settings to the user interface and FOXLanguageSetup.SETUP
        'PARAMETERS: N/A
        'RETURNS:   N/A
        'MODIFIED:  3/10/08

        Dim blnShowFutureFeatures As Boolean


        ' DirectCast needs the stored preference to be a boxed Boolean. Any other type raises an
        ' error, which is logged. Execution then resumes with blnShowFutureFeatures still False,
        ' so the menu item ends up unchecked.
        On Error GoTo ErrorHandler

        'Get the user's preferred show future features setting
        blnShowFutureFeatures = DirectCast(mobjSession.CurrentUser.FTOPrefVal(genmFTO.ShowFutureFeaturesDiag), Boolean)

        'Set the checked state on the Diag Tools menu
        tbrDiag.MenuItem(mstrDIAGMENUKEY_TOOLS_SHOWFUTUREFEATURES).Checked = blnShowFutureFeatures

        'refresh the control
        ucBuilderBar1.Refresh()

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription)
        Resume Next
    End Sub
    Private Sub ApplyDiagTestLanguageEngineSetting()
        'PURPOSE: Apply the user's diag Tools menu language setting to
        '           the user interface and FOXLanguageSetup.SETUP
        'PARAMETERS: N/A
        'RETURNS:   N/A
        'MODIFIED:  08/10/07

        Dim blnTestLanguage As Boolean
        Dim blnTestLanguageNumbered As Boolean


        ' Both DirectCast reads need a boxed Boolean. A preference stored as another type is
        ' logged and leaves its flag False, so that menu item is unchecked and the matching
        ' testing flag on mobjLanguage is turned off.
        On Error GoTo ErrorHandler

        'Get the user's preferred language testing setting
        blnTestLanguage = DirectCast(mobjSession.CurrentUser.FTOPrefVal(genmFTO.TestLanguageSetup), Boolean)

        'Get the user's preferred language testing display number setting
        blnTestLanguageNumbered = DirectCast(mobjSession.CurrentUser.FTOPrefVal(genmFTO.TestLanguageNumbered), Boolean)

        'Set the checked states on the Tools diag menus
        tbrDiag.MenuItem(mstrDIAGMENUKEY_TOOLS_TESTLANGUAGEENGINE).Checked = blnTestLanguage
        tbrDiag.MenuItem(mstrDIAGMENUKEY_TOOLS_TESTLANGUAGENUMBERED).Checked = blnTestLanguageNumbered

        'Set testing on language object based on the menu item's checked state
        mobjLanguage.Testing = blnTestLanguage
        ' Both flags are set before the current language is reapplied below, so the reapply runs
        ' with the new testing values.
        mobjLanguage.TestingNumbered = blnTestLanguageNumbered

        'Set the current language to refresh the new language testing settings
        mobjLanguage.SetLanguage(mobjLanguage.CurrentLanguage, True)


        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription)
        Resume Next
    End Sub
    Private Sub ApplyDiagToolbarTheme()
        'PURPOSE: Apply the theme to diagnose toolbar controls
        'PARAMETERS: N/A
        'RETURNS: N/A
        'MODIFIED: 3/28/205


        On Error GoTo ErrorHandler

        'Diag Toolbar
        With tbrDiag
            ' Each color is assigned in its own statement. If one assignment fails, it is logged
            ' and the remaining colors are still applied.
            .BackColor = mobjTheme.DiagToolbarBackcolor
            .LineColor = mobjTheme.DiagToolbarLineColor
            .LabelDimmedForecolor = mobjTheme.DiagToolbarLabelDimmedForecolor
            .BackcolorHovered = mobjTheme.DiagToolbarBackcolorHovered
            .BackcolorExpanded = mobjTheme.DiagToolbarBackcolorExpanded
            .ForecolorExpanded = mobjTheme.DiagToolbarForecolorExpanded
            .MenuBackcolor = mobjTheme.DiagMenuBackcolor
            .MenuForecolor = mobjTheme.DiagMenuForecolor
            .MenuBackcolorHovered = mobjTheme.DiagMenuBackcolorHovered
            .MenuForecolorHovered = mobjTheme.DiagMenuForecolorHovered
            .MenuLineColor = mobjTheme.DiagMenuLineColor
            .BlackOutColor = mobjTheme.BlackoutColor
        End With

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription)
        Resume Next
    End Sub
    ''' <summary>
    ''' Saves the chosen level to the user's preferences and shows or hides the advanced menu items.
    ''' It then passes the level on to the run bar and info panel and notifies the session. It can
    ''' be called again with the same level, since every item is set explicitly either way.
    ''' </summary>
    Private Sub ApplyExperienceLevel(ByVal venmExperienceLevel As genmExperienceLevel)
        'PURPOSE: Update user user preferences and code based on current experience skill level
        'PARAMETERS: venmExperienceLevel - genmExperienceLevel: Skill level of user using software
        'RETURNS: N/A


        On Error GoTo ErrorHandler

        'Set the experience level for the current user
        'based the assigned skill level
        Select Case venmExperienceLevel
            Case genmExperienceLevel.eelNovice
                ' Both preferences get the level: UserExperienceLevelIDE and ExperienceLevel, which
                ' the start, the preferences and the account panel read back.
                mobjSession.CurrentUser.FTOPref(genmFTO.UserExperienceLevelIDE).SetValue(genmExperienceLevel.eelNovice, genmPrefDataType.eptNumber, True)
                mobjSession.CurrentUser.FTOPref(genmFTO.ExperienceLevel).SetValue(genmExperienceLevel.eelNovice, genmPrefDataType.eptNumber, True)
            Case genmExperienceLevel.eelIntermediate
                mobjSession.CurrentUser.FTOPref(genmFTO.UserExperienceLevelIDE).SetValue(genmExperienceLevel.eelIntermediate, genmPrefDataType.eptNumber, True)
                mobjSession.CurrentUser.FTOPref(genmFTO.ExperienceLevel).SetValue(genmExperienceLevel.eelIntermediate, genmPrefDataType.eptNumber, True)
            Case genmExperienceLevel.eelExpert
                mobjSession.CurrentUser.FTOPref(genmFTO.UserExperienceLevelIDE).SetValue(genmExperienceLevel.eelExpert, genmPrefDataType.eptNumber, True)
                mobjSession.CurrentUser.FTOPref(genmFTO.ExperienceLevel).SetValue(genmExperienceLevel.eelExpert, genmPrefDataType.eptNumber, True)
            Case Else
                ' An unrecognised level is saved as eelDefault. The menu code below hides items
                ' only for eelNovice, so such a level leaves every advanced item shown and
                ' enabled.
                mobjSession.CurrentUser.FTOPref(genmFTO.UserExperienceLevelIDE).SetValue(genmExperienceLevel.eelDefault, genmPrefDataType.eptNumber, True)
                mobjSession.CurrentUser.FTOPref(genmFTO.ExperienceLevel).SetValue(genmExperienceLevel.eelDefault, genmPrefDataType.eptNumber, True)
        End Select

        'Hide/show the toolbar menus according to the experience level
        With tbrMain

            'Hide/show edit lock menus
            If Not mblnBotMode Then
                ' In bot mode the edit lock, bookmark and breakpoint items are left as they are.
                ' The popup task and data items below are updated in either mode. Each item is
                ' looked up by key and skipped when the toolbar has no item with that key.
                If Not .MenuItem(mstrMENUKEY_EDIT_LOCK) Is Nothing Then
                    With .MenuItem(mstrMENUKEY_EDIT_LOCK)
                        ' Only eelNovice hides. Visible and Enabled are always set together, so an
                        ' item is never shown while disabled or hidden while enabled.
                        If venmExperienceLevel = genmExperienceLevel.eelNovice Then
                            .Visible = False
                            .Enabled = False
                        Else
                            .Visible = True
                            .Enabled = True
                        End If
                    End With
                End If
                If Not .MenuItem(mstrMENUKEY_EDIT_LOCK_DIV) Is Nothing Then
                    With .MenuItem(mstrMENUKEY_EDIT_LOCK_DIV)
                        If venmExperienceLevel = genmExperienceLevel.eelNovice Then
                            .Visible = False
                            .Enabled = False
                        Else
                            .Visible = True
                            .Enabled = True
                        End If
                    End With
                End If

                'Hide/show edit bookmark menu
                If Not .MenuItem(mstrMENUKEY_EDIT_BOOKMARK) Is Nothing Then
                    With .MenuItem(mstrMENUKEY_EDIT_BOOKMARK)
                        If venmExperienceLevel = genmExperienceLevel.eelNovice Then
                            .Visible = False
                            .Enabled = False
                        Else
                            .Visible = True
                            .Enabled = True
                        End If
                    End With
                End If

                'Hide/show edit breakpoint menu
                If Not .MenuItem(mstrMENUKEY_EDIT_BREAKPOINT) Is Nothing Then
                    With .MenuItem(mstrMENUKEY_EDIT_BREAKPOINT)
                        If venmExperienceLevel = genmExperienceLevel.eelNovice Then
                            .Visible = False
                            .Enabled = False
                        Else
                            .Visible = True
                            .Enabled = True
                        End If
                    End With
                End If
            End If

            'Hide/show popup run before menu div
            If Not .MenuItem(mstrMENUKEY_POPUP_TASKS_RUNBEFOREDIV) Is Nothing Then
                With .MenuItem(mstrMENUKEY_POPUP_TASKS_RUNBEFOREDIV)
                    If venmExperienceLevel = genmExperienceLevel.eelNovice Then
                        .Visible = False
                        .Enabled = False
                    Else
                        .Visible = True
                        .Enabled = True
                    End If
                End With
            End If

            'Hide/show popup run before menu
            If Not .MenuItem(mstrMENUKEY_POPUP_TASKS_RUNBEFORE) Is Nothing Then
                With .MenuItem(mstrMENUKEY_POPUP_TASKS_RUNBEFORE)
                    If venmExperienceLevel = genmExperienceLevel.eelNovice Then
                        .Visible = False
                        .Enabled = False
                    Else
                        .Visible = True
                        .Enabled = True
                    End If
                End With
            End If

            'Hide/show popup run after menu
            If Not .MenuItem(mstrMENUKEY_POPUP_TASKS_RUNAFTER) Is Nothing Then
                With .MenuItem(mstrMENUKEY_POPUP_TASKS_RUNAFTER)
                    If venmExperienceLevel = genmExperienceLevel.eelNovice Then
                        .Visible = False
                        .Enabled = False
                    Else
                        .Visible = True
                        .Enabled = True
                    End If
                End With
            End If

            'Hide/show data menu open sql
            If Not .MenuItem(mstrMENUKEY_DATA_OPENSQL) Is Nothing Then
                With .MenuItem(mstrMENUKEY_DATA_OPENSQL)
                    If venmExperienceLevel = genmExperienceLevel.eelNovice Then
                        .Visible = False
                        .Enabled = False
                    Else
                        .Visible = True
                        .Enabled = True
                    End If
                End With
            End If
        End With

        'Assign experience level to according controls
        ucRunBar1.ApplyExperienceLevel()
        ccInfoPanel1.ApplyExperienceLevel()

        'User has changed the experience level
        'Notify the session that the experience level has changed
        mobjSession.UserExperienceLevelChanged()

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription)
        ' A failing preference write is logged and skipped, so the menus, the controls and the
        ' session notification below still run with the requested level.
        Resume Next
    End Sub
    Private Sub ApplyPowerTargetingSetting()
        'PURPOSE: Read the user's power targeting mode setting
        'PARAMETERS: N/A
        'RETURNS:   N/A
        'MODIFIED:  1/25/19

        Dim enmPowerTargetingMode As genmPowerTargetingMode


        On Error GoTo ErrorHandler

        'Get the user's preferred power targeting mode setting
        enmPowerTargetingMode = DirectCast(mobjSession.CurrentUser.FTOPrefVal(genmFTO.Targeting_PTMode), genmPowerTargetingMode)

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription)
        Resume Next
    End Sub

#End Region

End Class
