' Applies the current colour theme to the main window and its menus. It first refreshes the
' language text. It then replaces an original-type theme with the light theme and, outside bot
' mode, saves the result as the user's preference. After that it sets background colours, per-item
' menu and popup icons, licence-driven upgrade badges, builder bar images and the divider and run
' bar colours. Icon keys come in _DARK and _LIGHT pairs picked from IsMenuThemeDark, while the
' badge and the builder bar images follow IsThemeDark. Many icon steps run only outside bot mode,
' and each failure is logged and skipped so the later steps still run.
Imports FOXControls.ucBasicDataGrid
Imports FOXCommonControls
Imports FOXControls
Imports FOXCore.modCore
Imports FOXDiag.modDiag
Imports FOXEnum
Imports FOXEnum.modEnum
Imports FOXProject.modProject
Imports FOXTarget.modTarget
Imports FOXTargetTech.modTargetTech
Imports FOXTechEmail.clsEmailMessage
Imports FOXTechEmail.modEmail
Imports FOXTechPDF.modPDF
Imports FOXTechSQL.modSQL
Imports FOXTechImages.modTechImages
Imports FOXLanguage.modLanguage
Imports FOXThemes.modThemes
Imports Foxtrot.modPCLicense
Imports FOXTechRPABot

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing. It reads mobjTheme, mblnBotMode, mvenmStartupStep
    ''' and mobjSession, and it writes control properties plus, outside bot mode, the saved theme
    ''' preference. Every step assigns a value worked out from the current state, so calling it
    ''' again after a theme change sets the same icons and colours again. The exception is
    ''' RightIconKey: this routine only ever sets a badge and never clears one, so a badge stays
    ''' even if the licence no longer grants it.
    ''' </summary>
    Private Sub ApplyTheme()

    ' strIconKey is a scratch value shared by every block. Each block assigns it just before use,
    ' so blocks can be moved or removed without affecting the others.
    Dim strIconKey As String = String.Empty
    ' Holds the upgrade badge key. It is set once, just below, from IsThemeDark, and then copied
    ' unchanged into every RightIconKey assignment, so all badges set in one call show the same
    ' image. Its empty starting value is always overwritten by the If below before it is read.
    Dim strIconKey_Main As String = String.Empty

    ' Every failure below goes to BadError, which logs it and resumes at the next statement. The
    ' theme is applied item by item with no rollback, so after a failure the window can show a mix
    ' of old and new icons and colours.
    On Error GoTo BadError
    ' ApplyLang runs before any theming. If it raises an error back to here, BadError logs it and
    ' theming still goes ahead.
    Call ApplyLang()

    ' In both modes a current eThemeOriginal is replaced by eThemeLight_Foxtrot, so the window
    ' never runs with the original theme. Only outside bot mode is the result written back to the
    ' user's preferences.
    If mblnBotMode = True Then
        ' Only eThemeOriginal is remapped. Any other theme type passes through unchanged. Because
        ' SwitchTheme runs before any colour or icon is read, every later read of mobjTheme in
        ' this routine sees the switched theme.
        If mobjTheme.ThemeType = genmAppThemes.eThemeOriginal Then
            Call mobjTheme.SwitchTheme(genmAppThemes.eThemeLight_Foxtrot, False)
        End If
    Else
        ' This is the same remap as in the bot-mode branch. It has to finish before the preference
        ' write below, because saving first would store eThemeOriginal.
        If mobjTheme.ThemeType = genmAppThemes.eThemeOriginal Then
            Call mobjTheme.SwitchTheme(genmAppThemes.eThemeLight_Foxtrot, False)
        End If
        ' The theme type is saved after any switch above, so a stored eThemeOriginal is
        ' overwritten with eThemeLight_Foxtrot and will not return on the next start. Bot mode
        ' skips this write and leaves the stored preference alone.
        mobjSession.CurrentUser.FTOPref(genmFTO.eFTO_Theme).SetValue(mobjTheme.ThemeType, genmPrefDataType.eIntegerPref, True)
    End If

    ' The upgrade badge follows IsThemeDark, the window's darkness, while the per-item icons below
    ' follow IsMenuThemeDark. The two can differ, so the tests must not be merged. The suffix is
    ' the opposite of the theme: a light theme takes the _DARK image and a dark theme the _LIGHT
    ' one. With no theme object, the light-theme choice, UPGRADE_DARK, is used.
    If mobjTheme Is Nothing OrElse mobjTheme.IsThemeDark = False Then
        ' Worked case: on a light window IsThemeDark is False, so the key is "UPGRADE_DARK", and
        ' on a dark window it is "UPGRADE_LIGHT". The choice is made only once, so badges set in
        ' the licence section cannot disagree with each other.
        strIconKey_Main = "UPGRADE_DARK"
    Else
        strIconKey_Main = "UPGRADE_LIGHT"
    End If

    ' Inside this block, a bare leading dot means mobjTheme only where no inner With is open. Each
    ' inner With rebinds the dot to a menu or control, which is why those sections spell out
    ' mobjTheme in full. The builder bar test and the divider and run bar colours near the end are
    ' back at this level, so their bare dots read from mobjTheme.
    With mobjTheme
        ' The form's own background comes from BackgroundColor_Enabled. In WinForms, child
        ' controls that have no BackColor of their own take their parent's colour, so they follow
        ' this value. pnlHome and pnlDivider are given explicit colours further down.
        Me.BackColor = .BackgroundColor_Enabled

        'Title bar themes
        ApplyDiagToolbarTheme()

        'Home Bar is theme'able only when it is open (not if it is initially collapsed)
        If mvenmStartupStep = genmStartupStep.eStep_CreateForms Then
            ' The expanded and collapsed placeholder colours are both set to the header colour, so
            ' the Home bar looks the same in either state. pnlHome is recoloured on every call,
            ' whatever the startup step.
            tbrMain.Item("HOME").MenuPlaceholderBackcolorExpanded = mobjTheme.SecondaryHeaderBackcolor
            ' Outside eStep_CreateForms neither placeholder colour is written, so this routine
            ' leaves them on the theme that was active during startup. A later theme switch in the
            ' same session does not change them through this path.
            tbrMain.Item("HOME").MenuPlaceholderBackcolorNotExpanded = mobjTheme.SecondaryHeaderBackcolor
        End If
        ' This is read straight from mobjTheme rather than through the With dot. It is the same
        ' SecondaryHeaderBackcolor given to the placeholders, so when both are set in one call
        ' they match exactly.
        pnlHome.BackColor = mobjTheme.SecondaryHeaderBackcolor

        'main toolbar
        With tbrMain.Item(mstrMENUKEY_PROJECT).Menu
            ' Menu icons follow IsMenuThemeDark, not IsThemeDark, so menus can be dark on a light
            ' window or the reverse. Every pair below uses the same inversion: not dark gives the
            ' _DARK key and dark gives the _LIGHT key.
            If mobjTheme.IsMenuThemeDark = False Then
                ' Worked case for the pattern every icon below follows: IsMenuThemeDark False
                ' gives "NEWPROJECT_DARK" and True gives "NEWPROJECT_LIGHT". The key is chosen
                ' before the bot-mode test, so in bot mode it is worked out and then not used.
                strIconKey = "NEWPROJECT_DARK"
            Else
                strIconKey = "NEWPROJECT_LIGHT"
            End If
            ' In bot mode, New Project and Save keep whatever icon key they already had, while
            ' Open Project is themed in both modes.
            If mblnBotMode = False Then
                .Item(mstrMENUKEY_PROJECT_NEWPROJECT).IconKey = strIconKey
            End If

            If mobjTheme.IsMenuThemeDark = False Then
                ' Inside this With the leading dot refers to the Project menu, so .Item(...) finds
                ' a child item of that menu by its key constant, not an item of tbrMain as a
                ' whole.
                strIconKey = "BROWSE_DARK"
            Else
                strIconKey = "BROWSE_LIGHT"
            End If
            .Item(mstrMENUKEY_PROJECT_OPENPROJECT).IconKey = strIconKey

            If mobjTheme.IsMenuThemeDark = False Then
                strIconKey = "SAVE_DARK"
            Else
                ' Save follows the same rule as New Project. In bot mode the SAVE key is picked
                ' but not assigned, and strIconKey is overwritten at the start of the Edit block
                ' anyway.
                strIconKey = "SAVE_LIGHT"
            End If
            If mblnBotMode = False Then
                .Item(mstrMENUKEY_PROJECT_SAVE).IconKey = strIconKey
            End If
        End With

        ' The leading dot now means the Edit menu. Most Edit items below change only in normal
        ' mode. Go Here and the Edit Details colours are applied in both modes, since neither sits
        ' under a bot-mode test.
        With tbrMain.Item(mstrMENUKEY_EDIT).Menu
            If mobjTheme.IsMenuThemeDark = False Then
                strIconKey = "EDIT_DARK"
            Else
                strIconKey = "EDIT_LIGHT"
            End If
            If mblnBotMode = False Then
                .Item(mstrMENUKEY_EDIT_EDIT).IconKey = strIconKey
            End If

            ' Quick Edit has its own QUICKEDIT pair, separate from the EDIT pair used by the Edit
            ' item, so the two entries can show different images.
            If mobjTheme.IsMenuThemeDark = False Then
                strIconKey = "QUICKEDIT_DARK"
            Else
                strIconKey = "QUICKEDIT_LIGHT"
            End If
            If mblnBotMode = False Then
                .Item(mstrMENUKEY_EDIT_QUICKEDIT).IconKey = strIconKey
            End If

            ' The NOCOLOR key goes to an item one level down: the No Color entry inside the Color
            ' submenu, reached as .Item(COLOR).Menu.Item(NOCOLOR). The Color entry itself gets no
            ' icon in this routine, only an upgrade badge in the licence section.
            If mobjTheme.IsMenuThemeDark = False Then
                strIconKey = "NOCOLOR_DARK"
            Else
                strIconKey = "NOCOLOR_LIGHT"
            End If
            If mblnBotMode = False Then
                ' The Color submenu may be absent, so it is tested for Nothing before its No Color
                ' item is reached. When it is absent, the step is skipped without a log entry.
                If Not .Item(mstrMENUKEY_EDIT_COLOR) Is Nothing Then .Item(mstrMENUKEY_EDIT_COLOR).Menu.Item(mstrMENUKEY_EDIT_COLOR_NOCOLOR).IconKey = strIconKey
            End If

            ' Cut, Copy, Paste and Delete each take their own pair. COPY and PASTE are used again
            ' by the data and variable popups, and DELETE by nearly every popup below, so renaming
            ' one of those image keys affects all of them together.
            If mobjTheme.IsMenuThemeDark = False Then
                strIconKey = "CUT_DARK"
            Else
                strIconKey = "CUT_LIGHT"
            End If
            If mblnBotMode = False Then
                .Item(mstrMENUKEY_EDIT_CUT).IconKey = strIconKey
            End If

            If mobjTheme.IsMenuThemeDark = False Then
                strIconKey = "COPY_DARK"
            Else
                strIconKey = "COPY_LIGHT"
            End If
            If mblnBotMode = False Then
                .Item(mstrMENUKEY_EDIT_COPY).IconKey = strIconKey
            End If

            If mobjTheme.IsMenuThemeDark = False Then
                strIconKey = "PASTE_DARK"
            Else
                strIconKey = "PASTE_LIGHT"
            End If
            If mblnBotMode = False Then
                .Item(mstrMENUKEY_EDIT_PASTE).IconKey = strIconKey
            End If

            If mobjTheme.IsMenuThemeDark = False Then
                strIconKey = "DELETE_DARK"
            Else
                strIconKey = "DELETE_LIGHT"
            End If
            If mblnBotMode = False Then
                .Item(mstrMENUKEY_EDIT_DELETE).IconKey = strIconKey
            End If

            ' Worked case in bot mode with a dark menu: the Cut, Copy, Paste and Delete keys
            ' chosen just before are dropped, and strIconKey then becomes "GOHERE_LIGHT", which is
            ' assigned at once.
            If mobjTheme.IsMenuThemeDark = False Then
                strIconKey = "GOHERE_DARK"
            Else
                strIconKey = "GOHERE_LIGHT"
            End If
            ' Go Here is themed in bot mode too, unlike the other Edit items.
            .Item(mstrMENUKEY_EDIT_GOHERE).IconKey = strIconKey

            If mobjTheme.IsMenuThemeDark = False Then
                strIconKey = "BOOKMARK_DARK"
            Else
                strIconKey = "BOOKMARK_LIGHT"
            End If
            If mblnBotMode = False Then
                ' Bookmark may be absent from the Edit menu. The Nothing test skips it quietly
                ' instead of sending an error to the log.
                If Not .Item(mstrMENUKEY_EDIT_BOOKMARK) Is Nothing Then .Item(mstrMENUKEY_EDIT_BOOKMARK).IconKey = strIconKey
            End If

            If mobjTheme.IsMenuThemeDark = False Then
                strIconKey = "BREAKPOINT_DARK"
            Else
                strIconKey = "BREAKPOINT_LIGHT"
            End If
            If mblnBotMode = False Then
                ' As with Bookmark, an absent Breakpoint item is skipped without a log entry.
                If Not .Item(mstrMENUKEY_EDIT_BREAKPOINT) Is Nothing Then .Item(mstrMENUKEY_EDIT_BREAKPOINT).IconKey = strIconKey
            End If

            'cosmetic for Edit Details
            With .Item(mstrMENUKEY_EDIT_DETAILS)
                ' Edit Details carries no icon and is drawn with the theme's Diag menu colours.
                ' The same four colours are applied to the email account and email message Details
                ' items further down.
                .CustomBackcolor = mobjTheme.DiagMenuBackcolor
                ' Each normal colour has a hovered counterpart from the theme, four values in all.
                ' All four are written together on every call, so on success no mix of old and new
                ' theme colours is left on the item.
                .CustomBackcolorHovered = mobjTheme.DiagMenuBackcolorHovered
                .CustomForecolor = mobjTheme.DiagMenuForecolor
                .CustomForecolorHovered = mobjTheme.DiagMenuForecolorHovered
            End With
        End With

        'popup toolbar
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_EmailAction).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Limited OrElse CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_EmailAction).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Enabled Then
            ' This block runs when the EmailAction feature's Value, cast to
            ' genmFeaturePermissionType3, is eType3Limited or eType3Enabled. With any other value,
            ' these twelve account and message items keep their current RightIconKey. Because
            ' OrElse short-circuits, the feature is looked up a second time only when the first
            ' comparison is not Limited.
            With tbrMain
                ' Every item in the account and message popups is badged, including the Details
                ' items whose icons are otherwise left alone.
                .MenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_ADD).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_EDIT).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_DELETE).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_DUPLICATE).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_EMAILACCOUNT_DETAILS).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_MARKREAD).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_MARKUNREAD).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_DISABLE).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_DELETE).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_DELETEDPLACEHOLDER).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_MOVEDPLACEHOLDER).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_EMAILMESSAGE_DETAILS).RightIconKey = strIconKey_Main
            End With
        End If

        ' The Emulators feature uses the same Limited-or-Enabled rule as the email gate and badges
        ' the four emulator popup items: add, edit, delete and duplicate.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Emulators).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Limited OrElse CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Emulators).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_POPUP_EMULATORS_ADD).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_EMULATORS_EDIT).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_EMULATORS_DELETE).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_EMULATORS_DUPLICATE).RightIconKey = strIconKey_Main
            End With
        End If

        ' The Excel feature gates the four Excel popup items. Its badge is independent of the
        ' Excel icons set later, which depend on bot mode rather than on the licence.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Excel).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Limited OrElse CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Excel).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_POPUP_EXCEL_ADD).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_EXCEL_EDIT).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_EXCEL_DELETE).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_EXCEL_DUPLICATE).RightIconKey = strIconKey_Main
            End With
        End If

        ' The FTP feature gates the four FTP popup items with the same two accepted values,
        ' Limited and Enabled.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_FTP).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Limited OrElse CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_FTP).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_POPUP_FTP_ADD).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_FTP_EDIT).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_FTP_DELETE).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_FTP_DUPLICATE).RightIconKey = strIconKey_Main
            End With
        End If

        ' The Lists feature gates the four list popup items. Like every gate here, it reads the
        ' feature through the session's LicenseActivationHelper.Edition each time.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Lists).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Limited OrElse CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Lists).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_POPUP_LISTS_ADD).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_LISTS_EDIT).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_LISTS_DELETE).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_LISTS_DUPLICATE).RightIconKey = strIconKey_Main
            End With
        End If

        ' The feature checked is eFeat_Log, while the badged items are the LOGS popup entries. The
        ' two names differ, but they are paired by this block.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Log).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Limited OrElse CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Log).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_POPUP_LOGS_ADD).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_LOGS_EDIT).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_LOGS_DELETE).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_LOGS_DUPLICATE).RightIconKey = strIconKey_Main
            End With
        End If

        ' Apart from the single-item Bookmarks gate, this is the only Type3 group with no
        ' DUPLICATE entry. The credential popup has no duplicate item to badge.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Passwords).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Limited OrElse CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Passwords).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Enabled Then
            With tbrMain
                ' Credential items are gated by the Passwords feature, and lock and unlock are
                ' badged along with add, edit and delete.
                .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_LOCK).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_UNLOCK).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_ADD).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_EDIT).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_CREDENTIALS_DELETE).RightIconKey = strIconKey_Main
            End With
        End If

        ' The NWC feature badges the four NWC popup items under the usual Limited-or-Enabled test.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_NWC).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Limited OrElse CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_NWC).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_POPUP_NWC_ADD).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_NWC_EDIT).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_NWC_DELETE).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_NWC_DUPLICATE).RightIconKey = strIconKey_Main
            End With
        End If

        ' The PDF popup items are gated by eFeat_PDFFill, not by a feature named after the popup.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_PDFFill).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Limited OrElse CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_PDFFill).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_POPUP_PDF_ADD).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_PDF_EDIT).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_PDF_DELETE).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_PDF_DUPLICATE).RightIconKey = strIconKey_Main
            End With
        End If

        ' The Slack feature gates the four Slack popup items the same way.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Slack).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Limited OrElse CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Slack).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_POPUP_SLACK_ADD).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_SLACK_EDIT).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_SLACK_DELETE).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_SLACK_DUPLICATE).RightIconKey = strIconKey_Main
            End With
        End If

        ' The SQL feature gates the four SQL popup items. This is separate from eFeat_OpenSQL,
        ' which gates the Data menu's Open SQL item further down.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_SQL).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Limited OrElse CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_SQL).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_POPUP_SQL_ADD).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_SQL_EDIT).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_SQL_DELETE).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_SQL_DUPLICATE).RightIconKey = strIconKey_Main
            End With
        End If

        ' The Vars feature badges seven variable popup items, including Clear. Clear is the one
        ' variable item that receives no IconKey later in this routine, so its badge is the only
        ' thing set on it here.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Vars).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Limited OrElse CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Vars).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_POPUP_VARIABLES_ADD).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_VARIABLES_EDIT).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_VARIABLES_DELETE).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_VARIABLES_DUPLICATE).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_VARIABLES_COPYVALUE).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_VARIABLES_PASTEVALUE).RightIconKey = strIconKey_Main
                .MenuItem(mstrMENUKEY_POPUP_VARIABLES_CLEAR).RightIconKey = strIconKey_Main
            End With
        End If

        ' Bookmarks is the last gate read as genmFeaturePermissionType3, so eType3Limited still
        ' counts for this item.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Bookmarks).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Limited OrElse CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Bookmarks).Value, genmFeaturePermissionType3) = genmFeaturePermissionType3.eType3Enabled Then
            With tbrMain
                ' The badge steps reach items through tbrMain.MenuItem by key rather than through
                ' the Edit menu. Unlike the Bookmark icon step above, this one has no Nothing
                ' test.
                .MenuItem(mstrMENUKEY_EDIT_BOOKMARK).RightIconKey = strIconKey_Main
            End With
        End If

        ' Features from here on are read as genmFeaturePermissionType2, and only eType2Enabled
        ' adds the badge.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Breakpoints).Value, genmFeaturePermissionType2) = genmFeaturePermissionType2.eType2Enabled Then
            ' This key also appears in the Edit menu block above, where it got its icon behind a
            ' Nothing test. Here the item is reached through tbrMain.MenuItem, so a failing lookup
            ' goes to BadError and is logged.
            With tbrMain
                .MenuItem(mstrMENUKEY_EDIT_BREAKPOINT).RightIconKey = strIconKey_Main
            End With
        End If

        ' The badge goes on the Color entry itself, while the icon earlier went to its No Color
        ' child. The colour item and its child are themed through different paths.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Colors).Value, genmFeaturePermissionType2) = genmFeaturePermissionType2.eType2Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_EDIT_COLOR).RightIconKey = strIconKey_Main
            End With
        End If

        ' The Lock item gets only a badge in this routine. No IconKey is assigned to
        ' mstrMENUKEY_EDIT_LOCK anywhere here.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_Lock).Value, genmFeaturePermissionType2) = genmFeaturePermissionType2.eType2Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_EDIT_LOCK).RightIconKey = strIconKey_Main
            End With
        End If

        ' Open Data's badge depends on eFeat_OpenData being exactly eType2Enabled. Its icon in the
        ' Data menu below is set whatever the licence says.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_OpenData).Value, genmFeaturePermissionType2) = genmFeaturePermissionType2.eType2Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_DATA_OPENDATA).RightIconKey = strIconKey_Main
            End With
        End If

        ' Open SQL has its own feature for the badge, even though its icon reuses the OPENDATA
        ' pair.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_OpenSQL).Value, genmFeaturePermissionType2) = genmFeaturePermissionType2.eType2Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_DATA_OPENSQL).RightIconKey = strIconKey_Main
            End With
        End If

        ' Close Data, and the turn-off and turn-on items below, are gated by the OpenData feature
        ' rather than one of their own. They gain the badge exactly when Open Data does.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_OpenData).Value, genmFeaturePermissionType2) = genmFeaturePermissionType2.eType2Enabled Then
            ' Close Data's badge follows eFeat_OpenData. There is no separate feature for closing
            ' data.
            With tbrMain
                .MenuItem(mstrMENUKEY_DATA_CLOSEDATA).RightIconKey = strIconKey_Main
            End With
        End If

        ' Each of these gates reads eFeat_OpenData again instead of reusing an earlier result. All
        ' of them test the same feature, so within one call they agree.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_OpenData).Value, genmFeaturePermissionType2) = genmFeaturePermissionType2.eType2Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_DATA_TURNOFF).RightIconKey = strIconKey_Main
            End With
        End If

        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_OpenData).Value, genmFeaturePermissionType2) = genmFeaturePermissionType2.eType2Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_DATA_TURNON).RightIconKey = strIconKey_Main
            End With
        End If

        ' The image editor item on the Tools menu is badged only when eFeat_ImageEditing is
        ' eType2Enabled.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_ImageEditing).Value, genmFeaturePermissionType2) = genmFeaturePermissionType2.eType2Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_TOOLS_IMAGEEDITOR).RightIconKey = strIconKey_Main
            End With
        End If

        ' Mouse recording has its own feature gate and badges the single Tools item for recording
        ' the mouse.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_MouseRecording).Value, genmFeaturePermissionType2) = genmFeaturePermissionType2.eType2Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_TOOLS_RECORDMOUSE).RightIconKey = strIconKey_Main
            End With
        End If

        ' The passwords report uses eFeat_ReportPass, which is separate from eFeat_Passwords
        ' above, so the report and the credential popup can be licensed differently.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_ReportPass).Value, genmFeaturePermissionType2) = genmFeaturePermissionType2.eType2Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_REPORTS_PASSWORDS).RightIconKey = strIconKey_Main
            End With
        End If

        ' The tasks report item is badged under eFeat_ReportTasks. The task popup itself has no
        ' licence gate in this routine.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_ReportTasks).Value, genmFeaturePermissionType2) = genmFeaturePermissionType2.eType2Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_REPORTS_TASKS).RightIconKey = strIconKey_Main
            End With
        End If

        ' The variables report uses eFeat_ReportVars, which is separate from eFeat_Vars that gates
        ' the variable popup items.
        If CType(mobjSession.LicenseActivationHelper.Edition.Features.ItemByFeatureID(genmFeatureID.eFeat_ReportVars).Value, genmFeaturePermissionType2) = genmFeaturePermissionType2.eType2Enabled Then
            With tbrMain
                .MenuItem(mstrMENUKEY_REPORTS_VARIABLES).RightIconKey = strIconKey_Main
            End With
        End If

        ' Bot mode leaves the buttons popup untouched.
        If mblnBotMode = False Then
            ' Within this With the dot is the buttons popup. It has three items, using the ADD,
            ' EDIT and DELETE pairs, and no duplicate entry.
            With tbrMain.Item(mstrMENUKEY_POPUP_BUTTONS).Menu
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "ADD_DARK"
                Else
                    strIconKey = "ADD_LIGHT"
                End If
                ' mblnBotMode is already False inside the enclosing block, so this test and its
                ' two siblings pass whenever this code is reached.
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_BUTTONS_ADD).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "EDIT_DARK"
                Else
                    strIconKey = "EDIT_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_BUTTONS_EDIT).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DELETE_DARK"
                Else
                    strIconKey = "DELETE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_BUTTONS_DELETE).IconKey = strIconKey
                End If
            End With
        End If

        'blank data popup
        With tbrMain.Item(mstrMENUKEY_POPUP_BLANKDATA).Menu
            ' The blank data and data popups, like the Help and recent item menus further down,
            ' are themed in both modes.
            If mobjTheme.IsMenuThemeDark = False Then
                ' The blank data popup has one item. It takes the OPENDATA pair that the Data
                ' menu's Open Data and Open SQL items also use further down.
                strIconKey = "OPENDATA_DARK"
            Else
                strIconKey = "OPENDATA_LIGHT"
            End If
            .Item(mstrMENUKEY_POPUP_BLANKDATA_OPENDATA).IconKey = strIconKey
        End With

        'specific data popup
        With tbrMain.Item(mstrMENUKEY_POPUP_DATA).Menu
            If mobjTheme.IsMenuThemeDark = False Then
                strIconKey = "EDIT_DARK"
            Else
                strIconKey = "EDIT_LIGHT"
            End If
            ' The data popup's three items take the EDIT, COPY and PASTE keys. Unlike the matching
            ' Edit menu entries, they are set in bot mode as well.
            .Item(mstrMENUKEY_POPUP_DATA_EDIT).IconKey = strIconKey

            If mobjTheme.IsMenuThemeDark = False Then
                strIconKey = "COPY_DARK"
            Else
                strIconKey = "COPY_LIGHT"
            End If
            .Item(mstrMENUKEY_POPUP_DATA_COPYVALUE).IconKey = strIconKey

            If mobjTheme.IsMenuThemeDark = False Then
                strIconKey = "PASTE_DARK"
            Else
                strIconKey = "PASTE_LIGHT"
            End If
            .Item(mstrMENUKEY_POPUP_DATA_PASTEVALUE).IconKey = strIconKey
        End With

        ' Every popup from here to the variable menu gets its icons only outside bot mode, and in
        ' bot mode their IconKey values stay as they were. Their RightIconKey badges above are
        ' still set from the licence in both modes.
        If mblnBotMode = False Then
            'account popup menu
            With tbrMain.Item(mstrMENUKEY_POPUP_EMAILACCOUNT).Menu
                ' The account popup gets four icons (add, edit, delete, duplicate) plus the Diag
                ' colours on its Details item. Its badges were already decided by the EmailAction
                ' gate.
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "ADD_DARK"
                Else
                    strIconKey = "ADD_LIGHT"
                End If
                .Item(mstrMENUKEY_POPUP_EMAILACCOUNT_ADD).IconKey = strIconKey

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "EDIT_DARK"
                Else
                    strIconKey = "EDIT_LIGHT"
                End If
                .Item(mstrMENUKEY_POPUP_EMAILACCOUNT_EDIT).IconKey = strIconKey

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DELETE_DARK"
                Else
                    strIconKey = "DELETE_LIGHT"
                End If
                .Item(mstrMENUKEY_POPUP_EMAILACCOUNT_DELETE).IconKey = strIconKey

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DUPLICATE_DARK"
                Else
                    strIconKey = "DUPLICATE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_EMAILACCOUNT_DUPLICATE).IconKey = strIconKey
                End If

                'cosmetic for Edit Details
                With .Item(mstrMENUKEY_POPUP_EMAILACCOUNT_DETAILS)
                    ' These are the same four Diag colours as Edit Details. Here they apply only
                    ' outside bot mode, because this whole popup section does.
                    .CustomBackcolor = mobjTheme.DiagMenuBackcolor
                    .CustomBackcolorHovered = mobjTheme.DiagMenuBackcolorHovered
                    .CustomForecolor = mobjTheme.DiagMenuForecolor
                    .CustomForecolorHovered = mobjTheme.DiagMenuForecolorHovered
                End With
            End With

            'message popup menu
            With tbrMain.Item(mstrMENUKEY_POPUP_EMAILMESSAGE).Menu
                'no read, unread or disable buttons

                If mobjTheme.IsMenuThemeDark = False Then
                    ' The message popup's only IconKey is the DELETE pair. Its Details item gets
                    ' the same colours as the account popup's Details item.
                    strIconKey = "DELETE_DARK"
                Else
                    strIconKey = "DELETE_LIGHT"
                End If
                .Item(mstrMENUKEY_POPUP_EMAILMESSAGE_DELETE).IconKey = strIconKey

                'cosmetic for Edit Details
                With .Item(mstrMENUKEY_POPUP_EMAILMESSAGE_DETAILS)
                    .CustomBackcolor = mobjTheme.DiagMenuBackcolor
                    .CustomBackcolorHovered = mobjTheme.DiagMenuBackcolorHovered
                    .CustomForecolor = mobjTheme.DiagMenuForecolor
                    .CustomForecolorHovered = mobjTheme.DiagMenuForecolorHovered
                End With
            End With

            'emulator popup menu
            With tbrMain.Item(mstrMENUKEY_POPUP_EMULATORS).Menu
                ' Emulators, Excel, FTP, Lists, Logs, NWC, PDF, Slack and SQL share one four-item
                ' layout, and so do the first four items of Tasks and Variables. Worked case: with
                ' IsMenuThemeDark True, add, edit, delete and duplicate receive ADD_LIGHT,
                ' EDIT_LIGHT, DELETE_LIGHT and DUPLICATE_LIGHT.
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "ADD_DARK"
                Else
                    strIconKey = "ADD_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_EMULATORS_ADD).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "EDIT_DARK"
                Else
                    strIconKey = "EDIT_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_EMULATORS_EDIT).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DELETE_DARK"
                Else
                    strIconKey = "DELETE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_EMULATORS_DELETE).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DUPLICATE_DARK"
                Else
                    strIconKey = "DUPLICATE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_EMULATORS_DUPLICATE).IconKey = strIconKey
                End If
            End With

            'excel popup menu
            With tbrMain.Item(mstrMENUKEY_POPUP_EXCEL).Menu
                ' The Excel popup repeats the four-item layout. Each key is chosen afresh from
                ' IsMenuThemeDark rather than reused from the emulator block.
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "ADD_DARK"
                Else
                    strIconKey = "ADD_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_EXCEL_ADD).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "EDIT_DARK"
                Else
                    strIconKey = "EDIT_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_EXCEL_EDIT).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DELETE_DARK"
                Else
                    strIconKey = "DELETE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_EXCEL_DELETE).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DUPLICATE_DARK"
                Else
                    strIconKey = "DUPLICATE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_EXCEL_DUPLICATE).IconKey = strIconKey
                End If
            End With

            'ftp popup menu
            With tbrMain.Item(mstrMENUKEY_POPUP_FTP).Menu
                ' The FTP popup follows the same four items and pairs. Only the menu key constants
                ' differ from the Excel block.
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "ADD_DARK"
                Else
                    strIconKey = "ADD_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_FTP_ADD).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "EDIT_DARK"
                Else
                    strIconKey = "EDIT_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_FTP_EDIT).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DELETE_DARK"
                Else
                    strIconKey = "DELETE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_FTP_DELETE).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DUPLICATE_DARK"
                Else
                    strIconKey = "DUPLICATE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_FTP_DUPLICATE).IconKey = strIconKey
                End If
            End With

            ' The Lists popup uses the same layout. Its With target is the popup's Menu, so .Item
            ' resolves within the list popup.
            With tbrMain.Item(mstrMENUKEY_POPUP_LISTS).Menu
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "ADD_DARK"
                Else
                    strIconKey = "ADD_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_LISTS_ADD).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "EDIT_DARK"
                Else
                    strIconKey = "EDIT_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_LISTS_EDIT).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DELETE_DARK"
                Else
                    strIconKey = "DELETE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_LISTS_DELETE).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DUPLICATE_DARK"
                Else
                    strIconKey = "DUPLICATE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_LISTS_DUPLICATE).IconKey = strIconKey
                End If
            End With

            'log popup menu
            With tbrMain.Item(mstrMENUKEY_POPUP_LOGS).Menu
                ' The log popup's four items use the same pairs. Their badges came from the
                ' eFeat_Log gate above.
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "ADD_DARK"
                Else
                    strIconKey = "ADD_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_LOGS_ADD).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "EDIT_DARK"
                Else
                    strIconKey = "EDIT_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_LOGS_EDIT).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DELETE_DARK"
                Else
                    strIconKey = "DELETE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_LOGS_DELETE).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DUPLICATE_DARK"
                Else
                    strIconKey = "DUPLICATE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_LOGS_DUPLICATE).IconKey = strIconKey
                End If
            End With

            'credential popup menu
            With tbrMain.Item(mstrMENUKEY_POPUP_CREDENTIALS).Menu
                ' Credentials start with LOCK and UNLOCK pairs, then add, edit and delete. There
                ' is no duplicate item, matching the five badges set by the Passwords gate.
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "LOCK_DARK"
                Else
                    strIconKey = "LOCK_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_CREDENTIALS_LOCK).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "UNLOCK_DARK"
                Else
                    strIconKey = "UNLOCK_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_CREDENTIALS_UNLOCK).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "ADD_DARK"
                Else
                    strIconKey = "ADD_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_CREDENTIALS_ADD).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "EDIT_DARK"
                Else
                    strIconKey = "EDIT_LIGHT"
                End If
                ' Credential Edit has no bot-mode test of its own; the enclosing block already
                ' runs only outside bot mode.
                .Item(mstrMENUKEY_POPUP_CREDENTIALS_EDIT).IconKey = strIconKey

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DELETE_DARK"
                Else
                    strIconKey = "DELETE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_CREDENTIALS_DELETE).IconKey = strIconKey
                End If
            End With

            'nwc popup menu
            With tbrMain.Item(mstrMENUKEY_POPUP_NWC).Menu
                ' The NWC popup uses the standard four-item layout.
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "ADD_DARK"
                Else
                    strIconKey = "ADD_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_NWC_ADD).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "EDIT_DARK"
                Else
                    strIconKey = "EDIT_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_NWC_EDIT).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DELETE_DARK"
                Else
                    strIconKey = "DELETE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_NWC_DELETE).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DUPLICATE_DARK"
                Else
                    strIconKey = "DUPLICATE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_NWC_DUPLICATE).IconKey = strIconKey
                End If
            End With

            'pdf fill popup menu
            With tbrMain.Item(mstrMENUKEY_POPUP_PDF).Menu
                ' The PDF fill popup uses the same layout, and the same keys as the other add,
                ' edit, delete and duplicate items.
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "ADD_DARK"
                Else
                    strIconKey = "ADD_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_PDF_ADD).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "EDIT_DARK"
                Else
                    strIconKey = "EDIT_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_PDF_EDIT).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DELETE_DARK"
                Else
                    strIconKey = "DELETE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_PDF_DELETE).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DUPLICATE_DARK"
                Else
                    strIconKey = "DUPLICATE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_PDF_DUPLICATE).IconKey = strIconKey
                End If
            End With

            'slack popup menu
            With tbrMain.Item(mstrMENUKEY_POPUP_SLACK).Menu
                ' The Slack popup follows the same four pairs.
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "ADD_DARK"
                Else
                    strIconKey = "ADD_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_SLACK_ADD).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "EDIT_DARK"
                Else
                    strIconKey = "EDIT_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_SLACK_EDIT).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DELETE_DARK"
                Else
                    strIconKey = "DELETE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_SLACK_DELETE).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DUPLICATE_DARK"
                Else
                    strIconKey = "DUPLICATE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_SLACK_DUPLICATE).IconKey = strIconKey
                End If
            End With

            'sql popup menu
            With tbrMain.Item(mstrMENUKEY_POPUP_SQL).Menu
                ' The SQL popup follows the same four pairs. Its items are separate from the Data
                ' menu's Open SQL entry.
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "ADD_DARK"
                Else
                    strIconKey = "ADD_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_SQL_ADD).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "EDIT_DARK"
                Else
                    strIconKey = "EDIT_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_SQL_EDIT).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DELETE_DARK"
                Else
                    strIconKey = "DELETE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_SQL_DELETE).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DUPLICATE_DARK"
                Else
                    strIconKey = "DUPLICATE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_SQL_DUPLICATE).IconKey = strIconKey
                End If
            End With

            'task menu
            With tbrMain.Item(mstrMENUKEY_POPUP_TASKS).Menu
                ' The task popup has eleven items: the four standard ones plus seven task-specific
                ' ones. No licence gate in this routine badges any of them, so their look depends
                ' only on the menu theme and bot mode.
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "ADD_DARK"
                Else
                    strIconKey = "ADD_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_TASKS_ADD).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "EDIT_DARK"
                Else
                    strIconKey = "EDIT_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_TASKS_EDIT).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DELETE_DARK"
                Else
                    strIconKey = "DELETE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_TASKS_DELETE).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DUPLICATE_DARK"
                Else
                    strIconKey = "DUPLICATE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_TASKS_DUPLICATE).IconKey = strIconKey
                End If

                ' The start-here and run-order items have no bot-mode test of their own; the
                ' enclosing block already limits them to normal mode.
                If mobjTheme.IsMenuThemeDark = False Then
                    ' Start Here takes the START pair, the first of the task-specific keys.
                    strIconKey = "START_DARK"
                Else
                    strIconKey = "START_LIGHT"
                End If
                .Item(mstrMENUKEY_POPUP_TASKS_STARTHERE).IconKey = strIconKey

                ' The run-on-error item takes the ERRORTASK pair rather than a pair named after
                ' the item, while its opposite uses DONTRUNONERROR.
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "ERRORTASK_DARK"
                Else
                    strIconKey = "ERRORTASK_LIGHT"
                End If
                .Item(mstrMENUKEY_POPUP_TASKS_RUNONERROR).IconKey = strIconKey

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DONTRUNONERROR_DARK"
                Else
                    strIconKey = "DONTRUNONERROR_LIGHT"
                End If
                .Item(mstrMENUKEY_POPUP_TASKS_DONTRUNONERROR).IconKey = strIconKey

                ' Run-before and run-after each come with a don't-run counterpart, and each of the
                ' four has its own pair, so they can all show distinct images.
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "RUNBEFORE_DARK"
                Else
                    strIconKey = "RUNBEFORE_LIGHT"
                End If
                .Item(mstrMENUKEY_POPUP_TASKS_RUNBEFORE).IconKey = strIconKey

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DONTRUNBEFORE_DARK"
                Else
                    strIconKey = "DONTRUNBEFORE_LIGHT"
                End If
                .Item(mstrMENUKEY_POPUP_TASKS_DONTRUNBEFORE).IconKey = strIconKey

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "RUNAFTER_DARK"
                Else
                    strIconKey = "RUNAFTER_LIGHT"
                End If
                .Item(mstrMENUKEY_POPUP_TASKS_RUNAFTER).IconKey = strIconKey

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DONTRUNAFTER_DARK"
                Else
                    strIconKey = "DONTRUNAFTER_LIGHT"
                End If
                .Item(mstrMENUKEY_POPUP_TASKS_DONTRUNAFTER).IconKey = strIconKey
            End With

            'variable popup menu
            With tbrMain.Item(mstrMENUKEY_POPUP_VARIABLES).Menu
                ' The variable popup sets six icons here: add, edit, delete, duplicate, copy value
                ' and paste value.
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "ADD_DARK"
                Else
                    strIconKey = "ADD_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_VARIABLES_ADD).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "EDIT_DARK"
                Else
                    strIconKey = "EDIT_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_VARIABLES_EDIT).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DELETE_DARK"
                Else
                    strIconKey = "DELETE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_VARIABLES_DELETE).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "DUPLICATE_DARK"
                Else
                    strIconKey = "DUPLICATE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_VARIABLES_DUPLICATE).IconKey = strIconKey
                End If

                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "COPY_DARK"
                Else
                    strIconKey = "COPY_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_VARIABLES_COPYVALUE).IconKey = strIconKey
                End If

                ' Paste Value reuses the PASTE pair from the Edit menu and the data popup. After
                ' this block the variable popup's Clear item still has whatever IconKey it had
                ' before.
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "PASTE_DARK"
                Else
                    strIconKey = "PASTE_LIGHT"
                End If
                If mblnBotMode = False Then
                    .Item(mstrMENUKEY_POPUP_VARIABLES_PASTEVALUE).IconKey = strIconKey
                End If
            End With
        End If

        'data menu
        If Not tbrMain.Item(mstrMENUKEY_DATA) Is Nothing Then
            ' The Data menu is the only top-level menu tested for Nothing before its Menu is read.
            ' Project, Edit, Help and every popup are used directly, and a failure there goes to
            ' BadError.
            With tbrMain.Item(mstrMENUKEY_DATA).Menu
                If mobjTheme.IsMenuThemeDark = False Then
                    strIconKey = "OPENDATA_DARK"
                Else
                    strIconKey = "OPENDATA_LIGHT"
                End If
                If Not .Item(mstrMENUKEY_DATA_OPENDATA) Is Nothing Then .Item(mstrMENUKEY_DATA_OPENDATA).IconKey = strIconKey
                ' Open SQL reuses the OPENDATA key rather than one of its own. Each Data item is
                ' tested for Nothing, so a missing one is skipped without a log entry.
                If Not .Item(mstrMENUKEY_DATA_OPENSQL) Is Nothing Then .Item(mstrMENUKEY_DATA_OPENSQL).IconKey = strIconKey
            End With
        End If

        'help menu
        With tbrMain.Item(mstrMENUKEY_HELP).Menu
            ' Only the Help item in the Help menu gets an icon here. It is set in both modes.
            If mobjTheme.IsMenuThemeDark = False Then
                strIconKey = "HELP_DARK"
            Else
                strIconKey = "HELP_LIGHT"
            End If
            .Item(mstrMENUKEY_HELP_HELP).IconKey = strIconKey
        End With

        'recent item/task popup menu
        With tbrMain.Item(mstrMENUKEY_POPUP_RECENTITEM).Menu
            ' This is the last use of strIconKey. Nothing after this block reads it.
            If mobjTheme.IsMenuThemeDark = False Then
                strIconKey = "BROWSE_DARK"
            Else
                strIconKey = "BROWSE_LIGHT"
            End If
            ' Recent item Open shares the BROWSE key with Open Project, so the two always change
            ' together.
            .Item(mstrMENUKEY_POPUP_RECENTITEM_OPEN).IconKey = strIconKey
        End With

        'builder bar
        If .IsThemeDark = False Then
            ' The builder bar images follow the window's IsThemeDark, not the menu setting, and
            ' use the same inversion: a light theme takes the DARK resources.
            With ucBuilderBar1
                ' Worked case: IsThemeDark False selects SELECTORDARK_FOXTROT, MINICROSSHAIRS_DARK
                ' and PREVIEWUNAVAILABLE_DARK, and True selects the three LIGHT resources. The
                ' three images always change together as a matching set.
                .SelectorIcon = My.Resources.SELECTORDARK_FOXTROT
                .MiniSelectorIcon = My.Resources.MINICROSSHAIRS_DARK
                .PreviewUnavailableImage = My.Resources.PREVIEWUNAVAILABLE_DARK
            End With
        Else
            With ucBuilderBar1
                .SelectorIcon = My.Resources.SELECTORLIGHT_FOXTROT
                .MiniSelectorIcon = My.Resources.MINICROSSHAIRS_LIGHT
                .PreviewUnavailableImage = My.Resources.PREVIEWUNAVAILABLE_LIGHT
            End With
        End If

        'Divider & Run Bar
        pnlDivider.BackColor = .MainDividerBackcolor
        ' The divider and run bar are coloured last. A failed menu step before them is logged and
        ' skipped, so they are still set.
        ucRunBar1.BackColor = .RunBarBackcolor
    End With

    ' The normal path ends here, so BadError is reached only through an error and never by falling
    ' through.
    On Error Resume Next
    ' Exit Sub keeps the normal path from running on into the BadError statements below.
    Exit Sub

' Control arrives here with Err set. It comes from any statement above that raised, including an
' error from ApplyLang or ApplyDiagToolbarTheme that reaches this routine.
BadError:
    ' Err is copied into locals first, because error-handling statements run inside the logging
    ' call can clear it before its values are read.
    Dim lngErrNum As Integer = Err.Number
    ' The description is copied together with the number, so both describe the same failure when
    ' they are passed on to MyPrintErr.
    Dim strErrDesc As String = Err.Description

    ' GetCurrentMethod names this routine in the log entry without a hard-coded string.
    Call MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
    ' Resume Next continues at the statement after the one that failed. An error on one menu item
    ' is logged, and the rest of the theme is still applied. The routine never passes an error on
    ' to its caller, so a key missing from tbrMain costs only that one assignment.
    Resume Next

    End Sub

End Class
