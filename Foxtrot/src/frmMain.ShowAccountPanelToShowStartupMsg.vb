' Builds and places the main window's floating panels, modal dialogs and full-panel startup
' messages. The account, experience-level, language and run-settings panels are hosted in pnlMain,
' and the two sub-panels are positioned from mobjAccountPanel, so the account panel has to be
' shown first. Startup messages share pnlActivationMessages, which is cleared before each new
' message control is added, so only the latest one stays visible. Each routine logs errors through
' MyPrintErr and resumes at the next statement, so a failing step is skipped rather than aborting
' the whole routine.
Imports FOXDiag.modDiag
Imports FOXClientLicense
Imports FOXClientLicense.modLicense
Imports FOXControls
Imports FOXWin32API
Imports FOXEnum

Partial Public Class frmMain
	Inherits Form

#Region "  Overridden Methods (Private)  "

	Private Sub ShowAccountPanel()

		' Static re-entrancy guard that persists across calls. Because the error handler resumes
		' at the next statement, execution still reaches the reset further down after a failure.
		Static mblnInShowAccountPanel As Boolean

		On Error GoTo ErrorHandler

		If mblnInShowAccountPanel Then Exit Sub
		mblnInShowAccountPanel = True

		' Any panel already shown is passed to HideAccountPanel before the field is overwritten,
		' so the old control is not left behind in pnlMain.
		If mobjAccountPanel IsNot Nothing Then
			HideAccountPanel()
		End If

		'Create the menu
		mobjAccountPanel = New ucAccountPanel
		With mobjAccountPanel
			.Session = mobjSession
			.SessionStarter = mobjSessionStarter

			' The control is added before it is positioned. Its right edge is aligned with the
			' toolbar's right edge, just below the toolbar: with tbrMain.Right = 1000 and a panel
			' width of 300, the panel goes at x = 700.
			pnlMain.Controls.Add(mobjAccountPanel)

			'Locate it just under the top toolbar...
			.Location = New Point(tbrMain.Right - .Width, tbrMain.Bottom)

			'..make sure it's looking ok
			.BringToFront()
			.Focus()
			.Refresh()
		End With

		mblnInShowAccountPanel = False

		' Turning off the jump to ErrorHandler here means nothing between this point and Exit Sub
		' can re-enter the handler.
		On Error Resume Next
		Exit Sub

ErrorHandler:
		' Logs the failing method, error number and description, then Resume Next continues after
		' the statement that raised the error.
		MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next

	End Sub

	Private Sub ShowDiagTools(venmDiagToolsMode As genmDiagToolsMode)

		On Error GoTo ErrorHandler

		' Switching to None stops any running trace. If the session asks for its layout engines to
		' be exploded, the layout is also dissected. The new mode is then stored on mobjDiag
		' whatever value was passed.
		If venmDiagToolsMode = genmDiagToolsMode.None Then
			If mobjDiag.IsTraceOn Then mobjDiag.StopTrace(True, True)

			'If user switches to FOXconstruct from some other mode, do an explosion and rebuild, to avoid bugs
			If venmDiagToolsMode = genmDiagToolsMode.None Then
				If mobjSession IsNot Nothing Then
					If mobjSession.ExplodeFormLayoutEngines Then
						DoCmd_DiagDissectLayout()
					End If
				End If
			End If

		End If
		'SCC 4192 Need this property accessible even when FOX Software is not running (i.e. in FOXFeed)
		mobjDiag.DiagToolsMode = venmDiagToolsMode

		On Error Resume Next
		Exit Sub

