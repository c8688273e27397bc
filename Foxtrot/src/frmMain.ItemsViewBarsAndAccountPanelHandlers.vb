' Routes events from the main form's child controls (items view, notification bar, project bar,
' run bar, task editor, unpublished bar and account panel) into form-level commands, menus and
' layout changes. Most handlers pass the event on to a form method such as SetBlackout,
' ShowRunSettingsPanel or a DoCmd_ routine. The items view and project bar forward view changes to
' each other's SwitchView so both show the same view. The task editor's selection handler holds
' the real logic: it folds every selected action's flags and colour into the Edit menu's checked
' and enabled states, and that same menu later opens as the editor's context menu. Every handler
' uses On Error GoTo with a block that copies Err, logs it through MyPrintErr (and to the trace in
' some handlers) and resumes at the next statement, so a failing step is skipped instead of
' stopping the handler.
Option Strict Off
Option Explicit On

Imports FOXEnum
Imports FOXControls
Imports FOXWin32
Imports FOXWin32API
Imports FOXCore
Imports FOXSession
Imports FOXDiag
Imports FOXCommonControls
Imports FOXProject
Imports FOXClientLicense
Imports FOXTarget
Imports FOXLanguage
Imports FOXTechRPABot
Imports FOXThemes
Imports FOXEncryptionHelper
Imports FOXTechPDF
Imports FOXConstants
Imports FOXTargetTech
Imports FOXCollection


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


#Region " ucItemsView Events "

    ''' <summary>
    ''' Passes the items view's request to open a named toolbar menu at the given point; tbrMain
    ''' does the menu lookup and display.
    ''' </summary>
    Private Sub ucItemsView1_ShowContextMenuByName(ByVal strMenuName As String, ByVal pntMouseLoc As Point) Handles ucItemsView1.ShowContextMenuByName
        On Error GoTo ErrorHandler

        tbrMain.ShowContextMenu(strMenuName, pntMouseLoc)

        Exit Sub
' Err.Number and Err.Description are copied into locals before any further call runs. Resume Next
' then continues with the statement after the one that failed, which here is the Exit Sub.
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the data-filter popup with its four entries ticked to match the items view's current
    ''' filter. A filter value other than these four leaves every entry unticked.
    ''' </summary>
    Private Sub ucItemsView1_ShowFilterMenu(ByVal pntMouseLoc As Point, ByVal venmCurrentFilter As FOXEnum.genmNavPanelFilter) Handles ucItemsView1.ShowFilterMenu
        On Error GoTo ErrorHandler

        With tbrMain.Item(mstrMENUKEY_POPUP_DATAFILTER).Menu

            ' Each Checked value is assigned from a comparison, so an entry ticked for an earlier
            ' filter is cleared on this pass rather than left on.
            With .Item(mstrMENUKEY_POPUP_DATAFILTER_ALL)
                .Checked = (venmCurrentFilter = FOXEnum.genmNavPanelFilter.genmNavPanelFilterAll)
            End With

            With .Item(mstrMENUKEY_POPUP_DATAFILTER_PENDING)
                .Checked = (venmCurrentFilter = FOXEnum.genmNavPanelFilter.genmNavPanelFilterPending)
            End With

            With .Item(mstrMENUKEY_POPUP_DATAFILTER_DONE)
                .Checked = (venmCurrentFilter = FOXEnum.genmNavPanelFilter.genmNavPanelFilterDone)
            End With

            With .Item(mstrMENUKEY_POPUP_DATAFILTER_FIND)
                .Checked = (venmCurrentFilter = FOXEnum.genmNavPanelFilter.genmNavPanelFilterFind)
            End With

        End With

        ' Centres the menu across the items view by adding half of (view width minus the menu's
        ' standard width) to the mouse X, and places it 164 above the mouse Y. With the mouse at
        ' (40, 500), a view 300 wide and a menu 180 wide, the offset is (300-180)/2 = 60 and the
        ' menu opens at (100, 336). Because / yields a Double, CInt rounds halves to even, so a
        ' view 301 wide gives 60.5 and still an offset of 60.
        tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_DATAFILTER, New Point(pntMouseLoc.X + CInt(((Me.ucItemsView1.Width) - tbrMain.Item(mstrMENUKEY_POPUP_DATAFILTER).Menu.StandardWidth) / 2), pntMouseLoc.Y - 164))

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Turns the form's blackout on when the items view asks for it. The start and stop handlers
    ''' differ only in the first argument, so the blackout is cleared with the same remaining
    ''' settings it was set with.
    ''' </summary>
    Private Sub ucItemsView1_StartBlackout() Handles ucItemsView1.StartBlackout
        On Error GoTo ErrorHandler

        SetBlackout(True, True, False, True)

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Mirror of the start handler: the same last three arguments, with the first argument False.
    ''' </summary>
    Private Sub ucItemsView1_StopBlackout() Handles ucItemsView1.StopBlackout
        On Error GoTo ErrorHandler

        SetBlackout(False, True, False, True)

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Keeps the project bar on the same view as the items view. False is always passed as the
    ''' second SwitchView argument here, whereas the project bar's own ViewChanged handler forwards
    ''' its blnProjectChanged value.
    ''' </summary>
    Private Sub ucItemsView1_ViewChanged(ByVal venmNewView As FOXEnum.genmViewCenterView) Handles ucItemsView1.ViewChanged
        On Error GoTo ErrorHandler

        Call ucProjectBar1.SwitchView(venmNewView, False)

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

#End Region


#Region " ucNotificationBar Events "

    ''' <summary>
    ''' Opens the latest-version page through the session's Win32 helper. When Navigate returns
    ''' False, the failure is traced (if tracing is on) and the address is shown in a message box so
    ''' the user can open it by hand.
    ''' </summary>
    Private Sub ucNotificationBar1_ClickedMoreInfoLink() Handles ucNotificationBar1.ClickedMoreInfoLink
        On Error GoTo ErrorHandler

        If Not mobjSession.FTWin32Helper.Navigate(Me.Handle, "https://www.product-site.example/latestversion") Then
            If Not mobjDiag Is Nothing Then
                ' The trace line is written only when mobjDiag exists and tracing is switched on.
                ' The Nothing test comes first, so IsTraceOn is never read on a missing object.
                If mobjDiag.IsTraceOn Then _
                    mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Failed to open browser: https://www.product-site.example/latestversion", 0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False, -1)
            End If

            MsgBox("Unable to reach the website.  Please visit:" & vbCrLf & vbCrLf & "https://www.product-site.example/latestversion", MsgBoxStyle.Exclamation, "Warning")
        End If

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        ' Besides the usual MyPrintErr logging, this handler records the error in the trace in red
        ' whenever tracing is on.
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        End If

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Closing the bar hides it, disables it so it takes no input while hidden, clears
    ''' mblnDisplayNotificationBar, and then redoes the layout.
    ''' </summary>
    Private Sub ucNotificationBar1_NotificationBarClosed() Handles ucNotificationBar1.NotificationBarClosed
        On Error GoTo ErrorHandler

        With ucNotificationBar1
            .Visible = False
            .Enabled = False
        End With
        mblnDisplayNotificationBar = False

        ' The layout routine depends on how far startup has got: the home layout once the final
        ' check timer has ticked, and the project layout once startup is complete. At any other
        ' step only the visibility, enabled state and flag change here.
        Select Case mvenmStartupStep

            Case menmStartupStep.genmFinalCheckTimerTicked
                Call DoResize_Home()

            Case menmStartupStep.genmStartupComplete
                Call DoResize_Project()

        End Select

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

