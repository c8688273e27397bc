' Builds the bot-mode main toolbar and the search toolbar for frmMain. Top-level items are added
' first, then each drop-down and popup menu is filled by looking its item up by the same key
' string. Data and Tools entries appear only when the license edition reports the matching feature
' as nonzero. Both toolbars share the form's theme and image list. Errors are logged and skipped
' statement by statement, and mblnToolbarInitialized is set at the end of the build.
Imports FOXCommonControls
Imports FOXConstants
Imports FOXDiag.modDiag
Imports FOXEnum

Partial Public Class frmMain
    Inherits Form

#Region "  Form Methods | Init"
    ''' <summary>
    ''' The later With .Item(key).Menu blocks find their menus by the keys given to AddItem, so
    ''' every AddItem call must stay before the block that fills that item's menu.
    ''' </summary>
    Private Sub Init_Main_Toolbars_BotMode()
        ' A failing statement jumps to ErrHandler, which logs it and resumes at the statement
        ' after the failure, so one bad item or lookup does not stop the rest of the build.
        On Error GoTo ErrHandler
        With tbrMain
            .Theme = mobjTheme
            .MainImageList = ilMain
            .Height = .StandardHeight
            ' Redraw is off so the control does not repaint after each AddItem; it is turned back
            ' on once every top-level item exists.
            .Redraw = False
            .AddItem("HOME", ccToolbar.genmToolbarItemType.genmToolbarItemButton, "MAIN_HOME", "")
            .AddItem(mstrMENUKEY_RETURNTOPROJECT, ccToolbar.genmToolbarItemType.genmToolbarItemImage, "RIGHTNAVARROW_LIGHT", "Return to Botflow")
            .AddItem("DIV1", ccToolbar.genmToolbarItemType.genmToolbarItemDivider)
            ' Menu items pass no image key and only a caption; their entries are added further
            ' down through .Item(mstrMENUKEY_PROJECT).Menu and the like.
            .AddItem(mstrMENUKEY_PROJECT, ccToolbar.genmToolbarItemType.genmToolbarItemMenu, , "Botflow")
            ' A feature counts as licensed when its Value is nonzero. The Data item appears if
            ' either LOADDATA or SQLPROJECT is licensed, so an edition with only SQLPROJECT
            ' nonzero still gets the Data menu, with Open SQL but no Open Data.
            If (mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.genmFeatureID_LOADDATA).Value <> 0) _
               OrElse (mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.genmFeatureID_SQLPROJECT).Value <> 0) Then _
                        .AddItem(mstrMENUKEY_DATA, ccToolbar.genmToolbarItemType.genmToolbarItemMenu, , "Data")
            ' The Tools item depends only on the TOOLS feature, and its single entry is checked
            ' against the same feature again when the menu is filled.
            If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.genmFeatureID_TOOLS).Value <> 0 Then .AddItem("mnuTools", ccToolbar.genmToolbarItemType.genmToolbarItemMenu, , "Tools")
            .AddItem(mstrMENUKEY_VIEW, ccToolbar.genmToolbarItemType.genmToolbarItemMenu, , "View")
            .AddItem("WARNINGSYSTEM", ccToolbar.genmToolbarItemType.genmToolbarItemImage, "WARNING_LIGHT", "", , True, False, False)
            ' Account is the only item given explicit colors: a dark gray built from (43, 43, 43)
            ' and white.
            .AddItem(mstrMENUKEY_ACCOUNT, ccToolbar.genmToolbarItemType.genmToolbarItemButton, , "Account", , True, True, True, Color.FromArgb(43, 43, 43), Color.White)
            .AddItem(mstrMENUKEY_HELP, ccToolbar.genmToolbarItemType.genmToolbarItemMenu, , "Help", , True)
            ' The caption is the application version string, read once from FTWin32Helper while
            ' the toolbar is built.
            .AddItem(mstrMENUKEY_VERSION, ccToolbar.genmToolbarItemType.genmToolbarItemLabel, , mobjSessionStarter.FTWin32Helper.GetApplicationVersion(), , True)
            ' From here on, each item passes False in the eighth argument, as WARNINGSYSTEM does.
            ' The hotkey and popup items have empty captions and exist to hold the menus filled
            ' below, which are reached by their keys.
            .AddItem(mstrMENUKEY_EDIT, ccToolbar.genmToolbarItemType.genmToolbarItemMenu, , "Edit", , , , False)
            .AddItem(mstrMENUKEY_HOTKEYS, ccToolbar.genmToolbarItemType.genmToolbarItemMenu, , "", , , , False)
            .AddItem(mstrMENUKEY_POPUP_BLANKDATA, ccToolbar.genmToolbarItemType.genmToolbarItemMenu, , "", , , , False)
            .AddItem(mstrMENUKEY_POPUP_DATA, ccToolbar.genmToolbarItemType.genmToolbarItemMenu, , "", , , , False)
            .AddItem(mstrMENUKEY_POPUP_DATAFILTER, ccToolbar.genmToolbarItemType.genmToolbarItemMenu, , "", , , , False)
            .AddItem(mstrMENUKEY_POPUP_RECENTLIST, ccToolbar.genmToolbarItemType.genmToolbarItemMenu, , "", , , , False)
            .AddItem(mstrMENUKEY_POPUP_RECENTITEM, ccToolbar.genmToolbarItemType.genmToolbarItemMenu, , "", , , , False)
            .Redraw = True
            With .Item(mstrMENUKEY_PROJECT).Menu
                ' Shortcuts are passed as KeyEventArgs built from OR-ed Keys values, here Ctrl+O.
                .AddMenuItem(mstrMENUKEY_PROJECT_OPENPROJECT, ccToolbar.genmMenuItemType.genmMenuItemText, "Open Botflow...", , , , New KeyEventArgs(Keys.Control Or Keys.O))
                .AddMenuItem(mstrMENUKEY_PROJECT_CLOSEPROJECT, ccToolbar.genmMenuItemType.genmMenuItemText, "Close Botflow", , False)
                .AddMenuItem(mstrMENUKEY_PROJECT_DIV1, ccToolbar.genmMenuItemType.genmMenuItemDivider)
                .AddMenuItem(mstrMENUKEY_PROJECT_EXIT, ccToolbar.genmMenuItemType.genmMenuItemText, "Exit")
            End With
            With .Item(mstrMENUKEY_EDIT).Menu
                ' Loop is a submenu holder. Its entries are added through its own Menu, nesting
                ' the same AddMenuItem pattern one level down.
                .AddMenuItem(mstrMENUKEY_EDIT_LOOP, ccToolbar.genmMenuItemType.genmMenuItemText, "Loop", , False, False)
                ' Inside this nested With, a leading dot refers to the Loop submenu. After End
                ' With it refers to the Edit menu again, so Go Here and Details land in Edit.
                With .Item(mstrMENUKEY_EDIT_LOOP).Menu
                    .AddMenuItem(mstrMENUKEY_EDIT_LOOP_RESTARTLOOP, ccToolbar.genmMenuItemType.genmMenuItemText, "Restart Loop", , False)
                    .AddMenuItem(mstrMENUKEY_EDIT_LOOP_PREVIOUSLOOP, ccToolbar.genmMenuItemType.genmMenuItemText, "Previous Loop", , False)
                    .AddMenuItem(mstrMENUKEY_EDIT_LOOP_NEXTLOOP, ccToolbar.genmMenuItemType.genmMenuItemText, "Next Loop", , False)
                    .AddMenuItem(mstrMENUKEY_EDIT_LOOP_LASTLOOP, ccToolbar.genmMenuItemType.genmMenuItemText, "Last Loop", , False)
                    .AddMenuItem(mstrMENUKEY_EDIT_LOOP_DIV1, ccToolbar.genmMenuItemType.genmMenuItemDivider, , , False)
                    .AddMenuItem(mstrMENUKEY_EDIT_LOOP_GOTOLOOP, ccToolbar.genmMenuItemType.genmMenuItemText, "Go to Loop...", , False)
                End With
                .AddMenuItem(mstrMENUKEY_EDIT_GOHERE, ccToolbar.genmMenuItemType.genmMenuItemText, "Go Here", , , , New KeyEventArgs(Keys.Control Or Keys.G))
                ' The Details divider and item pass False, False in the same positions as the Loop
                ' entries.
                .AddMenuItem(mstrMENUKEY_EDIT_DETAILSDIV, ccToolbar.genmMenuItemType.genmMenuItemDivider, , , False, False)
                .AddMenuItem(mstrMENUKEY_EDIT_DETAILS, ccToolbar.genmMenuItemType.genmMenuItemText, "Details...", , False, False)
            End With
            ' This popup offers Open Data without the LOADDATA check that guards the Data menu's
            ' Open Data entry.
            With .Item(mstrMENUKEY_POPUP_BLANKDATA).Menu
                .AddMenuItem(mstrMENUKEY_POPUP_BLANKDATA_OPENDATA, ccToolbar.genmMenuItemType.genmMenuItemText, "Open Data...")
            End With
            With .Item(mstrMENUKEY_POPUP_DATA).Menu
                .AddMenuItem(mstrMENUKEY_POPUP_DATA_EDIT, ccToolbar.genmMenuItemType.genmMenuItemText, "Edit...", , , , New KeyEventArgs(Keys.Control Or Keys.E))
                .AddMenuItem(mstrMENUKEY_POPUP_DATA_DIV1, ccToolbar.genmMenuItemType.genmMenuItemDivider, , , True)
                ' Or is order-free, so Keys.C Or Keys.Control equals Keys.Control Or Keys.C,
                ' giving Ctrl+C. Ctrl+V below is built the same way.
                .AddMenuItem(mstrMENUKEY_POPUP_DATA_COPYVALUE, ccToolbar.genmMenuItemType.genmMenuItemText, "Copy Value", , , , New KeyEventArgs(Keys.C Or Keys.Control))
                .AddMenuItem(mstrMENUKEY_POPUP_DATA_PASTEVALUE, ccToolbar.genmMenuItemType.genmMenuItemText, "Paste Value", , , , New KeyEventArgs(Keys.V Or Keys.Control))
                .AddMenuItem(mstrMENUKEY_POPUP_DATA_DIV2, ccToolbar.genmMenuItemType.genmMenuItemDivider, , , True)
                .AddMenuItem(mstrMENUKEY_POPUP_DATA_CLEAR, ccToolbar.genmMenuItemType.genmMenuItemText, "Clear")
            End With
            ' The filter popup lists the All, Pending and Done views and Find, then a divider and
            ' Go to.
            With .Item(mstrMENUKEY_POPUP_DATAFILTER).Menu
                .AddMenuItem(mstrMENUKEY_POPUP_DATAFILTER_ALL, ccToolbar.genmMenuItemType.genmMenuItemText, "All")
                .AddMenuItem(mstrMENUKEY_POPUP_DATAFILTER_PENDING, ccToolbar.genmMenuItemType.genmMenuItemText, "Pending")
                .AddMenuItem(mstrMENUKEY_POPUP_DATAFILTER_DONE, ccToolbar.genmMenuItemType.genmMenuItemText, "Done")
                .AddMenuItem(mstrMENUKEY_POPUP_DATAFILTER_FIND, ccToolbar.genmMenuItemType.genmMenuItemText, "Find...")
                .AddMenuItem(mstrMENUKEY_POPUP_DATAFILTER_DIV1, ccToolbar.genmMenuItemType.genmMenuItemDivider, , , True)
                .AddMenuItem(mstrMENUKEY_POPUP_DATAFILTER_GOTO, ccToolbar.genmMenuItemType.genmMenuItemText, "Go to...")
            End With
            ' Entries follow the licensing: Open Data needs LOADDATA, Open SQL needs SQLPROJECT,
            ' and the shared Close Data, Turn On and Turn Off group needs either one.
            With .Item(mstrMENUKEY_DATA).Menu
                If (mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.genmFeatureID_LOADDATA).Value <> 0) Then .AddMenuItem(mstrMENUKEY_DATA_OPENDATA, ccToolbar.genmMenuItemType.genmMenuItemText, "Open Data...", , , , New KeyEventArgs(Keys.Control Or Keys.D))
                If (mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.genmFeatureID_SQLPROJECT).Value <> 0) Then .AddMenuItem(mstrMENUKEY_DATA_OPENSQL, ccToolbar.genmMenuItemType.genmMenuItemText, "Open SQL...", , False, False)
                ' This is the same either-feature test used for the Data item. With both features
                ' zero, no entry here is added. With only LOADDATA set, the menu is Open Data,
                ' Close Data, a divider, Turn On and Turn Off.
                If (mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.genmFeatureID_LOADDATA).Value <> 0) _
                OrElse (mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.genmFeatureID_SQLPROJECT).Value <> 0) Then
                    .AddMenuItem(mstrMENUKEY_DATA_CLOSEDATA, ccToolbar.genmMenuItemType.genmMenuItemText, "Close Data")
                    .AddMenuItem(mstrMENUKEY_DATA_DIV1, ccToolbar.genmMenuItemType.genmMenuItemDivider)
                    ' Turn On gets a submenu of record scopes: all records, then a divider, then
                    ' current, tagged and untagged.
                    .AddMenuItem(mstrMENUKEY_DATA_TURNON, ccToolbar.genmMenuItemType.genmMenuItemText, "Turn On")
                    With .Item(mstrMENUKEY_DATA_TURNON).Menu
                        .AddMenuItem(mstrMENUKEY_DATA_TURNON_ALLRECORDS, ccToolbar.genmMenuItemType.genmMenuItemText, "All Records")
                        .AddMenuItem(mstrMENUKEY_DATA_TURNON_DIV1, ccToolbar.genmMenuItemType.genmMenuItemDivider)
                        .AddMenuItem(mstrMENUKEY_DATA_TURNON_CURRENTRECORD, ccToolbar.genmMenuItemType.genmMenuItemText, "Current Record")
                        .AddMenuItem(mstrMENUKEY_DATA_TURNON_TAGGEDRECORDS, ccToolbar.genmMenuItemType.genmMenuItemText, "Tagged Records")
                        .AddMenuItem(mstrMENUKEY_DATA_TURNON_UNTAGGEDRECORDS, ccToolbar.genmMenuItemType.genmMenuItemText, "Untagged Records")
                    End With
                    ' Turn Off mirrors Turn On with the same four scopes. Each entry has its own
                    ' TURNOFF key, so the two submenus stay distinguishable.
                    .AddMenuItem(mstrMENUKEY_DATA_TURNOFF, ccToolbar.genmMenuItemType.genmMenuItemText, "Turn Off")
                    With .Item(mstrMENUKEY_DATA_TURNOFF).Menu
                        .AddMenuItem(mstrMENUKEY_DATA_TURNOFF_ALLRECORDS, ccToolbar.genmMenuItemType.genmMenuItemText, "All Records")
                        .AddMenuItem(mstrMENUKEY_DATA_TURNOFF_DIV1, ccToolbar.genmMenuItemType.genmMenuItemDivider)
                        .AddMenuItem(mstrMENUKEY_DATA_TURNOFF_CURRENTRECORD, ccToolbar.genmMenuItemType.genmMenuItemText, "Current Record")
                        .AddMenuItem(mstrMENUKEY_DATA_TURNOFF_TAGGEDRECORDS, ccToolbar.genmMenuItemType.genmMenuItemText, "Tagged Records")
                        .AddMenuItem(mstrMENUKEY_DATA_TURNOFF_UNTAGGEDRECORDS, ccToolbar.genmMenuItemType.genmMenuItemText, "Untagged Records")
                    End With
                End If
            End With
            ' The Tools menu holds only Image Editor, added when the TOOLS feature is nonzero.
            With .Item("mnuTools").Menu
                If mobjSessionStarter.LicActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.genmFeatureID_TOOLS).Value <> 0 Then .AddMenuItem(mstrMENUKEY_TOOLS_IMAGEEDITOR, ccToolbar.genmMenuItemType.genmMenuItemText, "Image Editor...")
            End With
            With .Item(mstrMENUKEY_VIEW).Menu
                ' Show Sidebars is bound to Ctrl+Tab.
                .AddMenuItem(mstrMENUKEY_VIEW_SHOWSIDEBARS, ccToolbar.genmMenuItemType.genmMenuItemText, "Show Sidebars", , , , New KeyEventArgs(Keys.Control Or Keys.Tab))
                .AddMenuItem(mstrMENUKEY_VIEW_STAYONTOP, ccToolbar.genmMenuItemType.genmMenuItemText, "Stay on Top")
                .AddMenuItem(mstrMENUKEY_VIEW_DIV1, ccToolbar.genmMenuItemType.genmMenuItemDivider)
                ' Reset Window uses Ctrl+R. Refresh All in the hotkeys menu uses Ctrl+Alt+Shift+R,
                ' so the two do not share a combination.
                .AddMenuItem(mstrMENUKEY_VIEW_RESETWINDOW, ccToolbar.genmMenuItemType.genmMenuItemText, "Reset Window", , , , New KeyEventArgs(Keys.Control Or Keys.R))
            End With
            With .Item(mstrMENUKEY_HELP).Menu
                ' Help takes F1 alone, with no modifier keys.
                .AddMenuItem(mstrMENUKEY_HELP_HELP, ccToolbar.genmMenuItemType.genmMenuItemText, "Help", , , , New KeyEventArgs(Keys.F1))
                .AddMenuItem(mstrMENUKEY_HELP_DIV1, ccToolbar.genmMenuItemType.genmMenuItemDivider)
                .AddMenuItem(mstrMENUKEY_HELP_NEWFEATURES, ccToolbar.genmMenuItemType.genmMenuItemText, "New Features...")
                .AddMenuItem(mstrMENUKEY_HELP_CHECKFORUPDATES, ccToolbar.genmMenuItemType.genmMenuItemText, "Check for Updates...")
                .AddMenuItem(mstrMENUKEY_HELP_DIV2, ccToolbar.genmMenuItemType.genmMenuItemDivider)
                .AddMenuItem(mstrMENUKEY_HELP_ABOUT, ccToolbar.genmMenuItemType.genmMenuItemText, "About...")
            End With
            ' The recent-list popup has list-wide actions only: clearing the list and removing
            ' missing entries.
            With .Item(mstrMENUKEY_POPUP_RECENTLIST).Menu
                .AddMenuItem(mstrMENUKEY_POPUP_RECENTLIST_CLEARLIST, ccToolbar.genmMenuItemType.genmMenuItemText, "Clear List")
                .AddMenuItem(mstrMENUKEY_POPUP_RECENTLIST_REMOVEMISSING, ccToolbar.genmMenuItemType.genmMenuItemText, "Remove Missing")
            End With
            ' The recent-item popup acts on one entry: open, open as copy, go to its folder, or
            ' remove it, with dividers between the groups.
            With .Item(mstrMENUKEY_POPUP_RECENTITEM).Menu
                .AddMenuItem(mstrMENUKEY_POPUP_RECENTITEM_OPEN, ccToolbar.genmMenuItemType.genmMenuItemText, "Open")
                .AddMenuItem(mstrMENUKEY_POPUP_RECENTITEM_OPENASCOPY, ccToolbar.genmMenuItemType.genmMenuItemText, "Open as Copy")
                .AddMenuItem(mstrMENUKEY_POPUP_RECENTITEM_DIV1, ccToolbar.genmMenuItemType.genmMenuItemDivider)
                .AddMenuItem(mstrMENUKEY_POPUP_RECENTITEM_GOTOFOLDER, ccToolbar.genmMenuItemType.genmMenuItemText, "Go to Folder...")
                .AddMenuItem(mstrMENUKEY_POPUP_RECENTITEM_DIV2, ccToolbar.genmMenuItemType.genmMenuItemDivider)
                .AddMenuItem(mstrMENUKEY_POPUP_RECENTITEM_REMOVE, ccToolbar.genmMenuItemType.genmMenuItemText, "Remove")
            End With
            ' The hotkeys menu has an empty caption. Its entries carry shortcuts, each tied to a
            ' menu key. Diagnostics needs Ctrl+Alt+Shift+D.
            With .Item(mstrMENUKEY_HOTKEYS).Menu
                .AddMenuItem(mstrMENUKEY_HOTKEYS_DIAGNOSTICS,
                             ccToolbar.genmMenuItemType.genmMenuItemText,
                             "Diagnostics", , , ,
                             New KeyEventArgs(Keys.Control Or Keys.Alt Or Keys.Shift Or Keys.D))
                .AddMenuItem(mstrMENUKEY_HOTKEYS_MASTERREFRESH,
                             ccToolbar.genmMenuItemType.genmMenuItemText,
                             "Refresh All", , , ,
                             New KeyEventArgs(Keys.Control Or Keys.Alt Or Keys.Shift Or Keys.R))
                ' OR-ing Keys values adds their bits rather than naming keys pressed together.
                ' LButton (1) Or ShiftKey (16) Or Space (32) gives 49, the code of Keys.D1, so
                ' Beginner Mode is Ctrl+1.
                .AddMenuItem(mstrMENUKEY_HOTKEYS_BEGINNERMODE,
                             ccToolbar.genmMenuItemType.genmMenuItemText,
                             "Beginner Mode", , , , New KeyEventArgs(Keys.Control Or (Keys.LButton Or Keys.ShiftKey Or Keys.Space)))
                ' By the same arithmetic, RButton (2) Or ShiftKey (16) Or Space (32) gives 50,
                ' which is Keys.D2, so Professional Mode is Ctrl+2.
                .AddMenuItem(mstrMENUKEY_HOTKEYS_PROFESSIONALMODE,
                             ccToolbar.genmMenuItemType.genmMenuItemText,
                             "Professional Mode", , , , New KeyEventArgs(Keys.Control Or (Keys.RButton Or Keys.ShiftKey Or Keys.Space)))
                ' LButton (1) Or RButton (2) Or ShiftKey (16) Or Space (32) gives 51, which is
                ' Keys.D3, so Expert Mode is Ctrl+3.
                .AddMenuItem(mstrMENUKEY_HOTKEYS_EXPERTMODE,
                             ccToolbar.genmMenuItemType.genmMenuItemText,
                             "Expert Mode", , , , New KeyEventArgs(Keys.Control Or (Keys.LButton Or Keys.RButton Or Keys.ShiftKey Or Keys.Space)))
                ' Execute Script and Execute Step take F5 and F8 alone, with no modifier keys.
                .AddMenuItem(mstrMENUKEY_HOTKEYS_EXECUTESCRIPT,
                             ccToolbar.genmMenuItemType.genmMenuItemText,
                             "Execute Script", , , , New KeyEventArgs(Keys.F5))
                .AddMenuItem(mstrMENUKEY_HOTKEYS_EXECUTESTEP,
                             ccToolbar.genmMenuItemType.genmMenuItemText,
                             "Execute Step", , , , New KeyEventArgs(Keys.F8))
            End With
        End With
        ' The search toolbar uses the same theme, image list and standard height as tbrMain.
        With tbrSearch
            .Theme = mobjTheme
            .MainImageList = ilMain
            .Height = .StandardHeight
            ' Anchoring to left, right and top keeps the bar at the top and stretches it with the
            ' form's width.
            .Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
            ' This bar uses the header color style; tbrMain sets no ColorStyle here.
            .ColorStyle = ccToolbar.genmToolbarColorStyle.genmToolbarColorStyleHeader
            .Redraw = False
            .AddItem("SEARCHICON", ccToolbar.genmToolbarItemType.genmToolbarItemIcon, "SEARCH_LIGHT")
            ' The textbox passes 250 and the X button type from ucTextbox. The combobox below
            ' passes 125 one argument position later.
            .AddItem("txtSearch", ccToolbar.genmToolbarItemType.genmToolbarItemTextbox, , "txtSearch", , , , , , , , 250, , ucTextbox.genmTextboxButtonTypes.genmTextboxButtonX)
            .AddItem("cboSearch", ccToolbar.genmToolbarItemType.genmToolbarItemCombobox, , "cboSearch", , , , , , , , , 125)
            ' FINDNEXT and FINDPREVIOUS pass True in the eighth argument. CLOSE passes True in the
            ' sixth, as Help does on tbrMain.
            .AddItem("FINDNEXT", ccToolbar.genmToolbarItemType.genmToolbarItemImage, "SEARCHFORWARD_LIGHT", , , , , True)
            .AddItem("FINDPREVIOUS", ccToolbar.genmToolbarItemType.genmToolbarItemImage, "SEARCHBACKWARD_LIGHT", , , , , True)
            .AddItem("CLOSE", ccToolbar.genmToolbarItemType.genmToolbarItemImage, "CLOSE_LIGHT", , , True)
            .Redraw = True
        End With
        ' Because ErrHandler resumes after each failure, this line is also reached after logged
        ' errors, unless it fails itself.
        mblnToolbarInitialized = True
        ' Error trapping switches to Resume Next for the normal exit, so nothing after this point
        ' can branch into ErrHandler.
        On Error Resume Next
        Exit Sub
ErrHandler:
        ' MyPrintErr receives the current method plus Err.Number and Err.Description for the
        ' failing statement.
        MyPrintErr(Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        ' Resume Next continues at the statement after the one that failed, which is what keeps
        ' the rest of the build running.
        Resume Next
    End Sub
#End Region

End Class