ErrorHandler:
		MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next

	End Sub

	''' <summary>
	''' When dragging starts, the form is blacked out, and a centred "drop here" sign is shown only
	''' for a valid project file. When dragging ends, the sign is removed and the blackout is
	''' lifted.
	''' </summary>
	Private Sub ShowDragDropMode(ByVal blnDragging As Boolean, Optional ByVal blnValidProjectFile As Boolean = False)
		'You can drag entire FT projects or Foxtrot Assemblies (scripts).

		Dim lngPnlHeight As Integer = 0
		Dim lngPnlWidth As Integer = 0

		On Error GoTo ErrorHandler

		If blnDragging Then
			'Show the panel
			SetBlackout(True, True, True, True)

			' For an invalid file the blackout is still shown, but no sign appears.
			If blnValidProjectFile Then
				' Any earlier sign panel is removed from the form first, so repeated drag-enter
				' events do not stack panels.
				If mobjDragDropSignPanel IsNot Nothing Then
					Me.Controls.Remove(mobjDragDropSignPanel)
					mobjDragDropSignPanel = Nothing
				End If

				mobjDragDropSignPanel = New Panel
				Me.Controls.Add(mobjDragDropSignPanel)
				With mobjDragDropSignPanel
					.BackgroundImageLayout = ImageLayout.Center
					' The background colour and image follow the theme, so the sign matches either
					' a light or a dark window.
					If mobjTheme.IsThemeDark = False Then
						.BackColor = Color.White
						.BackgroundImage = My.Resources.DRAGDROPSIGN_DROPHERE_LIGHT
					Else
						.BackColor = Color.Black
						.BackgroundImage = My.Resources.DRAGDROPSIGN_DROPHERE_DARK
					End If

					'Centred...
					lngPnlHeight = .BackgroundImage.Height
					lngPnlWidth = .BackgroundImage.Width
					' The panel is sized to its image and centred in the client area. With an
					' 800x600 client and a 400x200 image, the bounds are (200, 200, 400, 200).
					' CInt rounds halves to even, so (801-400)/2 = 200.5 gives 200.
					.SetBounds(CInt((Me.ClientSize.Width - lngPnlWidth) / 2), CInt((Me.ClientSize.Height - lngPnlHeight) / 2), lngPnlWidth, lngPnlHeight)
					.Visible = True
					.BringToFront()
				End With
			End If
		Else
			' Clearing the field lets the next drag build a fresh sign panel.
			Me.Controls.Remove(mobjDragDropSignPanel)
			mobjDragDropSignPanel = Nothing

			SetBlackout(False, True, True, True)

		End If


		On Error Resume Next
		Exit Sub

ErrorHandler:
		MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next

	End Sub

	Private Sub ShowExperienceLevelPanel()

		Static mblnInShowExperienceLevelPanel As Boolean

		On Error GoTo ErrorHandler

		' Same re-entrancy guard pattern as the account panel.
		If mblnInShowExperienceLevelPanel Then Exit Sub
		mblnInShowExperienceLevelPanel = True

		If mobjExperienceLevelPanel IsNot Nothing Then
			HideExperienceLevelPanel()
		End If

		'Create the menu
		mobjExperienceLevelPanel = New ucAccountSubPanel
		With mobjExperienceLevelPanel
			.SessionStarter = mobjSessionStarter
			.Session = mobjSession
			.MenuType = genmAccountPanelMenuType.ExperienceLevel

			' The sub-panel is placed so that its right edge sits 1 pixel left of the account
			' panel, level with the experience-level row. With Left = 700 and a width of 200, x =
			' 499. If mobjAccountPanel is Nothing, the location statement fails, the error is
			' logged, and the panel keeps its default location.
			pnlMain.Controls.Add(mobjExperienceLevelPanel)

			'Locate it on the left of the account menu
			.Location = New Point(mobjAccountPanel.Left - .Width - 1, mobjAccountPanel.Top + mobjAccountPanel.ExperienceLevelTop)

			'...make sure it's looking ok
			.BringToFront()
			.Focus()
			.Refresh()
		End With

		mblnInShowExperienceLevelPanel = False

		On Error Resume Next
		Exit Sub

ErrorHandler:
		MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next

	End Sub

	Private Sub ShowGoToRecordForm()

		Dim objGoToRecordForm As frmGoToRecord = Nothing

		On Error GoTo ErrorHandler

		objGoToRecordForm = New frmGoToRecord

		With objGoToRecordForm
			.Session = mobjSession
			' ShowDialog blocks until the user closes the Go To Record dialog.
			.ShowDialog()

		End With

		On Error Resume Next
		Exit Sub

ErrorHandler:
		MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next

	End Sub

	Private Sub ShowLanguagePanel()

		Static mblnInShowLanguagePanel As Boolean

		On Error GoTo ErrorHandler

		If mblnInShowLanguagePanel Then Exit Sub
		mblnInShowLanguagePanel = True

		' Same pattern as the experience-level panel, but the vertical offset comes from the
		' account panel's LanguageTop.
		If mobjLanguagePanel IsNot Nothing Then HideLanguagePanel()
		mobjLanguagePanel = New ucAccountSubPanel

		'Create the menu
		With mobjLanguagePanel
			.SessionStarter = mobjSessionStarter
			.Session = mobjSession
			.MenuType = genmAccountPanelMenuType.Languages

			pnlMain.Controls.Add(mobjLanguagePanel)

			'Locate it on the left of the account menu
			.Location = New Point(mobjAccountPanel.Left - .Width - 1, mobjAccountPanel.Top + mobjAccountPanel.LanguageTop)

			'...make sure it's looking ok
			.BringToFront()
			.Focus()
			.Refresh()
		End With

		mblnInShowLanguagePanel = False

		On Error Resume Next
		Exit Sub

ErrorHandler:
		MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next

	End Sub

	''' <summary>
	''' Shows the login message control inside pnlActivationMessages, unless the edition blocks the
	''' requested login type. The return value comes from blnResult, which nothing here sets, so
	''' callers receive False.
	''' </summary>
	Public Function ShowLoginForm(ByVal strUserDatabasePath As String, ByVal intParentWindowHandle As Integer,
								  ByVal objEdition As CEdition,
								  Optional ByVal blnUseLDAPAuth As Boolean = False,
								  Optional ByVal strTitlebarCaption As String = "",
								  Optional ByRef intProfileID As Integer = 0,
								  Optional ByRef strUsername As String = "",
								  Optional ByVal blnRequireAdminPrivileges As Boolean = False) As Boolean

		Dim blnResult As Boolean = False

		On Error GoTo ErrorHandler

		' LDAP and built-in login are gated by separate features. A value of Disabled or
		' PreviewProd shows the blocked-feature message and exits. When objEdition is Nothing, the
		' check is skipped and the login proceeds.
		If blnUseLDAPAuth Then
			If objEdition IsNot Nothing Then 'To avoid problems when development in VS (in that the version number does not get populated)
				If objEdition.Features.ItemByFeatureID(genmFeatureID.DS_ENABLEDIRECTORYSERVICEAUTH_40005).Value = genmFeaturePermissionType2.Disabled OrElse
		  objEdition.Features.ItemByFeatureID(genmFeatureID.DS_ENABLEDIRECTORYSERVICEAUTH_40005).Value = genmFeaturePermissionType2.PreviewProd Then
					objEdition.ShowBlockedFeatureMsg(genmBlockableFeatures.LDAP_Authentication, "")
					Exit Function
				End If
			End If
		Else
			If objEdition IsNot Nothing Then  'To avoid problems when development in VS (in that the version number does not get populated)
				If objEdition.Features.ItemByFeatureID(genmFeatureID.FT_ENABLE_FOXTROT_LOGIN_40006).Value = genmFeaturePermissionType2.Disabled OrElse
		  objEdition.Features.ItemByFeatureID(genmFeatureID.FT_ENABLE_FOXTROT_LOGIN_40006).Value = genmFeaturePermissionType2.PreviewProd Then
					objEdition.ShowBlockedFeatureMsg(genmBlockableFeatures.Foxtrot_Login, "")
					Exit Function
				End If
			End If
		End If

		' The logo is moved to the top only if it is not already there, so the message area below
		' it is free.
		If mvenmCurrentFoxtrotLogoPosition <> menmFoxtrotLogoPosition.Top Then
			SlideLogoUp()
		End If

		' Unlike the other startup messages, the login control is created once and reused. Its
		' properties are refreshed on every call.
		If mobjStartupMsg_Login Is Nothing Then
			mobjStartupMsg_Login = New ucStartupMsg_Login
		End If

		With mobjStartupMsg_Login
			.Core = mobjSession.Core
			.MainImageList = ilMain
			.BotMode = mblnBotMode
			.Theme = mobjTheme
			.Diag = mobjDiag
			.UserDatabasePath = strUserDatabasePath
			.UseLDAPAuthentication = blnUseLDAPAuth
			.RequireAdminPrivileges = blnRequireAdminPrivileges

			' The control fills the host panel and is anchored on all sides, so it resizes with
			' pnlActivationMessages.
			.SetBounds(0, 0, pnlActivationMessages.Width, pnlActivationMessages.Height)
			.Anchor = AnchorStyles.Top Or
			  AnchorStyles.Bottom Or
			  AnchorStyles.Left Or
			  AnchorStyles.Right
		End With

		pnlActivationMessages.Controls.Clear()

		' Show is called only while the application is not starting. The control is added to the
		' panel in either case.
		If mobjSession IsNot Nothing Then
			If mobjSession.SessionSettings.FoxtrotIsStarting = False Then
				mobjStartupMsg_Login.Show()
			End If
		End If

		pnlActivationMessages.Controls.Add(mobjStartupMsg_Login)
		mobjStartupMsg_Login.Focus()

		On Error Resume Next
		ShowLoginForm = blnResult
		Exit Function