#End Region


#Region " ucProjectBar Events "

    ''' <summary>
    ''' Refresh forces the form to repaint at once, so it is fully drawn before DoCmd_ProjectImport
    ''' runs.
    ''' </summary>
    Private Sub ucProjectBar1_ImportClicked() Handles ucProjectBar1.ImportClicked
        On Error GoTo ErrorHandler

        Me.Refresh()

        Call DoCmd_ProjectImport()

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' MouseLeave also fires when the pointer moves onto a child control of the bar. So the
    ''' pointer's real position is tested, and the bar is animated closed only when the pointer is
    ''' outside it and mblnShowSideBars is False.
    ''' </summary>
    Private Sub ucProjectBar1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucProjectBar1.MouseLeave
        On Error GoTo ErrorHandler

        ' MousePosition is in screen coordinates. PointToClient converts it so it can be compared
        ' with DisplayRectangle, which uses the bar's own coordinates.
        If Not ucProjectBar1.DisplayRectangle.Contains(ucProjectBar1.PointToClient(MousePosition)) Then
            If Not mblnShowSideBars Then Call AnimateProjectBar(False)
        Else

            Exit Sub
        End If


        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Uses the same SetBlackout pattern as the items view handlers but with the third and fourth
    ''' arguments swapped (True, False instead of False, True). Start and stop again differ only in
    ''' the first argument.
    ''' </summary>
    Private Sub ucProjectBar1_StartBlackout() Handles ucProjectBar1.StartBlackout
        On Error GoTo ErrorHandler

        SetBlackout(True, True, True, False)

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub ucProjectBar1_StopBlackOut() Handles ucProjectBar1.StopBlackOut
        On Error GoTo ErrorHandler

        SetBlackout(False, True, True, False)

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' blnProjectChanged is optional and defaults to False, and the value is passed to the items
    ''' view's SwitchView unchanged.
    ''' </summary>
    Private Sub ucProjectBar1_ViewChanged(ByVal venmNewView As FOXEnum.genmViewCenterView, Optional ByVal blnProjectChanged As Boolean = False) Handles ucProjectBar1.ViewChanged
        On Error GoTo ErrorHandler

        Call ucItemsView1.SwitchView(venmNewView, blnProjectChanged)

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

