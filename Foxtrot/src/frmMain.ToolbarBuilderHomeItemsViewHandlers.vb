' Routes events from the main toolbar, the search toolbar, the builder bar, the home screen and
' the items view into form-level state and commands. Search handlers record the search text, the
' item scope, whether the criteria changed and the last direction, so that the Find buttons and
' the Enter key can call DoCmd_Search without arguments. Items-view handlers show, hide, check or
' enable popup menu items on tbrMain, keyed by module constants, and open the popup that matches
' the current view. Each handler uses the same error pattern: on a fault it logs through modDiag,
' and to the trace when tracing is on, then resumes at the next statement instead of aborting.
Option Explicit On
Option Strict On

Imports FOXControls.UI
Imports FOXDiag
Imports FOXEnum
Imports FOXCommonControls
Imports FOXSession.Log
Imports FOXSession.Developer
Imports FOXCore.ApplicationHelper
Imports FOXTechRPA.DialogBox
Imports FOXTechRPA.Visual.Builderbar
Imports FOXTechRPA.Visual.Views
Imports System.Windows.Forms

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Window Messages Region"

#Region "   Toolbar Events"

    ''' <summary>
    ''' Each side panel that currently exists is shown again when the main toolbar moves, so its
    ''' layout is redone against the new toolbar position; panels that were never created stay
    ''' Nothing and are skipped.
    ''' </summary>
    Private Sub tbrMain_Move(ByVal sender As Object, ByVal e As EventArgs) Handles tbrMain.Move
        On Error GoTo ErrHandler
        If Not mobjAccountPanel Is Nothing Then ShowAccountPanel()
        If Not mobjLanguagePanel Is Nothing Then ShowLanguagePanel()
        If Not mobjExperienceLevelPanel Is Nothing Then ShowExperienceLevelPanel()
        If Not mobjThemePanel Is Nothing Then ShowThemePanel()

        ' Switching to Resume Next before leaving stops anything after this point from jumping
        ' back into the handler.
        On Error Resume Next
        Exit Sub

ErrHandler:
        ' Number and description are copied first because the trace call below could reset the Err
        ' object before MyPrintErr reads it.
        Dim intErrNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
            End If
        End If
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
        ' Resume Next continues at the statement after the failing one, so if one panel fails to
        ' show, the remaining panels are still processed.
        Resume Next
    End Sub

#End Region

#Region "Search Toolbar Events"

    Private Sub tbrSearch_ComboBeforeExpand(ByRef objSender As Object) Handles tbrSearch.ComboBeforeExpand
        On Error GoTo ErrHandler

        ' The dropdown is rebuilt every time just before it opens, so its entries reflect the
        ' state at that moment rather than the state when the toolbar was built.
        PopulateSearchDropdown()

        On Error Resume Next
        Exit Sub

ErrHandler:
        Dim intErrNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
        Resume Next

    End Sub

    Private Sub tbrSearch_ComboSelectionChanged(ByRef objSender As Object) Handles tbrSearch.ComboSelectChanged
        On Error GoTo ErrHandler

        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod())
            End If
        End If

        ' Any change of scope marks the search as new, so the next Find does not carry on from the
        ' previous search's position.
        mblnNewSearch = True

        ' The selected item's tag must hold a genmItemsToSearch value; if the cast fails, the
        ' handler logs the error and the previous scope is kept.
        mvenmItemsToSearch = CType(CType(objSender, FOXCommonControls.ccCombo).SelectedItemTag, genmItemsToSearch)

        On Error Resume Next
        If mobjDiag Is Nothing Then Exit Sub
        If mobjDiag.IsTraceOn Then
            mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod())
        End If
        Exit Sub

ErrHandler:
        Dim intErrNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
            End If
        End If
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
        Resume Next

    End Sub

    Private Sub tbrSearch_ItemClicked(ByVal venmItemType As FOXCommonControls.ccToolbar.genmToolbarItemType, ByVal strKey As String, ByVal rectItemLoc As System.Drawing.Rectangle) Handles tbrSearch.ItemClicked
        On Error GoTo ErrHandler
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod())
            End If
        End If

        ' Keys not listed here, including any new toolbar button, are ignored without error.
        Select Case strKey
            Case "FINDNEXT"
                ' The direction is remembered so that pressing Enter in the search box repeats it;
                ' for example, after FINDPREVIOUS, Enter searches backwards.
                mblnSearchForward = True
                DoCmd_Search(genmSearchOptions.Forward)

            Case "FINDPREVIOUS"
                mblnSearchForward = False
                DoCmd_Search(genmSearchOptions.Backwards)

            Case "FINDALL"
                ' Find All leaves mblnSearchForward unchanged, so Enter keeps the direction of the
                ' last Next or Previous.
                DoCmd_Search(genmSearchOptions.All)

            Case "CLOSE"
                DoCmd_ToggleSearchToolbar()

        End Select

        On Error Resume Next
        If mobjDiag Is Nothing Then Exit Sub
        If mobjDiag.IsTraceOn Then
            mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod())
        End If
        Exit Sub

ErrHandler:
        Dim intErrNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
            End If
        End If
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub tbrSearch_TextboxKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tbrSearch.TextboxKeyDown
        On Error GoTo ErrHandler

        ' Only a plain Enter matches, because KeyData includes modifiers; Shift+Enter or
        ' Ctrl+Enter gives a different value and falls through.
        If e.KeyData = Keys.Enter Then

            If mblnSearchForward Then
                DoCmd_Search(genmSearchOptions.Forward)
            Else
                DoCmd_Search(genmSearchOptions.Backwards)
            End If

            ' Suppressing the key press keeps the Enter from reaching the textbox, so it is not
            ' handled as typed input after the search has run.
            e.SuppressKeyPress = True

        End If

        On Error Resume Next
        Exit Sub

ErrHandler:
        Dim intErrNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub tbrSearch_TextBoxTextChanged(ByRef objSender As Object, ByVal e As EventArgs) Handles tbrSearch.TextBoxTextChanged
        On Error GoTo ErrHandler
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod())
            End If
        End If

        ' Editing the text marks the search as new, in the same way as changing the scope in the
        ' combo.
        mblnNewSearch = True

        ' The sender is cast to ucTextbox to read the text; the stored string is what DoCmd_Search
        ' later uses.
        mstrStringToSearch = CType(objSender, FOXCommonControls.ucTextbox).Text


        On Error Resume Next
        If mobjDiag Is Nothing Then Exit Sub
        If mobjDiag.IsTraceOn Then
            mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod())
        End If
        Exit Sub

ErrHandler:
        Dim intErrNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
            End If
        End If
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
        Resume Next

    End Sub

#End Region

#Region "   Builderbar Events"

    Private Sub ucBuilderBar1_DiagOn() Handles ucBuilderBar1.DiagOn

        On Error GoTo ErrHandler

        ' This acts as a toggle: Hidden or Minimized becomes Shown, while Shown and any other mode
        ' become Hidden.
        Select Case mobjDiag.DiagToolsMode
            Case genmDiagToolsMode.Hidden, genmDiagToolsMode.Minimized
                ShowDiagTools(genmDiagToolsMode.Shown)
            Case genmDiagToolsMode.Shown
                ShowDiagTools(genmDiagToolsMode.Hidden)
            Case Else
                ShowDiagTools(genmDiagToolsMode.Hidden)
        End Select

        On Error Resume Next
        Exit Sub

ErrHandler:
        Dim intErrNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
            End If
        End If
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
        Resume Next

    End Sub

    Private Sub ucBuilderBar1_FTError(ByVal strMsg As String, ByRef strMsgTitle As String, ByVal intErrNum As Integer) Handles ucBuilderBar1.FTError
        On Error GoTo ErrHandler

        ' Builder-bar errors go to the session's error reporting with flags fixed at 0, whereas
        ' the items-view handler below forwards the flags it receives.
        mobjSession.SessionError(strMsg, strMsgTitle, intErrNum, 0)

        On Error Resume Next
        Exit Sub

ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
            End If
        End If
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub ucBuilderBar1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucBuilderBar1.MouseLeave
        On Error GoTo ErrHandler
        ' MouseLeave is also raised when the pointer moves onto a child control, so the cursor is
        ' converted to client coordinates and tested against the display rectangle; the bar
        ' collapses only when the pointer is really outside it.
        If (CType(ucBuilderBar1, ScrollableControl).DisplayRectangle.Contains(CType(ucBuilderBar1, Control).PointToClient(Control.MousePosition))) Then
            'Mouse is still in builder bar-ignore
            Exit Sub
        ElseIf Not mblnShowSideBars Then
            ' The bar is animated closed only when side bars are not pinned open; with
            ' mblnShowSideBars set it stays expanded.
            AnimateBuilderBar(False)
        End If

        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next

    End Sub

    Private Sub ucBuilderBar1_RecorderStopped() Handles ucBuilderBar1.RecorderStopped
        On Error GoTo ErrHandler
        ' Once recording stops, the form is repainted and takes focus back from whatever the
        ' recorder was interacting with.
        Me.Refresh()
        Me.Focus()

        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub ucBuilderBar1_StartBlackout() Handles ucBuilderBar1.StartBlackout
        On Error GoTo ErrHandler
        ' Start and stop blackout differ only in the first argument; the other three flags stay
        ' the same in both calls.
        SetBlackout(True, False, True, True)

        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub ucBuilderBar1_StopBlackOut() Handles ucBuilderBar1.StopBlackOut
        On Error GoTo ErrHandler
        SetBlackout(False, False, True, True)

        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next

    End Sub

#End Region

#Region "   Home Screen Events"

    Private Sub ucHomeScreen1_HelpButtonClicked() Handles ucHomeScreen1.HelpButtonClicked
        On Error GoTo ErrHandler
        ' The help topic is given as a relative page path inside the session's help content.
        mobjSession.ShowHelp("Environment/Home_Screen.htm")

        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub ucHomeScreen1_NewProjectButtonClicked() Handles ucHomeScreen1.NewProjectButtonClicked
        On Error GoTo ErrHandler
        ' All creation logic sits in DoCmd_NewProject; the home screen only raises the request.
        DoCmd_NewProject()

        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
            End If
        End If
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub ucHomeScreen1_OpenProject(strFullPath As String, blnOpenAsCopy As Boolean) Handles ucHomeScreen1.OpenProject
        On Error GoTo ErrHandler
        ' Both the path and the open-as-copy choice come from the home screen's recent-item
        ' selection and are passed through unchanged.
        DoCmd_OpenProject(strFullPath, blnOpenAsCopy)
        On Error Resume Next
        Exit Sub

ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
            End If
        End If
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub ucHomeScreen1_OpenProjectButtonClicked() Handles ucHomeScreen1.OpenProjectButtonClicked
        On Error GoTo ErrHandler
        ' Unlike the OpenProject event, no path is supplied and the project is never opened as a
        ' copy.
        DoCmd_OpenProject("", False)

        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
            End If
        End If
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub ucHomeScreen1_ShowRecentItemMenu(pntLoc As System.Drawing.Point) Handles ucHomeScreen1.ShowRecentItemMenu
        ' Declared before On Error so the variable is ready even when the handler's Resume Next
        ' skips the branch that sets it.
        Dim blnEnabled As Boolean = False
        On Error GoTo ErrHandler

        ' With an empty recent list no menu is shown at all, so a right-click on the list does
        ' nothing.
        If mobjSession.CurrentUser.FTOPrefs.FTO_RecentDocs.Count <= 0 Then 'There are no items in the recent item list
        Else
            ' Open-as-copy is disabled when the selected recent item is an Fsp file and enabled
            ' for any other item.
            If ucHomeScreen1.IsFspFileSelected() Then
                blnEnabled = False
            Else
                blnEnabled = True
            End If

            ' If the menu item lookup returns Nothing, setting Enabled raises; the handler logs it
            ' and resumes, so the context menu is still shown.
            Dim objMenuItem As CToolbarMenuItem = tbrMain.MenuItem(mstrMENUKEY_POPUP_RECENTITEM_OPENASCOPY)
            objMenuItem.Enabled = blnEnabled
            objMenuItem = Nothing
            ' The home screen supplies a point in its own client coordinates, so PointToScreen
            ' converts it before the popup is placed.
            tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_RECENTITEM, ucHomeScreen1.PointToScreen(pntLoc))
        End If

        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next


    End Sub

    Private Sub ucHomeScreen1_ShowRecentListMenu(pntLoc As System.Drawing.Point) Handles ucHomeScreen1.ShowRecentListMenu
        Dim blnEnabled As Boolean = False
        On Error GoTo ErrHandler

        ' Clear List and Remove Missing share one flag, so both are enabled only when at least one
        ' recent document exists; for example, a count of 0 greys out both, but the menu still
        ' opens.
        If mobjSession.CurrentUser.FTOPrefs.FTO_RecentDocs.Count <= 0 Then 'There are no items in the recent item list
            blnEnabled = False
        Else
            blnEnabled = True
        End If

        Dim objMenuItem As CToolbarMenuItem = tbrMain.MenuItem(mstrMENUKEY_POPUP_RECENTLIST_CLEARLIST)
        objMenuItem.Enabled = blnEnabled
        objMenuItem = Nothing

        objMenuItem = tbrMain.MenuItem(mstrMENUKEY_POPUP_RECENTLIST_REMOVEMISSING)
        objMenuItem.Enabled = blnEnabled
        objMenuItem = Nothing

        ' Unlike the recent-item menu, this popup is shown even when the list is empty, just with
        ' its actions disabled.
        tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_RECENTLIST, ucHomeScreen1.PointToScreen(pntLoc))

        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next

    End Sub

#End Region

#Region "   ucItemsView Events"

    Private Sub ucItemsView1_ApplyCredentialSelectionToContextMenus(objCredential As FOXCore.CCredential) Handles ucItemsView1.ApplyCredentialSelectionToContextMenus
        On Error GoTo ErrHandler

        With tbrMain
            ' In bot mode the credential menu items are left exactly as they were, because no
            ' context menus are shown in that mode.
            If mblnBotMode = False Then

                If objCredential IsNot Nothing Then
                    ' Lock and Unlock mirror each other: an unlocked credential shows and enables
                    ' Lock and hides Unlock, and a locked one does the reverse, so exactly one of
                    ' the two appears.
                    Dim blnUnlocked As Boolean = objCredential.Unlocked
                    Dim objMenuItem As CToolbarMenuItem = .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_LOCK)
                    objMenuItem.Enabled = blnUnlocked
                    objMenuItem.Visible = blnUnlocked
                    objMenuItem = Nothing

                    objMenuItem = .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_UNLOCK)
                    objMenuItem.Enabled = Not blnUnlocked
                    objMenuItem.Visible = Not blnUnlocked
                    objMenuItem = Nothing

                    ' The lock divider is shown whenever a credential is selected, because one of
                    ' Lock or Unlock will always be visible beside it.
                    objMenuItem = .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_LOCKDIV)
                    objMenuItem.Enabled = True
                    objMenuItem.Visible = True
                    objMenuItem = Nothing

                    ' Delete and Edit only have Enabled changed here; their visibility is
                    ' controlled elsewhere.
                    objMenuItem = .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_DELETE)
                    objMenuItem.Enabled = True
                    objMenuItem = Nothing

                    objMenuItem = .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_EDIT)
                    objMenuItem.Enabled = True
                    objMenuItem = Nothing
                Else
                    ' With no credential selected, Lock, Unlock and the divider are hidden and
                    ' disabled, while Delete and Edit are only disabled.
                    Dim objMenuItem As CToolbarMenuItem = .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_LOCK)
                    objMenuItem.Enabled = False
                    objMenuItem.Visible = False
                    objMenuItem = Nothing

                    objMenuItem = .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_UNLOCK)
                    objMenuItem.Enabled = False
                    objMenuItem.Visible = False
                    objMenuItem = Nothing

                    objMenuItem = .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_LOCKDIV)
                    objMenuItem.Enabled = False
                    objMenuItem.Visible = False
                    objMenuItem = Nothing

                    objMenuItem = .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_DELETE)
                    objMenuItem.Enabled = False
                    objMenuItem = Nothing

                    objMenuItem = .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_EDIT)
                    objMenuItem.Enabled = False
                    objMenuItem = Nothing
                End If
            End If
        End With


        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub ucItemsView1_ApplyTaskSelectionToContextMenus(blnAddEnabled As Boolean, blnEditEnabled As Boolean, blnDeleteEnabled As Boolean, blnDuplicateEnabled As Boolean, blnStartHereEnabled As Boolean, blnRunOnErrorVisible As Boolean, blnRunOnErrorEnabled As Boolean, blnDontRunOnErrorVisible As Boolean, blnDontRunOnErrorEnabled As Boolean, blnRunBeforeVisible As Boolean, blnRunBeforeEnabled As Boolean, blnDontRunBeforeVisible As Boolean, blnDontRunBeforeEnabled As Boolean, blnRunAfterVisible As Boolean, blnRunAfterEnabled As Boolean, blnDontRunAfterVisible As Boolean, blnDontRunAfterEnabled As Boolean) Handles ucItemsView1.ApplyTaskSelectionToContextMenus
        On Error GoTo ErrHandler

        With tbrMain
            ' The items view works out every flag itself; this handler only copies them onto the
            ' task popup items, and it changes nothing in bot mode.
            If mblnBotMode = False Then
                Dim objMenuItem As CToolbarMenuItem = .MenuItem(mstrMENUKEY_POPUP_TASKS_ADD)
                objMenuItem.Enabled = blnAddEnabled
                objMenuItem = Nothing

                objMenuItem = .MenuItem(mstrMENUKEY_POPUP_TASKS_EDIT)
                objMenuItem.Enabled = blnEditEnabled
                objMenuItem = Nothing

                objMenuItem = .MenuItem(mstrMENUKEY_POPUP_TASKS_DELETE)
                objMenuItem.Enabled = blnDeleteEnabled
                objMenuItem = Nothing

                objMenuItem = .MenuItem(mstrMENUKEY_POPUP_TASKS_DUPLICATE)
                objMenuItem.Enabled = blnDuplicateEnabled
                objMenuItem = Nothing

                objMenuItem = .MenuItem(mstrMENUKEY_POPUP_TASKS_STARTHERE)
                objMenuItem.Enabled = blnStartHereEnabled
                objMenuItem = Nothing

                ' Run Before and Run After are first enabled only if already visible; the
                ' unconditional assignments further down then set both their visibility and
                ' enabled state, so the later block decides the final state.
                objMenuItem = .MenuItem(mstrMENUKEY_POPUP_TASKS_RUNBEFORE)
                If objMenuItem.Visible = True Then
                    objMenuItem.Enabled = blnRunBeforeEnabled
                End If
                objMenuItem = Nothing

                objMenuItem = .MenuItem(mstrMENUKEY_POPUP_TASKS_RUNAFTER)
                If objMenuItem.Visible = True Then
                    objMenuItem.Enabled = blnRunAfterEnabled
                End If
                objMenuItem = Nothing

                objMenuItem = .MenuItem(mstrMENUKEY_POPUP_TASKS_RUNONERROR)
                ' The license edition can turn off the run-on-error item completely; when the
                ' feature's permission is Disabled, the item is hidden and disabled whatever flags
                ' the items view sent.
                If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.feature_FOX_RUN_ON_ERR_FAILED_CTX_VISIBILITY).Value, genmFeaturePermissionType2) = genmFeaturePermissionType2.Disabled Then
                    objMenuItem.Enabled = False
                    objMenuItem.Visible = False
                Else
                    objMenuItem.Enabled = blnRunOnErrorEnabled
                    objMenuItem.Visible = blnRunOnErrorVisible
                End If
                objMenuItem = Nothing

                ' Don't Run On Error is not gated by the license feature and always follows the
                ' flags passed in.
                objMenuItem = .MenuItem(mstrMENUKEY_POPUP_TASKS_DONTRUNONERROR)
                objMenuItem.Visible = blnDontRunOnErrorVisible
                objMenuItem.Enabled = blnDontRunOnErrorEnabled
                objMenuItem = Nothing

                objMenuItem = .MenuItem(mstrMENUKEY_POPUP_TASKS_RUNBEFORE)
                objMenuItem.Visible = blnRunBeforeVisible
                objMenuItem.Enabled = blnRunBeforeEnabled
                objMenuItem = Nothing

                objMenuItem = .MenuItem(mstrMENUKEY_POPUP_TASKS_DONTRUNBEFORE)
                objMenuItem.Visible = blnDontRunBeforeVisible
                objMenuItem.Enabled = blnDontRunBeforeEnabled
                objMenuItem = Nothing

                objMenuItem = .MenuItem(mstrMENUKEY_POPUP_TASKS_RUNAFTER)
                objMenuItem.Visible = blnRunAfterVisible
                objMenuItem.Enabled = blnRunAfterEnabled
                objMenuItem = Nothing

                objMenuItem = .MenuItem(mstrMENUKEY_POPUP_TASKS_DONTRUNAFTER)
                objMenuItem.Visible = blnDontRunAfterVisible
                objMenuItem.Enabled = blnDontRunAfterEnabled
                objMenuItem = Nothing

                objMenuItem = .MenuItem(mstrMENUKEY_POPUP_TASKS_RUNBEFOREDIV)
                ' The divider appears if any of the four before/after items is visible; for
                ' example, when only blnDontRunAfterVisible is True the divider is still shown,
                ' and when all four are False it is hidden.
                If blnRunBeforeVisible = True OrElse blnDontRunBeforeVisible = True OrElse blnRunAfterVisible = True OrElse blnDontRunAfterVisible = True Then
                    objMenuItem.Visible = True
                Else
                    objMenuItem.Visible = False
                End If
                objMenuItem = Nothing
            End If

        End With

        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next

    End Sub

    ''' <summary>
    ''' Errors from the items view are forwarded with their flags, and strMsgTitle is passed by
    ''' reference in the same way as it was received.
    ''' </summary>
    Private Sub ucItemsView1_SessionError(ByVal strMsg As String, ByRef strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer) Handles ucItemsView1.SessionError
        On Error GoTo ErrHandler
        mobjSession.SessionError(strMsg, strMsgTitle, intErrNum, intFlags)

        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
            End If
        End If
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next

    End Sub


    Private Sub ucItemsView1_MenuButtonClicked() Handles ucItemsView1.MenuButtonClicked
        On Error GoTo ErrHandler
        ' The menu button on the items view expands the project bar.
        AnimateProjectBar(True)
        On Error Resume Next
        Exit Sub

ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        If Not mobjDiag Is Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
            End If
        End If
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next

    End Sub


    Private Sub ucItemsView1_RefreshProjectView() Handles ucItemsView1.RefreshProjectView
        On Error GoTo ErrHandler
        ' Only the project bar is repainted here; the items view handles its own refresh.
        ucProjectBar1.Refresh()

        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next

    End Sub

    Private Sub ucItemsView1_SetMenuItemCheck(strMenuItemName As String, blnChecked As Boolean) Handles ucItemsView1.SetMenuItemCheck
        On Error GoTo ErrHandler

        ' A name that does not match any menu item is ignored silently, so the items view can send
        ' keys for menus that were never built.
        If tbrMain.MenuItem(strMenuItemName) Is Nothing Then Exit Sub

        ' The item is looked up a second time rather than reusing the result of the Nothing check
        ' above.
        Dim objMenuItem As CToolbarMenuItem = tbrMain.MenuItem(strMenuItemName)
        objMenuItem.Checked = blnChecked
        objMenuItem = Nothing

        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub ucItemsView1_SetMenuItemVisibility(strMenuItemName As String, blnVisible As Boolean, blnEnabled As Boolean) Handles ucItemsView1.SetMenuItemVisibility
        On Error GoTo ErrHandler
        ' Same guard as the check handler: unknown names are skipped, and both visibility and
        ' enabled state are set together from the arguments.
        If tbrMain.MenuItem(strMenuItemName) Is Nothing Then Exit Sub

        Dim objMenuItem As CToolbarMenuItem = tbrMain.MenuItem(strMenuItemName)
        objMenuItem.Visible = blnVisible
        objMenuItem.Enabled = blnEnabled
        objMenuItem = Nothing

        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next
    End Sub

    Private Sub ucItemsView1_ShowContextMenu(pntMouseLoc As System.Drawing.Point, venmCurrentView As genmViewCenterView) Handles ucItemsView1.ShowContextMenu
        On Error GoTo ErrHandler

        ' The sending view is recorded before the bot-mode check, so it is stored even when no
        ' menu is shown; menu commands can then act on this view.
        mobjItemsView = ucItemsView1

        If mblnBotMode Then
            Exit Sub
        End If

        ' Each view maps to its own popup key; a view value not listed here shows no menu and
        ' raises no error.
        Select Case venmCurrentView
            Case genmViewCenterView.View_Buttons
                ' The mouse point is passed to ShowContextMenu unchanged, unlike the home-screen
                ' menus above, which convert their point with PointToScreen first.
                tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_BUTTONS, pntMouseLoc)

            Case genmViewCenterView.View_Data
                tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_DATA, pntMouseLoc)

            Case genmViewCenterView.View_Email_Message
                tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_EMAILMESSAGE, pntMouseLoc)

            Case genmViewCenterView.View_Emulators
                tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_EMULATORS, pntMouseLoc)

            Case genmViewCenterView.View_Excel
                tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_EXCEL, pntMouseLoc)

            Case genmViewCenterView.View_FTP
                tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_FTP, pntMouseLoc)

            Case genmViewCenterView.View_Lists
                tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_LISTS, pntMouseLoc)

            Case genmViewCenterView.View_Logs
                tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_LOGS, pntMouseLoc)

            Case genmViewCenterView.View_Credentials
                tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_CREDENTIALS, pntMouseLoc)

            Case genmViewCenterView.View_NWC
                tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_NWC, pntMouseLoc)

            Case genmViewCenterView.View_PDF
                tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_PDF, pntMouseLoc)

            Case genmViewCenterView.View_Slack
                tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_SLACK, pntMouseLoc)

            Case genmViewCenterView.View_SQL
                tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_SQL, pntMouseLoc)

            Case genmViewCenterView.View_Tasks
                tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_TASKS, pntMouseLoc)

            Case genmViewCenterView.View_Variables
                tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_VARIABLES, pntMouseLoc)

        End Select


        On Error Resume Next
        Exit Sub
ErrHandler:
        Dim intErrorNum As Integer = Err().Number
        Dim strErrDesc As String = Err().Description
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNum, strErrDesc)
        Resume Next
    End Sub

#End Region

#End Region

End Class