ErrorHandler:
		MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next

	End Function

	Private Sub ShowOfflineMessage()

		Dim objOfflineForm As frmMsg_Offline = Nothing

		On Error GoTo ErrorHandler

		If mobjDiag IsNot Nothing Then
			If mobjDiag.IsTraceOn Then
				' Trace enter and exit lines bracket the method whenever tracing is on.
				mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)
			End If
		End If

		objOfflineForm = New frmMsg_Offline

		With objOfflineForm
			pnlActivationMessages.Controls.Add(objOfflineForm)
			.Show()
		End With

		On Error Resume Next

		' If adding the form to the panel failed, it has no parent. In that case it is disposed
		' here rather than left as an orphan.
		If objOfflineForm IsNot Nothing AndAlso objOfflineForm.Parent Is Nothing Then
			objOfflineForm.Dispose()
			objOfflineForm = Nothing
		End If

		' Return is reached before the exit trace when there is no diagnostics object.
		If mobjDiag Is Nothing Then Return
		If mobjDiag.IsTraceOn Then
			mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)
		End If

		Exit Sub

ErrorHandler:
		' On failure, a red trace line is written before the usual logging.
		If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
			mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, genmTraceLineColor.Red, -1)
		End If
		MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next

	End Sub

	Private Sub ShowRunSettingsPanel(blnPanelVisible As Boolean)

		Static mblnInShowRunSettingsPanel As Boolean

		On Error GoTo ErrorHandler

		If mblnInShowRunSettingsPanel Then Exit Sub
		mblnInShowRunSettingsPanel = True

		' The panel is created lazily on first use and reused afterwards.
		If blnPanelVisible Then
			If mobjRunSettingsPanel Is Nothing Then
				mobjRunSettingsPanel = New ucRunSettingsPanel
				mobjRunSettingsPanel.Session = mobjSession
				pnlMain.Controls.Add(mobjRunSettingsPanel)

			End If

			With mobjRunSettingsPanel
				' The panel is centred over the run bar, with its bottom edge at the run bar's
				' top. With a run bar width of 900 and a panel of 500x150, x = 200. With
				' pnlProject.Top = 100 and ucRunBar1.Top = 400, y = 350.
				.Location = New Point(CInt((ucRunBar1.Width - .Width) / 2), pnlProject.Top + ucRunBar1.Top - .Height)
				mobjRunSettingsPanel.Show()

				'SCC 4038 Put focus into the form
				.BringToFront()
				.Focus()
			End With
		Else
			' Hiding also creates and adds the panel if it does not exist yet, so it always exists
			' after this call.
			If mobjRunSettingsPanel IsNot Nothing Then
				mobjRunSettingsPanel.Hide()
			Else
				mobjRunSettingsPanel = New ucRunSettingsPanel
				mobjRunSettingsPanel.Session = mobjSession
				pnlMain.Controls.Add(mobjRunSettingsPanel)
				mobjRunSettingsPanel.Hide()
			End If

		End If

		mblnInShowRunSettingsPanel = False

		On Error Resume Next
		Exit Sub