#End Region


#Region " ucRunBar Events "

    ''' <summary>
    ''' Forwards the pause to the hub client together with the session version. When mobjHubClient
    ''' is Nothing, the pause is not forwarded from here.
    ''' </summary>
    Private Sub ucRunBar1_BotPaused() Handles ucRunBar1.BotPaused
        On Error GoTo ErrorHandler

        If Not mobjHubClient Is Nothing Then
            mobjHubClient.AskHubToPauseBot(mobjSession.Version)
        End If

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Resume counterpart of BotPaused, with the same Nothing guard on mobjHubClient.
    ''' </summary>
    Private Sub ucRunBar1_BotResumed() Handles ucRunBar1.BotResumed
        On Error GoTo ErrorHandler

        If Not mobjHubClient Is Nothing Then
            mobjHubClient.AskHubToResumeBot(mobjSession.Version)
        End If

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Showing and hiding the run-settings panel both go through ShowRunSettingsPanel and differ
    ''' only in the Boolean passed.
    ''' </summary>
    Private Sub ucRunBar1_HideRunSettingsPanel() Handles ucRunBar1.HideRunSettingsPanel
        On Error GoTo ErrorHandler

        Call ShowRunSettingsPanel(False)

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Resets the info panel's statistics when the run bar asks for it. Errors here are also traced
    ''' in red when tracing is on.
    ''' </summary>
    Private Sub ucRunBar1_ResetInfoPanelStats() Handles ucRunBar1.ResetInfoPanelStats
        On Error GoTo ErrorHandler

        Call Me.ccInfoPanel1.InitializeStats()

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub ucRunBar1_ShowRunSettingsPanel() Handles ucRunBar1.ShowRunSettingsPanel
        On Error GoTo ErrorHandler

        Call ShowRunSettingsPanel(True)

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Refreshes the run-settings panel after the run bar reports a database change. If the panel
    ''' object already exists it is updated directly. Otherwise ShowRunSettingsPanel(False) is
    ''' called first and the panel is then updated through the field.
    ''' </summary>
    Private Sub ucRunBar1_UpdateRunSettingsPanelAfterDatabaseChange() Handles ucRunBar1.UpdateRunSettingsPanelAfterDatabaseChange
        On Error GoTo ErrorHandler

        If Not Me.mobjRunSettingsPanel Is Nothing Then
            Call mobjRunSettingsPanel.UpdateRunSettingsPanel()
        Else
            ShowRunSettingsPanel(False)
            Me.mobjRunSettingsPanel.UpdateRunSettingsPanel()
        End If

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

