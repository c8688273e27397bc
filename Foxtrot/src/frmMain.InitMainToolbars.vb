' Builds the main window's toolbar, all of its dropdown and popup menus, and the separate search
' toolbar in one pass inside Init_Main_Toolbars. Every top-level item is first added to tbrMain
' under a string key. Each menu is then filled by looking its parent item up again with that same
' key, so an item has to exist before its menu is populated. The licensed edition's feature
' permissions, read through mobjSessionStarter, decide whether the Data, Tools and Reports
' dropdowns and several Edit entries appear. Errors are logged and skipped rather than raised, and
' mblnToolbarInitialized is set once the pass reaches its end.
Imports FOXCommonControls
Imports FOXDiag.modDiag
Imports FOXEnum

Partial Public Class frmMain
    Inherits Form


#Region " Initialize Toolbars "

    ''' <summary>
    ''' Takes no input and returns nothing; its result is the populated tbrMain and tbrSearch plus
    ''' the mblnToolbarInitialized flag. It relies on mobjTheme, ilMain and mobjSessionStarter being
    ''' ready before it runs, because all three are read while items are added.
    ''' </summary>
    Private Sub Init_Main_Toolbars()

        'Purpose:   Initialize the Toolbars Collection.

        On Error GoTo Init_Main_Toolbars_Error

#Region " Toolbar "

        ' Theme and image list are set before any AddItem call, so the image keys passed later
        ' ("MAIN_HOME", "SAVE_LIGHT" and so on) name images in ilMain.
        With tbrMain
            .Theme = mobjTheme
            .MainImageList = ilMain
            .Height = .StandardHeight
            ' Redraw stays False while the whole batch of top-level items is added and goes back
            ' to True only after the last popup holder. Any new top-level item belongs between
            ' these two assignments.
            .Redraw = False

            'Items
            .AddItem("HOME", ccToolbar.genmToolbarItemType.ButtonPanel, "MAIN_HOME")
            ' The item key comes from a shared constant rather than a literal, so other code can
            ' find this button by the same key.
            .AddItem(mstrMENUKEY_RETURNTOPROJECT, ccToolbar.genmToolbarItemType.Button, "RIGHTNAVARROW_LIGHT", "Return to Botflow")
            .AddItem("DIV1", ccToolbar.genmToolbarItemType.Divider)
            .AddItem("SAVE", ccToolbar.genmToolbarItemType.Button, "SAVE_LIGHT", "", Nothing, False, False)
            ' The KeyEventArgs passed here and on the next lines attaches a shortcut to the
            ' button: Ctrl+Z for Undo, Ctrl+Y for Redo and Ctrl+F for Search.
            .AddItem("UNDO", ccToolbar.genmToolbarItemType.Button, "MAIN_UNDO", "", New KeyEventArgs(Keys.Z Or Keys.Control), False, False)
            .AddItem("REDO", ccToolbar.genmToolbarItemType.Button, "MAIN_REDO", "", New KeyEventArgs(Keys.Y Or Keys.Control), False, False)
            .AddItem("SEARCH", ccToolbar.genmToolbarItemType.Button, "SEARCH_LIGHT", "", New KeyEventArgs(Keys.F Or Keys.Control))
            .AddItem("DIV2", ccToolbar.genmToolbarItemType.Divider)
            ' The Botflow dropdown is added with no image; the menu built for it further down is
            ' reached through tbrMain.Item with this same key.
            .AddItem(mstrMENUKEY_PROJECT, ccToolbar.genmToolbarItemType.ButtonDropDown, , "Botflow")

            ' The Data dropdown appears when either the IniVariables or the ExcelExport permission
            ' is anything other than None. For example, an edition with IniVariables = None and
            ' ExcelExport granted still gets the dropdown. When both are None, the dropdown is
            ' left out and its menu block below is skipped.
            If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.IniVariables).Value <> genmFeaturePermissionType2.None OrElse
                mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.ExcelExport).Value <> genmFeaturePermissionType2.None Then

                .AddItem(mstrMENUKEY_DATA, ccToolbar.genmToolbarItemType.ButtonDropDown, , "Data")

            End If

            ' Tools is gated on ImageEditor or RecordTasks. Its key is the literal "mnuTools",
            ' which also appears in the lookup further down, so the two strings have to be changed
            ' together.
            If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.ImageEditor).Value <> genmFeaturePermissionType2.None OrElse
                mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.RecordTasks).Value <> genmFeaturePermissionType2.None Then

                .AddItem("mnuTools", ccToolbar.genmToolbarItemType.ButtonDropDown, , "Tools")

            End If

            ' Reports needs at least one of three report permissions: passwords, tasks or
            ' variables. Each of those permissions later decides its own entry inside the menu.
            If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.PasswordsReport).Value <> genmFeaturePermissionType2.None OrElse
                mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.TasksReports).Value <> genmFeaturePermissionType2.None OrElse
                mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.VariablesReport).Value <> genmFeaturePermissionType2.None Then

                .AddItem(mstrMENUKEY_REPORTS, ccToolbar.genmToolbarItemType.ButtonDropDown, , "Reports")

            End If

            ' View, Help, Account and the version label are added unconditionally, so their menu
            ' blocks below look them up without a Nothing check.
            .AddItem(mstrMENUKEY_VIEW, ccToolbar.genmToolbarItemType.ButtonDropDown, , "View")

            .AddItem("WARNINGSYSTEM", ccToolbar.genmToolbarItemType.Button, "WARNING_LIGHT",,, True, False, False)

            ' Only the Account panel is given explicit colors: a dark grey built from RGB
            ' 43,43,43, and white.
            .AddItem(mstrMENUKEY_ACCOUNT, ccToolbar.genmToolbarItemType.ButtonPanel, , "Account", , True, , , Color.FromArgb(43, 43, 43), Color.White)

            .AddItem(mstrMENUKEY_HELP, ccToolbar.genmToolbarItemType.ButtonDropDown, , "Help", , True)

            ' The label text is read once from GetApplicationVersion while the toolbar is being
            ' built; nothing in this method refreshes it later.
            .AddItem(mstrMENUKEY_VERSION, ccToolbar.genmToolbarItemType.ButtonLabel, , mobjSessionStarter.FTWin32Helper.GetApplicationVersion(), , True)

            'Hidden Items
            .AddItem(mstrMENUKEY_EDIT, ccToolbar.genmToolbarItemType.ButtonDropDown, , "Edit",,, , False)
            ' Edit and Hotkeys are added like the visible dropdowns but take the final False
            ' argument, the same one the popup holders below use. Their menus still exist, so
            ' their entries and shortcuts can be reached by key.
            .AddItem(mstrMENUKEY_HOTKEYS, ccToolbar.genmToolbarItemType.ButtonDropDown, , ,,, , False)

            'PopUp Buttons
            .AddItem(mstrMENUKEY_POPUP_BUTTONS, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            ' Each popup holder is a dropdown whose only use here is to own a menu. Its menu is
            ' filled further down by the block that looks up the matching constant.
            .AddItem(mstrMENUKEY_POPUP_BLANKDATA, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            .AddItem(mstrMENUKEY_POPUP_DATA, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            .AddItem(mstrMENUKEY_POPUP_DATAFILTER, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            .AddItem(mstrMENUKEY_POPUP_EMAILACCOUNT, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            .AddItem(mstrMENUKEY_POPUP_EMAILMESSAGE, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            .AddItem(mstrMENUKEY_POPUP_EMULATORS, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            .AddItem(mstrMENUKEY_POPUP_EXCEL, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            .AddItem(mstrMENUKEY_POPUP_FTP, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            .AddItem(mstrMENUKEY_POPUP_LISTS, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            .AddItem(mstrMENUKEY_POPUP_LOGS, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            .AddItem(mstrMENUKEY_POPUP_CREDENTIALS, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            .AddItem(mstrMENUKEY_POPUP_NWC, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            .AddItem(mstrMENUKEY_POPUP_PDF, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            .AddItem(mstrMENUKEY_POPUP_SLACK, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            ' Unlike the other popup holders, the SQL holder also passes False in the seventh
            ' position.
            .AddItem(mstrMENUKEY_POPUP_SQL, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , False, False)
            .AddItem(mstrMENUKEY_POPUP_TASKS, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            .AddItem(mstrMENUKEY_POPUP_VARIABLES, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            .AddItem(mstrMENUKEY_POPUP_RECENTLIST, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)
            .AddItem(mstrMENUKEY_POPUP_RECENTITEM, ccToolbar.genmToolbarItemType.ButtonDropDown, , , , , , False)

            ' Redraw is turned back on only after every top-level item exists, including the
            ' hidden holders that the menu blocks below depend on.
            .Redraw = True
        End With

#Region " MAIN Menu "

        ' Menu blocks from here on need their parent key to have been added above. An item that is
        ' always added is looked up directly, while the licence-gated ones are checked for Nothing
        ' first.
        With tbrMain.Item(mstrMENUKEY_PROJECT).Menu
            .AddMenuItem(mstrMENUKEY_PROJECT_NEWPROJECT, ccToolbar.genmMenuItemType.Button, "New Botflow...",,,, New KeyEventArgs(Keys.N Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_PROJECT_OPENPROJECT, ccToolbar.genmMenuItemType.Button, "Open Botflow...",,,, New KeyEventArgs(Keys.O Or Keys.Control))
            ' Close, Save and Save As pass False where Open and New do not; the same argument
            ' appears on other entries that are not always applicable, such as Paste and the loop
            ' commands.
            .AddMenuItem(mstrMENUKEY_PROJECT_CLOSEPROJECT, ccToolbar.genmMenuItemType.Button, "Close Botflow", , False)
            ' Dividers also need their own key constants, because every menu entry, separators
            ' included, is added by key.
            .AddMenuItem(mstrMENUKEY_PROJECT_DIV1, ccToolbar.genmMenuItemType.Divider)
            .AddMenuItem(mstrMENUKEY_PROJECT_SAVE, ccToolbar.genmMenuItemType.Button, "Save", , False, , New KeyEventArgs(Keys.S Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_PROJECT_SAVEAS, ccToolbar.genmMenuItemType.Button, "Save As...", , False)
            .AddMenuItem(mstrMENUKEY_PROJECT_DIV2, ccToolbar.genmMenuItemType.Divider)
            .AddMenuItem(mstrMENUKEY_PROJECT_EXIT, ccToolbar.genmMenuItemType.Button, "Exit")
        End With

        With tbrMain.Item(mstrMENUKEY_EDIT).Menu
            .AddMenuItem(mstrMENUKEY_EDIT_EDIT, ccToolbar.genmMenuItemType.Button, "Edit...",,,, New KeyEventArgs(Keys.E Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_EDIT_QUICKEDIT, ccToolbar.genmMenuItemType.Button, "Quick Edit", , False, False)
            .AddMenuItem(mstrMENUKEY_EDIT_NOTE, ccToolbar.genmMenuItemType.Button, "Note...",,,, New KeyEventArgs(Keys.T Or Keys.Control))

            .AddMenuItem(mstrMENUKEY_EDIT_LOOP, ccToolbar.genmMenuItemType.Button, "Loop", , False, False)
            ' The submenu belongs to the Loop entry itself, so it can only be reached after the
            ' AddMenuItem call just above has created that entry.
            With .Item(mstrMENUKEY_EDIT_LOOP).Menu
                .AddMenuItem(mstrMENUKEY_EDIT_LOOP_RESTARTLOOP, ccToolbar.genmMenuItemType.Button, "Restart Loop", , False)
                .AddMenuItem(mstrMENUKEY_EDIT_LOOP_PREVIOUSLOOP, ccToolbar.genmMenuItemType.Button, "Previous Loop", , False)
                .AddMenuItem(mstrMENUKEY_EDIT_LOOP_NEXTLOOP, ccToolbar.genmMenuItemType.Button, "Next Loop", , False)
                .AddMenuItem(mstrMENUKEY_EDIT_LOOP_LASTLOOP, ccToolbar.genmMenuItemType.Button, "Last Loop", , False)
                .AddMenuItem(mstrMENUKEY_EDIT_LOOP_DIV1, ccToolbar.genmMenuItemType.Divider, , , False)
                .AddMenuItem(mstrMENUKEY_EDIT_LOOP_GOTOLOOP, ccToolbar.genmMenuItemType.Button, "Go to Loop...", , False)
            End With

            ' The Color entry and its palette submenu exist only when the Colors permission is not
            ' None. Code that looks up mstrMENUKEY_EDIT_COLOR therefore has to allow for the entry
            ' being absent.
            If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.Colors).Value <> genmFeaturePermissionType2.None Then
                .AddMenuItem(mstrMENUKEY_EDIT_COLOR, ccToolbar.genmMenuItemType.Button, "Color")

                With .Item(mstrMENUKEY_EDIT_COLOR).Menu
                    ' The palette is added with the Popup menu item type instead of Button, and it
                    ' sits above a divider and a No Color button.
                    .AddMenuItem(mstrMENUKEY_EDIT_COLOR_PALETTE, ccToolbar.genmMenuItemType.Popup)
                    .AddMenuItem(mstrMENUKEY_EDIT_COLOR_DIV1, ccToolbar.genmMenuItemType.Divider)
                    .AddMenuItem(mstrMENUKEY_EDIT_COLOR_NOCOLOR, ccToolbar.genmMenuItemType.Button, "No Color")
                End With
            End If

            .AddMenuItem(mstrMENUKEY_EDIT_DIV1, ccToolbar.genmMenuItemType.Divider)
            .AddMenuItem(mstrMENUKEY_EDIT_CUT, ccToolbar.genmMenuItemType.Button, "Cut",,,, New KeyEventArgs(Keys.X Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_EDIT_COPY, ccToolbar.genmMenuItemType.Button, "Copy",,,, New KeyEventArgs(Keys.C Or Keys.Control))
            ' Paste passes False where Cut and Copy do not, while it still carries Ctrl+V,
            ' matching how Save is set up with Ctrl+S.
            .AddMenuItem(mstrMENUKEY_EDIT_PASTE, ccToolbar.genmMenuItemType.Button, "Paste", , False, , New KeyEventArgs(Keys.V Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_EDIT_DELETE, ccToolbar.genmMenuItemType.Button, "Delete",,,, New KeyEventArgs(Keys.Delete))
            .AddMenuItem(mstrMENUKEY_EDIT_MOVEUP, ccToolbar.genmMenuItemType.Button, "Move Up")
            .AddMenuItem(mstrMENUKEY_EDIT_MOVEDOWN, ccToolbar.genmMenuItemType.Button, "Move Down")
            .AddMenuItem(mstrMENUKEY_EDIT_DIV2, ccToolbar.genmMenuItemType.Divider)
            .AddMenuItem(mstrMENUKEY_EDIT_GOHERE, ccToolbar.genmMenuItemType.Button, "Go Here",,,, New KeyEventArgs(Keys.G Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_EDIT_DIV3, ccToolbar.genmMenuItemType.Divider)
            ' F9 marks Disable here, and the same key appears on Disable in the email message
            ' popup; the two sit in different menus.
            .AddMenuItem(mstrMENUKEY_EDIT_DISABLE, ccToolbar.genmMenuItemType.Button, "Disable",,,, New KeyEventArgs(Keys.F9))

            If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.LockSteps).Value <> genmFeaturePermissionType2.None Then
                .AddMenuItem(mstrMENUKEY_EDIT_LOCK, ccToolbar.genmMenuItemType.Button, "Lock",,,, New KeyEventArgs(Keys.F10))
            End If

            ' The divider is added when either Bookmark or Breakpoint will follow, so it is never
            ' left without entries after it. For example, if only Breakpoints is granted, the
            ' result is the divider followed by Breakpoint. BreakpointsBookmarks is compared
            ' against genmFeaturePermissionType3.None while the other features use
            ' genmFeaturePermissionType2.None.
            If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.BreakpointsBookmarks).Value _
                <> genmFeaturePermissionType3.None OrElse mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.Breakpoints).Value <> genmFeaturePermissionType2.None Then
                .AddMenuItem(mstrMENUKEY_EDIT_LOCK_DIV, ccToolbar.genmMenuItemType.Divider)
            End If

            ' Bookmark on F11 and Breakpoint on F12 are gated separately, so an edition can have
            ' one without the other.
            If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.BreakpointsBookmarks).Value <> genmFeaturePermissionType3.None Then
                .AddMenuItem(mstrMENUKEY_EDIT_BOOKMARK, ccToolbar.genmMenuItemType.Button, "Bookmark",,,, New KeyEventArgs(Keys.F11))
            End If

            If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.Breakpoints).Value <> genmFeaturePermissionType2.None Then
                .AddMenuItem(mstrMENUKEY_EDIT_BREAKPOINT, ccToolbar.genmMenuItemType.Button, "Breakpoint",,,, New KeyEventArgs(Keys.F12))
            End If

            ' Both the Details divider and Details take False twice, the same pattern used for
            ' Quick Edit, Open SQL and the email Details entries.
            .AddMenuItem(mstrMENUKEY_EDIT_DETAILSDIV, ccToolbar.genmMenuItemType.Divider, , , False, False)
            .AddMenuItem(mstrMENUKEY_EDIT_DETAILS, ccToolbar.genmMenuItemType.Button, "Details...", , False, False)
        End With

        'Popup Buttons Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_BUTTONS).Menu
            ' The per-object popup menus that follow mostly share one layout: Add, Edit on Ctrl+E
            ' and Delete on the Delete key, usually followed by Duplicate. A shortcut repeats only
            ' across separate menus, never within one.
            .AddMenuItem(mstrMENUKEY_POPUP_BUTTONS_ADD, ccToolbar.genmMenuItemType.Button, "Add...")
            .AddMenuItem(mstrMENUKEY_POPUP_BUTTONS_EDIT, ccToolbar.genmMenuItemType.Button, "Edit...",,,, New KeyEventArgs(Keys.E Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_BUTTONS_DELETE, ccToolbar.genmMenuItemType.Button, "Delete",,,, New KeyEventArgs(Keys.Delete))
        End With

        'Popup Blank Data Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_BLANKDATA).Menu
            .AddMenuItem(mstrMENUKEY_POPUP_BLANKDATA_OPENDATA, ccToolbar.genmMenuItemType.Button, "Open Data...")
        End With

        'PopUp Data Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_DATA).Menu
            ' The data popup reuses Ctrl+C and Ctrl+V for copying and pasting the value. The same
            ' keys carry Copy and Paste in the Edit menu and Copy Value and Paste Value in the
            ' variables popup.
            .AddMenuItem(mstrMENUKEY_POPUP_DATA_EDIT, ccToolbar.genmMenuItemType.Button, "Edit...",,,, New KeyEventArgs(Keys.E Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_DATA_DIV1, ccToolbar.genmMenuItemType.Divider)
            .AddMenuItem(mstrMENUKEY_POPUP_DATA_COPYVALUE, ccToolbar.genmMenuItemType.Button, "Copy Value",,,, New KeyEventArgs(Keys.C Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_DATA_PASTEVALUE, ccToolbar.genmMenuItemType.Button, "Paste Value",,,, New KeyEventArgs(Keys.V Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_DATA_DIV2, ccToolbar.genmMenuItemType.Divider)
            .AddMenuItem(mstrMENUKEY_POPUP_DATA_CLEAR, ccToolbar.genmMenuItemType.Button, "Clear")
        End With

        'PopUp Data Filter Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_DATAFILTER).Menu
            ' The filter choices All, Pending and Done are plain buttons; nothing in this method
            ' marks one of them as the current filter.
            .AddMenuItem(mstrMENUKEY_POPUP_DATAFILTER_ALL, ccToolbar.genmMenuItemType.Button, "All")
            .AddMenuItem(mstrMENUKEY_POPUP_DATAFILTER_PENDING, ccToolbar.genmMenuItemType.Button, "Pending")
            .AddMenuItem(mstrMENUKEY_POPUP_DATAFILTER_DONE, ccToolbar.genmMenuItemType.Button, "Done")
            .AddMenuItem(mstrMENUKEY_POPUP_DATAFILTER_FIND, ccToolbar.genmMenuItemType.Button, "Find...")
            .AddMenuItem(mstrMENUKEY_POPUP_DATAFILTER_DIV1, ccToolbar.genmMenuItemType.Divider)
            .AddMenuItem(mstrMENUKEY_POPUP_DATAFILTER_GOTO, ccToolbar.genmMenuItemType.Button, "Go to...")
        End With

        'PopUp Email Accounts Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_EMAILACCOUNT).Menu
            .AddMenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_ADD, ccToolbar.genmMenuItemType.Button, "Add...")
            .AddMenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_EDIT, ccToolbar.genmMenuItemType.Button, "Edit...",,,, New KeyEventArgs(Keys.E Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_DELETE, ccToolbar.genmMenuItemType.Button, "Delete",,,, New KeyEventArgs(Keys.Delete))
            .AddMenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_DUPLICATE, ccToolbar.genmMenuItemType.Button, "Duplicate...")
            .AddMenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_DETAILSDIV, ccToolbar.genmMenuItemType.Divider, , , False, False)
            .AddMenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_DETAILS, ccToolbar.genmMenuItemType.Button, "Details...", , False, False)
        End With

        'PopUp MAIN Email Messages Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_EMAILMESSAGE).Menu
            .AddMenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_MARKREAD, ccToolbar.genmMenuItemType.Button, "Mark Read")
            .AddMenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_MARKUNREAD, ccToolbar.genmMenuItemType.Button, "Mark Unread")
            .AddMenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_MARKUNREADDIV, ccToolbar.genmMenuItemType.Divider)
            .AddMenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_DISABLE, ccToolbar.genmMenuItemType.Button, "Disable",,,, New KeyEventArgs(Keys.F9))
            .AddMenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_DELETE, ccToolbar.genmMenuItemType.Button, "Delete",,,, New KeyEventArgs(Keys.Delete))
            ' The Deleted and Moved entries take the same False, False arguments as Details and
            ' are added with the other email message entries.
            .AddMenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_DELETEDPLACEHOLDER, ccToolbar.genmMenuItemType.Button, "Deleted", , False, False)
            .AddMenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_MOVEDPLACEHOLDER, ccToolbar.genmMenuItemType.Button, "Moved", , False, False)
            .AddMenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_DETAILSDIV, ccToolbar.genmMenuItemType.Divider, , , False, False)
            .AddMenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_DETAILS, ccToolbar.genmMenuItemType.Button, "Details...", , False, False)
        End With

        'PopUp MAIN Emulators Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_EMULATORS).Menu
            .AddMenuItem(mstrMENUKEY_POPUP_EMULATORS_ADD, ccToolbar.genmMenuItemType.Button, "Add...")
            .AddMenuItem(mstrMENUKEY_POPUP_EMULATORS_EDIT, ccToolbar.genmMenuItemType.Button, "Edit...",,,, New KeyEventArgs(Keys.E Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_EMULATORS_DELETE, ccToolbar.genmMenuItemType.Button, "Delete",,,, New KeyEventArgs(Keys.Delete))
            .AddMenuItem(mstrMENUKEY_POPUP_EMULATORS_DUPLICATE, ccToolbar.genmMenuItemType.Button, "Duplicate...")
        End With

        'PopUp Excel Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_EXCEL).Menu
            .AddMenuItem(mstrMENUKEY_POPUP_EXCEL_ADD, ccToolbar.genmMenuItemType.Button, "Add...")
            .AddMenuItem(mstrMENUKEY_POPUP_EXCEL_EDIT, ccToolbar.genmMenuItemType.Button, "Edit...",,,, New KeyEventArgs(Keys.E Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_EXCEL_DELETE, ccToolbar.genmMenuItemType.Button, "Delete",,,, New KeyEventArgs(Keys.Delete))
            .AddMenuItem(mstrMENUKEY_POPUP_EXCEL_DUPLICATE, ccToolbar.genmMenuItemType.Button, "Duplicate...")
        End With

        'PopUp FTP Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_FTP).Menu
            .AddMenuItem(mstrMENUKEY_POPUP_FTP_ADD, ccToolbar.genmMenuItemType.Button, "Add...")
            .AddMenuItem(mstrMENUKEY_POPUP_FTP_EDIT, ccToolbar.genmMenuItemType.Button, "Edit...",,,, New KeyEventArgs(Keys.E Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_FTP_DELETE, ccToolbar.genmMenuItemType.Button, "Delete",,,, New KeyEventArgs(Keys.Delete))
            .AddMenuItem(mstrMENUKEY_POPUP_FTP_DUPLICATE, ccToolbar.genmMenuItemType.Button, "Duplicate...")
        End With

        'PopUp Lists Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_LISTS).Menu
            .AddMenuItem(mstrMENUKEY_POPUP_LISTS_ADD, ccToolbar.genmMenuItemType.Button, "Add...")
            .AddMenuItem(mstrMENUKEY_POPUP_LISTS_EDIT, ccToolbar.genmMenuItemType.Button, "Edit...",,,, New KeyEventArgs(Keys.E Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_LISTS_DELETE, ccToolbar.genmMenuItemType.Button, "Delete",,,, New KeyEventArgs(Keys.Delete))
            .AddMenuItem(mstrMENUKEY_POPUP_LISTS_DUPLICATE, ccToolbar.genmMenuItemType.Button, "Duplicate...")
        End With

        'PopUp Logs Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_LOGS).Menu
            .AddMenuItem(mstrMENUKEY_POPUP_LOGS_ADD, ccToolbar.genmMenuItemType.Button, "Add...")
            .AddMenuItem(mstrMENUKEY_POPUP_LOGS_EDIT, ccToolbar.genmMenuItemType.Button, "Edit...",,,, New KeyEventArgs(Keys.E Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_LOGS_DELETE, ccToolbar.genmMenuItemType.Button, "Delete",,,, New KeyEventArgs(Keys.Delete))
            .AddMenuItem(mstrMENUKEY_POPUP_LOGS_DUPLICATE, ccToolbar.genmMenuItemType.Button, "Duplicate...")
        End With

        'PopUp Passwords Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_CREDENTIALS).Menu
            .AddMenuItem(mstrMENUKEY_POPUP_CREDENTIALS_ADD, ccToolbar.genmMenuItemType.Button, "Add...")
            .AddMenuItem(mstrMENUKEY_POPUP_CREDENTIALS_EDIT, ccToolbar.genmMenuItemType.Button, "Edit...",,,, New KeyEventArgs(Keys.E Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_CREDENTIALS_DELETE, ccToolbar.genmMenuItemType.Button, "Delete",,,, New KeyEventArgs(Keys.Delete))
            ' The credentials popup has no Duplicate entry. Instead it ends with Lock and Unlock
            ' behind its own divider.
            .AddMenuItem(mstrMENUKEY_POPUP_CREDENTIALS_LOCKDIV, ccToolbar.genmMenuItemType.Divider)
            .AddMenuItem(mstrMENUKEY_POPUP_CREDENTIALS_LOCK, ccToolbar.genmMenuItemType.Button, "Lock")
            .AddMenuItem(mstrMENUKEY_POPUP_CREDENTIALS_UNLOCK, ccToolbar.genmMenuItemType.Button, "Unlock")
        End With

        'PopUp Network Connections Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_NWC).Menu
            .AddMenuItem(mstrMENUKEY_POPUP_NWC_ADD, ccToolbar.genmMenuItemType.Button, "Add...")
            .AddMenuItem(mstrMENUKEY_POPUP_NWC_EDIT, ccToolbar.genmMenuItemType.Button, "Edit...",,,, New KeyEventArgs(Keys.E Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_NWC_DELETE, ccToolbar.genmMenuItemType.Button, "Delete",,,, New KeyEventArgs(Keys.Delete))
            .AddMenuItem(mstrMENUKEY_POPUP_NWC_DUPLICATE, ccToolbar.genmMenuItemType.Button, "Duplicate...")
        End With

        'PopUp PDF Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_PDF).Menu
            .AddMenuItem(mstrMENUKEY_POPUP_PDF_ADD, ccToolbar.genmMenuItemType.Button, "Add...")
            .AddMenuItem(mstrMENUKEY_POPUP_PDF_EDIT, ccToolbar.genmMenuItemType.Button, "Edit...",,,, New KeyEventArgs(Keys.E Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_PDF_DELETE, ccToolbar.genmMenuItemType.Button, "Delete",,,, New KeyEventArgs(Keys.Delete))
            .AddMenuItem(mstrMENUKEY_POPUP_PDF_DUPLICATE, ccToolbar.genmMenuItemType.Button, "Duplicate...")
        End With

        'PopUp Slack Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_SLACK).Menu
            .AddMenuItem(mstrMENUKEY_POPUP_SLACK_ADD, ccToolbar.genmMenuItemType.Button, "Add...")
            .AddMenuItem(mstrMENUKEY_POPUP_SLACK_EDIT, ccToolbar.genmMenuItemType.Button, "Edit...",,,, New KeyEventArgs(Keys.E Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_SLACK_DELETE, ccToolbar.genmMenuItemType.Button, "Delete",,,, New KeyEventArgs(Keys.Delete))
            .AddMenuItem(mstrMENUKEY_POPUP_SLACK_DUPLICATE, ccToolbar.genmMenuItemType.Button, "Duplicate...")
        End With

        'PopUp SQL Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_SQL).Menu
            .AddMenuItem(mstrMENUKEY_POPUP_SQL_ADD, ccToolbar.genmMenuItemType.Button, "Add...")
            .AddMenuItem(mstrMENUKEY_POPUP_SQL_EDIT, ccToolbar.genmMenuItemType.Button, "Edit...",,,, New KeyEventArgs(Keys.E Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_SQL_DELETE, ccToolbar.genmMenuItemType.Button, "Delete",,,, New KeyEventArgs(Keys.Delete))
            .AddMenuItem(mstrMENUKEY_POPUP_SQL_DUPLICATE, ccToolbar.genmMenuItemType.Button, "Duplicate...")
        End With

        'PopUp Tasks Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_TASKS).Menu
            .AddMenuItem(mstrMENUKEY_POPUP_TASKS_ADD, ccToolbar.genmMenuItemType.Button, "Add...")
            .AddMenuItem(mstrMENUKEY_POPUP_TASKS_EDIT, ccToolbar.genmMenuItemType.Button, "Edit...",,,, New KeyEventArgs(Keys.E Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_TASKS_DELETE, ccToolbar.genmMenuItemType.Button, "Delete",,,, New KeyEventArgs(Keys.Delete))
            .AddMenuItem(mstrMENUKEY_POPUP_TASKS_DUPLICATE, ccToolbar.genmMenuItemType.Button, "Duplicate...")
            .AddMenuItem(mstrMENUKEY_POPUP_TASKS_DIV1, ccToolbar.genmMenuItemType.Divider)
            ' Beyond the usual entries, the tasks popup adds execution controls in paired
            ' opposites: Run on Error / Don't Run on Error, Run Before / Don't Run Before and Run
            ' After / Don't Run After.
            .AddMenuItem(mstrMENUKEY_POPUP_TASKS_STARTHERE, ccToolbar.genmMenuItemType.Button, "Start Here")
            .AddMenuItem(mstrMENUKEY_POPUP_TASKS_RUNONERROR, ccToolbar.genmMenuItemType.Button, "Run on Error")
            .AddMenuItem(mstrMENUKEY_POPUP_TASKS_DONTRUNONERROR, ccToolbar.genmMenuItemType.Button, "Don't Run on Error")
            .AddMenuItem(mstrMENUKEY_POPUP_TASKS_RUNBEFOREDIV, ccToolbar.genmMenuItemType.Divider)
            .AddMenuItem(mstrMENUKEY_POPUP_TASKS_RUNBEFORE, ccToolbar.genmMenuItemType.Button, "Run Before")
            .AddMenuItem(mstrMENUKEY_POPUP_TASKS_DONTRUNBEFORE, ccToolbar.genmMenuItemType.Button, "Don't Run Before")
            .AddMenuItem(mstrMENUKEY_POPUP_TASKS_RUNAFTER, ccToolbar.genmMenuItemType.Button, "Run After")
            .AddMenuItem(mstrMENUKEY_POPUP_TASKS_DONTRUNAFTER, ccToolbar.genmMenuItemType.Button, "Don't Run After")

        End With

        'PopUp Variables Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_VARIABLES).Menu
            .AddMenuItem(mstrMENUKEY_POPUP_VARIABLES_ADD, ccToolbar.genmMenuItemType.Button, "Add...")
            .AddMenuItem(mstrMENUKEY_POPUP_VARIABLES_EDIT, ccToolbar.genmMenuItemType.Button, "Edit...",,,, New KeyEventArgs(Keys.E Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_VARIABLES_DELETE, ccToolbar.genmMenuItemType.Button, "Delete",,,, New KeyEventArgs(Keys.Delete))
            .AddMenuItem(mstrMENUKEY_POPUP_VARIABLES_DUPLICATE, ccToolbar.genmMenuItemType.Button, "Duplicate...")
            .AddMenuItem(mstrMENUKEY_POPUP_VARIABLES_DIV1, ccToolbar.genmMenuItemType.Divider)
            .AddMenuItem(mstrMENUKEY_POPUP_VARIABLES_COPYVALUE, ccToolbar.genmMenuItemType.Button, "Copy Value",,,, New KeyEventArgs(Keys.C Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_VARIABLES_PASTEVALUE, ccToolbar.genmMenuItemType.Button, "Paste Value",,,, New KeyEventArgs(Keys.V Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_POPUP_VARIABLES_DIV2, ccToolbar.genmMenuItemType.Divider)
            .AddMenuItem(mstrMENUKEY_POPUP_VARIABLES_CLEAR, ccToolbar.genmMenuItemType.Button, "Clear")
        End With

        'Main Data Menu
        If Not tbrMain.Item(mstrMENUKEY_DATA) Is Nothing Then
            With tbrMain.Item(mstrMENUKEY_DATA).Menu
                ' Open Data depends only on IniVariables and Open SQL only on ExcelExport, so a
                ' menu built for one of the two features shows just its own opener.
                If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.IniVariables).Value <> genmFeaturePermissionType2.None Then
                    .AddMenuItem(mstrMENUKEY_DATA_OPENDATA, ccToolbar.genmMenuItemType.Button, "Open Data...",,,, New KeyEventArgs(Keys.D Or Keys.Control))
                End If

                If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.ExcelExport).Value <> genmFeaturePermissionType2.None Then
                    .AddMenuItem(mstrMENUKEY_DATA_OPENSQL, ccToolbar.genmMenuItemType.Button, "Open SQL...", , False, False)
                End If

                ' This repeats the test that decided whether the Data dropdown was added, so
                ' inside this block it holds whenever both read the same feature values. Close
                ' Data and the Turn On / Turn Off submenus therefore appear whenever the dropdown
                ' does.
                If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.IniVariables).Value <> genmFeaturePermissionType2.None OrElse
                    mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.ExcelExport).Value <> genmFeaturePermissionType2.None Then
                    .AddMenuItem(mstrMENUKEY_DATA_CLOSEDATA, ccToolbar.genmMenuItemType.Button, "Close Data")
                    .AddMenuItem(mstrMENUKEY_DATA_DIV1, ccToolbar.genmMenuItemType.Divider)
                    .AddMenuItem(mstrMENUKEY_DATA_TURNON, ccToolbar.genmMenuItemType.Button, "Turn On")
                    ' Turn On and Turn Off each get their own submenu, built right after their
                    ' parent entry, with the same four record scopes: all, current, tagged and
                    ' untagged.
                    With .Item(mstrMENUKEY_DATA_TURNON).Menu
                        .AddMenuItem(mstrMENUKEY_DATA_TURNON_ALLRECORDS, ccToolbar.genmMenuItemType.Button, "All Records")
                        .AddMenuItem(mstrMENUKEY_DATA_TURNON_DIV1, ccToolbar.genmMenuItemType.Divider)
                        .AddMenuItem(mstrMENUKEY_DATA_TURNON_CURRENTRECORD, ccToolbar.genmMenuItemType.Button, "Current Record")
                        .AddMenuItem(mstrMENUKEY_DATA_TURNON_TAGGEDRECORDS, ccToolbar.genmMenuItemType.Button, "Tagged Records")
                        .AddMenuItem(mstrMENUKEY_DATA_TURNON_UNTAGGEDRECORDS, ccToolbar.genmMenuItemType.Button, "Untagged Records")
                    End With
                    .AddMenuItem(mstrMENUKEY_DATA_TURNOFF, ccToolbar.genmMenuItemType.Button, "Turn Off")
                    With .Item(mstrMENUKEY_DATA_TURNOFF).Menu
                        .AddMenuItem(mstrMENUKEY_DATA_TURNOFF_ALLRECORDS, ccToolbar.genmMenuItemType.Button, "All Records")
                        .AddMenuItem(mstrMENUKEY_DATA_TURNOFF_DIV1, ccToolbar.genmMenuItemType.Divider)
                        .AddMenuItem(mstrMENUKEY_DATA_TURNOFF_CURRENTRECORD, ccToolbar.genmMenuItemType.Button, "Current Record")
                        .AddMenuItem(mstrMENUKEY_DATA_TURNOFF_TAGGEDRECORDS, ccToolbar.genmMenuItemType.Button, "Tagged Records")
                        .AddMenuItem(mstrMENUKEY_DATA_TURNOFF_UNTAGGEDRECORDS, ccToolbar.genmMenuItemType.Button, "Untagged Records")
                    End With
                End If
            End With
        End If

        'Main Tools Menu
        If Not tbrMain.Item("mnuTools") Is Nothing Then
            With tbrMain.Item("mnuTools").Menu
                ' The Tools item is only added when ImageEditor or RecordTasks is granted, so when
                ' this block is reached at least one of these two entries is added.
                If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.ImageEditor).Value <> genmFeaturePermissionType2.None Then
                    .AddMenuItem(mstrMENUKEY_TOOLS_IMAGEEDITOR, ccToolbar.genmMenuItemType.Button, "Image Editor...")
                End If

                If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.RecordTasks).Value <> genmFeaturePermissionType2.None Then
                    .AddMenuItem(mstrMENUKEY_TOOLS_RECORDMOUSE, ccToolbar.genmMenuItemType.Button, "Record Mouse...")
                End If

            End With
        End If

        'Main Reports Menu
        If Not tbrMain.Item(mstrMENUKEY_REPORTS) Is Nothing Then
            With tbrMain.Item(mstrMENUKEY_REPORTS).Menu
                ' The same holds for Reports: its three permissions match the gate used when the
                ' dropdown was added, so at least one report entry appears.
                If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.PasswordsReport).Value <> genmFeaturePermissionType2.None Then
                    .AddMenuItem(mstrMENUKEY_REPORTS_PASSWORDS, ccToolbar.genmMenuItemType.Button, "Passwords...")
                End If

                If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.TasksReports).Value <> genmFeaturePermissionType2.None Then
                    .AddMenuItem(mstrMENUKEY_REPORTS_TASKS, ccToolbar.genmMenuItemType.Button, "Tasks...")
                End If

                If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.VariablesReport).Value <> genmFeaturePermissionType2.None Then
                    .AddMenuItem(mstrMENUKEY_REPORTS_VARIABLES, ccToolbar.genmMenuItemType.Button, "Variables...")
                End If
            End With
        End If

        'Main View Menu
        With tbrMain.Item(mstrMENUKEY_VIEW).Menu
            ' Ctrl+Tab is bound to Show Sidebars and Ctrl+R to Reset Window. Stay on Top has no
            ' shortcut.
            .AddMenuItem(mstrMENUKEY_VIEW_SHOWSIDEBARS, ccToolbar.genmMenuItemType.Button, "Show Sidebars",,,, New KeyEventArgs(Keys.Tab Or Keys.Control))
            .AddMenuItem(mstrMENUKEY_VIEW_STAYONTOP, ccToolbar.genmMenuItemType.Button, "Stay on Top")
            .AddMenuItem(mstrMENUKEY_VIEW_DIV1, ccToolbar.genmMenuItemType.Divider)
            .AddMenuItem(mstrMENUKEY_VIEW_RESETWINDOW, ccToolbar.genmMenuItemType.Button, "Reset Window",,,, New KeyEventArgs(Keys.R Or Keys.Control))
        End With

        'Main Help Menu
        With tbrMain.Item(mstrMENUKEY_HELP).Menu
            ' F1 opens Help; the other Help entries have no shortcuts.
            .AddMenuItem(mstrMENUKEY_HELP_HELP, ccToolbar.genmMenuItemType.Button, "Help",,,, New KeyEventArgs(Keys.F1))
            .AddMenuItem(mstrMENUKEY_HELP_DIV1, ccToolbar.genmMenuItemType.Divider)
            .AddMenuItem(mstrMENUKEY_HELP_NEWFEATURES, ccToolbar.genmMenuItemType.Button, "New Features...")
            .AddMenuItem(mstrMENUKEY_HELP_CHECKFORUPDATES, ccToolbar.genmMenuItemType.Button, "Check for Updates...")
            .AddMenuItem(mstrMENUKEY_HELP_DIV2, ccToolbar.genmMenuItemType.Divider)
            .AddMenuItem(mstrMENUKEY_HELP_ABOUT, ccToolbar.genmMenuItemType.Button, "About...")
        End With

        'PopUp Recent List Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_RECENTLIST).Menu
            ' The recent-list popup acts on the whole list, while the recent-item popup below acts
            ' on a single entry.
            .AddMenuItem(mstrMENUKEY_POPUP_RECENTLIST_CLEARLIST, ccToolbar.genmMenuItemType.Button, "Clear List")
            .AddMenuItem(mstrMENUKEY_POPUP_RECENTLIST_REMOVEMISSING, ccToolbar.genmMenuItemType.Button, "Remove Missing")
        End With

        'PopUp Recent Item Menu
        With tbrMain.Item(mstrMENUKEY_POPUP_RECENTITEM).Menu
            .AddMenuItem(mstrMENUKEY_POPUP_RECENTITEM_OPEN, ccToolbar.genmMenuItemType.Button, "Open")
            .AddMenuItem(mstrMENUKEY_POPUP_RECENTITEM_OPENASCOPY, ccToolbar.genmMenuItemType.Button, "Open as Copy")
            .AddMenuItem(mstrMENUKEY_POPUP_RECENTITEM_DIV1, ccToolbar.genmMenuItemType.Divider)
            .AddMenuItem(mstrMENUKEY_POPUP_RECENTITEM_GOTOFOLDER, ccToolbar.genmMenuItemType.Button, "Go to Folder...")
            .AddMenuItem(mstrMENUKEY_POPUP_RECENTITEM_DIV2, ccToolbar.genmMenuItemType.Divider)
            .AddMenuItem(mstrMENUKEY_POPUP_RECENTITEM_REMOVE, ccToolbar.genmMenuItemType.Button, "Remove")
        End With

        'Add Hotkeys to the menu
        With tbrMain.Item(mstrMENUKEY_HOTKEYS).Menu
            ' These entries pass no item type and live under the Hotkeys dropdown, which takes the
            ' same final False as the Edit dropdown. They are there to carry shortcuts such as
            ' Ctrl+Alt+Shift+D for Diagnostics and Ctrl+Alt+Shift+R for Refresh All.
            .AddMenuItem(mstrMENUKEY_HOTKEYS_DIAGNOSTICS, , "Diagnostics", , , , New KeyEventArgs(Keys.D Or Keys.Control Or Keys.Alt Or Keys.Shift))
            .AddMenuItem(mstrMENUKEY_HOTKEYS_MASTERREFRESH, , "Refresh All", , , , New KeyEventArgs(Keys.R Or Keys.Control Or Keys.Alt Or Keys.Shift))
            .AddMenuItem(mstrMENUKEY_HOTKEYS_BEGINNERMODE, , "Beginner Mode", , , , New KeyEventArgs(Keys.LButton Or Keys.Control Or Keys.Space Or Keys.ShiftKey))
            .AddMenuItem(mstrMENUKEY_HOTKEYS_PROFESSIONALMODE, , "Professional Mode", , , , New KeyEventArgs(Keys.RButton Or Keys.Control Or Keys.Space Or Keys.ShiftKey))
            .AddMenuItem(mstrMENUKEY_HOTKEYS_EXPERTMODE, , "Expert Mode", , , , New KeyEventArgs(Keys.LButton Or Keys.RButton Or Keys.Control Or Keys.Space Or Keys.ShiftKey))
            .AddMenuItem(mstrMENUKEY_HOTKEYS_PERMANENTLYDELETEMAILMESSAGE, , "Delete (Permanently)", , , , New KeyEventArgs(Keys.MButton Or Keys.Shift Or Keys.Space Or Keys.Back Or Keys.RButton))
            ' F5 and F8 are plain function-key shortcuts for running the whole script and a single
            ' step.
            .AddMenuItem(mstrMENUKEY_HOTKEYS_EXECUTESCRIPT, , "Execute Script", , , , New KeyEventArgs(Keys.F5))
            .AddMenuItem(mstrMENUKEY_HOTKEYS_EXECUTESTEP, , "Execute Step", , , , New KeyEventArgs(Keys.F8))
        End With

#End Region

#End Region

#Region " Search Toolbar "

        'tbrSearch
        With tbrSearch
            ' The search toolbar shares the main theme and image list, so "SEARCH_LIGHT" here is
            ' the same image the main toolbar's Search button uses.
            .Theme = mobjTheme
            .MainImageList = ilMain
            .Height = .StandardHeight
            ' Anchoring to top, left and right makes the search bar stretch with the form's width
            ' while staying at the top.
            .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            .ColorStyle = ccToolbar.genmToolbarColorStyle.ByObjects
            ' The search items are added with Redraw held False, the same way as the main toolbar
            ' batch.
            .Redraw = False
            .AddItem("SEARCHICON", ccToolbar.genmToolbarItemType.Icon, "SEARCH_LIGHT")
            ' The text box and combo box take the control types genmToolbarItemType.TextBox and
            ' ComboBox rather than button types, and each passes its own key again as the text
            ' argument. The numbers passed to them are not explained by this code.
            .AddItem("txtSearch", ccToolbar.genmToolbarItemType.TextBox, , "txtSearch", , , , , , , , 250, , 300)
            .AddItem("cboSearch", ccToolbar.genmToolbarItemType.ComboBox, , "cboSearch", , , , , , , , 125)
            .AddItem("FINDNEXT", ccToolbar.genmToolbarItemType.Button, "SEARCHFORWARD_LIGHT")
            .AddItem("FINDPREVIOUS", ccToolbar.genmToolbarItemType.Button, "SEARCHBACKWARD_LIGHT")
            ' CLOSE passes True in the sixth position, the same argument WARNINGSYSTEM, Account,
            ' Help and the version label take on the main toolbar.
            .AddItem("CLOSE", ccToolbar.genmToolbarItemType.Button, "CLOSE_LIGHT", , , True)
            .Redraw = True
        End With

#End Region

        ' Because the handler below resumes after logging, this line is also reached when some
        ' earlier step failed. The flag then means the pass finished, not that every item was
        ' added.
        mblnToolbarInitialized = True

        ' Switching to Resume Next before Exit Sub turns off the method's own handler as the
        ' method leaves normally.
        On Error Resume Next
        Exit Sub

Init_Main_Toolbars_Error:

        ' lngError is declared Integer even though its prefix suggests Long; it only holds
        ' Err.Number for logging.
        Dim lngError As Integer
        Dim strError As String

        ' The number and description are copied into locals at once, before MyPrintErr runs, so
        ' the values logged are the ones from the failing statement.
        lngError = Err.Number
        strError = Err.Description

        'Do not re-raise.
        '(Prevetns the toolbar from moving left out of view)
        MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngError, strError)
        ' Control goes back to the statement after the one that failed, so a single bad item or
        ' menu costs only that step. The remaining items, the search toolbar and the initialized
        ' flag are still processed.
        Resume Next

    End Sub

#End Region

End Class