ErrorHandler:
		MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next
	End Sub

	Private Sub ShowSecondaryForms(ByVal blnVisible As Boolean)

		Dim enmWindowState As genmShowWindow

		On Error GoTo ErrorHandler

		If blnVisible Then
			' SHOWNOACTIVATE brings the secondary windows back without taking focus from the main
			' window.
			enmWindowState = genmShowWindow.SHOWNOACTIVATE
		Else
			enmWindowState = genmShowWindow.HIDE
		End If

		With mobjSession.FTWin32Helper
			' Each helper form is touched only when it exists and has not been disposed, since
			' Handle on a disposed form would fail.
			If mobjImageEditorForm IsNot Nothing AndAlso Not mobjImageEditorForm.IsDisposed Then .ShowWindow(mobjImageEditorForm.Handle, enmWindowState)
			If mobjMouseRecorderForm IsNot Nothing AndAlso Not mobjMouseRecorderForm.IsDisposed Then .ShowWindow(mobjMouseRecorderForm.Handle, enmWindowState)
			If mobjViewBrowsersForm IsNot Nothing AndAlso Not mobjViewBrowsersForm.IsDisposed Then .ShowWindow(mobjViewBrowsersForm.Handle, enmWindowState)

			If mobjSAPInspectorForm IsNot Nothing AndAlso Not mobjSAPInspectorForm.IsDisposed Then .ShowWindow(mobjSAPInspectorForm.Handle, enmWindowState)

			If mobjViewEmulatorsForm IsNot Nothing AndAlso Not mobjViewEmulatorsForm.IsDisposed Then .ShowWindow(mobjViewEmulatorsForm.Handle, enmWindowState)
			If mobjViewWorkbooksForm IsNot Nothing AndAlso Not mobjViewWorkbooksForm.IsDisposed Then .ShowWindow(mobjViewWorkbooksForm.Handle, enmWindowState)
			If mobjViewPdfsForm IsNot Nothing AndAlso Not mobjViewPdfsForm.IsDisposed Then .ShowWindow(mobjViewPdfsForm.Handle, enmWindowState)
			If mobjEmulatorDictionaryForm IsNot Nothing AndAlso Not mobjEmulatorDictionaryForm.IsDisposed Then .ShowWindow(mobjEmulatorDictionaryForm.Handle, enmWindowState)

			If mobjRunStackForm IsNot Nothing AndAlso Not mobjRunStackForm.IsDisposed Then .ShowWindow(mobjRunStackForm.Handle, enmWindowState)
			If mobjTestStackForm IsNot Nothing AndAlso Not mobjTestStackForm.IsDisposed Then .ShowWindow(mobjTestStackForm.Handle, enmWindowState)
			If mobjLoopTrackersForm IsNot Nothing AndAlso Not mobjLoopTrackersForm.IsDisposed Then .ShowWindow(mobjLoopTrackersForm.Handle, enmWindowState)
			If mobjHistoryForm IsNot Nothing AndAlso Not mobjHistoryForm.IsDisposed Then .ShowWindow(mobjHistoryForm.Handle, enmWindowState)
			If mobjUnlockerStatusForm IsNot Nothing AndAlso Not mobjUnlockerStatusForm.IsDisposed Then .ShowWindow(mobjUnlockerStatusForm.Handle, enmWindowState)

			' The help application's handle is validated with IsWindow. A stale handle is reset to
			' zero so that later calls skip it.
			If ghwndFTHelpAppHandle <> IntPtr.Zero AndAlso .IsWindow(ghwndFTHelpAppHandle) Then
				.ShowWindow(ghwndFTHelpAppHandle, enmWindowState)
			Else
				ghwndFTHelpAppHandle = IntPtr.Zero 'Foxtrot Help HWND.
			End If
		End With

		On Error Resume Next
		Exit Sub

