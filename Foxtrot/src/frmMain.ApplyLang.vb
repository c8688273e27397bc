' Sets the text of every menu and popup-menu entry that the main form's toolbar owns by looking up
' each caption through the session's Lang method with the current language. Entries guarded by
' mblnBotMode are only relabelled when the form is not in bot mode, so in bot mode those entries
' keep whatever text they already had. After the captions, an account panel that has been created
' is refreshed. The routine does nothing until a session exists, so it has to run after
' mobjSession is assigned. Any error is logged and skipped, so one bad entry never stops the rest
' from being relabelled.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports FOXEnum
Imports FOXCommonControls.modCommonControls
Imports FOXTechRPABot.clsLogon
Imports FOXProject.modINIDB
Imports FOXConstants.modConstants
Imports FOXLanguage.modLanguage
Imports FOXTechHllapi.modHLLAPI
Imports FOXTechSAP.modSAP
Imports FOXControls.modControls
Imports FOXControls.modToolStrip
Imports FOXThemes.modThemes
Imports FOXControls.modExtendedTools
Imports FOXControls.clsExtendedMenu
Imports FOXControls.clsExtendedToolbarButton
Imports FOXProject.modProject
Imports FOXProject.modProjectCompile
Imports FOXThemes.clsTheme
Imports FOXDiag.modDiag
Imports FOXWin32.modWin32
Imports FOXProject.modLock
Imports FOXProject.modBackup
Imports FOXCollection.modCollection

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Relabels the toolbar and its menus. It can be called again whenever the captions need to be
	''' reapplied, because each call simply overwrites the Text of the same keyed entries with a
	''' fresh lookup.
	''' </summary>
	Private Sub ApplyLang()

		' Any error raised by a lookup or a caption assignment below jumps to ErrorHandler. That
		' handler logs the error and resumes at the next statement, so the error costs only the
		' one caption whose line failed.
		On Error GoTo ErrorHandler
		
		' Without a session there is nothing to look captions up from. The routine leaves before
		' touching any entry, so every caption keeps its current text and no error is logged.
		If mobjSession Is Nothing Then Exit Sub
		
		' Every caption below is set on the toolbar's own collection. Top-level headers are
		' reached through .Item and the entries under them through .MenuItem, each by its key
		' constant.
		With tbrMain
			
			' Each lookup passes the same genmLanguage.Current value. Every caption therefore
			' comes from one language setting, whatever Lang resolves that to.
			.Item(mstrMENUKEY_RETURNTOPROJECT).Text = mobjSession.Lang("MAINFORM_MENU_RETURNTOBOTFLOW", genmLanguage.Current)
			
			' Captions are grouped by the menu they belong to: the header first, then its entries.
			' Reordering lines within a group changes nothing, because each assignment is
			' independent of the others.
			.Item(mstrMENUKEY_PROJECT).Text = mobjSession.Lang("MAINFORM_MENU_BOTFLOW", genmLanguage.Current)
			' Entries behind If Not mblnBotMode are relabelled only outside bot mode. For example,
			' with mblnBotMode True this line is skipped while the next one still runs, so Open
			' gets the translated text and New keeps its previous caption.
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_PROJECT_NEWPROJECT).Text = mobjSession.Lang("MAINFORM_MENU_BOTFLOW_NEWBOTFLOW", genmLanguage.Current) & "..."
			' The ellipsis is appended in code after the lookup, so language strings for these
			' keys are expected without one. If a lookup returns "Open", the caption becomes
			' "Open..."; a translation that already ended in "..." would show it twice.
			.MenuItem(mstrMENUKEY_PROJECT_OPENPROJECT).Text = mobjSession.Lang("MAINFORM_MENU_BOTFLOW_OPENBOTFLOW", genmLanguage.Current) & "..."
			.MenuItem(mstrMENUKEY_PROJECT_CLOSEPROJECT).Text = mobjSession.Lang("MAINFORM_MENU_BOTFLOW_CLOSEBOTFLOW", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_PROJECT_SAVE).Text = mobjSession.Lang("MAINFORM_MENU_BOTFLOW_SAVE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_PROJECT_SAVEAS).Text = mobjSession.Lang("MAINFORM_MENU_BOTFLOW_SAVEAS", genmLanguage.Current) & "..."
			.MenuItem(mstrMENUKEY_PROJECT_EXIT).Text = mobjSession.Lang("MAINFORM_MENU_BOTFLOW_EXIT", genmLanguage.Current)
			
			' The Edit header is relabelled in both modes, but most of its entries are guarded by
			' mblnBotMode. In bot mode only the loop entries and Go Here get new text.
			.Item(mstrMENUKEY_EDIT).Text = mobjSession.Lang("MAINFORM_MENU_EDIT", genmLanguage.Current)
			' A caption from a guarded line keeps its previous text in bot mode. Any code that
			' reads these captions back must not assume they are translated there.
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_EDIT_EDIT).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_EDIT", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_EDIT_QUICKEDIT).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_QUICKEDIT", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_EDIT_NOTE).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_NOTE", genmLanguage.Current) & "..."
			' The loop entries are not guarded, so they are relabelled in bot mode as well as in
			' normal mode.
			.MenuItem(mstrMENUKEY_EDIT_LOOP).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_LOOP", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_EDIT_LOOP_RESTARTLOOP).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_LOOP_RESTARTLOOP", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_EDIT_LOOP_PREVIOUSLOOP).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_LOOP_PREVIOUSLOOP", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_EDIT_LOOP_NEXTLOOP).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_LOOP_NEXTLOOP", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_EDIT_LOOP_LASTLOOP).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_LOOP_LASTLOOP", genmLanguage.Current)
			' Go To Loop is the only loop entry that gets an appended ellipsis.
			.MenuItem(mstrMENUKEY_EDIT_LOOP_GOTOLOOP).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_LOOP_GOTOLOOP", genmLanguage.Current) & "..."
			' The colour header and its No Colour entry are both guarded, so they change together
			' or not at all.
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_EDIT_COLOR).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_COLOR", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_EDIT_COLOR_NOCOLOR).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_COLOR_NOCOLOR", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_EDIT_CUT).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_CUT", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_EDIT_COPY).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_COPY", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_EDIT_PASTE).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_PASTE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_EDIT_DELETE).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_DELETE", genmLanguage.Current)
			' Go Here is not guarded, unlike the editing entries around it, so it is relabelled in
			' both modes.
			.MenuItem(mstrMENUKEY_EDIT_GOHERE).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_GOHERE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_EDIT_DISABLE).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_DISABLE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_EDIT_LOCK).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_LOCK", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_EDIT_BOOKMARK).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_BOOKMARK", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_EDIT_BREAKPOINT).Text = mobjSession.Lang("MAINFORM_MENU_EDIT_BREAKPOINT", genmLanguage.Current)
			
			' The whole Data menu and its Turn On and Turn Off submenus are relabelled in both
			' modes. Each submenu header is set with .MenuItem just like the entries under it.
			.Item(mstrMENUKEY_DATA).Text = mobjSession.Lang("MAINFORM_MENU_DATA", genmLanguage.Current)
			' Both open entries take an ellipsis, but Close Data does not.
			.MenuItem(mstrMENUKEY_DATA_OPENDATA).Text = mobjSession.Lang("MAINFORM_MENU_DATA_OPENDATA", genmLanguage.Current) & "..."
			.MenuItem(mstrMENUKEY_DATA_OPENSQL).Text = mobjSession.Lang("MAINFORM_MENU_DATA_OPENSQL", genmLanguage.Current) & "..."
			.MenuItem(mstrMENUKEY_DATA_CLOSEDATA).Text = mobjSession.Lang("MAINFORM_MENU_DATA_CLOSEDATA", genmLanguage.Current)
			' The Turn On and Turn Off groups mirror each other: all records, current, tagged and
			' untagged. A fifth option would need a line in both groups.
			.MenuItem(mstrMENUKEY_DATA_TURNON).Text = mobjSession.Lang("MAINFORM_MENU_DATA_TURNON", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_DATA_TURNON_ALLRECORDS).Text = mobjSession.Lang("MAINFORM_MENU_DATA_TURNON_ALLRECORDS", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_DATA_TURNON_CURRENTRECORD).Text = mobjSession.Lang("MAINFORM_MENU_DATA_TURNON_CURRENTRECORD", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_DATA_TURNON_TAGGEDRECORDS).Text = mobjSession.Lang("MAINFORM_MENU_DATA_TURNON_TAGGEDRECORDS", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_DATA_TURNON_UNTAGGEDRECORDS).Text = mobjSession.Lang("MAINFORM_MENU_DATA_TURNON_UNTAGGEDRECORDS", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_DATA_TURNOFF).Text = mobjSession.Lang("MAINFORM_MENU_DATA_TURNOFF", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_DATA_TURNOFF_ALLRECORDS).Text = mobjSession.Lang("MAINFORM_MENU_DATA_TURNOFF_ALLRECORDS", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_DATA_TURNOFF_CURRENTRECORD).Text = mobjSession.Lang("MAINFORM_MENU_DATA_TURNOFF_CURRENTRECORD", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_DATA_TURNOFF_TAGGEDRECORDS).Text = mobjSession.Lang("MAINFORM_MENU_DATA_TURNOFF_TAGGEDRECORDS", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_DATA_TURNOFF_UNTAGGEDRECORDS).Text = mobjSession.Lang("MAINFORM_MENU_DATA_TURNOFF_UNTAGGEDRECORDS", genmLanguage.Current)
			
			' This header is found by the literal key "mnuTools" rather than a key constant.
			' Renaming that toolbar item therefore means editing this string as well.
			.Item("mnuTools").Text = mobjSession.Lang("MAINFORM_MENU_TOOLS", genmLanguage.Current)
			' The image editor entry is relabelled in both modes; Record Mouse below is guarded.
			.MenuItem(mstrMENUKEY_TOOLS_IMAGEEDITOR).Text = mobjSession.Lang("MAINFORM_MENU_TOOLS_IMAGEEDITOR", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_TOOLS_RECORDMOUSE).Text = mobjSession.Lang("MAINFORM_MENU_TOOLS_RECORDMOUSE", genmLanguage.Current) & "..."
			
			' The Reports header and all three of its entries are guarded. In bot mode the whole
			' menu keeps its previous captions.
			If Not mblnBotMode Then .Item(mstrMENUKEY_REPORTS).Text = mobjSession.Lang("MAINFORM_MENU_REPORTS", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_REPORTS_PASSWORDS).Text = mobjSession.Lang("MAINFORM_MENU_REPORTS_PASSWORDS", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_REPORTS_TASKS).Text = mobjSession.Lang("MAINFORM_MENU_REPORTS_TASKS", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_REPORTS_VARIABLES).Text = mobjSession.Lang("MAINFORM_MENU_REPORTS_VARIABLES", genmLanguage.Current) & "..."
			
			' View entries are not guarded. None of them takes an ellipsis.
			.Item(mstrMENUKEY_VIEW).Text = mobjSession.Lang("MAINFORM_MENU_VIEW", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_VIEW_SHOWSIDEBARS).Text = mobjSession.Lang("MAINFORM_MENU_VIEW_SHOWSIDEBARS", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_VIEW_STAYONTOP).Text = mobjSession.Lang("MAINFORM_MENU_VIEW_STAYONTOP", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_VIEW_RESETWINDOW).Text = mobjSession.Lang("MAINFORM_MENU_VIEW_RESETWINDOW", genmLanguage.Current)
			
			' Every Help entry takes an ellipsis, and all of them are relabelled in both modes.
			.Item(mstrMENUKEY_HELP).Text = mobjSession.Lang("MAINFORM_MENU_HELP", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_HELP_HELP).Text = mobjSession.Lang("MAINFORM_MENU_HELP_HELP", genmLanguage.Current) & "..."
			.MenuItem(mstrMENUKEY_HELP_NEWFEATURES).Text = mobjSession.Lang("MAINFORM_MENU_HELP_NEWFEATURES", genmLanguage.Current) & "..."
			.MenuItem(mstrMENUKEY_HELP_CHECKFORUPDATES).Text = mobjSession.Lang("MAINFORM_MENU_HELP_CHECKFORUPDATES", genmLanguage.Current) & "..."
			.MenuItem(mstrMENUKEY_HELP_ABOUT).Text = mobjSession.Lang("MAINFORM_MENU_HELP_ABOUT", genmLanguage.Current) & "..."
			
			' Only the Account header is relabelled here. Its contents are handled by the account
			' panel refresh that follows the With block.
			.Item(mstrMENUKEY_ACCOUNT).Text = mobjSession.Lang("MAINFORM_MENU_ACCOUNT", genmLanguage.Current)
			
			' The popup-menu entries from here on live in the same toolbar collection and are
			' reached with .MenuItem like ordinary menu entries. Their keys come from the
			' POPUPMENU_ group of language strings.
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_BUTTONS_ADD).Text = mobjSession.Lang("POPUPMENU_BUTTONS_ADD", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_BUTTONS_EDIT).Text = mobjSession.Lang("POPUPMENU_BUTTONS_EDIT", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_BUTTONS_DELETE).Text = mobjSession.Lang("POPUPMENU_BUTTONS_DELETE", genmLanguage.Current)
			
			' The open-data popup entry is relabelled in both modes. It uses its own key and
			' language string, separate from the Data menu's Open Data.
			.MenuItem(mstrMENUKEY_POPUP_BLANKDATA_OPENDATA).Text = mobjSession.Lang("POPUPMENU_BLANKDATA_OPENDATA", genmLanguage.Current) & "..."
			
			' The data popup entries are not guarded. Edit takes an ellipsis, while Copy, Paste
			' and Clear act without one.
			.MenuItem(mstrMENUKEY_POPUP_DATA_EDIT).Text = mobjSession.Lang("POPUPMENU_DATA_EDIT", genmLanguage.Current) & "..."
			.MenuItem(mstrMENUKEY_POPUP_DATA_COPYVALUE).Text = mobjSession.Lang("POPUPMENU_DATA_COPYVALUE", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_POPUP_DATA_PASTEVALUE).Text = mobjSession.Lang("POPUPMENU_DATA_PASTEVALUE", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_POPUP_DATA_CLEAR).Text = mobjSession.Lang("POPUPMENU_DATA_CLEAR", genmLanguage.Current)
			
			' The data filter entries are relabelled in both modes. Only Go To takes an ellipsis.
			.MenuItem(mstrMENUKEY_POPUP_DATAFILTER_ALL).Text = mobjSession.Lang("POPUPMENU_DATAFILTER_ALL", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_POPUP_DATAFILTER_PENDING).Text = mobjSession.Lang("POPUPMENU_DATAFILTER_PENDING", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_POPUP_DATAFILTER_DONE).Text = mobjSession.Lang("POPUPMENU_DATAFILTER_DONE", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_POPUP_DATAFILTER_FIND).Text = mobjSession.Lang("POPUPMENU_DATAFILTER_FIND", genmLanguage.Current)
			.MenuItem(mstrMENUKEY_POPUP_DATAFILTER_GOTO).Text = mobjSession.Lang("POPUPMENU_DATAFILTER_GOTO", genmLanguage.Current) & "..."
			
			' Most of the item popups below follow one pattern: Add, Edit and Duplicate take an
			' ellipsis and Delete does not, all guarded by mblnBotMode. A new popup group should
			' follow the same pattern.
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_ADD).Text = mobjSession.Lang("POPUPMENU_EMAILACCOUNT_ADD", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_EDIT).Text = mobjSession.Lang("POPUPMENU_EMAILACCOUNT_EDIT", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_DELETE).Text = mobjSession.Lang("POPUPMENU_EMAILACCOUNT_DELETE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_DUPLICATE).Text = mobjSession.Lang("POPUPMENU_EMAILACCOUNT_DUPLICATE", genmLanguage.Current) & "..."
			
			' None of the email message entries takes an ellipsis.
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_MARKREAD).Text = mobjSession.Lang("POPUPMENU_EMAILMESSAGE_MARKREAD", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_MARKUNREAD).Text = mobjSession.Lang("POPUPMENU_EMAILMESSAGE_MARKUNREAD", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_DISABLE).Text = mobjSession.Lang("POPUPMENU_EMAILMESSAGE_DISABLE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_DELETE).Text = mobjSession.Lang("POPUPMENU_EMAILMESSAGE_DELETE", genmLanguage.Current)
			' Both placeholder entries take their text from their own language keys, just like the
			' other entries.
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_DELETEDPLACEHOLDER).Text = mobjSession.Lang("POPUPMENU_EMAILMESSAGE_DELETEDPLACEHOLDER", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_MOVEDPLACEHOLDER).Text = mobjSession.Lang("POPUPMENU_EMAILMESSAGE_MOVEDPLACEHOLDER", genmLanguage.Current)
			
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EMULATORS_ADD).Text = mobjSession.Lang("POPUPMENU_EMULATORS_ADD", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EMULATORS_EDIT).Text = mobjSession.Lang("POPUPMENU_EMULATORS_EDIT", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EMULATORS_DELETE).Text = mobjSession.Lang("POPUPMENU_EMULATORS_DELETE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EMULATORS_DUPLICATE).Text = mobjSession.Lang("POPUPMENU_EMULATORS_DUPLICATE", genmLanguage.Current) & "..."
			
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EXCEL_ADD).Text = mobjSession.Lang("POPUPMENU_EXCEL_ADD", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EXCEL_EDIT).Text = mobjSession.Lang("POPUPMENU_EXCEL_EDIT", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EXCEL_DELETE).Text = mobjSession.Lang("POPUPMENU_EXCEL_DELETE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_EXCEL_DUPLICATE).Text = mobjSession.Lang("POPUPMENU_EXCEL_DUPLICATE", genmLanguage.Current) & "..."
			
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_FTP_ADD).Text = mobjSession.Lang("POPUPMENU_FTP_ADD", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_FTP_EDIT).Text = mobjSession.Lang("POPUPMENU_FTP_EDIT", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_FTP_DELETE).Text = mobjSession.Lang("POPUPMENU_FTP_DELETE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_FTP_DUPLICATE).Text = mobjSession.Lang("POPUPMENU_FTP_DUPLICATE", genmLanguage.Current) & "..."
			
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_LISTS_ADD).Text = mobjSession.Lang("POPUPMENU_LISTS_ADD", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_LISTS_EDIT).Text = mobjSession.Lang("POPUPMENU_LISTS_EDIT", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_LISTS_DELETE).Text = mobjSession.Lang("POPUPMENU_LISTS_DELETE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_LISTS_DUPLICATE).Text = mobjSession.Lang("POPUPMENU_LISTS_DUPLICATE", genmLanguage.Current) & "..."
			
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_LOGS_ADD).Text = mobjSession.Lang("POPUPMENU_LOGS_ADD", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_LOGS_EDIT).Text = mobjSession.Lang("POPUPMENU_LOGS_EDIT", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_LOGS_DELETE).Text = mobjSession.Lang("POPUPMENU_LOGS_DELETE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_LOGS_DUPLICATE).Text = mobjSession.Lang("POPUPMENU_LOGS_DUPLICATE", genmLanguage.Current) & "..."
			
			' In the credentials popup, Unlock takes an ellipsis but Lock does not. There is also
			' no Duplicate entry in this group.
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_LOCK).Text = mobjSession.Lang("POPUPMENU_CREDENTIALS_LOCK", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_UNLOCK).Text = mobjSession.Lang("POPUPMENU_CREDENTIALS_UNLOCK", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_ADD).Text = mobjSession.Lang("POPUPMENU_CREDENTIALS_ADD", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_EDIT).Text = mobjSession.Lang("POPUPMENU_CREDENTIALS_EDIT", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_DELETE).Text = mobjSession.Lang("POPUPMENU_CREDENTIALS_DELETE", genmLanguage.Current)
			
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_NWC_ADD).Text = mobjSession.Lang("POPUPMENU_NWC_ADD", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_NWC_EDIT).Text = mobjSession.Lang("POPUPMENU_NWC_EDIT", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_NWC_DELETE).Text = mobjSession.Lang("POPUPMENU_NWC_DELETE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_NWC_DUPLICATE).Text = mobjSession.Lang("POPUPMENU_NWC_DUPLICATE", genmLanguage.Current) & "..."
			
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_PDF_ADD).Text = mobjSession.Lang("POPUPMENU_PDF_ADD", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_PDF_EDIT).Text = mobjSession.Lang("POPUPMENU_PDF_EDIT", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_PDF_DELETE).Text = mobjSession.Lang("POPUPMENU_PDF_DELETE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_PDF_DUPLICATE).Text = mobjSession.Lang("POPUPMENU_PDF_DUPLICATE", genmLanguage.Current) & "..."
			
			' The recent-list popup has two entries, and the recent-item popup that follows has
			' four. Of these, only Go To Folder takes an ellipsis.
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_RECENTLIST_CLEARLIST).Text = mobjSession.Lang("POPUPMENU_RECENTLIST_CLEARLIST", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_RECENTLIST_REMOVEMISSING).Text = mobjSession.Lang("POPUPMENU_RECENTLIST_REMOVEMISSING", genmLanguage.Current)
			
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_RECENTITEM_OPEN).Text = mobjSession.Lang("POPUPMENU_RECENTITEM_OPEN", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_RECENTITEM_OPENASCOPY).Text = mobjSession.Lang("POPUPMENU_RECENTITEM_OPENASCOPY", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_RECENTITEM_GOTOFOLDER).Text = mobjSession.Lang("POPUPMENU_RECENTITEM_GOTOFOLDER", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_RECENTITEM_REMOVE).Text = mobjSession.Lang("POPUPMENU_RECENTITEM_REMOVE", genmLanguage.Current)
			
			' These four captions are fixed English strings and are not looked up through Lang.
			' They show the same text whatever language is selected, and because nothing is looked
			' up, these lines cannot fail on a lookup.
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_SLACK_ADD).Text = "Add..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_SLACK_EDIT).Text = "Edit..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_SLACK_DELETE).Text = "Delete"
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_SLACK_DUPLICATE).Text = "Duplicate..."
			
			' The SQL popup returns to the same lookup pattern as the other item popups.
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_SQL_ADD).Text = mobjSession.Lang("POPUPMENU_SQL_ADD", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_SQL_EDIT).Text = mobjSession.Lang("POPUPMENU_SQL_EDIT", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_SQL_DELETE).Text = mobjSession.Lang("POPUPMENU_SQL_DELETE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_SQL_DUPLICATE).Text = mobjSession.Lang("POPUPMENU_SQL_DUPLICATE", genmLanguage.Current) & "..."
			
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_TASKS_ADD).Text = mobjSession.Lang("POPUPMENU_TASKS_ADD", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_TASKS_EDIT).Text = mobjSession.Lang("POPUPMENU_TASKS_EDIT", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_TASKS_DELETE).Text = mobjSession.Lang("POPUPMENU_TASKS_DELETE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_TASKS_DUPLICATE).Text = mobjSession.Lang("POPUPMENU_TASKS_DUPLICATE", genmLanguage.Current) & "..."
			' The tasks popup adds paired run and don't-run entries on top of the usual four. Each
			' entry of a pair has its own language key, and all of them are guarded.
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_TASKS_STARTHERE).Text = mobjSession.Lang("POPUPMENU_TASKS_STARTHERE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_TASKS_RUNONERROR).Text = mobjSession.Lang("POPUPMENU_TASKS_RUNONERROR", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_TASKS_DONTRUNONERROR).Text = mobjSession.Lang("POPUPMENU_TASKS_DONTRUNONERROR", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_TASKS_RUNBEFORE).Text = mobjSession.Lang("POPUPMENU_TASKS_RUNBEFORE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_TASKS_DONTRUNBEFORE).Text = mobjSession.Lang("POPUPMENU_TASKS_DONTRUNBEFORE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_TASKS_RUNAFTER).Text = mobjSession.Lang("POPUPMENU_TASKS_RUNAFTER", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_TASKS_DONTRUNAFTER).Text = mobjSession.Lang("POPUPMENU_TASKS_DONTRUNAFTER", genmLanguage.Current)
			
			' The variables popup extends the usual four entries with Copy Value, Paste Value and
			' Clear. None of those three takes an ellipsis.
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_VARIABLES_ADD).Text = mobjSession.Lang("POPUPMENU_VARIABLES_ADD", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_VARIABLES_EDIT).Text = mobjSession.Lang("POPUPMENU_VARIABLES_EDIT", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_VARIABLES_DELETE).Text = mobjSession.Lang("POPUPMENU_VARIABLES_DELETE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_VARIABLES_DUPLICATE).Text = mobjSession.Lang("POPUPMENU_VARIABLES_DUPLICATE", genmLanguage.Current) & "..."
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_VARIABLES_COPYVALUE).Text = mobjSession.Lang("POPUPMENU_VARIABLES_COPYVALUE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_VARIABLES_PASTEVALUE).Text = mobjSession.Lang("POPUPMENU_VARIABLES_PASTEVALUE", genmLanguage.Current)
			If Not mblnBotMode Then .MenuItem(mstrMENUKEY_POPUP_VARIABLES_CLEAR).Text = mobjSession.Lang("POPUPMENU_VARIABLES_CLEAR", genmLanguage.Current)
			
		End With
		
		'Apply to Account Panel
		If mobjAccountPanel IsNot Nothing Then mobjAccountPanel.Refresh()
		
		On Error Resume Next
		
		' The normal exit. Without this line, control would fall through into ErrorHandler after a
		' clean run and log an error with Err.Number 0.
		Exit Sub
		
' Errors from any caption line, or from the account panel refresh, arrive here.
ErrorHandler:
		
		' The error number and description are copied into locals before any other call. The call
		' to MyPrintErr could itself reset Err, and the original values would then be lost.
		Dim lngERR_NUMBER As Integer = Err.Number
		Dim strERR_DESCRIPTION As String = Err.Description
		
		' The log entry names this method through reflection, so the message identifies ApplyLang
		' without a hard-coded name.
		MyPrintErr(Reflection.MethodBase.GetCurrentMethod, lngERR_NUMBER, strERR_DESCRIPTION)
		
		' Resume Next continues at the statement after the failing one and re-arms the handler.
		' For example, if the lookup on one caption line raises, that caption keeps its old text
		' and the next line still runs. Any later failure is handled in the same way.
		Resume Next
		
	End Sub
End Class