#End Region


#Region " ucTaskEditor Events "

    ''' <summary>
    ''' In bot mode the builder bar is not opened and the user sees a warning instead. Otherwise the
    ''' builder bar is animated open.
    ''' </summary>
    Private Sub ucTaskEditor1_MenuButtonClicked() Handles ucTaskEditor1.MenuButtonClicked
        On Error GoTo ErrorHandler


        If mobjSession.BotMode Then
            MsgBox("Botflows can only be created or modified in Foxtrot RPA.", MsgBoxStyle.Exclamation, "Warning")

        Else
            Call AnimateBuilderBar(True)

        End If

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Rebuilds the Edit menu state from the task editor's selection. Edit and Note availability
    ''' come from the action definition of the last index in the list. The deletable flag, the
    ''' Disable, Lock, Breakpoint and Bookmark ticks, and the colour ticks are each true when at
    ''' least one selected action has them. For example, selecting a disabled MildRed action
    ''' together with an enabled LightBlue one ticks Disable and palette entries 0 and 22.
    ''' </summary>
    Private Sub ucTaskEditor1_SelectionChanged() Handles ucTaskEditor1.SelectionChanged

        Dim blnHasDisabled As Boolean = False
        Dim blnHasLocked As Boolean = False
        Dim blnHasBreakpoint As Boolean = False
        Dim blnHasBookmarked As Boolean = False


        'COLORS:
        Dim blnHasColorMildRed As Boolean = False
        Dim blnHasColorMildOrange As Boolean = False
        Dim blnHasColorMildYellow As Boolean = False
        Dim blnHasColorMildLime As Boolean = False
        Dim blnHasColorMildGreen As Boolean = False
        Dim blnHasColorMildTurquoise As Boolean = False
        Dim blnHasColorMildCyan As Boolean = False
        Dim blnHasColorMildBlue As Boolean = False
        Dim blnHasColorMildPurple As Boolean = False
        Dim blnHasColorMildHotPink As Boolean = False
        Dim blnHasColorMildBrown As Boolean = False
        Dim blnHasColorMildPeach As Boolean = False
        Dim blnHasColorMildTan As Boolean = False
        Dim blnHasColorMildDarkBlue As Boolean = False
        Dim blnHasColorMildGray As Boolean = False
        Dim blnHasColorLightRed As Boolean = False
        Dim blnHasColorLightOrange As Boolean = False
        Dim blnHasColorLightYellow As Boolean = False
        Dim blnHasColorLightLime As Boolean = False
        Dim blnHasColorLightGreen As Boolean = False
        Dim blnHasColorLightTurquoise As Boolean = False
        Dim blnHasColorLightCyan As Boolean = False
        Dim blnHasColorLightBlue As Boolean = False
        Dim blnHasColorLightPurple As Boolean = False
        Dim blnHasColorLightHotPink As Boolean = False
        Dim blnHasColorLightBrown As Boolean = False
        Dim blnHasColorLightPeach As Boolean = False

        ' The Edit and Note flags start True but are overwritten from the action definition below.
        ' The deletable flag starts False, and only the loop can turn it on.
        Dim blnHasEditableItems As Boolean = True
        Dim blnHasEditableNoteIcon As Boolean = True
        Dim blnHasDeletableItems As Boolean = False

        On Error GoTo ErrorHandler

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        ' SelectedActionsList holds action indices within the current task; each one is resolved
        ' through CurrentTask.Action.
        Dim lstSelectedItems As List(Of Integer) = ucTaskEditor1.SelectedActionsList

        ' Only the last index in the list decides whether Edit and Note are enabled; the other
        ' selected actions do not affect those two items.
        Dim objAction As CAction = Me.mobjSession.Project.CurrentTask.Action(lstSelectedItems(lstSelectedItems.Count - 1))

        With mobjSession.ActionDefs.GetActionDefFromActionType(objAction.ActionType)
            blnHasEditableItems = .Editable
            blnHasEditableNoteIcon = .EditableNote
        End With

        'Make the Action Read-Only if it is retired:
        If Me.mobjSession.Project.IsActionRetired(objAction.ActionType) Then
            blnHasEditableItems = False
        End If

        objAction = Nothing

        Dim i As Integer
        Dim objCurrentAction As CAction

        ' The loop only ever sets flags to True, so after it each flag means "some selected action
        ' has this".
        For i = 0 To lstSelectedItems.Count - 1

            ' The deletability test just below uses AndAlso, so action definitions stop being
            ' looked up once one deletable action has been found.
            objCurrentAction = Me.mobjSession.Project.CurrentTask.Action(lstSelectedItems(i))

            'Determine if it's deletable:
            If Not blnHasDeletableItems AndAlso (mobjSession.ActionDefs.GetActionDefFromActionType(objCurrentAction.ActionType).Deletable) Then
                blnHasDeletableItems = True
            End If

            If objCurrentAction.Disabled Then blnHasDisabled = True
            If objCurrentAction.Locked Then blnHasLocked = True
            If objCurrentAction.Breakpoint Then blnHasBreakpoint = True
            If objCurrentAction.Bookmarked Then blnHasBookmarked = True

            ' Each colour sets only its own flag, so a mixed selection can tick several palette
            ' entries at once.
            Select Case objCurrentAction.Color
                Case genmActionColors.genmColorMildRed
                    blnHasColorMildRed = True
                Case genmActionColors.genmColorMildOrange
                    blnHasColorMildOrange = True
                Case genmActionColors.genmColorMildYellow
                    blnHasColorMildYellow = True
                Case genmActionColors.genmColorMildLime
                    blnHasColorMildLime = True
                Case genmActionColors.genmColorMildGreen
                    blnHasColorMildGreen = True
                Case genmActionColors.genmColorMildTurquoise
                    blnHasColorMildTurquoise = True
                Case genmActionColors.genmColorMildCyan
                    blnHasColorMildCyan = True
                Case genmActionColors.genmColorMildBlue
                    blnHasColorMildBlue = True
                Case genmActionColors.genmColorMildPurple
                    blnHasColorMildPurple = True
                Case genmActionColors.genmColorMildHotPink
                    blnHasColorMildHotPink = True
                Case genmActionColors.genmColorMildBrown
                    blnHasColorMildBrown = True
                Case genmActionColors.genmColorMildPeach
                    blnHasColorMildPeach = True
                Case genmActionColors.genmColorMildTan
                    blnHasColorMildTan = True
                Case genmActionColors.genmColorMildDarkBlue
                    blnHasColorMildDarkBlue = True
                Case genmActionColors.genmColorMildGray
                    blnHasColorMildGray = True
                Case genmActionColors.genmColorLightRed
                    blnHasColorLightRed = True
                Case genmActionColors.genmColorLightOrange
                    blnHasColorLightOrange = True
                Case genmActionColors.genmColorLightYellow
                    blnHasColorLightYellow = True
                Case genmActionColors.genmColorLightLime
                    blnHasColorLightLime = True
                Case genmActionColors.genmColorLightGreen
                    blnHasColorLightGreen = True
                Case genmActionColors.genmColorLightTurquoise
                    blnHasColorLightTurquoise = True
                Case genmActionColors.genmColorLightCyan
                    blnHasColorLightCyan = True
                Case genmActionColors.genmColorLightBlue
                    blnHasColorLightBlue = True
                Case genmActionColors.genmColorLightPurple
                    blnHasColorLightPurple = True
                Case genmActionColors.genmColorLightHotPink
                    blnHasColorLightHotPink = True
                Case genmActionColors.genmColorLightBrown
                    blnHasColorLightBrown = True
                Case genmActionColors.genmColorLightPeach
                    blnHasColorLightPeach = True
                ' genmColorNone has no body, so uncoloured actions tick no palette entry, and
                ' neither does any colour value not listed here.
                Case genmActionColors.genmColorNone

            End Select

            objCurrentAction = Nothing
        Next i

        lstSelectedItems = Nothing

        Dim cdpMenu As CToolbarMenu


        ' This Edit menu is the same one the task editor opens as its context menu, so the state
        ' set here is what the user sees there.
        cdpMenu = tbrMain.Item(mstrMENUKEY_EDIT).Menu

        ' While mblnBotMode is True, none of the checked or enabled states in this block are
        ' touched; only the Go Here item after the block is still updated.
        If mblnBotMode = False Then
            cdpMenu.Item(mstrMENUKEY_EDIT_DISABLE).Checked = blnHasDisabled

            ' Lock, Breakpoint, Bookmark and Color are each tested for Nothing before use.
            ' Disable, Delete, Cut, Copy, Edit and Note are used without that test.
            If cdpMenu.Item(mstrMENUKEY_EDIT_LOCK) IsNot Nothing Then
                cdpMenu.Item(mstrMENUKEY_EDIT_LOCK).Checked = blnHasLocked
                cdpMenu.Item(mstrMENUKEY_EDIT_LOCK).Enabled = blnHasDeletableItems
            End If

            If cdpMenu.Item(mstrMENUKEY_EDIT_BREAKPOINT) IsNot Nothing Then
                cdpMenu.Item(mstrMENUKEY_EDIT_BREAKPOINT).Checked = blnHasBreakpoint
            End If

            If cdpMenu.Item(mstrMENUKEY_EDIT_BOOKMARK) IsNot Nothing Then
                cdpMenu.Item(mstrMENUKEY_EDIT_BOOKMARK).Checked = blnHasBookmarked
            End If

            ' Delete, Cut, Copy, Disable and Lock are all enabled by the same flag. A selection in
            ' which no action definition is deletable greys out all five together.
            cdpMenu.Item(mstrMENUKEY_EDIT_DELETE).Enabled = blnHasDeletableItems
            cdpMenu.Item(mstrMENUKEY_EDIT_CUT).Enabled = blnHasDeletableItems
            cdpMenu.Item(mstrMENUKEY_EDIT_COPY).Enabled = blnHasDeletableItems
            cdpMenu.Item(mstrMENUKEY_EDIT_DISABLE).Enabled = blnHasDeletableItems
            cdpMenu.Item(mstrMENUKEY_EDIT_EDIT).Enabled = blnHasEditableItems
            cdpMenu.Item(mstrMENUKEY_EDIT_NOTE).Enabled = blnHasEditableNoteIcon

            If cdpMenu.Item(mstrMENUKEY_EDIT_COLOR) IsNot Nothing Then
                ' CheckedList indices follow the order of the colour flags declared above: 0 to 14
                ' for the mild colours and 15 to 26 for the light ones.
                With cdpMenu.Item(mstrMENUKEY_EDIT_COLOR).Menu.Item(mstrMENUKEY_EDIT_COLOR_PALETTE)
                    .CheckedList(0) = blnHasColorMildRed
                    .CheckedList(1) = blnHasColorMildOrange
                    .CheckedList(2) = blnHasColorMildYellow
                    .CheckedList(3) = blnHasColorMildLime
                    .CheckedList(4) = blnHasColorMildGreen
                    .CheckedList(5) = blnHasColorMildTurquoise
                    .CheckedList(6) = blnHasColorMildCyan
                    .CheckedList(7) = blnHasColorMildBlue
                    .CheckedList(8) = blnHasColorMildPurple
                    .CheckedList(9) = blnHasColorMildHotPink
                    .CheckedList(10) = blnHasColorMildBrown
                    .CheckedList(11) = blnHasColorMildPeach
                    .CheckedList(12) = blnHasColorMildTan
                    .CheckedList(13) = blnHasColorMildDarkBlue
                    .CheckedList(14) = blnHasColorMildGray
                    .CheckedList(15) = blnHasColorLightRed
                    .CheckedList(16) = blnHasColorLightOrange
                    .CheckedList(17) = blnHasColorLightYellow
                    .CheckedList(18) = blnHasColorLightLime
                    .CheckedList(19) = blnHasColorLightGreen
                    .CheckedList(20) = blnHasColorLightTurquoise
                    .CheckedList(21) = blnHasColorLightCyan
                    .CheckedList(22) = blnHasColorLightBlue
                    .CheckedList(23) = blnHasColorLightPurple
                    .CheckedList(24) = blnHasColorLightHotPink
                    .CheckedList(25) = blnHasColorLightBrown
                    .CheckedList(26) = blnHasColorLightPeach
                End With
            End If
        End If

        ' Go Here is disabled whenever the current task is a function, whatever the selection or
        ' bot mode.
        If mobjSession.Project.CurrentTask.TaskType = FOXEnum.genmTaskType.genmTaskTypeFunction Then
            cdpMenu.Item(mstrMENUKEY_EDIT_GOHERE).Enabled = False
        Else
            cdpMenu.Item(mstrMENUKEY_EDIT_GOHERE).Enabled = True
        End If

        cdpMenu = Nothing

        Exit Sub
' The error locals are declared in the body of this method, so the handler only assigns them
' before logging.
ErrorHandler:
        lngErrNum = Err.Number
        strErrDesc = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the Edit menu as the task editor's context menu. Before that it records in
    ''' mblnTaskEditorHasFocus whether the editor had focus.
    ''' </summary>
    Private Sub ucTaskEditor1_ShowContextMenu(ByVal pntMouseLoc As System.Drawing.Point) Handles ucTaskEditor1.ShowContextMenu
        On Error GoTo ErrorHandler

        mblnTaskEditorHasFocus = ucTaskEditor1.HasFocus

        'Take note of their current selection FIRST because Windows automatically "loses" the selection
        'if you store it after-the-fact (like in byMenuPointing, etc):
        Call AdjustEditMenu()

        ' The event gives the point in the editor's client coordinates, and PointToScreen converts
        ' it before the menu is shown.
        tbrMain.ShowContextMenu(mstrMENUKEY_EDIT, ucTaskEditor1.PointToScreen(pntMouseLoc))

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Hands the search text typed in the task editor to the builder bar, which performs the action
    ''' search.
    ''' </summary>
    Private Sub ucTaskEditor1_StartActionSearch(ByVal strSearchValue As String) Handles ucTaskEditor1.StartActionSearch
        On Error GoTo ErrorHandler

        Call ucBuilderBar1.StartSearching(strSearchValue)

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

#End Region


#Region " ucUnpublishedBar1 Events "

    ''' <summary>
    ''' The publish link goes through Handle_PublishValueChanged with the fixed arguments True,
    ''' False, True.
    ''' </summary>
    Private Sub UcUnpublishedBar1_ClickedPublishLink() Handles UcUnpublishedBar1.ClickedPublishLink
        On Error GoTo ErrorHandler

        Handle_PublishValueChanged(True, False, True)

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

#End Region


#Region " mobjAccountPanel "

    ''' <summary>
    ''' Each account-panel command handler hides the panel before running its command, so the panel
    ''' is gone before the next form or sign-out flow starts.
    ''' </summary>
    Private Sub mobjAccountPanel_ChangePassword() Handles mobjAccountPanel.ChangePassword
        On Error GoTo ErrorHandler

        HideAccountPanel()

        Call DoCmd_ChangePassword()

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Unlike the command handlers, a change of experience level is applied without hiding the
    ''' account panel.
    ''' </summary>
    Private Sub mobjAccountPanel_ExperienceLevelChanged(ByVal venmNewExperienceLevel As FOXEnum.genmExperienceLevel) Handles mobjAccountPanel.ExperienceLevelChanged
        On Error GoTo ErrorHandler

        Call ApplyExperienceLevel(venmNewExperienceLevel)

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Losing focus hides the account panel, with two exceptions: focus has moved into one of its
    ''' three flyout panels, or the mouse pointer is still over the account panel. In the second
    ''' case focus is handed back to the panel.
    ''' </summary>
    Private Sub mobjAccountPanel_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mobjAccountPanel.LostFocus
        On Error GoTo ErrorHandler

        ' ContainsFocus is True when the flyout or any of its children has focus, so working
        ' inside a flyout does not close the account panel.
        If Not mobjLanguagePanel Is Nothing AndAlso mobjLanguagePanel.ContainsFocus Then
            Exit Sub
        End If

        If Not mobjExperienceLevelPanel Is Nothing AndAlso mobjExperienceLevelPanel.ContainsFocus Then
            Exit Sub
        End If

        If Not mobjThemePanel Is Nothing AndAlso mobjThemePanel.ContainsFocus Then
            Exit Sub
        End If

        ' Cursor.Position is in screen coordinates and is converted to the panel's client
        ' coordinates before the ClientRectangle test.
        Dim pntCurMousePos As Point = Cursor.Position
        pntCurMousePos = mobjAccountPanel.PointToClient(pntCurMousePos)

        ' When the pointer is still over the panel, taking focus back keeps it open, and LostFocus
        ' runs again the next time focus leaves.
        If mobjAccountPanel.ClientRectangle.Contains(pntCurMousePos) Then
            mobjAccountPanel.Focus()
        Else
            Call HideAccountPanel()
        End If

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Hovering a menu entry first hides all three flyouts and then shows the one for the hovered
    ''' type, so at most one flyout is open. Any other menu type leaves all three closed.
    ''' </summary>
    Private Sub mobjAccountPanel_MenuHovered(ByVal venmMenuType As FOXEnum.genmAccountPanelMenuType) Handles mobjAccountPanel.MenuHovered
        On Error GoTo ErrorHandler

        HideExperienceLevelPanel()
        HideLanguagePanel()
        HideThemePanel()

        Select Case venmMenuType
            Case genmAccountPanelMenuType.genmAccountPanelMenuTypeExperienceLevel
                Call ShowExperienceLevelPanel()

            Case genmAccountPanelMenuType.genmAccountPanelMenuTypeLanguage
                Call ShowLanguagePanel()

            Case genmAccountPanelMenuType.genmAccountPanelMenuTypeTheme
                Call ShowThemePanel()
        End Select

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub mobjAccountPanel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mobjAccountPanel.MouseLeave
        On Error GoTo ErrorHandler

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Follows the same hide-then-run order as the other commands, with errors also traced in red
    ''' when tracing is on.
    ''' </summary>
    Private Sub mobjAccountPanel_RequestEditPhotoEvent() Handles mobjAccountPanel.RequestEditPhotoEvent
        On Error GoTo ErrorHandler

        HideAccountPanel()
        Call DoCmd_ShowPhotoEditorForm()

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub mobjAccountPanel_ShowMyWebsitesForm() Handles mobjAccountPanel.ShowMyWebsitesForm
        On Error GoTo ErrorHandler

        HideAccountPanel()
        Call DoCmd_ShowMyWebsitesForm()

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub mobjAccountPanel_ShowPreferencesForm() Handles mobjAccountPanel.ShowPreferencesForm
        On Error GoTo ErrorHandler

        HideAccountPanel()
        Call DoCmd_ShowPreferencesForm()

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Sign-out hides the panel first, so DoCmd_LogOut starts with the account panel already
    ''' closed.
    ''' </summary>
    Private Sub mobjAccountPanel_SignOutClicked() Handles mobjAccountPanel.SignOutClicked
        On Error GoTo ErrorHandler

        HideAccountPanel()
        Call DoCmd_LogOut()

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

    ''' <summary>
    ''' Switching user follows the same order: the panel is hidden before DoCmd_SwitchUser runs.
    ''' </summary>
    Private Sub mobjAccountPanel_SwitchUserClicked() Handles mobjAccountPanel.SwitchUserClicked
        On Error GoTo ErrorHandler

        HideAccountPanel()
        Call DoCmd_SwitchUser()

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed, -1)
        End If
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        Resume Next
    End Sub

#End Region


End Class