ErrorHandler:
		MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next

	End Sub

	Private Sub ShowSelectExperienceLevelForm()

		On Error GoTo ErrorHandler

		'Hide the logo
		SlideLogoUp()

		' A new control is created on every call. Clearing the host panel first leaves it as the
		' only message shown.
		mobjStartupMsg_SelectExperienceLevel = New ucStartupMsg_SelectExperienceLevel

		With mobjStartupMsg_SelectExperienceLevel
			.Diag = mobjDiag
			.MainImageList = ilMain
			.Theme = mobjTheme

			.SetBounds(0, 0, pnlActivationMessages.Width, pnlActivationMessages.Height)
			.Anchor = AnchorStyles.Top Or
					  AnchorStyles.Bottom Or
					  AnchorStyles.Left Or
					  AnchorStyles.Right
		End With

		With pnlActivationMessages.Controls
			.Clear()
			.Add(mobjStartupMsg_SelectExperienceLevel)
		End With

		On Error Resume Next
		Exit Sub

ErrorHandler:
		MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next

	End Sub

	Private Sub ShowSidebars(blnShowSideBars As Boolean)

		On Error GoTo ErrorHandler

		' The choice is saved in the current user's preferences when a user is signed in. The flag
		' is updated in all cases.
		mblnShowSideBars = blnShowSideBars
		If mobjSession IsNot Nothing AndAlso mobjSession.CurrentUser IsNot Nothing Then
			mobjSession.CurrentUser.FTOPref(genmFTO.ShowSideBars).SetValue(blnShowSideBars, genmPrefDataType.Boolean, True)
		End If

		' In bot mode the builder bar stays hidden and the task editor's menu button is
		' suppressed, whatever value is passed.
		If mblnBotMode = False Then
			ucBuilderBar1.Visible = blnShowSideBars
		Else
			ucBuilderBar1.Visible = False
		End If
		ucProjectBar1.Visible = blnShowSideBars

		If mblnBotMode Then
			ucTaskEditor1.ShowMenuButton = False
		Else
			ucTaskEditor1.ShowMenuButton = Not blnShowSideBars
		End If
		' Menu buttons appear on the views only when the sidebars are hidden, so their commands
		' stay reachable.
		ucItemsView1.ShowMenuButton = Not blnShowSideBars

		' The View menu check mark is synced when the item exists. The resize handler then lays
		' the form out again for the new sidebar state.
		If tbrMain.MenuItem(mstrMENUKEY_VIEW_SHOWSIDEBARS) IsNot Nothing Then
			tbrMain.MenuItem(mstrMENUKEY_VIEW_SHOWSIDEBARS).Checked = blnShowSideBars
		End If

		'SCC 1135
		frmMain_Resize(Nothing, Nothing)

		On Error Resume Next
		Exit Sub

