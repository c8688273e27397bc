' Handles every key raised by tbrMain's MenuItemClicked event: recent-list popups, project, edit,
' data, tools, reports, view and help menus, the item-view popups and the hotkeys. Each key is
' passed to one of the form's own DoCmd_ methods, to the session, or to the control the command
' acts on: ucHomeScreen1, ucTaskEditor1, ucItemsView1, the optional mobjItemsView, or ucRunBar1.
' Most branches check a guard first and leave through Exit Select when it fails. The guards are
' the user's access level or BotMode, the licensed edition's permission for a feature, and whether
' the target control has focus and shows the matching view. Form state is shared with other parts
' of frmMain: mblnTaskEditorHasFocus is read by the editor branches and cleared once the key has
' been handled, and mblnNewSearch is raised by most commands that act on the project. Errors are
' logged and execution resumes, so a failing command never stops the handler.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports FOXTechEmail
Imports FOXCore
Imports FOXDiag
Imports FOXEnum
Imports FOXControls
Imports FOXTechRPABot
Imports FOXWin32
Imports FOXTarget

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Runs once per menu or hotkey click. strKey picks the branch. strDetail is read only by the
	''' colour-palette branch. blnKeyHandled is a ByRef result. It starts as False and becomes True
	''' only when a command has been sent to ucTaskEditor1, ucItemsView1 or mobjItemsView, so the
	''' caller can tell those from project-level commands, which leave it False. Every Exit Select
	''' inside a branch jumps to the clean-up after End Select, so the focus flag is always cleared,
	''' whether a command ran or a guard turned it away.
	''' </summary>
	Private Sub tbrMain_MenuItemClicked(ByVal strKey As String, ByVal strDetail As String, ByRef blnKeyHandled As Boolean) Handles tbrMain.MenuItemClicked

		' A runtime error anywhere in the dispatch jumps to ErrorHandler. The handler logs the
		' error and resumes at the next statement, so the flags assigned after a failing call are
		' still set.
		On Error GoTo ErrorHandler

		' Reset first so that any branch that exits early, is blocked by a licence check, or
		' matches no key reports the key as not handled.
		blnKeyHandled = False

		' The keys are string constants compared for exact equality. A key that matches no Case
		' reaches the Case Else logging branch at the end, so a new menu item needs its own Case
		' here or it only produces a diagnostic message.
		Select Case strKey

			' Clearing the whole recent list and removing only the missing entries call the same
			' preferences method. The two calls differ only in the third argument, False versus
			' True. Neither depends on what the home screen currently has selected.
			Case mstrMENUKEY_POPUP_RECENTLIST_CLEARLIST
				mobjSession.CurrentUser.FTOPrefs.FTO_ClearRecentDocs(True, False, False)

			Case mstrMENUKEY_POPUP_RECENTLIST_REMOVEMISSING
				mobjSession.CurrentUser.FTOPrefs.FTO_ClearRecentDocs(True, False, True)

			' Opening a recent project and opening it as a copy share one home-screen method. The
			' Boolean chooses the mode, and the home screen decides which recent entry is meant.
			Case mstrMENUKEY_POPUP_RECENTITEM_OPEN
				ucHomeScreen1.OpenRecentProject(False)

			Case mstrMENUKEY_POPUP_RECENTITEM_OPENASCOPY
				ucHomeScreen1.OpenRecentProject(True)

			' The folder and remove commands also act on whatever recent item the home screen
			' holds as current. The handler passes no identifier.
			Case mstrMENUKEY_POPUP_RECENTITEM_GOTOFOLDER
				ucHomeScreen1.GoToFolder()

			Case mstrMENUKEY_POPUP_RECENTITEM_REMOVE
				ucHomeScreen1.RemoveRecentProject()

			' Creating a botflow is refused in two cases, checked in this order: the account's
			' UserAccessLevel equals constADMINISTRATOR, or the session is in BotMode. Either case
			' shows a warning box and leaves with nothing created and mblnNewSearch unchanged.
			Case mstrMENUKEY_PROJECT_NEWPROJECT
				If mobjSession.CurrentUser.UserAccessLevel = genmUserAccessLevel.constADMINISTRATOR Then
					MsgBox("Your account does not have permission to modify a botflow.", MsgBoxStyle.Exclamation, "Warning")
					Exit Select
				ElseIf mobjSession.BotMode Then
					MsgBox("Botflows can only be created or modified in Foxtrot RPA.", MsgBoxStyle.Exclamation, "Warning")
					Exit Select
				End If

				' mblnNewSearch is raised only after DoCmd_NewProject returns. On a guarded exit
				' the flag keeps its earlier value.
				DoCmd_NewProject()
				mblnNewSearch = True

			' Opening and closing a project have no access-level or BotMode guard, unlike new,
			' save and save-as, so a user who may not modify a botflow can still open and close
			' one.
			Case mstrMENUKEY_PROJECT_OPENPROJECT
				DoCmd_OpenProject("", False)

			Case mstrMENUKEY_PROJECT_CLOSEPROJECT
				DoCmd_CloseProject()

			' Saving repeats the access-level and BotMode guard from the new-project branch word
			' for word. Any change to that rule must be made in all three copies: new, save and
			' save-as.
			Case mstrMENUKEY_PROJECT_SAVE
				If mobjSession.CurrentUser.UserAccessLevel = genmUserAccessLevel.constADMINISTRATOR Then
					MsgBox("Your account does not have permission to modify a botflow.", MsgBoxStyle.Exclamation, "Warning")
					Exit Select
				ElseIf mobjSession.BotMode Then
					MsgBox("Botflows can only be created or modified in Foxtrot RPA.", MsgBoxStyle.Exclamation, "Warning")
					Exit Select
				End If

				DoCmd_SaveProject()

			' Save-as uses the same two-step guard before DoCmd_SaveProjectAs. Unlike new project,
			' neither save branch raises mblnNewSearch.
			Case mstrMENUKEY_PROJECT_SAVEAS
				If mobjSession.CurrentUser.UserAccessLevel = genmUserAccessLevel.constADMINISTRATOR Then
					MsgBox("Your account does not have permission to modify a botflow.", MsgBoxStyle.Exclamation, "Warning")
					Exit Select
				ElseIf mobjSession.BotMode Then
					MsgBox("Botflows can only be created or modified in Foxtrot RPA.", MsgBoxStyle.Exclamation, "Warning")
					Exit Select
				End If

				DoCmd_SaveProjectAs()

			' Exit is passed straight to HandleExit. The focus flag is still cleared afterwards,
			' unless HandleExit ends the process first.
			Case mstrMENUKEY_PROJECT_EXIT
				HandleExit()


			' Editor commands run only if the task editor really has focus, or if
			' mblnTaskEditorHasFocus was set and the Stay On Top menu item is checked. In that
			' second case the editor can act even when focus sits in another window. Example: flag
			' True with Stay On Top unchecked means the command is ignored and blnKeyHandled stays
			' False. The same test guards every editor branch down to the quick-edit connections.
			Case mstrMENUKEY_EDIT_EDIT
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					ucTaskEditor1.DoCmd_EditAction()
					blnKeyHandled = True
					mblnNewSearch = True
				End If

			Case mstrMENUKEY_EDIT_NOTE
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					ucTaskEditor1.DoCmd_Note()
					blnKeyHandled = True
					mblnNewSearch = True
				End If

			' The palette colour comes from strDetail through CInt. A detail of "3" sends colour 3
			' to the editor. A non-numeric detail raises a conversion error. The handler logs it
			' and resumes at the next line, so the key is still reported as handled. The licence
			' check treats both constNotAvailable and constTrialOnly as blocked.
			Case mstrMENUKEY_EDIT_COLOR_PALETTE
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_ACTIONS_COLOR).Value = genmFeaturePermissionType2.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_ACTIONS_COLOR).Value = genmFeaturePermissionType2.constTrialOnly Then
						mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
						Exit Select
					End If
					ucTaskEditor1.DoCmd_Color(CInt(strDetail))
					blnKeyHandled = True
					mblnNewSearch = True
				End If

			' Clearing the colour passes genmActionColors.constCOLOR_NONE instead of reading
			' strDetail. It is gated by the same colour feature, and unlike the palette branch it
			' does not raise mblnNewSearch.
			Case mstrMENUKEY_EDIT_COLOR_NOCOLOR
				If ucTaskEditor1.HasFocus() OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_ACTIONS_COLOR).Value = genmFeaturePermissionType2.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_ACTIONS_COLOR).Value = genmFeaturePermissionType2.constTrialOnly Then
						mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
						Exit Select
					End If
					ucTaskEditor1.DoCmd_Color(genmActionColors.constCOLOR_NONE)
					blnKeyHandled = True
				End If

			' Cut, copy, paste and delete need only the editor focus test and no licence check.
			' Each one raises mblnNewSearch after the editor command returns.
			Case mstrMENUKEY_EDIT_CUT
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					ucTaskEditor1.DoCmd_Cut()
					blnKeyHandled = True
					mblnNewSearch = True
				End If

			Case mstrMENUKEY_EDIT_COPY
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					ucTaskEditor1.DoCmd_Copy()
					blnKeyHandled = True
					mblnNewSearch = True
				End If

			Case mstrMENUKEY_EDIT_PASTE
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					' Paste and delete both pass the literal 0 to the editor. The menu path never
					' sends any other value.
					ucTaskEditor1.DoCmd_Paste(0)
					blnKeyHandled = True
					mblnNewSearch = True
				End If

			Case mstrMENUKEY_EDIT_DELETE
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					ucTaskEditor1.DoCmd_Delete(0)
					blnKeyHandled = True
					mblnNewSearch = True
				End If

			' One Case serves both move keys. The comparison yields True for the move-up key and
			' False for the move-down key, and DoCmd_Move takes that as its direction. A third
			' move key added here would be treated as a move down.
			Case mstrMENUKEY_EDIT_MOVEUP, mstrMENUKEY_EDIT_MOVEDOWN
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					ucTaskEditor1.DoCmd_Move(strKey = mstrMENUKEY_EDIT_MOVEUP)
					blnKeyHandled = True
					mblnNewSearch = True
				End If


			' Setting the next action and toggling disabled need only the focus test. Neither
			' raises mblnNewSearch.
			Case mstrMENUKEY_EDIT_GOHERE
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					ucTaskEditor1.SetNextAction()
					blnKeyHandled = True
				End If


			Case mstrMENUKEY_EDIT_DISABLE
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					ucTaskEditor1.DoCmd_ToggleDisabled()
					blnKeyHandled = True
				End If

			' Locking is gated by constFID_ACTIONS_LOCK through the same NotAvailable-or-TrialOnly
			' test used for colours. A blocked user sees the generic constBF_FEATURE message.
			Case mstrMENUKEY_EDIT_LOCK
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_ACTIONS_LOCK).Value = genmFeaturePermissionType2.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_ACTIONS_LOCK).Value = genmFeaturePermissionType2.constTrialOnly Then
						mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
						Exit Select
					End If
					ucTaskEditor1.DoCmd_ToggleLock()
					blnKeyHandled = True
				End If

			' The five loop commands differ only in the genmAdjustLoopType value passed to
			' DoCmd_AdjustLoop: restart, previous, next, last and go-to. None of them checks a
			' licence or raises mblnNewSearch.
			Case mstrMENUKEY_EDIT_LOOP_RESTARTLOOP
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					ucTaskEditor1.DoCmd_AdjustLoop(genmAdjustLoopType.constRESTARTLOOP)
					blnKeyHandled = True
				End If

			Case mstrMENUKEY_EDIT_LOOP_PREVIOUSLOOP
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					ucTaskEditor1.DoCmd_AdjustLoop(genmAdjustLoopType.constPREVIOUSLOOP)
					blnKeyHandled = True
				End If

			Case mstrMENUKEY_EDIT_LOOP_NEXTLOOP
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					ucTaskEditor1.DoCmd_AdjustLoop(genmAdjustLoopType.constNEXTLOOP)
					blnKeyHandled = True
				End If

			Case mstrMENUKEY_EDIT_LOOP_LASTLOOP
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					ucTaskEditor1.DoCmd_AdjustLoop(genmAdjustLoopType.constLASTLOOP)
					blnKeyHandled = True
				End If

			Case mstrMENUKEY_EDIT_LOOP_GOTOLOOP
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					ucTaskEditor1.DoCmd_AdjustLoop(genmAdjustLoopType.constGOTOLOOP)
					blnKeyHandled = True
				End If


			' The bookmark feature's permission is compared with genmFeaturePermissionType3
			' constants, while the breakpoint below uses genmFeaturePermissionType2. Each feature
			' ID must be compared with the enum its check already uses.
			Case mstrMENUKEY_EDIT_BOOKMARK
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_DEBUGGING_BOOKMARK).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_DEBUGGING_BOOKMARK).Value = genmFeaturePermissionType3.constTrialOnly Then
						mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
						Exit Select
					End If
					ucTaskEditor1.DoCmd_ToggleBookmark()
					blnKeyHandled = True
				End If

			' Breakpoints use the same block-then-exit pattern. When allowed, only blnKeyHandled
			' is set.
			Case mstrMENUKEY_EDIT_BREAKPOINT
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_DEBUGGING_BREAKPOINT).Value = genmFeaturePermissionType2.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_DEBUGGING_BREAKPOINT).Value = genmFeaturePermissionType2.constTrialOnly Then
						mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
						Exit Select
					End If
					ucTaskEditor1.DoCmd_ToggleBreakpoint()
					blnKeyHandled = True
				End If

			' Showing action details has no licence gate and changes no search state. It only
			' marks the key handled.
			Case mstrMENUKEY_EDIT_DETAILS
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					ucTaskEditor1.DoCmd_ShowActionDetails()
					blnKeyHandled = True
				End If

			' Quick-edit for an email connection is gated by constFID_CONNECTION_EMAIL. The
			' email-account popups further down are gated by
			' constFID_CONNECTION_EMAIL_OFFICE_OAUTH instead.
			Case mstrMENUKEY_EDIT_QUICKEDIT_EMAILCONNECTION
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL).Value = genmFeaturePermissionType3.constTrialOnly Then
						mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
						Exit Select
					End If
					ucTaskEditor1.DoCmd_QuickEditEmailConnection()
					blnKeyHandled = True
					mblnNewSearch = True
				End If

			' Each quick-edit branch pairs one constFID_CONNECTION_ feature ID with one editor
			' DoCmd_QuickEdit method. All of them use the Type3 permission values and raise
			' mblnNewSearch once the editor returns.
			Case mstrMENUKEY_EDIT_QUICKEDIT_EMULATORCONNECTION
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMULATOR).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMULATOR).Value = genmFeaturePermissionType3.constTrialOnly Then
						mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
						Exit Select
					End If
					ucTaskEditor1.DoCmd_QuickEditEmulatorConnection()
					blnKeyHandled = True
					mblnNewSearch = True
				End If

			' The Excel quick-edit checks constFID_CONNECTION_EXCEL. Adding an Excel connection in
			' the item view checks constFID_EXCEL_CONNECTION instead, so the two paths can be
			' licensed separately.
			Case mstrMENUKEY_EDIT_QUICKEDIT_EXCELCONNECTION
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EXCEL).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EXCEL).Value = genmFeaturePermissionType3.constTrialOnly Then
						mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
						Exit Select
					End If
					ucTaskEditor1.DoCmd_QuickEditExcelConnection()
					blnKeyHandled = True
					mblnNewSearch = True
				End If

			' The FTP quick-edit likewise uses constFID_CONNECTION_FTP, while the item-view FTP
			' popups check constFID_FTP_CONNECTION.
			Case mstrMENUKEY_EDIT_QUICKEDIT_FTPCONNECTION
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_FTP).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_FTP).Value = genmFeaturePermissionType3.constTrialOnly Then
						mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
						Exit Select
					End If
					ucTaskEditor1.DoCmd_QuickEditFTPConnection()
					blnKeyHandled = True
					mblnNewSearch = True
				End If

			' The NWC quick-edit and the NWC item-view popups all check the same
			' constFID_CONNECTION_NWC ID.
			Case mstrMENUKEY_EDIT_QUICKEDIT_NWCCONNECTION
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_NWC).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_NWC).Value = genmFeaturePermissionType3.constTrialOnly Then
						mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
						Exit Select
					End If
					ucTaskEditor1.DoCmd_QuickEditNWCConnection()
					blnKeyHandled = True
					mblnNewSearch = True
				End If

			' The PDF quick-edit uses constFID_CONNECTION_PDF, and the PDF popups later check
			' constFID_PDF_CONNECTION.
			Case mstrMENUKEY_EDIT_QUICKEDIT_PDFCONNECTION
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_PDF).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_PDF).Value = genmFeaturePermissionType3.constTrialOnly Then
						mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
						Exit Select
					End If
					ucTaskEditor1.DoCmd_QuickEditPDFConnection()
					blnKeyHandled = True
					mblnNewSearch = True
				End If

			' Slack quick-edit shares constFID_CONNECTION_SLACK with the Slack popups.
			Case mstrMENUKEY_EDIT_QUICKEDIT_SLACKCONNECTION
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SLACK).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SLACK).Value = genmFeaturePermissionType3.constTrialOnly Then
						mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
						Exit Select
					End If
					ucTaskEditor1.DoCmd_QuickEditSlackConnection()
					blnKeyHandled = True
					mblnNewSearch = True
				End If

			' SQL quick-edit shares constFID_CONNECTION_SQL with the SQL popups. This is the last
			' branch gated on editor focus.
			Case mstrMENUKEY_EDIT_QUICKEDIT_SQLCONNECTION
				If ucTaskEditor1.HasFocus OrElse (mblnTaskEditorHasFocus AndAlso tbrMain.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Checked) Then
					If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SQL).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SQL).Value = genmFeaturePermissionType3.constTrialOnly Then
						mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
						Exit Select
					End If
					ucTaskEditor1.DoCmd_QuickEditSQLConnection()
					blnKeyHandled = True
					mblnNewSearch = True
				End If


			' Opening data from the Data menu needs no focus and no view check. It checks only the
			' constFID_OPEN_DATA licence and calls the docked item view directly. blnKeyHandled
			' stays False.
			Case mstrMENUKEY_DATA_OPENDATA
				If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_OPEN_DATA).Value = genmFeaturePermissionType2.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_OPEN_DATA).Value = genmFeaturePermissionType2.constTrialOnly Then
					mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
					Exit Select
				End If
				ucItemsView1.DoCmd_OpenData()
				mblnNewSearch = True

			' Opening SQL data follows the same shape under constFID_OPEN_SQL and also targets
			' only ucItemsView1.
			Case mstrMENUKEY_DATA_OPENSQL
				If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_OPEN_SQL).Value = genmFeaturePermissionType2.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_OPEN_SQL).Value = genmFeaturePermissionType2.constTrialOnly Then
					mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
					Exit Select
				End If
				ucItemsView1.DoCmd_OpenSQL()
				mblnNewSearch = True

			' Closing the data source has no licence gate, so a user can always close data that
			' was opened under a wider licence.
			Case mstrMENUKEY_DATA_CLOSEDATA
				DoCmd_CloseDatabase()
				mblnNewSearch = True

			' Each TURNON key calls the matching Unmark command: all, current, tagged and untagged
			' records. Any new turn-on option must keep this pairing.
			Case mstrMENUKEY_DATA_TURNON_ALLRECORDS
				DoCmd_UnmarkAllRecords()
				mblnNewSearch = True

			Case mstrMENUKEY_DATA_TURNON_CURRENTRECORD
				DoCmd_UnmarkRecord()
				mblnNewSearch = True

			Case mstrMENUKEY_DATA_TURNON_TAGGEDRECORDS
				DoCmd_UnmarkAllTaggedRecords()
				mblnNewSearch = True

			Case mstrMENUKEY_DATA_TURNON_UNTAGGEDRECORDS
				DoCmd_UnmarkAllUntaggedRecords()
				mblnNewSearch = True


			' Each TURNOFF key calls the matching Mark command, the mirror of the turn-on group.
			' Every branch in both groups raises mblnNewSearch.
			Case mstrMENUKEY_DATA_TURNOFF_ALLRECORDS
				DoCmd_MarkAllRecords()
				mblnNewSearch = True

			Case mstrMENUKEY_DATA_TURNOFF_CURRENTRECORD
				DoCmd_MarkRecord()
				mblnNewSearch = True

			Case mstrMENUKEY_DATA_TURNOFF_TAGGEDRECORDS
				DoCmd_MarkAllTaggedRecords()
				mblnNewSearch = True

			Case mstrMENUKEY_DATA_TURNOFF_UNTAGGEDRECORDS
				DoCmd_MarkAllUntaggedRecords()
				mblnNewSearch = True

			' Data popups try two targets in order. The first is the docked ucItemsView1, but only
			' when it shows constViewData and owns or contains focus. Exit Select after a hit
			' stops the second target from running the same command again.
			Case mstrMENUKEY_POPUP_DATA_EDIT
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewData Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						ucItemsView1.DoCmd_DataEdit()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

				' The second target is the optional separate mobjItemsView. It is used when that
				' view is not Nothing and shows constViewDataWindow, and unlike the first target
				' it needs no focus. If neither test passes, nothing runs and blnKeyHandled stays
				' False.
				If Not mobjItemsView Is Nothing Then
					If mobjItemsView.CurrentView() = genmViewCenterView.constViewDataWindow Then
						mobjItemsView.DoCmd_DataEdit()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Copying a cell value uses the same two-target order, calling DoCmd_DataCopy on
			' whichever view qualifies first.
			Case mstrMENUKEY_POPUP_DATA_COPYVALUE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewData Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						ucItemsView1.DoCmd_DataCopy()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

				If Not mobjItemsView Is Nothing Then
					If mobjItemsView.CurrentView() = genmViewCenterView.constViewDataWindow Then
						mobjItemsView.DoCmd_DataCopy()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Pasting a value follows the same order. The docked view wins whenever it shows data
			' and has focus, even if the other window also shows data.
			Case mstrMENUKEY_POPUP_DATA_PASTEVALUE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewData Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						ucItemsView1.DoCmd_DataPaste()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

				If Not mobjItemsView Is Nothing Then
					If mobjItemsView.CurrentView() = genmViewCenterView.constViewDataWindow Then
						mobjItemsView.DoCmd_DataPaste()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Clearing a value is the last of the four data popups built on the docked-then-window
			' pattern.
			Case mstrMENUKEY_POPUP_DATA_CLEAR
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewData Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						ucItemsView1.DoCmd_DataClear()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

				If Not mobjItemsView Is Nothing Then
					If mobjItemsView.CurrentView() = genmViewCenterView.constViewDataWindow Then
						mobjItemsView.DoCmd_DataClear()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If



			' The All and Done filters raise mblnNewSearch, but the Pending and Find filters below
			' do not, although all four call SetDataFilter on the docked view.
			Case mstrMENUKEY_POPUP_DATAFILTER_ALL
				ucItemsView1.SetDataFilter(genmNavPanelFilter.constFLTR_ALL)
				mblnNewSearch = True

			Case mstrMENUKEY_POPUP_DATAFILTER_PENDING
				ucItemsView1.SetDataFilter(genmNavPanelFilter.constFLTR_PENDING)

			Case mstrMENUKEY_POPUP_DATAFILTER_DONE
				ucItemsView1.SetDataFilter(genmNavPanelFilter.constFLTR_DONE)
				mblnNewSearch = True

			' Go-to-record opens a form owned by frmMain and touches no filter.
			Case mstrMENUKEY_POPUP_DATAFILTER_GOTO
				ShowGoToRecordForm()

			Case mstrMENUKEY_POPUP_DATAFILTER_FIND
				ucItemsView1.SetDataFilter(genmNavPanelFilter.constFLTR_FIND)

			' The image editor is licensed through constFID_TOOLS_IMAGEEDITOR. On success the
			' form-level DoCmd_ShowImageEditorForm runs and mblnNewSearch is raised.
			Case mstrMENUKEY_TOOLS_IMAGEEDITOR
				If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_TOOLS_IMAGEEDITOR).Value = genmFeaturePermissionType2.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_TOOLS_IMAGEEDITOR).Value = genmFeaturePermissionType2.constTrialOnly Then
					mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
					Exit Select
				End If
				DoCmd_ShowImageEditorForm()
				mblnNewSearch = True

			' Mouse recording uses the same licence pattern under constFID_TOOLS_RECORDMOUSE
			' before the form-level DoCmd_RecordMouse.
			Case mstrMENUKEY_TOOLS_RECORDMOUSE
				If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_TOOLS_RECORDMOUSE).Value = genmFeaturePermissionType2.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_TOOLS_RECORDMOUSE).Value = genmFeaturePermissionType2.constTrialOnly Then
					mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
					Exit Select
				End If

				DoCmd_RecordMouse()
				mblnNewSearch = True

			' Reports check BotMode before the licence. In BotMode the user therefore sees the
			' bot-mode warning even when the report feature would also be blocked. The report
			' itself is drawn by the session's target.
			Case mstrMENUKEY_REPORTS_PASSWORDS
				If mobjSession.BotMode Then
					MsgBox("Botflows can only be created or modified in Foxtrot RPA.", MsgBoxStyle.Exclamation, "Warning")
					Exit Select
				End If

				If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_REPORTS_PASSWORDS).Value = genmFeaturePermissionType2.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_REPORTS_PASSWORDS).Value = genmFeaturePermissionType2.constTrialOnly Then
					mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
					Exit Select
				End If

				' The passwords key asks for genmReportType.constREPORT_DATA, not a
				' passwords-specific report type.
				mobjSession.target.DisplayReport(genmReportType.constREPORT_DATA, False, "")

			' The task report repeats the BotMode-then-licence order under constFID_REPORTS_TASKS.
			Case mstrMENUKEY_REPORTS_TASKS
				If mobjSession.BotMode Then
					MsgBox("Botflows can only be created or modified in Foxtrot RPA.", MsgBoxStyle.Exclamation, "Warning")
					Exit Select
				End If
				If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_REPORTS_TASKS).Value = genmFeaturePermissionType2.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_REPORTS_TASKS).Value = genmFeaturePermissionType2.constTrialOnly Then
					mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
					Exit Select
				End If

				mobjSession.target.DisplayReport(genmReportType.constREPORT_TASK, False, "")

			' The variable report is the third copy of the same guard sequence, under
			' constFID_REPORTS_VARIABLES.
			Case mstrMENUKEY_REPORTS_VARIABLES
				If mobjSession.BotMode Then
					MsgBox("Botflows can only be created or modified in Foxtrot RPA.", MsgBoxStyle.Exclamation, "Warning")
					Exit Select
				End If
				If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_REPORTS_VARIABLES).Value = genmFeaturePermissionType2.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_REPORTS_VARIABLES).Value = genmFeaturePermissionType2.constTrialOnly Then
					mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
					Exit Select
				End If

				mobjSession.target.DisplayReport(genmReportType.constREPORT_VARIABLE, False, "")

			' Sidebars are toggled by passing the inverse of mblnShowSideBars. ShowSidebars is
			' expected to store the new state, otherwise the next click would request the same
			' state again.
			Case mstrMENUKEY_VIEW_SHOWSIDEBARS
				ShowSidebars(Not mblnShowSideBars)

			' Flips the session's StayOnTop setting. The editor-focus test in this handler reads
			' the Checked state of this same menu item.
			Case mstrMENUKEY_VIEW_STAYONTOP
				mobjSession.StayOnTop = Not mobjSession.StayOnTop

			Case mstrMENUKEY_VIEW_RESETWINDOW
				ResetWindow()


			' Help opens a topic given as a path relative to the help system.
			Case mstrMENUKEY_HELP_HELP
				mobjSession.ShowHelp("Overview/Foxtrot.htm")

			' The new-features item passes a full web address to the same ShowHelp call instead of
			' a topic path.
			Case mstrMENUKEY_HELP_NEWFEATURES
				mobjSession.ShowHelp("https://community.vendor.example/t5/Release-Notes/tkb-p/Release_Notes")

			Case mstrMENUKEY_HELP_CHECKFORUPDATES
				DoCmd_CheckForUpdates()

			Case mstrMENUKEY_HELP_ABOUT
				ShowAboutBox()

			' The blank-data popup reuses the two-target pattern for DoCmd_OpenData. Unlike the
			' Data menu's open command, neither target is checked against the constFID_OPEN_DATA
			' licence here.
			Case mstrMENUKEY_POPUP_BLANKDATA_OPENDATA
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewData Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						ucItemsView1.DoCmd_OpenData()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If
				If Not mobjItemsView Is Nothing Then
					If mobjItemsView.CurrentView() = genmViewCenterView.constViewDataWindow Then
						mobjItemsView.DoCmd_OpenData()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Email-account popups require the email-accounts view with focus, are gated by
			' constFID_CONNECTION_EMAIL_OFFICE_OAUTH, and show the constBF_FEATURE_EMAIL_V2
			' message rather than the generic one. The inner Exit Select after a successful add is
			' redundant but harmless, because no second target follows.
			Case mstrMENUKEY_POPUP_EMAILACCOUNT_ADD
				If ucItemsView1.CurrentView = genmViewCenterView.constViewEmailAccounts Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE_EMAIL_V2, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_AddEmail()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Adding an emulator connection checks constFID_EMULATOR_CONNECTION, which is a
			' different ID from the editor's quick-edit constFID_CONNECTION_EMULATOR.
			Case mstrMENUKEY_POPUP_EMULATORS_ADD
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewEmulatorConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_EMULATOR_CONNECTION).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_EMULATOR_CONNECTION).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_AddEmulatorConnection()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Adding an Excel connection follows the view, focus and licence order. The view test
			' runs first, so a blocked licence message appears only when the Excel view is showing
			' and focused.
			Case mstrMENUKEY_POPUP_EXCEL_ADD
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewExcel Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_EXCEL_CONNECTION).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_EXCEL_CONNECTION).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_AddExcelConnection()

						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The log view's add command creates a file template through DoCmd_AddFileTemplate and
			' is gated by constFID_LOG.
			Case mstrMENUKEY_POPUP_LOGS_ADD
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewLog Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_LOG).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_LOG).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_AddFileTemplate()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Tasks need only the view and focus test, with no licence check. The same holds for
			' every tasks and buttons popup in this handler.
			Case mstrMENUKEY_POPUP_TASKS_ADD
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewTasks Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						ucItemsView1.DoCmd_AddTask()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Variable commands are the only item-view popups with a second target. If the docked
			' view is not showing variables with focus, the separate mobjItemsView is tried next.
			Case mstrMENUKEY_POPUP_VARIABLES_ADD
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewVariables Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_AddVariable()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

				' The fallback repeats the constFID_VARIABLE licence check and, like the data
				' popups, does not require focus. A blocked licence on either target ends the
				' branch before the other target is tried.
				If Not mobjItemsView Is Nothing Then
					If mobjItemsView.CurrentView() = genmViewCenterView.constViewVariables Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						mobjItemsView.DoCmd_AddVariable()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If


			' FTP add uses constFID_FTP_CONNECTION under the same three-step guard.
			Case mstrMENUKEY_POPUP_FTP_ADD
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewFTPConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_FTP_CONNECTION).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_FTP_CONNECTION).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_AddFTPConnection()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Credentials are gated by constFID_CREDENTIAL for add, edit, delete, lock and unlock
			' alike.
			Case mstrMENUKEY_POPUP_CREDENTIALS_ADD
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewCredentials Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CREDENTIAL).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CREDENTIAL).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_AddCredential()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' PDF add is gated by constFID_PDF_CONNECTION.
			Case mstrMENUKEY_POPUP_PDF_ADD
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewPDFConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_PDF_CONNECTION).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_PDF_CONNECTION).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_AddPDFConnection()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The lists popup matches the constViewLookups view and is licensed through
			' constFID_LOOKUP.
			Case mstrMENUKEY_POPUP_LISTS_ADD
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewLookups Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_LOOKUP).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_LOOKUP).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_AddLookupList()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Buttons, like tasks, need only the view and focus test.
			Case mstrMENUKEY_POPUP_BUTTONS_ADD
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewButtons Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						ucItemsView1.DoCmd_AddButton()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' NWC add uses constFID_CONNECTION_NWC, the same ID as the editor's NWC quick-edit.
			Case mstrMENUKEY_POPUP_NWC_ADD
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewNWCConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_NWC).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_NWC).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_AddNWCConnection()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Slack add is licensed through constFID_CONNECTION_SLACK.
			Case mstrMENUKEY_POPUP_SLACK_ADD
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewSlackConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SLACK).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SLACK).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_AddSlackConnection()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' SQL add is licensed through constFID_CONNECTION_SQL and ends the add group.
			Case mstrMENUKEY_POPUP_SQL_ADD
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewSQLConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SQL).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SQL).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_AddSQLConnection()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Editing a task calls the task-specific DoCmd_EditTask, not the generic DoCmd_Edit
			' used by most other views.
			Case mstrMENUKEY_POPUP_TASKS_EDIT
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewTasks Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						ucItemsView1.DoCmd_EditTask()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Editing a variable uses DoCmd_Variable_Edit on the docked view first and on
			' mobjItemsView second. Each target has its own licence check.
			Case mstrMENUKEY_POPUP_VARIABLES_EDIT
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewVariables Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Variable_Edit()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

				If Not mobjItemsView Is Nothing Then
					If mobjItemsView.CurrentView() = genmViewCenterView.constViewVariables Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						mobjItemsView.DoCmd_Variable_Edit()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Editing an email account passes String.Empty to DoCmd_EditEmailAccount. The menu
			' path never passes an account name.
			Case mstrMENUKEY_POPUP_EMAILACCOUNT_EDIT
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewEmailAccounts Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE_EMAIL_V2, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_EditEmailAccount(String.Empty)
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' From emulators onward, most edit keys call the same parameterless DoCmd_Edit on the
			' docked view. The branches differ only in the view each one requires and the feature
			' ID it checks.
			Case mstrMENUKEY_POPUP_EMULATORS_EDIT
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewEmulatorConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_EMULATOR_CONNECTION).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_EMULATOR_CONNECTION).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Edit()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The Excel edit is gated by constFID_EXCEL_CONNECTION, matching the Excel add and
			' delete branches.
			Case mstrMENUKEY_POPUP_EXCEL_EDIT
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewExcel Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_EXCEL_CONNECTION).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_EXCEL_CONNECTION).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Edit()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The log edit is gated by constFID_LOG.
			Case mstrMENUKEY_POPUP_LOGS_EDIT
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewLog Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_LOG).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_LOG).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Edit()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The FTP edit is gated by constFID_FTP_CONNECTION.
			Case mstrMENUKEY_POPUP_FTP_EDIT
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewFTPConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_FTP_CONNECTION).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_FTP_CONNECTION).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Edit()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The list edit requires constViewLookups and constFID_LOOKUP.
			Case mstrMENUKEY_POPUP_LISTS_EDIT
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewLookups Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_LOOKUP).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_LOOKUP).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Edit()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The PDF edit is gated by constFID_PDF_CONNECTION.
			Case mstrMENUKEY_POPUP_PDF_EDIT
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewPDFConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_PDF_CONNECTION).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_PDF_CONNECTION).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")

							Exit Select
						End If
						ucItemsView1.DoCmd_Edit()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The button edit has no licence check, only the view and focus test.
			Case mstrMENUKEY_POPUP_BUTTONS_EDIT
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewButtons Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						ucItemsView1.DoCmd_Edit()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The credential edit is gated by constFID_CREDENTIAL.
			Case mstrMENUKEY_POPUP_CREDENTIALS_EDIT
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewCredentials Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CREDENTIAL).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CREDENTIAL).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Edit()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The NWC edit is gated by constFID_CONNECTION_NWC.
			Case mstrMENUKEY_POPUP_NWC_EDIT
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewNWCConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_NWC).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_NWC).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Edit()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The Slack edit is gated by constFID_CONNECTION_SLACK.
			Case mstrMENUKEY_POPUP_SLACK_EDIT
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewSlackConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SLACK).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SLACK).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Edit()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The SQL edit is gated by constFID_CONNECTION_SQL and is the last generic edit.
			Case mstrMENUKEY_POPUP_SQL_EDIT
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewSQLConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SQL).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SQL).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Edit()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If


			' Deleting an email account calls an account-specific method with String.Empty and
			' False. The other views share the generic DoCmd_Delete.
			Case mstrMENUKEY_POPUP_EMAILACCOUNT_DELETE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewEmailAccounts Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE_EMAIL_V2, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_DeleteEmailAccount(String.Empty, False)
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The delete branches keep the same order: view, focus, licence, then DoCmd_Delete on
			' the docked view, which removes what that view has selected.
			Case mstrMENUKEY_POPUP_EMULATORS_DELETE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewEmulatorConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_EMULATOR_CONNECTION).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_EMULATOR_CONNECTION).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Delete()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The Excel delete is gated by constFID_EXCEL_CONNECTION.
			Case mstrMENUKEY_POPUP_EXCEL_DELETE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewExcel Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_EXCEL_CONNECTION).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_EXCEL_CONNECTION).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Delete()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The task delete has no licence check.
			Case mstrMENUKEY_POPUP_TASKS_DELETE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewTasks Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						ucItemsView1.DoCmd_Delete()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Deleting a variable tries the docked view first.
			Case mstrMENUKEY_POPUP_VARIABLES_DELETE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewVariables Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Delete()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

				' The separate items window is tried next when it shows variables. Its licence
				' check is repeated, and it calls that window's own DoCmd_Delete.
				If Not mobjItemsView Is Nothing Then
					If mobjItemsView.CurrentView() = genmViewCenterView.constViewVariables Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						mobjItemsView.DoCmd_Delete()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The log delete is gated by constFID_LOG.
			Case mstrMENUKEY_POPUP_LOGS_DELETE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewLog Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_LOG).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_LOG).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Delete()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The FTP delete is gated by constFID_FTP_CONNECTION.
			Case mstrMENUKEY_POPUP_FTP_DELETE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewFTPConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_FTP_CONNECTION).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_FTP_CONNECTION).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Delete()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The list delete requires constViewLookups and constFID_LOOKUP.
			Case mstrMENUKEY_POPUP_LISTS_DELETE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewLookups Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_LOOKUP).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_LOOKUP).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Delete()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The PDF delete is gated by constFID_PDF_CONNECTION.
			Case mstrMENUKEY_POPUP_PDF_DELETE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewPDFConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_PDF_CONNECTION).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_PDF_CONNECTION).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Delete()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The button delete has only the view and focus test.
			Case mstrMENUKEY_POPUP_BUTTONS_DELETE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewButtons Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						ucItemsView1.DoCmd_Delete()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The credential delete is gated by constFID_CREDENTIAL.
			Case mstrMENUKEY_POPUP_CREDENTIALS_DELETE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewCredentials Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CREDENTIAL).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CREDENTIAL).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Delete()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The NWC delete is gated by constFID_CONNECTION_NWC.
			Case mstrMENUKEY_POPUP_NWC_DELETE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewNWCConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_NWC).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_NWC).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Delete()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The Slack delete is gated by constFID_CONNECTION_SLACK.
			Case mstrMENUKEY_POPUP_SLACK_DELETE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewSlackConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SLACK).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SLACK).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Delete()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The SQL delete is gated by constFID_CONNECTION_SQL.
			Case mstrMENUKEY_POPUP_SQL_DELETE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewSQLConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SQL).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SQL).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Delete()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Duplicating an email account uses the generic DoCmd_Duplicate, unlike edit and
			' delete. It keeps the OAuth feature check and the EMAIL_V2 blocked message.
			Case mstrMENUKEY_POPUP_EMAILACCOUNT_DUPLICATE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewEmailAccounts Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE_EMAIL_V2, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Duplicate()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The duplicate branches copy the delete branches exactly, with DoCmd_Duplicate as the
			' final call.
			Case mstrMENUKEY_POPUP_EMULATORS_DUPLICATE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewEmulatorConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_EMULATOR_CONNECTION).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_EMULATOR_CONNECTION).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Duplicate()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The Excel duplicate is gated by constFID_EXCEL_CONNECTION.
			Case mstrMENUKEY_POPUP_EXCEL_DUPLICATE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewExcel Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_EXCEL_CONNECTION).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_EXCEL_CONNECTION).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Duplicate()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The task duplicate has no licence check.
			Case mstrMENUKEY_POPUP_TASKS_DUPLICATE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewTasks Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						ucItemsView1.DoCmd_Duplicate()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Duplicating a variable tries the docked view, then falls back to mobjItemsView.
			Case mstrMENUKEY_POPUP_VARIABLES_DUPLICATE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewVariables Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Duplicate()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

				' In the fallback, the duplicate runs in the separate window without any focus
				' requirement.
				If Not mobjItemsView Is Nothing Then
					If mobjItemsView.CurrentView() = genmViewCenterView.constViewVariables Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						mobjItemsView.DoCmd_Duplicate()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The log duplicate is gated by constFID_LOG.
			Case mstrMENUKEY_POPUP_LOGS_DUPLICATE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewLog Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_LOG).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_LOG).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Duplicate()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The FTP duplicate is gated by constFID_FTP_CONNECTION.
			Case mstrMENUKEY_POPUP_FTP_DUPLICATE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewFTPConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_FTP_CONNECTION).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_FTP_CONNECTION).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Duplicate()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The list duplicate is gated by constFID_LOOKUP.
			Case mstrMENUKEY_POPUP_LISTS_DUPLICATE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewLookups Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_LOOKUP).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_LOOKUP).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Duplicate()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The NWC duplicate is gated by constFID_CONNECTION_NWC.
			Case mstrMENUKEY_POPUP_NWC_DUPLICATE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewNWCConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_NWC).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_NWC).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Duplicate()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The PDF duplicate is gated by constFID_PDF_CONNECTION.
			Case mstrMENUKEY_POPUP_PDF_DUPLICATE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewPDFConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_PDF_CONNECTION).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_PDF_CONNECTION).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Duplicate()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The Slack duplicate is gated by constFID_CONNECTION_SLACK.
			Case mstrMENUKEY_POPUP_SLACK_DUPLICATE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewSlackConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SLACK).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SLACK).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Duplicate()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The SQL duplicate is gated by constFID_CONNECTION_SQL.
			Case mstrMENUKEY_POPUP_SQL_DUPLICATE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewSQLConnections Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SQL).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_SQL).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Duplicate()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Variable value commands (copy, paste and clear) use the two-target pattern with
			' variable-specific DoCmd methods rather than the generic data-cell ones.
			Case mstrMENUKEY_POPUP_VARIABLES_COPYVALUE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewVariables Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Variable_CopyValue()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

				' The fallback copy runs in mobjItemsView when it shows variables.
				If Not mobjItemsView Is Nothing Then
					If mobjItemsView.CurrentView() = genmViewCenterView.constViewVariables Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						mobjItemsView.DoCmd_Variable_CopyValue()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Pasting a variable value checks the docked view, then the separate window. Each has
			' its own licence check.
			Case mstrMENUKEY_POPUP_VARIABLES_PASTEVALUE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewVariables Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Variable_PasteValue()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

				' The fallback paste runs in mobjItemsView.
				If Not mobjItemsView Is Nothing Then
					If mobjItemsView.CurrentView() = genmViewCenterView.constViewVariables Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						mobjItemsView.DoCmd_Variable_PasteValue()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Clearing a variable value calls DoCmd_Variable_ClearValue, which is separate from
			' the data popup's DoCmd_DataClear.
			Case mstrMENUKEY_POPUP_VARIABLES_CLEAR
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewVariables Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Variable_ClearValue()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

				' The fallback clear runs in mobjItemsView and is the last two-target branch.
				If Not mobjItemsView Is Nothing Then
					If mobjItemsView.CurrentView() = genmViewCenterView.constViewVariables Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_VARIABLE).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						mobjItemsView.DoCmd_Variable_ClearValue()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Setting the startup task needs only the tasks view with focus. No licence is
			' checked.
			Case mstrMENUKEY_POPUP_TASKS_STARTHERE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewTasks Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						ucItemsView1.DoCmd_Tasks_SetStartupTask()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Only the variants that turn a role on are licensed: error, before and after tasks
			' each use a genmFeaturePermissionType2 check. The matching turn-off keys call the
			' same method with False and skip the check, so a user whose licence was reduced can
			' still remove the role.
			Case mstrMENUKEY_POPUP_TASKS_RUNONERROR
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewTasks Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_TASK_SETASERROR).Value = genmFeaturePermissionType2.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_TASK_SETASERROR).Value = genmFeaturePermissionType2.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If

						ucItemsView1.DoCmd_Tasks_SetErrorTask(True)
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The turn-off variant needs no licence check.
			Case mstrMENUKEY_POPUP_TASKS_DONTRUNONERROR
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewTasks Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						ucItemsView1.DoCmd_Tasks_SetErrorTask(False)
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The before-task role is licensed through constFID_TASK_SETASBEFORE.
			Case mstrMENUKEY_POPUP_TASKS_RUNBEFORE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewTasks Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_TASK_SETASBEFORE).Value = genmFeaturePermissionType2.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_TASK_SETASBEFORE).Value = genmFeaturePermissionType2.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If

						ucItemsView1.DoCmd_Tasks_SetBeforeTask(True)
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Removing the before-task role needs no licence.
			Case mstrMENUKEY_POPUP_TASKS_DONTRUNBEFORE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewTasks Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						ucItemsView1.DoCmd_Tasks_SetBeforeTask(False)
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The after-task role is licensed through constFID_TASK_SETASAFTER.
			Case mstrMENUKEY_POPUP_TASKS_RUNAFTER
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewTasks Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_TASK_SETASAFTER).Value = genmFeaturePermissionType2.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_TASK_SETASAFTER).Value = genmFeaturePermissionType2.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If

						ucItemsView1.DoCmd_Tasks_SetAfterTask(True)
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Removing the after-task role needs no licence.
			Case mstrMENUKEY_POPUP_TASKS_DONTRUNAFTER
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewTasks Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						ucItemsView1.DoCmd_Tasks_SetAfterTask(False)
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Marking messages read or unread acts on the messages selected in the email-accounts
			' view. True means read, False means unread.
			Case mstrMENUKEY_POPUP_EMAILMESSAGE_MARKREAD
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewEmailAccounts Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE_EMAIL_V2, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_MarkSelectedEmailMessages(True)
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			Case mstrMENUKEY_POPUP_EMAILMESSAGE_MARKUNREAD
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewEmailAccounts Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE_EMAIL_V2, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_MarkSelectedEmailMessages(False)
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Disabling toggles against the menu item's current checkmark. If the item is checked,
			' False is passed; if unchecked, True is passed. The checkmark must therefore reflect
			' the selected messages before the click.
			Case mstrMENUKEY_POPUP_EMAILMESSAGE_DISABLE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewEmailAccounts Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE_EMAIL_V2, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_DisableSelectedEmailMessages(Not tbrMain.MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_DISABLE).Checked)
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Deleting from the popup passes False. The permanent-delete hotkey below calls the
			' same method with True, and the two keys differ only in that argument.
			Case mstrMENUKEY_POPUP_EMAILMESSAGE_DELETE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewEmailAccounts Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE_EMAIL_V2, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_DeleteSelectedEmailMessages(False)
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' The two placeholder keys only run the email licence check. When the licence allows
			' the feature, nothing else happens and blnKeyHandled stays False.
			Case mstrMENUKEY_POPUP_EMAILMESSAGE_DELETEDPLACEHOLDER
				If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constTrialOnly Then
					mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE_EMAIL_V2, "")
					Exit Select
				End If

			Case mstrMENUKEY_POPUP_EMAILMESSAGE_MOVEDPLACEHOLDER
				If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constTrialOnly Then
					mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE_EMAIL_V2, "")
					Exit Select
				End If

			' Permanent deletion passes True and is reachable only through its hotkey. Its guards
			' match the other email-message branches.
			Case mstrMENUKEY_HOTKEYS_PERMANENTLYDELETEMAILMESSAGE
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewEmailAccounts Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE_EMAIL_V2, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_DeleteSelectedEmailMessages(True)
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Message details and account details both need the email view with focus and the
			' OAuth feature.
			Case mstrMENUKEY_POPUP_EMAILMESSAGE_DETAILS
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewEmailAccounts Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE_EMAIL_V2, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_ShowEmailMessageDetails()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Account details open for the docked view's current account. No identifier is passed.
			Case mstrMENUKEY_POPUP_EMAILACCOUNT_DETAILS
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewEmailAccounts Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CONNECTION_EMAIL_OFFICE_OAUTH).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE_EMAIL_V2, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_ShowEmailAccountDetails()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Locking and unlocking credentials are separate keys, each licensed through
			' constFID_CREDENTIAL.
			Case mstrMENUKEY_POPUP_CREDENTIALS_LOCK
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewCredentials Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CREDENTIAL).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CREDENTIAL).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Credential_Lock()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If

			' Unlocking uses the same guard as locking.
			Case mstrMENUKEY_POPUP_CREDENTIALS_UNLOCK
				If ucItemsView1.CurrentView() = genmViewCenterView.constViewCredentials Then
					If ucItemsView1.HasFocus OrElse ucItemsView1.ContainsFocus Then
						If mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CREDENTIAL).Value = genmFeaturePermissionType3.constNotAvailable OrElse mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.constFID_CREDENTIAL).Value = genmFeaturePermissionType3.constTrialOnly Then
							mobjSession.LicenseActivationHelper.Edition.ShowBlockedFeatureMsg(genmBlockableFeatures.constBF_FEATURE, "")
							Exit Select
						End If
						ucItemsView1.DoCmd_Credential_Unlock()
						blnKeyHandled = True
						mblnNewSearch = True
						Exit Select
					End If
				End If


			' The diagnostics hotkey cycles the mode. OFF or ONALTTAB goes to ONALTDIAG, and any
			' other mode, including ONALTDIAG itself, goes back to OFF. So pressing it twice from
			' OFF ends at OFF, and from ONALTTAB ends at OFF as well.
			Case mstrMENUKEY_HOTKEYS_DIAGNOSTICS
				Select Case mobjDiag.DiagToolsMode
					Case genmDiagToolsMode.constDIAG_TOOLS_OFF, genmDiagToolsMode.constDIAG_TOOLS_ONALTTAB
						mobjDiag.DiagToolsMode = genmDiagToolsMode.constDIAG_TOOLS_ONALTDIAG
					Case Else
						mobjDiag.DiagToolsMode = genmDiagToolsMode.constDIAG_TOOLS_OFF
				End Select

			' The master refresh hotkey calls RefreshAll with True.
			Case mstrMENUKEY_HOTKEYS_MASTERREFRESH
				RefreshAll(True)

			' The three experience-level hotkeys each pass one genmExperienceLevel value to
			' ApplyExperienceLevel.
			Case mstrMENUKEY_HOTKEYS_BEGINNERMODE
				ApplyExperienceLevel(genmExperienceLevel.constEXPERIENCE_AMATEUR)

			Case mstrMENUKEY_HOTKEYS_PROFESSIONALMODE
				ApplyExperienceLevel(genmExperienceLevel.constEXPERIENCE_PROFESSIONAL)

			Case mstrMENUKEY_HOTKEYS_EXPERTMODE
				ApplyExperienceLevel(genmExperienceLevel.constEXPERIENCE_EXPERT)

			' The execute hotkeys go directly to the run bar, with no focus, BotMode or licence
			' check.
			Case mstrMENUKEY_HOTKEYS_EXECUTESCRIPT
				ucRunBar1.ExecuteScript()

			Case mstrMENUKEY_HOTKEYS_EXECUTESTEP
				ucRunBar1.ExecuteStep()

			' Unmatched keys are not treated as errors. Only a diagnostic message with the key
			' text is printed, and blnKeyHandled stays False.
			Case Else
				modDiag.MyPrintMsg(MethodBase.GetCurrentMethod, "tbrMain_MenuItemClicked() -> UNHANDLED KEY: '" & strKey & "'")

		End Select

		' Every path reaches this point, whether through a completed branch or an Exit Select.
		' Errors are ignored from here on, so the clean-up below cannot send control back into the
		' handler.
		On Error Resume Next

		' The editor focus flag is valid for one click only. Clearing it here means a later editor
		' command needs a fresh flag or real focus.
		mblnTaskEditorHasFocus = False

		' Leaves before the label so that normal completion does not fall into the error logging.
		Exit Sub


' Logs the failing method, error number and description through modDiag.
ErrorHandler:
		Call modDiag.MyPrintErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		' Resume Next continues with the statement after the one that failed. Inside a branch this
		' still runs the following blnKeyHandled and mblnNewSearch assignments, and the flow then
		' reaches the clean-up as usual.
		Resume Next

	End Sub

End Class