ErrorHandler:
		MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next

	End Sub

	Public Sub ShowStartupMsgWithCloseBtn(ByVal strMsg As String)

		On Error GoTo ErrorHandler

		'Hide the logo
		SlideLogoUp()

		mobjStartupMsg_MsgWithClose = New ucStartupMsg_MsgWithClose

		With mobjStartupMsg_MsgWithClose
			.Diag = mobjDiag
			.MainImageList = ilMain
			.FoxBot = mblnBotMode
			.Theme = mobjTheme
			.Message = strMsg

			.SetBounds(0, 0, pnlActivationMessages.Width, pnlActivationMessages.Height)
			.Anchor = AnchorStyles.Top Or
			  AnchorStyles.Bottom Or
			  AnchorStyles.Left Or
			  AnchorStyles.Right
		End With

		' The host panel is cleared so that this message replaces whatever was there.
		pnlActivationMessages.Controls.Clear()
		pnlActivationMessages.Controls.Add(mobjStartupMsg_MsgWithClose)

		'If in bot mode, don't show the splash screen for just a message with no buttons.
		If mblnBotMode AndAlso mblnStartedByService Then
			' In bot mode started by a service, nobody is there to click Close, so the form closes
			' immediately.
			Me.Close()
		End If

		On Error Resume Next
		Exit Sub

ErrorHandler:
		MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next

	End Sub

	Public Sub ShowStartupMsgWithOkBtn(ByVal strMsg As String, ByVal venmNextStartupStepAfterOk As menmStartupStep)

		On Error GoTo ErrorHandler

		'Hide the logo
		SlideLogoUp()

		mobjStartupMsg_MsgWithOk = New ucStartupMsg_MsgWithOk

		With mobjStartupMsg_MsgWithOk
			.Diag = mobjDiag
			.MainImageList = ilMain
			.FoxBot = mblnBotMode
			.Theme = mobjTheme
			.Message = strMsg
			' The OK control carries the startup step to continue with once the message is
			' acknowledged.
			.NextStartupStepAfterOk = venmNextStartupStepAfterOk

			.SetBounds(0, 0, pnlActivationMessages.Width, pnlActivationMessages.Height)
			.Anchor = AnchorStyles.Top Or
			  AnchorStyles.Bottom Or
			  AnchorStyles.Left Or
			  AnchorStyles.Right
		End With

		' The host panel is cleared so that this message replaces whatever was there.
		pnlActivationMessages.Controls.Clear()
		pnlActivationMessages.Controls.Add(mobjStartupMsg_MsgWithOk)

		On Error Resume Next
		Exit Sub

ErrorHandler:
		MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next

	End Sub

#End Region

End Class
