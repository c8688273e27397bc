''' <summary>
''' Declares the fixed strings the program uses as table names, column names and property keys for a
''' script project, grouped by table, by package record kind and by action. Nothing here runs: each
''' Const is substituted into the code that uses it at compile time, so the literal text is what
''' other code reads and writes. Changing a value changes which column or key is addressed, while
''' renaming a constant changes nothing at run time. Regions only group lines for the editor, so
''' names must be unique across the module while values may and often do repeat. Where two constants
''' share text, the context they are used in is what tells them apart.
''' </summary>
Public Module modConstants_ScriptProject

#Region "Table Names (RESERVED)"

    ''' <summary>
    ''' Only the quoted text reaches the running program, so these table and column strings must
    ''' match the stored names exactly. Editing a value here silently points every user of the
    ''' constant at a different table or column. Renaming the constant is safe as long as the code
    ''' still compiles.
    ''' </summary>
    Public Const gstrTABLE_TASKGROUPS As String = "TaskGroups"
    ''' <summary>
    ''' GROUP_ID has the same text here and in the Tasks set below. Either constant yields the
    ''' identical column name, so by value alone they cannot be told apart. Which table is meant
    ''' comes from the surrounding code, not from the string.
    ''' </summary>
    Public Const gstrFIELD_TASKGROUPS_GROUP_ID As String = "GROUP_ID"
    Public Const gstrFIELD_TASKGROUPS_GROUP_NAME As String = "GROUP_NAME"
    Public Const gstrFIELD_TASKGROUPS_GROUP_VER As String = "GROUP_VER"
    Public Const gstrFIELD_TASKGROUPS_ICON_ID As String = "ICON_ID"
    Public Const gstrFIELD_TASKGROUPS_SYSTEM As String = "SYSTEM"

    ''' <summary>
    ''' Tasks carries both a numeric-style TASK_ID and a TASK_GUID column. The packaging key
    ''' TASKGUID further down differs from TASK_GUID by the underscore. The column name and that
    ''' property key are therefore separate strings and cannot be swapped.
    ''' </summary>
    Public Const gstrTABLE_TASKS As String = "Tasks"
    Public Const gstrFIELD_TASKS_TASK_ID As String = "TASK_ID"
    Public Const gstrFIELD_TASKS_GROUP_ID As String = "GROUP_ID"
    Public Const gstrFIELD_TASKS_TASK_NAME As String = "TASK_NAME"
    Public Const gstrFIELD_TASKS_STARTUP As String = "STARTUP"
    ''' <summary>
    ''' The constant name contains underscores, but the column text ISERRORTASK has none. Only the
    ''' value is used when the column is addressed, so the name gives no guide to the spelling of
    ''' the column.
    ''' </summary>
    Public Const gstrFIELD_TASKS_IS_ERROR_TASK As String = "ISERRORTASK"
    Public Const gstrFIELD_TASKS_ICON_ID As String = "ICON_ID"
    Public Const gstrFIELD_TASKS_TASK_VER As String = "TASK_VER"
    Public Const gstrFIELD_TASKS_TASK_DESCRIPTION As String = "TASK_DESCRIPTION"
    Public Const gstrFIELD_TASKS_TASK_GUID As String = "TASK_GUID"
    Public Const gstrFIELD_TASKS_TASK_TYPE As String = "TASK_TYPE"


    ''' <summary>
    ''' Actions has its own TASK_ID column whose text is identical to the Tasks one. Both constants
    ''' therefore produce the same string, and the table is chosen by the code that uses them.
    ''' </summary>
    Public Const gstrTABLE_ACTIONS As String = "Actions"
    Public Const gstrFIELD_ACTIONS_ACTION_ID As String = "ACTION_ID"
    Public Const gstrFIELD_ACTIONS_TASK_ID As String = "TASK_ID"
    Public Const gstrFIELD_ACTIONS_ACTION_KEY As String = "ACTION_KEY"
    Public Const gstrFIELD_ACTIONS_BREAKPOINT As String = "BREAKPOINT"
    Public Const gstrFIELD_ACTIONS_ACTIONLOCKED As String = "ACTIONLOCKED"
    Public Const gstrFIELD_ACTIONS_NOTES As String = "NOTES"
    Public Const gstrFIELD_ACTIONS_SKIP As String = "SKIP"
    Public Const gstrFIELD_ACTIONS_COLOR As String = "COLOR"
    ''' <summary>
    ''' LINE_NUM and PARENT_LINE_NUM are two separate columns. PARENT_LINE_NUM begins with neither
    ''' LINE_NUM nor its own name, so an exact comparison is needed to pick one of them. A suffix
    ''' match on LINE_NUM would catch both.
    ''' </summary>
    Public Const gstrFIELD_ACTIONS_LINE_NUM As String = "LINE_NUM"
    Public Const gstrFIELD_ACTIONS_PARENT_LINE_NUM As String = "PARENT_LINE_NUM"
    ''' <summary>
    ''' The action version is spread over three columns: a base ACTION_VER plus _MINOR and _REV.
    ''' Code that reads or writes a version has to handle all three columns together for the value
    ''' to be complete.
    ''' </summary>
    Public Const gstrFIELD_ACTIONS_ACTION_VER As String = "ACTION_VER"
    Public Const gstrFIELD_ACTIONS_ACTION_VER_MINOR As String = "ACTION_VER_MINOR"
    Public Const gstrFIELD_ACTIONS_ACTION_VER_REV As String = "ACTION_VER_REV"
    ''' <summary>
    ''' A sequence sub-action is described by three columns: a flag, the id of its parent sequence
    ''' action and an order number. They are meant to be read as a group. The order column's text is
    ''' SEQUENCE_SUBACTION_ORDER_NUM with no separate table constant.
    ''' </summary>
    Public Const gstrFIELD_ACTIONS_IS_SEQUENCE_SUBACTION As String = "IS_SEQUENCE_SUBACTION"
    Public Const gstrFIELD_ACTIONS_PARENT_SEQUENCE_ACTION_ID As String = "PARENT_SEQUENCE_ACTION_ID"
    Public Const gstrFIELD_ACTIONS_SEQUENCE_SUBACTION_ORDER_NUM As String = "SEQUENCE_SUBACTION_ORDER_NUM"

    ''' <summary>
    ''' These four generic column names have no table constant of their own. Their text equals the
    ''' matching column in each typed ActionDetails_* table below, so they can address any of those
    ''' tables. They do not cover DETAIL_ID, which only the typed sets declare.
    ''' </summary>
    Public Const gstrFIELD_ACTIONDETAILS_ACTION_ID As String = "ACTION_ID"
    Public Const gstrFIELD_ACTIONDETAILS_PROPERTY_NAME As String = "PROPERTY_NAME"
    Public Const gstrFIELD_ACTIONDETAILS_VALUE As String = "VALUE"
    Public Const gstrFIELD_ACTIONDETAILS_EXTENDED As String = "EXTENDED"

    'The actual ActionDetails_* tables imply the type of their VALUE column
    'while the above string constants were created before that implication was understood.
    Public Const gstrTABLE_ACTIONDETAILS_BLN As String = "ActionDetails_Bln"
    ''' <summary>
    ''' The five typed detail tables (Bln, Dbl, Lng, Str, Img) declare the same five column texts.
    ''' Only the table name differs, so choosing the table is what chooses the value type while the
    ''' column names stay the same. Constants for the same column in different sets are
    ''' interchangeable by value.
    ''' </summary>
    Public Const gstrFIELD_ACTIONDETAILS_BLN_DETAIL_ID As String = "DETAIL_ID"
    Public Const gstrFIELD_ACTIONDETAILS_BLN_ACTION_ID As String = "ACTION_ID"
    Public Const gstrFIELD_ACTIONDETAILS_BLN_PROPERTY_NAME As String = "PROPERTY_NAME"
    Public Const gstrFIELD_ACTIONDETAILS_BLN_VALUE As String = "VALUE"
    Public Const gstrFIELD_ACTIONDETAILS_BLN_EXTENDED As String = "EXTENDED"

    Public Const gstrTABLE_ACTIONDETAILS_DBL As String = "ActionDetails_Dbl"
    Public Const gstrFIELD_ACTIONDETAILS_DBL_DETAIL_ID As String = "DETAIL_ID"
    Public Const gstrFIELD_ACTIONDETAILS_DBL_ACTION_ID As String = "ACTION_ID"
    Public Const gstrFIELD_ACTIONDETAILS_DBL_PROPERTY_NAME As String = "PROPERTY_NAME"
    Public Const gstrFIELD_ACTIONDETAILS_DBL_VALUE As String = "VALUE"
    Public Const gstrFIELD_ACTIONDETAILS_DBL_EXTENDED As String = "EXTENDED"

    Public Const gstrTABLE_ACTIONDETAILS_LNG As String = "ActionDetails_Lng"
    Public Const gstrFIELD_ACTIONDETAILS_LNG_DETAIL_ID As String = "DETAIL_ID"
    Public Const gstrFIELD_ACTIONDETAILS_LNG_ACTION_ID As String = "ACTION_ID"
    Public Const gstrFIELD_ACTIONDETAILS_LNG_PROPERTY_NAME As String = "PROPERTY_NAME"
    Public Const gstrFIELD_ACTIONDETAILS_LNG_VALUE As String = "VALUE"
    Public Const gstrFIELD_ACTIONDETAILS_LNG_EXTENDED As String = "EXTENDED"

    Public Const gstrTABLE_ACTIONDETAILS_STR As String = "ActionDetails_Str"
    Public Const gstrFIELD_ACTIONDETAILS_STR_DETAIL_ID As String = "DETAIL_ID"
    Public Const gstrFIELD_ACTIONDETAILS_STR_ACTION_ID As String = "ACTION_ID"
    Public Const gstrFIELD_ACTIONDETAILS_STR_PROPERTY_NAME As String = "PROPERTY_NAME"
    Public Const gstrFIELD_ACTIONDETAILS_STR_VALUE As String = "VALUE"
    Public Const gstrFIELD_ACTIONDETAILS_STR_EXTENDED As String = "EXTENDED"

    Public Const gstrTABLE_ACTIONDETAILS_IMG As String = "ActionDetails_Img"
    Public Const gstrFIELD_ACTIONDETAILS_IMG_DETAIL_ID As String = "DETAIL_ID"
    Public Const gstrFIELD_ACTIONDETAILS_IMG_ACTION_ID As String = "ACTION_ID"
    Public Const gstrFIELD_ACTIONDETAILS_IMG_PROPERTY_NAME As String = "PROPERTY_NAME"
    Public Const gstrFIELD_ACTIONDETAILS_IMG_VALUE As String = "VALUE"
    Public Const gstrFIELD_ACTIONDETAILS_IMG_EXTENDED As String = "EXTENDED"

    ''' <summary>
    ''' The five Variables_* tables (Str, Lng, Dbl, Date, Bln) share an identical column set. The
    ''' table name alone separates the value types. Their key column is AUTO_ID with an underscore,
    ''' which is a different string from the AUTOID used by the connection tables further down.
    ''' </summary>
    Public Const gstrTABLE_VARIABLES_STR As String = "Variables_Str"
    Public Const gstrFIELD_VARIABLES_STR_AUTO_ID As String = "AUTO_ID"
    Public Const gstrFIELD_VARIABLES_STR_VAR_NAME As String = "VAR_NAME"
    Public Const gstrFIELD_VARIABLES_STR_VALUE As String = "VALUE"
    Public Const gstrFIELD_VARIABLES_STR_VAR_LOCK As String = "VAR_LOCK"
    Public Const gstrFIELD_VARIABLES_STR_VAR_DESC As String = "VAR_DESC"
    Public Const gstrFIELD_VARIABLES_STR_VAR_NOTE As String = "VAR_NOTE"

    Public Const gstrTABLE_VARIABLES_LNG As String = "Variables_Lng"
    Public Const gstrFIELD_VARIABLES_LNG_AUTO_ID As String = "AUTO_ID"
    Public Const gstrFIELD_VARIABLES_LNG_VAR_NAME As String = "VAR_NAME"
    Public Const gstrFIELD_VARIABLES_LNG_VALUE As String = "VALUE"
    Public Const gstrFIELD_VARIABLES_LNG_VAR_LOCK As String = "VAR_LOCK"
    Public Const gstrFIELD_VARIABLES_LNG_VAR_DESC As String = "VAR_DESC"
    Public Const gstrFIELD_VARIABLES_LNG_VAR_NOTE As String = "VAR_NOTE"

    Public Const gstrTABLE_VARIABLES_DBL As String = "Variables_Dbl"
    Public Const gstrFIELD_VARIABLES_DBL_AUTO_ID As String = "AUTO_ID"
    Public Const gstrFIELD_VARIABLES_DBL_VAR_NAME As String = "VAR_NAME"
    Public Const gstrFIELD_VARIABLES_DBL_VALUE As String = "VALUE"
    Public Const gstrFIELD_VARIABLES_DBL_VAR_LOCK As String = "VAR_LOCK"
    Public Const gstrFIELD_VARIABLES_DBL_VAR_DESC As String = "VAR_DESC"
    Public Const gstrFIELD_VARIABLES_DBL_VAR_NOTE As String = "VAR_NOTE"

    Public Const gstrTABLE_VARIABLES_DATE As String = "Variables_Date"
    Public Const gstrFIELD_VARIABLES_DATE_AUTO_ID As String = "AUTO_ID"
    Public Const gstrFIELD_VARIABLES_DATE_VAR_NAME As String = "VAR_NAME"
    Public Const gstrFIELD_VARIABLES_DATE_VALUE As String = "VALUE"
    Public Const gstrFIELD_VARIABLES_DATE_VAR_LOCK As String = "VAR_LOCK"
    Public Const gstrFIELD_VARIABLES_DATE_VAR_DESC As String = "VAR_DESC"
    Public Const gstrFIELD_VARIABLES_DATE_VAR_NOTE As String = "VAR_NOTE"

    Public Const gstrTABLE_VARIABLES_BLN As String = "Variables_Bln"
    Public Const gstrFIELD_VARIABLES_BLN_AUTO_ID As String = "AUTO_ID"
    Public Const gstrFIELD_VARIABLES_BLN_VAR_NAME As String = "VAR_NAME"
    Public Const gstrFIELD_VARIABLES_BLN_VALUE As String = "VALUE"
    Public Const gstrFIELD_VARIABLES_BLN_VAR_LOCK As String = "VAR_LOCK"
    Public Const gstrFIELD_VARIABLES_BLN_VAR_DESC As String = "VAR_DESC"
    Public Const gstrFIELD_VARIABLES_BLN_VAR_NOTE As String = "VAR_NOTE"

    ''' <summary>
    ''' Templates and TemplateDetails share the TEMPLATE_ID text. The details table holds
    ''' DETAIL_NAME with VALUE, which is a name-value layout with one row per detail rather than one
    ''' column per detail.
    ''' </summary>
    Public Const gstrTABLE_TEMPLATES As String = "Templates"
    Public Const gstrFIELD_TEMPLATES_TEMPLATE_ID As String = "TEMPLATE_ID"
    Public Const gstrFIELD_TEMPLATES_TEMPLATE_NAME As String = "TEMPLATE_NAME"
    Public Const gstrFIELD_TEMPLATES_TEMPLATE_TYPE As String = "TEMPLATE_TYPE"

    Public Const gstrTABLE_TEMPLATE_DETAILS As String = "TemplateDetails"
    Public Const gstrFIELD_TEMPLATE_DETAILS_AUTO_ID As String = "AUTO_ID"
    Public Const gstrFIELD_TEMPLATE_DETAILS_TEMPLATE_ID As String = "TEMPLATE_ID"
    Public Const gstrFIELD_TEMPLATE_DETAILS_DETAIL_NAME As String = "DETAIL_NAME"
    Public Const gstrFIELD_TEMPLATE_DETAILS_VALUE As String = "VALUE"

    ''' <summary>
    ''' ProjectProperties has the same name-value layout: each property is a row keyed by
    ''' PROPERTY_NAME. Adding a project property therefore needs a new key string rather than a new
    ''' column. Its key column is again AUTO_ID with an underscore.
    ''' </summary>
    Public Const gstrTABLE_PRJ_PROPERTIES As String = "ProjectProperties"
    Public Const gstrFIELD_PRJ_PROPERTIES_AUTO_ID As String = "AUTO_ID"
    Public Const gstrFIELD_PRJ_PROPERTIES_PROPERTY_NAME As String = "PROPERTY_NAME"
    Public Const gstrFIELD_PRJ_PROPERTIES_VALUE As String = "VALUE"

    ''' <summary>
    ''' The three lookup tables share id columns by text. LISTID appears in LookupLists and
    ''' LookupListCols, and LISTCOLUMNID in LookupListCols and LookupListColValues. A single value
    ''' is placed in the list by its VALUEROW and VALUECOLUMN pair.
    ''' </summary>
    Public Const gstrTABLE_LOOKUPLISTS As String = "LookupLists"
    Public Const gstrFIELD_LOOKUPLISTS_LISTID As String = "LISTID"
    Public Const gstrFIELD_LOOKUPLISTS_LISTNAME As String = "LISTNAME"
    Public Const gstrFIELD_LOOKUPLISTS_DESCRIPTION As String = "DESCRIPTION"
    Public Const gstrFIELD_LOOKUPLISTS_LISTGUID As String = "LISTGUID"
    Public Const gstrFIELD_LOOKUPLISTS_LISTTYPE As String = "LISTTYPE"

    Public Const gstrTABLE_LOOKUPLISTCOLS As String = "LookupListCols"
    Public Const gstrFIELD_LOOKUPLISTCOLS_LISTCOLUMNID As String = "LISTCOLUMNID"
    Public Const gstrFIELD_LOOKUPLISTCOLS_LISTID As String = "LISTID"
    Public Const gstrFIELD_LOOKUPLISTCOLS_COLUMNNAME As String = "COLUMNNAME"
    Public Const gstrFIELD_LOOKUPLISTCOLS_COLUMNORDER As String = "COLUMNORDER"
    Public Const gstrFIELD_LOOKUPLISTCOLS_EXCEPTIONVALUE As String = "EXCEPTIONVALUE"
    ''' <summary>
    ''' The column text names twips as the width unit. At 1440 twips per inch, a stored width of
    ''' 1440 is one inch, which is 96 pixels at 96 DPI. A width of 720 would then be half an inch,
    ''' or 48 pixels at the same DPI.
    ''' </summary>
    Public Const gstrFIELD_LOOKUPLISTCOLS_COLUMNWIDTHINTWIPS As String = "COLUMNWIDTHINTWIPS"
    Public Const gstrFIELD_LOOKUPLISTCOLS_ISHIDDEN As String = "ISHIDDEN"

    Public Const gstrTABLE_LOOKUPLISTCOLVALUES As String = "LookupListColValues"
    Public Const gstrFIELD_LOOKUPLISTCOLVALUES_LISTCOLUMNVALUEID As String = "LISTCOLUMNVALUEID"
    Public Const gstrFIELD_LOOKUPLISTCOLVALUES_LISTCOLUMNID As String = "LISTCOLUMNID"
    Public Const gstrFIELD_LOOKUPLISTCOLVALUES_THEVALUE As String = "THEVALUE"
    Public Const gstrFIELD_LOOKUPLISTCOLVALUES_VALUEROW As String = "VALUEROW"
    Public Const gstrFIELD_LOOKUPLISTCOLVALUES_VALUECOLUMN As String = "VALUECOLUMN"

    ''' <summary>
    ''' The four connection tables (Excel, Emulator, FTP, PDF) each carry LETTER and NOTE columns.
    ''' Each uses AUTOID without an underscore, unlike the AUTO_ID of the variable, template and
    ''' property tables. The two spellings are different column names and must not be mixed.
    ''' </summary>
    Public Const gstrTABLE_EXCEL_CONNECTIONS As String = "ExcelConnections"
    Public Const gstrFIELD_EXCEL_CONNECTIONS_AUTOID As String = "AUTOID"
    Public Const gstrFIELD_EXCEL_CONNECTIONS_LETTER As String = "LETTER"
    Public Const gstrFIELD_EXCEL_CONNECTIONS_NOTE As String = "NOTE"
    Public Const gstrFIELD_EXCEL_CONNECTIONS_WORKBOOKNAME As String = "WORKBOOKNAME"

    Public Const gstrTABLE_EMUL_CONNECTIONS As String = "EmulatorConnections"
    Public Const gstrFIELD_EMUL_CONNECTIONS_AUTOID As String = "AUTOID"
    ''' <summary>
    ''' The constant name abbreviates to EMUL_TYPE, but the column text is the full word
    ''' EMULATORTYPE. Only the value matters at run time.
    ''' </summary>
    Public Const gstrFIELD_EMUL_CONNECTIONS_EMUL_TYPE As String = "EMULATORTYPE"
    Public Const gstrFIELD_EMUL_CONNECTIONS_HOST_TYPE As String = "HOSTTYPE"
    Public Const gstrFIELD_EMUL_CONNECTIONS_LETTER As String = "LETTER"
    Public Const gstrFIELD_EMUL_CONNECTIONS_NOTE As String = "NOTE"
    Public Const gstrFIELD_EMUL_CONNECTIONS_SHORTNAME As String = "SHORTNAME"

    ''' <summary>
    ''' Besides LETTER and NOTE, the FTP table holds host, port, login type and credential columns.
    ''' PORT and HOST are bare words, so they share no prefix with the other FTP columns.
    ''' </summary>
    Public Const gstrTABLE_FTP_CONNECTIONS As String = "FtpConnections"
    Public Const gstrFIELD_FTP_CONNECTIONS_AUTOID As String = "AUTOID"
    Public Const gstrFIELD_FTP_CONNECTIONS_LETTER As String = "LETTER"
    Public Const gstrFIELD_FTP_CONNECTIONS_HOST As String = "HOST"
    Public Const gstrFIELD_FTP_CONNECTIONS_PORT As String = "PORT"
    Public Const gstrFIELD_FTP_CONNECTIONS_LOGINTYPE As String = "LOGINTYPE"
    Public Const gstrFIELD_FTP_CONNECTIONS_UNAME As String = "UNAME"
    Public Const gstrFIELD_FTP_CONNECTIONS_PWORD As String = "PWORD"
    Public Const gstrFIELD_FTP_CONNECTIONS_NOTE As String = "NOTE"

    ''' <summary>
    ''' PDFNAME here and WORKBOOKNAME in the Excel table share their text with the SetConnection
    ''' keys further down. A value read from one can be matched against the other by string without
    ''' translation.
    ''' </summary>
    Public Const gstrTABLE_PDF_CONNECTIONS As String = "PDFConnections"
    Public Const gstrFIELD_PDF_CONNECTIONS_AUTOID As String = "AUTOID"
    Public Const gstrFIELD_PDF_CONNECTIONS_LETTER As String = "LETTER"
    Public Const gstrFIELD_PDF_CONNECTIONS_NOTE As String = "NOTE"
    Public Const gstrFIELD_PDF_CONNECTIONS_PDFNAME As String = "PDFNAME"

#End Region

#Region "Action Package Details"

#Region "OP: Integrition Package"

    ''' <summary>
    ''' Keys in this region all start with INTEGRATION_PKG_. The button, action, target-info and
    ''' menu-item regions below use PKG_BTN_, PKG_ACTION_, PKG_TARGETINFO_ and PKG_MENUITEM_
    ''' instead. Because of these distinct prefixes, no key of one kind has the same text as a key
    ''' of another.
    ''' </summary>
    Public Const gstrOP_INTEGRATION_PKG_ABOUT_BOX_TITLE As String = "INTEGRATION_PKG_ABOUT_BOX_TITLE"
    Public Const gstrOP_INTEGRATION_PKG_ABOUT_BOX_TEXT As String = "INTEGRATION_PKG_ABOUT_BOX_TEXT"
    ''' <summary>
    ''' The text INTEGRATION_PKG_ABOUT_BOX_LOGO is a leading part of both LOGO_ONLY and LOGO_PATH. A
    ''' StartsWith or Like test on the shorter key would also match the two longer ones, so only an
    ''' exact comparison keeps the three keys apart.
    ''' </summary>
    Public Const gstrOP_INTEGRATION_PKG_ABOUT_BOX_LOGO_ONLY As String = "INTEGRATION_PKG_ABOUT_BOX_LOGO_ONLY"
    Public Const gstrOP_INTEGRATION_PKG_ABOUT_BOX_LOGO_PATH As String = "INTEGRATION_PKG_ABOUT_BOX_LOGO_PATH"
    Public Const gstrOP_INTEGRATION_PKG_ABOUT_BOX_LOGO As String = "INTEGRATION_PKG_ABOUT_BOX_LOGO"
    ''' <summary>
    ''' The system tray has a preset-icon key and a custom-icon key. Buttons and menu items further
    ''' down follow the same preset/custom pairing with their own prefixes.
    ''' </summary>
    Public Const gstrOP_INTEGRATION_PKG_SYSTRAY_PRESET_ICON As String = "INTEGRATION_PKG_SYSTRAY_PRESET_ICON"
    Public Const gstrOP_INTEGRATION_PKG_SYSTRAY_CUSTOM_ICON As String = "INTEGRATION_PKG_SYSTRAY_CUSTOM_ICON"

    'This isn't used by the script engine, but putting it here will reserve the name
    Public Const gstrOP_INTEGRATION_PKG_DEPLOYMENT_VERSION As String = "INTEGRATION_PKG_DEPLOYMENT_VERSION"
    Public Const gstrOP_INTEGRATION_PKG_DEPLOYMENT_NOTES As String = "INTEGRATION_PKG_DEPLOYMENT_NOTES"

#End Region

#Region "OP: Button Definitions"

    ''' <summary>
    ''' Each of the four package record kinds (button, action, target info, menu item) has its own
    ''' PARENT_GUID key. That key is declared first in each region.
    ''' </summary>
    Public Const gstrOP_PKG_BTN_PARENT_GUID As String = "PKG_BTN_PARENT_GUID"

    Public Const gstrOP_PKG_BTN_BUTTON_TYPE As String = "PKG_BTN_BUTTON_TYPE"
    Public Const gstrOP_PKG_BTN_BUTTON_STYLE As String = "PKG_BTN_BUTTON_STYLE"
    Public Const gstrOP_PKG_BTN_BUTTON_NAME As String = "PKG_BTN_BUTTON_NAME"
    Public Const gstrOP_PKG_BTN_BUTTON_DESC As String = "PKG_BTN_BUTTON_DESC"
    Public Const gstrOP_PKG_BTN_BUTTON_TEXT As String = "PKG_BTN_BUTTON_TEXT"
    ''' <summary>
    ''' Height and width are separate keys. They are distinct from the SNAP_HEIGHT key below, which
    ''' has different text.
    ''' </summary>
    Public Const gstrOP_PKG_BTN_BUTTON_HEIGHT As String = "PKG_BTN_BUTTON_HEIGHT"
    Public Const gstrOP_PKG_BTN_BUTTON_WIDTH As String = "PKG_BTN_BUTTON_WIDTH"
    Public Const gstrOP_PKG_BTN_ANCHOR_TOP As String = "PKG_BTN_ANCHOR_TOP"       'same as left
    Public Const gstrOP_PKG_BTN_ANCHOR_LEFT As String = "PKG_BTN_ANCHOR_LEFT"
    Public Const gstrOP_PKG_BTN_ANCHOR_RIGHT As String = "PKG_BTN_ANCHOR_RIGHT"
    Public Const gstrOP_PKG_BTN_ANCHOR_BOTTOM As String = "PKG_BTN_ANCHOR_BOTTOM"
    ''' <summary>
    ''' Only three snap keys exist: top, right and height. There is no left, bottom or width
    ''' counterpart in this region.
    ''' </summary>
    Public Const gstrOP_PKG_BTN_SNAP_TOP As String = "PKG_BTN_SNAP_TOP"
    Public Const gstrOP_PKG_BTN_SNAP_RIGHT As String = "PKG_BTN_SNAP_RIGHT"
    Public Const gstrOP_PKG_BTN_SNAP_HEIGHT As String = "PKG_BTN_SNAP_HEIGHT"
    ''' <summary>
    ''' The top margin comes in three variants (APP, MENU, CLIENT), while left, right and bottom
    ''' have one key each. Code that reads a top margin therefore has to know which of the three it
    ''' needs.
    ''' </summary>
    Public Const gstrOP_PKG_BTN_TOP_MARGIN_APP As String = "PKG_BTN_TOP_MARGIN_APP"
    Public Const gstrOP_PKG_BTN_TOP_MARGIN_MENU As String = "PKG_BTN_TOP_MARGIN_MENU"
    Public Const gstrOP_PKG_BTN_TOP_MARGIN_CLIENT As String = "PKG_BTN_TOP_MARGIN_CLIENT"
    Public Const gstrOP_PKG_BTN_LEFT_MARGIN As String = "PKG_BTN_LEFT_MARGIN"            'same as right
    Public Const gstrOP_PKG_BTN_RIGHT_MARGIN As String = "PKG_BTN_RIGHT_MARGIN"
    Public Const gstrOP_PKG_BTN_BOTTOM_MARGIN As String = "PKG_BTN_BOTTOM_MARGIN"

    ''' <summary>
    ''' The preset icon key lacks the BUTTON_ segment, while the custom icon and the three custom
    ''' images have it. Their texts differ accordingly.
    ''' </summary>
    Public Const gstrOP_PKG_BTN_PRESET_ICON As String = "PKG_BTN_PRESET_ICON"
    Public Const gstrOP_PKG_BTN_BUTTON_CUSTOM_ICON As String = "PKG_BTN_BUTTON_CUSTOM_ICON"
    ''' <summary>
    ''' The up, down and hover images are three separate keys. Code that draws all three button
    ''' states needs each one.
    ''' </summary>
    Public Const gstrOP_PKG_BTN_BUTTON_CUSTOM_UP_IMG As String = "PKG_BTN_BUTTON_CUSTOM_UP_IMG"
    Public Const gstrOP_PKG_BTN_BUTTON_CUSTOM_DOWN_IMG As String = "PKG_BTN_BUTTON_CUSTOM_DOWN_IMG"
    Public Const gstrOP_PKG_BTN_BUTTON_CUSTOM_HOVER_IMG As String = "PKG_BTN_BUTTON_CUSTOM_HOVER_IMG"
    ''' <summary>
    ''' SCREENSHOT here belongs to the PKG_BTN_ family. It has different text from the Screenshot
    ''' action keys further down, which carry no prefix.
    ''' </summary>
    Public Const gstrOP_PKG_BTN_SCREENSHOT As String = "PKG_BTN_SCREENSHOT"
    ''' <summary>
    ''' The mixed case in AmIMDIWindow is part of the key. A case-sensitive comparison matches it
    ''' only with exactly this casing, unlike the all-upper-case keys around it.
    ''' </summary>
    Public Const gstrOP_PKG_BTN_AmIMDIWindow As String = "PKG_BTN_AmIMDIWindow"
    Public Const gstrOP_PKG_BTN_LOCATION As String = "PKG_BTN_LOCATION"

#End Region

#Region "OP: Action Details"

    Public Const gstrOP_PKG_ACTION_PARENT_GUID As String = "PKG_ACTION_PARENT_GUID"

    'These are not actually sent, but defined for use by the Button Manager.
    Public Const gstrOP_PKG_ACTION_TYPE As String = "PKG_ACTION_TYPE"
    ''' <summary>
    ''' PKG_ACTION_ORDER is distinct from PKG_MENUITEM_ORDER below. The two order keys never
    ''' collide, even though both name an order.
    ''' </summary>
    Public Const gstrOP_PKG_ACTION_ORDER As String = "PKG_ACTION_ORDER"

#End Region

#Region "OP: Target Info Details"

    Public Const gstrOP_PKG_TARGETINFO_PARENT_GUID As String = "PKG_TARGETINFO_PARENT_GUID"

    ''' <summary>
    ''' The caption travels with two companion keys, a length and a mode. CAPTION is a leading part
    ''' of CAPTION_LEN and CAPTION_MODE, so prefix matching on it would catch all three.
    ''' </summary>
    Public Const gstrOP_PKG_TARGETINFO_CAPTION As String = "PKG_TARGETINFO_CAPTION"
    Public Const gstrOP_PKG_TARGETINFO_CAPTION_LEN As String = "PKG_TARGETINFO_CAPTION_LEN"
    Public Const gstrOP_PKG_TARGETINFO_CAPTION_MODE As String = "PKG_TARGETINFO_CAPTION_MODE"

    ''' <summary>
    ''' The mouse position is kept as two separate keys, X and Y.
    ''' </summary>
    Public Const gstrOP_PKG_TARGETINFO_MOUSEX As String = "PKG_TARGETINFO_MOUSEX"
    Public Const gstrOP_PKG_TARGETINFO_MOUSEY As String = "PKG_TARGETINFO_MOUSEY"

    ''' <summary>
    ''' The window offset is given per side, with four keys: left, top, right, bottom.
    ''' </summary>
    Public Const gstrOP_PKG_TARGETINFO_WINOFFSET_LEFT As String = "PKG_TARGETINFO_WINOFFSET_LEFT"
    Public Const gstrOP_PKG_TARGETINFO_WINOFFSET_TOP As String = "PKG_TARGETINFO_WINOFFSET_TOP"
    Public Const gstrOP_PKG_TARGETINFO_WINOFFSET_RIGHT As String = "PKG_TARGETINFO_WINOFFSET_RIGHT"
    Public Const gstrOP_PKG_TARGETINFO_WINOFFSET_BOTTOM As String = "PKG_TARGETINFO_WINOFFSET_BOTTOM"

    ''' <summary>
    ''' The target itself is described by a class id and a class name. The root, root owner and
    ''' parent entries below repeat this pair with their own caption.
    ''' </summary>
    Public Const gstrOP_PKG_TARGETINFO_CLASS_ID As String = "PKG_TARGETINFO_CLASS_ID"
    Public Const gstrOP_PKG_TARGETINFO_CLASS_NAME As String = "PKG_TARGETINFO_CLASS_NAME"

    ''' <summary>
    ''' Three related windows are described: root, root owner and parent. Each has a caption, a
    ''' class id and a class name. Only the parent adds the four edge keys LEFT, TOP, RIGHT and
    ''' BOTTOM.
    ''' </summary>
    Public Const gstrOP_PKG_TARGETINFO_ROOT_CAPTION As String = "PKG_TARGETINFO_ROOT_CAPTION"
    Public Const gstrOP_PKG_TARGETINFO_ROOT_CLASS_ID As String = "PKG_TARGETINFO_ROOT_CLASS_ID"
    Public Const gstrOP_PKG_TARGETINFO_ROOT_CLASS_NAME As String = "PKG_TARGETINFO_ROOT_CLASS_NAME"
    Public Const gstrOP_PKG_TARGETINFO_ROOT_OWNER_CAPTION As String = "PKG_TARGETINFO_ROOT_OWNER_CAPTION"
    Public Const gstrOP_PKG_TARGETINFO_ROOT_OWNER_CLASS_ID As String = "PKG_TARGETINFO_ROOT_OWNER_CLASS_ID"
    Public Const gstrOP_PKG_TARGETINFO_ROOT_OWNER_CLASS_NAME As String = "PKG_TARGETINFO_ROOT_OWNER_CLASS_NAME"
    Public Const gstrOP_PKG_TARGETINFO_PARENT_CAPTION As String = "PKG_TARGETINFO_PARENT_CAPTION"
    Public Const gstrOP_PKG_TARGETINFO_PARENT_CLASS_ID As String = "PKG_TARGETINFO_PARENT_CLASS_ID"
    Public Const gstrOP_PKG_TARGETINFO_PARENT_CLASS_NAME As String = "PKG_TARGETINFO_PARENT_CLASS_NAME"
    Public Const gstrOP_PKG_TARGETINFO_PARENT_LEFT As String = "PKG_TARGETINFO_PARENT_LEFT"
    Public Const gstrOP_PKG_TARGETINFO_PARENT_TOP As String = "PKG_TARGETINFO_PARENT_TOP"
    Public Const gstrOP_PKG_TARGETINFO_PARENT_RIGHT As String = "PKG_TARGETINFO_PARENT_RIGHT"
    Public Const gstrOP_PKG_TARGETINFO_PARENT_BOTTOM As String = "PKG_TARGETINFO_PARENT_BOTTOM"

    'These are not actually sent, but defined for use by the Button Manager.
    Public Const gstrOP_PKG_TARGETINFO_AmIChildWindow As String = "PKG_TARGETINFO_AmIChildWindow"

#End Region

#Region "OP: Menu Item Details"

    Public Const gstrOP_PKG_MENUITEM_PARENT_GUID As String = "PKG_MENUITEM_PARENT_GUID"

    ''' <summary>
    ''' A menu item is placed by LEVEL and ORDER and labelled by TEXT. Like buttons, it carries a
    ''' preset icon key and a custom icon key.
    ''' </summary>
    Public Const gstrOP_PKG_MENUITEM_TYPE As String = "PKG_MENUITEM_TYPE"
    ''' <summary>
    ''' VISIBLE and VISIBLE_DEFAULT are separate keys. VISIBLE is a leading part of VISIBLE_DEFAULT,
    ''' so only an exact comparison distinguishes them. HIDEABLE is a third, independent key.
    ''' </summary>
    Public Const gstrOP_PKG_MENUITEM_HIDEABLE As String = "PKG_MENUITEM_HIDEABLE"
    Public Const gstrOP_PKG_MENUITEM_VISIBLE As String = "PKG_MENUITEM_VISIBLE"
    Public Const gstrOP_PKG_MENUITEM_VISIBLE_DEFAULT As String = "PKG_MENUITEM_VISIBLE_DEFAULT"
    Public Const gstrOP_PKG_MENUITEM_LEVEL As String = "PKG_MENUITEM_LEVEL"
    Public Const gstrOP_PKG_MENUITEM_ORDER As String = "PKG_MENUITEM_ORDER"
    Public Const gstrOP_PKG_MENUITEM_TEXT As String = "PKG_MENUITEM_TEXT"
    Public Const gstrOP_PKG_MENUITEM_PRESET_ICON As String = "PKG_MENUITEM_PRESET_ICON"
    Public Const gstrOP_PKG_MENUITEM_BUTTON_CUSTOM_ICON As String = "PKG_MENUITEM_BUTTON_CUSTOM_ICON"

#End Region

#Region "COPY DATA DETAILS TAGS"

    ''' <summary>
    ''' These tags have no PKG_ or EP prefix. VALUE and TEXT share their text with keys elsewhere:
    ''' VALUE is also a column name in several tables and the key of SetVariable, SetField and
    ''' SetClipboard. A tag must therefore be read in the context of the data that carries it.
    ''' </summary>
    Public Const gstrCOPYDATA_CAPTION As String = "CAPTION"
    ''' <summary>
    ''' SELECTED_ITEM_CAPTION and SELECTED_ITEM_TEXT both start with SELECTED_ITEM_, as does
    ''' SELECTED_ITEM_NUMBER. Only an exact match picks one of them.
    ''' </summary>
    Public Const gstrCOPYDATA_SELECTED_ITEM_CAPTION As String = "SELECTED_ITEM_CAPTION"
    Public Const gstrCOPYDATA_SELECTED_ITEM_TEXT As String = "SELECTED_ITEM_TEXT"
    Public Const gstrCOPYDATA_SELECTED_ITEM_NUMBER As String = "SELECTED_ITEM_NUMBER"
    Public Const gstrCOPYDATA_TEXT As String = "TEXT"
    ''' <summary>
    ''' TOTAL_CHILD_COUNT and TOTAL_COUNT are distinct tags that share the TOTAL_ prefix.
    ''' </summary>
    Public Const gstrCOPYDATA_TOTAL_CHILD_COUNT As String = "TOTAL_CHILD_COUNT"
    Public Const gstrCOPYDATA_TOTAL_COUNT As String = "TOTAL_COUNT"
    Public Const gstrCOPYDATA_VALUE As String = "VALUE"

#End Region

#End Region 'Action Package Details

#Region "Misc. System Constants"

    'Constants to define the blank value of string properties that may be provided
    Public Const gstrNO_OPTIONAL_STR_PARAM_VALUE_PROVIDED As String = "[NO_VALUE_PROVIDED]"

    ''' <summary>
    ''' Unlike the upper-case keys, this is a readable name. A case-sensitive comparison matches
    ''' only the exact text General.
    ''' </summary>
    Public Const gstrSYSTEM_GROUPNAME As String = "General"
    ''' <summary>
    ''' The trailing space is part of the value. Appending 2 gives "Mouse Sequence 2" with no extra
    ''' space needed, and removing the space here would run the words together.
    ''' </summary>
    Public Const gstrMOUSE_SEQUENCE_TASK_NAME_PREFIX As String = "Mouse Sequence "

#End Region

#Region "Task Details"

    'Environment Pane Property Names
    Public Const gstrEP_TARGETISTITLEBAR As String = "TARGETISTITLEBAR"
    ''' <summary>
    ''' The modified version is split three ways in the same way as the Actions version columns: a
    ''' base key plus _MINOR and _REV. The key texts differ from those column names.
    ''' </summary>
    Public Const gstrEP_ACTION_MODIFIED_VER As String = "ACTION_MODIFIED_VER"
    Public Const gstrEP_ACTION_MODIFIED_VER_MINOR As String = "ACTION_MODIFIED_VER_MINOR"
    Public Const gstrEP_ACTION_MODIFIED_VER_REV As String = "ACTION_MODIFIED_VER_REV"

#End Region

#Region "Project Details"

    'Environment Pane Property Names
    Public Const gstrPRJ_EP_REQUIRELICENSE As String = "SCRIPTPROJECTRL"
    ''' <summary>
    ''' The constant is named for an id but the key text is SCRIPTPROJECTGUID. The license constant
    ''' just above stores SCRIPTPROJECTRL. Lookups have to use these texts, so the constants should
    ''' be used instead of retyping the key names.
    ''' </summary>
    Public Const gstrPRJ_EP_SCRIPTPROJECTID As String = "SCRIPTPROJECTGUID"
    ''' <summary>
    ''' The property-structure version is stored as an ordinary project property key like the others
    ''' in this group.
    ''' </summary>
    Public Const gstrPRJ_EP_PROPERTYSTRUCTUREVERSION As String = "PROPERTYSTRUCTUREVERSION"

    'Email Properties
    Public Const gstrPRJ_EP_EMAILSMTPSERVERNAME As String = "EMAILSMTPSERVERNAME"
    ''' <summary>
    ''' Seven email keys cover server, port, SSL, authentication, user name, password and display
    ''' name. EMAILDISPLAYNAME differs from the Email action's DISPLAYNAME key, so the project
    ''' setting and the per-action value are separate strings.
    ''' </summary>
    Public Const gstrPRJ_EP_EMAILPORT As String = "EMAILPORT"
    Public Const gstrPRJ_EP_EMAILENABLESSL As String = "EMAILENABLESSL"
    Public Const gstrPRJ_EP_EMAILREQAUTH As String = "EMAILREQAUTH"
    Public Const gstrPRJ_EP_EMAILUSERNAME As String = "EMAILUSERNAME"
    Public Const gstrPRJ_EP_EMAILPASSWORD As String = "EMAILPASSWORD"
    Public Const gstrPRJ_EP_EMAILDISPLAYNAME As String = "EMAILDISPLAYNAME"

    ''' <summary>
    ''' The constant names carry PRIVACY_, but the stored texts DONOTSAVEVARS and CLEARCLIPBOARD do
    ''' not.
    ''' </summary>
    Public Const gstrPRJ_EP_PRIVACY_DONOTSAVEVARS As String = "DONOTSAVEVARS"
    Public Const gstrPRJ_EP_PRIVACY_CLEARCLIPBOARD As String = "CLEARCLIPBOARD"

#End Region

#Region "Task Packaging Properties"

    'Environment Pane Property Names
    Public Const gstrPKG_EP_RUNTASK_TASKGUID As String = "TASKGUID"
    ''' <summary>
    ''' SAVESCRIPTPROJECT goes with the TASKGUID key above in the run-task packaging group.
    ''' </summary>
    Public Const gstrPKG_EP_RUNTASK_SAVESCRIPTPROJECT As String = "SAVESCRIPTPROJECT"

    ''' <summary>
    ''' EXEPATH matches the LaunchApp action key exactly, and URL matches the NavigateWeb
    ''' specific-URL key. A value stored under one can be read back with the other constant.
    ''' </summary>
    Public Const gstrPKG_EP_LAUNCHAPP_EXEPATH As String = "EXEPATH"
    Public Const gstrPKG_EP_LAUNCHURL_URL As String = "URL"

    ''' <summary>
    ''' USE_CAPTION_VALIDATION is the on/off key, separate from the CAPTION_VALIDATION value key.
    ''' CAPTION_VALIDATION is a leading part of CAPTION_VALIDATION_CHAR_COUNT, so prefix matching
    ''' would confuse those two.
    ''' </summary>
    Public Const gstrPKG_EP_USE_CAPTION_VALIDATION As String = "USE_CAPTION_VALIDATION"

    Public Const gstrPKG_EP_CAPTION_VALIDATION As String = "CAPTION_VALIDATION"
    Public Const gstrPKG_EP_CAPTION_VALIDATION_CHAR_COUNT As String = "CAPTION_VALIDATION_CHAR_COUNT"

#End Region

#Region "Inline Task Insertion (ITI)"

    'Environment Pane Property Names
    Public Const gstrEP_ITI_SUBSECTION_TEXT As String = "ITI_SUBSECTION_TEXT"
    ''' <summary>
    ''' The inline-insertion keys all begin with ITI_ and name two text sections plus a left label.
    ''' </summary>
    Public Const gstrEP_ITI_MAINSECTION_TEXT As String = "ITI_MAINSECTION_TEXT"
    Public Const gstrEP_ITI_LEFT_LABEL_TEXT As String = "ITI_LEFT_LABEL_TEXT"
    ''' <summary>
    ''' The label position key is stored as ITI_LEFT_LABEL_POS_INDEX, which is shorter than the
    ''' constant name suggests.
    ''' </summary>
    Public Const gstrEP_ITI_LEFT_LABEL_POSITION_INDEX As String = "ITI_LEFT_LABEL_POS_INDEX"

#End Region

#Region "Task Details"

    'Environment Pane Property Names
    Public Const gstrEP_APPLICATION_INTELLIGENCE As String = "APP_INTEL"
    ''' <summary>
    ''' BROWSER_TIMING_TIMEOUT is a leading part of BROWSER_TIMING_TIMEOUT_SECS, so the two are only
    ''' told apart by exact comparison. TIMING and CUSTOMWAITTIME are independent keys.
    ''' </summary>
    Public Const gstrEP_TIMING As String = "TIMING"
    Public Const gstrEP_CUSTOMWAIT_TIME As String = "CUSTOMWAITTIME"
    Public Const gstrEP_BROWSER_TIMING_TIMEOUT As String = "BROWSER_TIMING_TIMEOUT"
    Public Const gstrEP_BROWSER_TIMING_TIMEOUT_SECS As String = "BROWSER_TIMING_TIMEOUT_SECS"
    ''' <summary>
    ''' ERRORHANDLING and CLEARINPUTINHIBIT are plain words with no shared prefix with the timing
    ''' keys.
    ''' </summary>
    Public Const gstrEP_ERRORHANDLING As String = "ERRORHANDLING"
    Public Const gstrEP_CLEARINPUTINHIBIT As String = "CLEARINPUTINHIBIT"

#Region "Task Packaging Properties"

    ''' <summary>
    ''' Caption, id and name each have three keys: a VALIDATION key and LEADING_CHARS and
    ''' TRAILING_CHARS keys. This gives nine keys, all beginning with ELEM_.
    ''' </summary>
    Public Const gstrEP_ELEM_CAPTION_VALIDATION As String = "ELEM_CAPTION_VALIDATION"
    Public Const gstrEP_ELEM_CAPTION_LEADING_CHARS As String = "ELEM_CAPTION_LEADING_CHARS"
    Public Const gstrEP_ELEM_CAPTION_TRAILING_CHARS As String = "ELEM_CAPTION_TRAILING_CHARS"
    Public Const gstrEP_ELEM_ID_VALIDATION As String = "ELEM_ID_VALIDATION"
    Public Const gstrEP_ELEM_ID_LEADING_CHARS As String = "ELEM_ID_LEADING_CHARS"
    Public Const gstrEP_ELEM_ID_TRAILING_CHARS As String = "ELEM_ID_TRAILING_CHARS"
    Public Const gstrEP_ELEM_NAME_VALIDATION As String = "ELEM_NAME_VALIDATION"
    Public Const gstrEP_ELEM_NAME_LEADING_CHARS As String = "ELEM_NAME_LEADING_CHARS"
    Public Const gstrEP_ELEM_NAME_TRAILING_CHARS As String = "ELEM_NAME_TRAILING_CHARS"

    ''' <summary>
    ''' BROWSER_TARGET_TYPE has underscores and is a different string from BROWSERTYPE, which is
    ''' declared near the end of the module.
    ''' </summary>
    Public Const gstrEP_BROWSER_TARGET_TYPE As String = "BROWSER_TARGET_TYPE"

#End Region

#End Region

#Region "Common Details"

    ''' <summary>
    ''' The connection-letter keys are written inconsistently: EMULATORLETTER and EXCELLETTER have
    ''' no separator, while HLLAPI_LETTER, FTP_LETTER and PDF_LETTER have one. The constants are the
    ''' reliable spelling.
    ''' </summary>
    Public Const gstrEP_EMULATOR_LETTER As String = "EMULATORLETTER"

    Public Const gstrEP_EXCEL_LETTER As String = "EXCELLETTER"
    ''' <summary>
    ''' The Excel address keys fall into five groups: a whole address, a split column/row, a
    ''' first/last whole-address range, a split range and a named range. EXCELADDRESS_TYPE sits
    ''' beside them as a separate key.
    ''' </summary>
    Public Const gstrEP_EXCEL_TARGETTYPE As String = "EXCELTARGETTYPE"
    Public Const gstrEP_EXCELADDRESS_TYPE As String = "EXCELADDRESS_TYPE"
    Public Const gstrEP_EXCELADDRESS_ADDRESS_WHOLEADDRESS As String = "EXCELADDRESS_ADDRESS_WHOLEADDRESS"
    Public Const gstrEP_EXCELADDRESS_SPLITADDRESS_COLUMN As String = "EXCELADDRESS_SPLITADDRESS_COLUMN"
    Public Const gstrEP_EXCELADDRESS_SPLITADDRESS_ROW As String = "EXCELADDRESS_SPLITADDRESS_ROW"
    Public Const gstrEP_EXCELADDRESS_RANGE_FIRST_WHOLEADDRESS As String = "EXCELADDRESS_RANGE_FIRST_WHOLEADDRESS"
    Public Const gstrEP_EXCELADDRESS_RANGE_LAST_WHOLEADDRESS As String = "EXCELADDRESS_RANGE_LAST_WHOLEADDRESS"
    Public Const gstrEP_EXCELADDRESS_SPLITRANGE_FIRSTCOLUMN As String = "EXCELADDRESS_SPLITRANGE_FIRSTCOLUMN"
    Public Const gstrEP_EXCELADDRESS_SPLITRANGE_FIRSTROW As String = "EXCELADDRESS_SPLITRANGE_FIRSTROW"
    Public Const gstrEP_EXCELADDRESS_SPLITRANGE_LASTCOLUMN As String = "EXCELADDRESS_SPLITRANGE_LASTCOLUMN"
    Public Const gstrEP_EXCELADDRESS_SPLITRANGE_LASTROW As String = "EXCELADDRESS_SPLITRANGE_LASTROW"
    ''' <summary>
    ''' The constant omits it, but the key text ends in _NAME.
    ''' </summary>
    Public Const gstrEP_EXCELADDRESS_NAMEDRANGE As String = "EXCELADDRESS_NAMEDRANGE_NAME"

    ''' <summary>
    ''' HLLAPI keys give a letter, an address type and a row/column pair.
    ''' </summary>
    Public Const gstrEP_HLLAPI_LETTER As String = "HLLAPI_LETTER"
    Public Const gstrEP_HLLAPI_ADDRESS_TYPE As String = "HLLAPI_ADDRESS_TYPE"
    Public Const gstrEP_HLLAPI_ROW As String = "HLLAPI_ROW"
    Public Const gstrEP_HLLAPI_COL As String = "HLLAPI_COL"

    Public Const gstrEP_FTP_LETTER As String = "FTP_LETTER"

    Public Const gstrEP_PDF_LETTER As String = "PDF_LETTER"
    ''' <summary>
    ''' The target node is described by name, node type, value, text context, child count, two
    ''' sibling numbers, ancestor count and original width and height. Each of these has its own
    ''' full key.
    ''' </summary>
    Public Const gstrEP_PDF_TARGETTYPE As String = "PDF_TARGETTYPE"
    Public Const gstrEP_PDF_TARGETNODE_NAME As String = "PDF_TARGETNODE_NAME"
    Public Const gstrEP_PDF_TARGETNODE_NODETYPE As String = "PDF_TARGETNODE_NODETYPE"
    Public Const gstrEP_PDF_TARGETNODE_VALUE As String = "PDF_TARGETNODE_VALUE"
    Public Const gstrEP_PDF_TARGETNODE_TEXTCONTEXT As String = "PDF_TARGETNODE_TEXTCONTEXT"
    Public Const gstrEP_PDF_TARGETNODE_CHILDCOUNT As String = "PDF_TARGETNODE_CHILDCOUNT"
    Public Const gstrEP_PDF_TARGETNODE_SIBLINGNUMBER As String = "PDF_TARGETNODE_SIBLINGNUMBER"
    Public Const gstrEP_PDF_TARGETNODE_LIKESIBLINGNUMBER As String = "PDF_TARGETNODE_LIKESIBLINGNUMBER"
    Public Const gstrEP_PDF_TARGETNODE_ANCESTORCOUNT As String = "PDF_TARGETNODE_ANCESTORCOUNT"
    Public Const gstrEP_PDF_TARGETNODE_ORIGWIDTH As String = "PDF_TARGETNODE_ORIGWIDTH"
    Public Const gstrEP_PDF_TARGETNODE_ORIGHEIGHT As String = "PDF_TARGETNODE_ORIGHEIGHT"
    ''' <summary>
    ''' The parent-node keys are split into a prefix and bare suffixes, unlike the full target-node
    ''' keys. Joined directly they give PDF_PARENTNODE_NAME. Anything inserted between prefix and
    ''' suffix, such as 2, gives PDF_PARENTNODE2_NAME. A suffix alone is not a usable key.
    ''' </summary>
    Public Const gstrEP_PDF_PARENTNODE_PREFIX As String = "PDF_PARENTNODE"
    Public Const gstrEP_PDF_PARENTNODE_NAME As String = "_NAME"
    Public Const gstrEP_PDF_PARENTNODE_NODETYPE As String = "_NODETYPE"
    Public Const gstrEP_PDF_PARENTNODE_VALUE As String = "_VALUE"
    Public Const gstrEP_PDF_PARENTNODE_TEXTCONTEXT As String = "_TEXTCONTEXT"
    Public Const gstrEP_PDF_PARENTNODE_CHILDCOUNT As String = "_CHILDCOUNT"
    ''' <summary>
    ''' _SIBLINGNUMBER and _LIKESIBLINGNUMBER are different suffixes. The second ends with the
    ''' first, so a suffix match on _SIBLINGNUMBER would catch both.
    ''' </summary>
    Public Const gstrEP_PDF_PARENTNODE_SIBLINGNUMBER As String = "_SIBLINGNUMBER"
    Public Const gstrEP_PDF_PARENTNODE_LIKESIBLINGNUMBER As String = "_LIKESIBLINGNUMBER"

#End Region

#Region "Action Specific Env Prop Names"


#Region "Action: Add Sheet"

    ''' <summary>
    ''' SPECIFICPOSITION here has the same text as the Move Sheet key. SHEETNAME is also shared with
    ''' several other sheet actions.
    ''' </summary>
    Public Const gstrEP_EXCEL_ADDSHEET_SHEETNAME As String = "SHEETNAME"
    Public Const gstrEP_EXCEL_ADDSHEET_SHEETPOSITION As String = "SHEETPOSITION"
    Public Const gstrEP_EXCEL_ADDSHEET_SPECIFICPOSITION As String = "SPECIFICPOSITION"

#End Region

#Region "Action: Allkeys"

    ''' <summary>
    ''' CTRLKEYTYPE is identical to the EmulatorKeys key.
    ''' </summary>
    Public Const gstrEP_ALLKEYS_CTRLKEYTYPE As String = "CTRLKEYTYPE"

#End Region

#Region "Action: ArrangeWorkbooks"

    Public Const gstrEP_EXCEL_ARRANGEWORKBOOKS_ARRANGESTYLE As String = "ARRANGESTYLE"

#End Region

#Region "Action: AsciiGoldKey"

    Public Const gstrEP_ASCIIGOLDKEY_ASCIICODE As String = "ASCIICODE"

#End Region

#Region "Action: Border Image"

    ''' <summary>
    ''' The custom colour is kept as three channel keys: RGBRED, RGBGREEN and RGBBLUE. Join Images
    ''' and Pad Image use the same three texts.
    ''' </summary>
    Public Const gstrEP_BORDERIMAGE_BORDERSIZE As String = "BORDERSIZE"
    Public Const gstrEP_BORDERIMAGE_RGBRED As String = "RGBRED"
    Public Const gstrEP_BORDERIMAGE_RGBGREEN As String = "RGBGREEN"
    Public Const gstrEP_BORDERIMAGE_RGBBLUE As String = "RGBBLUE"
    ''' <summary>
    ''' Black, White and Custom are display values, not keys. The same three strings appear for Join
    ''' Images and Pad Image.
    ''' </summary>
    Public Const gstrBORDERIMAGE_BORDERIMAGECOLORBLACK As String = "Black"
    Public Const gstrBORDERIMAGE_BORDERIMAGECOLORWHITE As String = "White"
    Public Const gstrBORDERIMAGE_BORDERIMAGECOLORCUSTOM As String = "Custom"

#End Region

#Region "Action: Box"

    ''' <summary>
    ''' All five box keys begin with BOX. BOXDISPLAYTIME is a leading part of BOXDISPLAYTIMETYPE, so
    ''' only an exact comparison separates them.
    ''' </summary>
    Public Const gstrEP_BOX_COLOR As String = "BOXCOLOR"
    Public Const gstrEP_BOX_DISPLAYTIME As String = "BOXDISPLAYTIME"
    Public Const gstrEP_BOX_DISPLAYTIMETYPE As String = "BOXDISPLAYTIMETYPE"
    Public Const gstrEP_BOX_THICKNESS As String = "BOXTHICKNESS"
    Public Const gstrEP_BOX_TRANSPARENCY As String = "BOXTRANSPARENCY"

#End Region

#Region "Activity: Calculate"

    ''' <summary>
    ''' DESTINATION is the same text as the Copy Data destination key.
    ''' </summary>
    Public Const gstrEP_CALCULATION_EQUATION As String = "EQUATION"
    Public Const gstrEP_CALCULATION_DESTINATION As String = "DESTINATION"

#End Region

#Region "Action: Change speed"

    Public Const gstrEP_CHANGESPEED_SPEED As String = "SPEED"

#End Region

#Region "Action: Clear Cell"

    ''' <summary>
    ''' Three independent flags choose whether content, formatting and comments are cleared.
    ''' </summary>
    Public Const gstrEP_EXCEL_CLEARCELL_CLEARCONTENT As String = "CLEARCONTENT"
    Public Const gstrEP_EXCEL_CLEARCELL_CLEARFORMATTING As String = "CLEARFORMATTING"
    Public Const gstrEP_EXCEL_CLEARCELL_CLEARCOMMENTS As String = "CLEARCOMMENTS"

#End Region

#Region "Action: ClearData"

    Public Const gstrEP_CLEARDATA_DATANAME As String = "DATANAME"

#End Region

#Region "Action: ClearDataFile"

    ''' <summary>
    ''' TEMPLATENAMES matches the WriteDataFile key exactly.
    ''' </summary>
    Public Const gstrEP_CLEARDATAFILE_TEMPLATENAMES As String = "TEMPLATENAMES"

#End Region

#Region "Action: ClearField"

    ''' <summary>
    ''' The constant named TARGETRECORD stores the text TARGETFIELD, so code must use that text to
    ''' read it. STARTRECORD and ENDRECORD are bare here, while Mark and Unmark Record use prefixed
    ''' texts.
    ''' </summary>
    Public Const gstrEP_CLEARFIELD_FIELDTYPE As String = "FIELDTYPE"
    Public Const gstrEP_CLEARFIELD_TARGETRECORD As String = "TARGETFIELD"
    Public Const gstrEP_CLEARFIELD_STARTRECORD As String = "STARTRECORD"
    Public Const gstrEP_CLEARFIELD_ENDRECORD As String = "ENDRECORD"
    ''' <summary>
    ''' The value ends in an underscore, so it is a stem rather than a whole key. Appending 3 yields
    ''' FIELD_3.
    ''' </summary>
    Public Const gstrEP_CLEARFIELD_FIELDNUMBER As String = "FIELD_"

#End Region

#Region "Action: CLEARFILE"

    ''' <summary>
    ''' The key is CLEARFILENAME, not the FILENAME used by the delete-file keys.
    ''' </summary>
    Public Const gstrEP_CLEARFILE_FILENAME As String = "CLEARFILENAME"

#End Region

#Region "Action: ClearLog"

    ''' <summary>
    ''' LOGNAME is singular. The Log action uses LOGNAMES, which is a different key.
    ''' </summary>
    Public Const gstrEP_CLEARLOG_LOGNAME As String = "LOGNAME"

#End Region

#Region "Action: CLEARVARIABLE"

    Public Const gstrEP_CLEARVARIABLE_VARIABLENAME As String = "VARIABLENAME"
    Public Const gstrEP_CLEARVARIABLE_CLEARVARIABLETYPE As String = "CLEARVARIABLETYPE"
    ''' <summary>
    ''' VARIABLE_ is also a stem. Appending 1 gives VARIABLE_1, and the Delete Variable stem has
    ''' identical text.
    ''' </summary>
    Public Const gstrEP_CLEARVARIABLE_VARIABLENUMBER As String = "VARIABLE_"

#End Region

#Region "Action: Click"

    ''' <summary>
    ''' The click action has three keys: a checkbox flag, the click type and BYPASSMOUSE.
    ''' </summary>
    Public Const gstrEP_CLICK_ISCHECKBOX As String = "ISCHECKBOX"
    Public Const gstrEP_CLICK_CLICKTYPE As String = "CLICKTYPE"
    Public Const gstrEP_CLICK_BYPASS_MOUSE As String = "BYPASSMOUSE"

#End Region

#Region "Action: CloseData"

    ''' <summary>
    ''' The close-data keys are two flags, one for marking the current record and one for deleting
    ''' the file.
    ''' </summary>
    Public Const gstrEP_CLOSEDATA_MARKCURRENTRECORD As String = "MARKCURRENTRECORD"
    Public Const gstrEP_CLOSEDATA_DELETEFILE As String = "DELETEFILE"

#End Region

#Region "Action: Shutdown"

    ''' <summary>
    ''' ONLYWHENRUNNING is shared with SaveProject. FORCE and SAVEOPTION are bare words.
    ''' </summary>
    Public Const gstrEP_SHUTDOWN_SAVEOPTION As String = "SAVEOPTION"
    Public Const gstrEP_SHUTDOWN_ONLYWHENRUNNING As String = "ONLYWHENRUNNING"
    Public Const gstrEP_SHUTDOWN_MARKRECORDBEFORECLOSING As String = "MARKRECORDBEFORECLOSING"
    Public Const gstrEP_SHUTDOWN_FORCE As String = "FORCE"

#End Region

#Region "Action: CloseImage"

    Public Const gstrEP_CLOSEIMAGE_SAVEIMAGEBEFORECLOSING As String = "SAVEIMAGEBEFORECLOSING"

#End Region

#Region "Action: ClosePDF"

    ''' <summary>
    ''' ClosePDF and CloseWorkbook use four identical key texts. SavePDF and SaveWorkbook share
    ''' three of them, so a stored value cannot reveal which of these actions it belongs to.
    ''' </summary>
    Public Const gstrEP_PDF_CLOSEPDF_SAVECHANGES As String = "SAVECHANGES"
    Public Const gstrEP_PDF_CLOSEPDF_SAVEAS As String = "SAVEAS"
    Public Const gstrEP_PDF_CLOSEPDF_NEWFILEPATH As String = "NEWFILEPATH"
    Public Const gstrEP_PDF_CLOSEPDF_OVERWRITE As String = "OVERWRITE"

#End Region

#Region "Action: CloseWorkbook"

    Public Const gstrEP_EXCEL_CLOSEWORKBOOK_SAVECHANGES As String = "SAVECHANGES"
    Public Const gstrEP_EXCEL_CLOSEWORKBOOK_SAVEAS As String = "SAVEAS"
    Public Const gstrEP_EXCEL_CLOSEWORKBOOK_NEWFILEPATH As String = "NEWFILEPATH"
    Public Const gstrEP_EXCEL_CLOSEWORKBOOK_OVERWRITE As String = "OVERWRITE"

#End Region

#Region "Action: Copy Data"

    ''' <summary>
    ''' CAPITALIZE and TRIM are shared with SendData. LENGTH is shared with the If action's copy
    ''' length and the ShowPrompt text length.
    ''' </summary>
    Public Const gstrEP_COPYDATA_ITEMTOCOPY As String = "ITEMTOCOPY"
    Public Const gstrEP_COPYDATA_DESTINATION As String = "DESTINATION"
    Public Const gstrEP_COPYDATA_CAPITALIZE As String = "CAPITALIZE"
    Public Const gstrEP_COPYDATA_TRIM As String = "TRIM"
    Public Const gstrEP_COPYDATA_LENGTH As String = "LENGTH"

#End Region

#Region "Action: Copy Sheet"

    ''' <summary>
    ''' TARGETSHEETTYPE, SHEETNAME and SHEETNUMBER recur in the copy, delete, move, protect, rename,
    ''' select and unprotect sheet regions. This makes seven sets of identical texts.
    ''' </summary>
    Public Const gstrEP_EXCEL_COPYSHEET_TARGETSHEETTYPE As String = "TARGETSHEETTYPE"
    Public Const gstrEP_EXCEL_COPYSHEET_SHEETNAME As String = "SHEETNAME"
    Public Const gstrEP_EXCEL_COPYSHEET_SHEETNUMBER As String = "SHEETNUMBER"
    Public Const gstrEP_EXCEL_COPYSHEET_NEWSHEETNAME As String = "NEWSHEETNAME"

#End Region

#Region "Action: CreateList"

    ''' <summary>
    ''' CreateList has one list-type key and one name key, then separate groups for files and
    ''' folders, CSV, fixed-width and text sources.
    ''' </summary>
    Public Const gstrEP_CREATELIST_LISTTYPE As String = "LISTTYPE"
    Public Const gstrEP_CREATELIST_LISTNAME As String = "LISTNAME"
    ''' <summary>
    ''' The constant says ITEMS, but the key text is ITEMSTORETRIEVE.
    ''' </summary>
    Public Const gstrEP_CREATELIST_FILESFOLDERS_ITEMS As String = "ITEMSTORETRIEVE"
    Public Const gstrEP_CREATELIST_FILESFOLDERS_PARENTFOLDER As String = "PARENTFOLDER"
    ''' <summary>
    ''' INCLUDESUBFOLDERS is the same text as the FileExists key. SUBFOLDERDEPTH is separate from
    ''' the LIMITSUBFOLDERDEPTH flag that names it.
    ''' </summary>
    Public Const gstrEP_CREATELIST_FILESFOLDERS_INCLUDESUBFOLDERS As String = "INCLUDESUBFOLDERS"
    Public Const gstrEP_CREATELIST_FILESFOLDERS_LIMITSUBFOLDERDEPTH As String = "LIMITSUBFOLDERDEPTH"
    Public Const gstrEP_CREATELIST_FILESFOLDERS_SUBFOLDERDEPTH As String = "SUBFOLDERDEPTH"
    Public Const gstrEP_CREATELIST_FILESFOLDERS_IGNOREINACCESSIBLEFOLDERS As String = "IGNOREINACCESSIBLEFOLDERS"
    Public Const gstrEP_CREATELIST_FILESFOLDERS_INCLUDEHIDDENITEMS As String = "INCLUDEHIDDENITEMS"
    Public Const gstrEP_CREATELIST_FILESFOLDERS_INCLUDESYSTEMITEMS As String = "INCLUDESYSTEMITEMS"
    ''' <summary>
    ''' FILTERFILES is a flag and FILEFILTER holds the filter. The two texts are anagram-like but
    ''' distinct.
    ''' </summary>
    Public Const gstrEP_CREATELIST_FILESFOLDERS_FILTERFILES As String = "FILTERFILES"
    Public Const gstrEP_CREATELIST_FILESFOLDERS_FILEFILTER As String = "FILEFILTER"
    Public Const gstrEP_CREATELIST_CSVFILE_PATH As String = "CSVFILEPATH"
    Public Const gstrEP_CREATELIST_FIXEDWIDTH_PATH As String = "FIXEDWIDTHFILEPATH"
    Public Const gstrEP_CREATELIST_TEXTFILE_PATH As String = "TEXTFILEPATH"

#End Region

#Region "Action: CreateVariable"

    ''' <summary>
    ''' The five CreateVariable keys share the VARIABLE prefix, apart from REPLACEVARIABLE.
    ''' </summary>
    Public Const gstrEP_CREATEVARIABLE_VARIABLENAME As String = "VARIABLENAME"
    Public Const gstrEP_CREATEVARIABLE_VARIABLEDESCRIPTION As String = "VARIABLEDESCRIPTION"
    Public Const gstrEP_CREATEVARIABLE_VARIABLETYPE As String = "VARIABLETYPE"
    Public Const gstrEP_CREATEVARIABLE_VARIABLEVALUE As String = "VARIABLEVALUE"
    Public Const gstrEP_CREATEVARIABLE_REPLACEVARIABLE As String = "REPLACEVARIABLE"
    ''' <summary>
    ''' This is the only Integer in the module. Being a Const, it can appear in constant expressions
    ''' such as array bounds, and it is substituted at compile time like the strings.
    ''' </summary>
    Public Const gintMAX_GENERATED_VARIABLES As Integer = 100

#End Region

#Region "Action: Create Workbook"

    ''' <summary>
    ''' LETTERTOASSIGN is shared with OpenPDF and Open Workbook. NEWNOTE is shared with
    ''' SetConnection.
    ''' </summary>
    Public Const gstrEP_EXCEL_CREATEWORKBOOK_LETTERTOASSIGN As String = "LETTERTOASSIGN"
    Public Const gstrEP_EXCEL_CREATEWORKBOOK_UPDATENOTE As String = "UPDATENOTE"
    Public Const gstrEP_EXCEL_CREATEWORKBOOK_NEWNOTE As String = "NEWNOTE"

#End Region

#Region "Action: CropImage"

    ''' <summary>
    ''' Each side has its own crop key, plus CROPPIXELSFROMALLSIDES. All five share the
    ''' CROPPIXELSFROM stem.
    ''' </summary>
    Public Const gstrEP_CROPIMAGE_CROPPIXELSFROMBOTTOM As String = "CROPPIXELSFROMBOTTOM"
    Public Const gstrEP_CROPIMAGE_CROPPIXELSFROMTOP As String = "CROPPIXELSFROMTOP"
    Public Const gstrEP_CROPIMAGE_CROPPIXELSFROMLEFT As String = "CROPPIXELSFROMLEFT"
    Public Const gstrEP_CROPIMAGE_CROPPIXELSFROMRIGHT As String = "CROPPIXELSFROMRIGHT"
    Public Const gstrEP_CROPIMAGE_CROPPIXELSFROMALLSIDES As String = "CROPPIXELSFROMALLSIDES"

#End Region

#Region "Action: CV-Append Page"

    ''' <summary>
    ''' ROOM appears in five CV regions and DOCLOC in three. BIFFILE appears in both CreateDocument
    ''' and SetupDoc.
    ''' </summary>
    Public Const gstrEP_CV_APPENDPAGE_ROOM As String = "ROOM"
    Public Const gstrEP_CV_APPENDPAGE_DOCLOC As String = "DOCLOC"
    Public Const gstrEP_CV_APPENDPAGE_DOCKEYINDEX As String = "DOCKEYINDEX"
    Public Const gstrEP_CV_APPENDPAGE_PAGESPATH As String = "PAGESPATH"
    Public Const gstrEP_CV_APPENDPAGE_SILENT As String = "SILENT"

#End Region

#Region "Action: CV-CreateDocument"

    ''' <summary>
    ''' Visual Basic identifiers ignore case, so the lower-case ep in this name makes no difference
    ''' to how it is referenced. The name must still be unique in the module regardless of case.
    ''' </summary>
    Public Const gstrep_CV_CREATEDOC_BIFFILE As String = "BIFFILE"

#End Region

#Region "Action: CV-LocateNode"

    Public Const gstrEP_CV_LOCATENODE_ROOM As String = "ROOM"
    Public Const gstrEP_CV_LOCATENODE_NODE As String = "NODE"

#End Region

#Region "Action: CV-OpenDoc"

    Public Const gstrEP_CV_OPENDOC_ROOM As String = "ROOM"
    Public Const gstrEP_CV_OPENDOC_DOC As String = "DOC"

#End Region

#Region "Action: CV-Search"

    Public Const gstrEP_CV_SEARCH_ROOM As String = "ROOM"
    Public Const gstrEP_CV_SEARCH_DOCTYPE As String = "DOCTYPE"
    Public Const gstrEP_CV_SEARCH_DOCLOC As String = "DOCLOC"
    ''' <summary>
    ''' The constant names an index value, but the key text is SEARCHTERM.
    ''' </summary>
    Public Const gstrEP_CV_SEARCH_SEARCHINDEXVALUE As String = "SEARCHTERM"
    Public Const gstrEP_CV_SEARCH_SEARCHFULLTEXTVALUE As String = "SEARCHFULLTEXTVALUE"
    Public Const gstrEP_CV_SEARCH_KEYINDEX As String = "KEYINDEX"

#End Region

#Region "Action: CV-SetupDoc"

    Public Const gstrEP_CV_SETUPDOC_ROOM As String = "ROOM"
    Public Const gstrEP_CV_SETUPDOC_DOCTYPE As String = "DOCTYPE"
    Public Const gstrEP_CV_SETUPDOC_DOCLOC As String = "DOCLOC"
    ''' <summary>
    ''' INDEXFIELDS is a leading part of INDEXFIELDSVALUES, so only an exact comparison separates
    ''' them. COMMENTS and COMMENTFILE are also distinct.
    ''' </summary>
    Public Const gstrEP_CV_SETUPDOC_INDEXFIELDS As String = "INDEXFIELDS"
    Public Const gstrEP_CV_SETUPDOC_INDEXFIELDSVALUES As String = "INDEXFIELDSVALUES"
    Public Const gstrEP_CV_SETUPDOC_SOURCEDOCLOC As String = "SOURCEDOCLOC"
    Public Const gstrEP_CV_SETUPDOC_BIFFILE As String = "BIFFILE"
    Public Const gstrEP_CV_SETUPDOC_COMMENTS As String = "COMMENTS"
    Public Const gstrEP_CV_SETUPDOC_COMMENTFILE As String = "COMMENTFILE"
    Public Const gstrEP_CV_SETUPDOC_CREATELOC As String = "CREATELOC"
    Public Const gstrEP_CV_SETUPDOC_DELETEIMAGES As String = "DELETEIMAGES"
    Public Const gstrEP_CV_SETUPDOC_APPEND As String = "APPEND"

#End Region

#Region "Action: DDECommand"

    ''' <summary>
    ''' COMMAND and CHANNEL are bare words used only by the DDE action here.
    ''' </summary>
    Public Const gstrEP_DDECOMMAND_COMMAND As String = "COMMAND"
    Public Const gstrEP_DDECOMMAND_CHANNEL As String = "CHANNEL"

#End Region

#Region "Action: Delay"

    ''' <summary>
    ''' SECONDS, MILLISECONDS and MINUTES are separate amount keys. UNIT is a fourth, independent
    ''' key.
    ''' </summary>
    Public Const gstrEP_DELAY_SECONDS As String = "SECONDS"
    Public Const gstrEP_DELAY_MILLISECONDS As String = "MILLISECONDS"
    Public Const gstrEP_DELAY_MINUTES As String = "MINUTES"
    Public Const gstrEP_DELAY_UNIT As String = "UNIT"

#End Region

#Region "Action: Delete Cell"

    ''' <summary>
    ''' Delete Cell uses SHIFTLEFT, while Insert Cell and Insert Copied Cell both use SHIFTRIGHT.
    ''' </summary>
    Public Const gstrEP_EXCEL_DELETECELL_SHIFTLEFT As String = "SHIFTLEFT"

#End Region

#Region "Action: DeleteConnection"

    Public Const gstrEP_DELETECONNECTION_LETTERTODELETE As String = "LETTERTODELETE"

#End Region

#Region "Action: DeleteFile"

    ''' <summary>
    ''' These FILE keys also serve FileExists and FindFiles below. FILEDESTINATION and FILEOVERWRITE
    ''' are different strings from the plain DESTINATION and OVERWRITE keys elsewhere.
    ''' </summary>
    Public Const gstrEP_FILE_FILENAME As String = "FILENAME"
    Public Const gstrEP_FILE_RECYCLEBIN As String = "RECYCLEBIN"
    Public Const gstrEP_FILE_DESTINATION As String = "FILEDESTINATION"
    Public Const gstrEP_FILE_OVERWRITE As String = "FILEOVERWRITE"

#End Region

#Region "Action: DeleteList"

    ''' <summary>
    ''' LISTNAME is shared with CreateList and SortList.
    ''' </summary>
    Public Const gstrEP_DELETELIST_LISTNAME As String = "LISTNAME"

#End Region

#Region "Action: DeleteVariable"

    ''' <summary>
    ''' DELETEVARIABLETYPE parallels CLEARVARIABLETYPE. VARIABLENAME and the VARIABLE_ stem match
    ''' the Clear Variable keys exactly.
    ''' </summary>
    Public Const gstrEP_DELETEVARIABLE_VARIABLENAME As String = "VARIABLENAME"
    Public Const gstrEP_DELETEVARIABLE_DELETEVARIABLETYPE As String = "DELETEVARIABLETYPE"
    Public Const gstrEP_DELETEVARIABLE_VARIABLENUMBER As String = "VARIABLE_"

#End Region

#Region "Action: DownloadFile"

    ''' <summary>
    ''' OVERWRITEFILE is also the FTP download and upload key.
    ''' </summary>
    Public Const gstrEP_DOWNLOADFILE_FILEURL As String = "FILEURL"
    Public Const gstrEP_DOWNLOADFILE_DOWNLOADTO As String = "DOWNLOADTO"
    Public Const gstrEP_DOWNLOADFILE_OVERWRITEFILE As String = "OVERWRITEFILE"

#End Region

#Region "Action: DiagnosticLine"

    ''' <summary>
    ''' All three diagnostic-line keys begin with DIAGNOSTICLINE.
    ''' </summary>
    Public Const gstrEP_DIAGNOSTICLINE_TEXT As String = "DIAGNOSTICLINETEXT"
    Public Const gstrEP_DIAGNOSTICLINE_COLOR As String = "DIAGNOSTICLINECOLOR"
    Public Const gstrEP_DIAGNOSTICLINE_INDENT As String = "DIAGNOSTICLINEINDENT"

#End Region

#Region "Action: Delete Sheet"

    ''' <summary>
    ''' CONTAINS is an extra key that only Delete Sheet adds to the shared sheet-targeting trio.
    ''' </summary>
    Public Const gstrEP_EXCEL_DELETESHEET_TARGETSHEETTYPE As String = "TARGETSHEETTYPE"
    Public Const gstrEP_EXCEL_DELETESHEET_SHEETNAME As String = "SHEETNAME"
    Public Const gstrEP_EXCEL_DELETESHEET_SHEETNUMBER As String = "SHEETNUMBER"
    Public Const gstrEP_EXCEL_DELETESHEET_CONTAINS As String = "CONTAINS"

#End Region

#Region "Action: Email"

    ''' <summary>
    ''' The Email keys are bare words such as FROM and TO. DISPLAYNAME differs from the
    ''' project-level EMAILDISPLAYNAME key.
    ''' </summary>
    Public Const gstrEP_EMAIL_FROM As String = "FROM"
    Public Const gstrEP_EMAIL_DISPLAYNAME As String = "DISPLAYNAME"
    Public Const gstrEP_EMAIL_TO As String = "TO"
    Public Const gstrEP_EMAIL_CC As String = "CC"
    Public Const gstrEP_EMAIL_BCC As String = "BCC"
    Public Const gstrEP_EMAIL_REPLYTO As String = "REPLYTO"
    Public Const gstrEP_EMAIL_SUBJECT As String = "SUBJECT"
    Public Const gstrEP_EMAIL_ATTACHMENTS As String = "ATTACHMENTS"
    Public Const gstrEP_EMAIL_MESSAGE As String = "MESSAGE"
    ''' <summary>
    ''' FORMAT has the same text as the ShowPrompt format key.
    ''' </summary>
    Public Const gstrEP_EMAIL_PRIORITY As String = "PRIORITY"
    Public Const gstrEP_EMAIL_FORMAT As String = "FORMAT"

#End Region

#Region "Action: EmulatorKeys"

    Public Const gstrEP_EMULATORKEYS_CTRLKEYTYPE As String = "CTRLKEYTYPE"

#End Region

#Region "Action: EnterKey"

    ''' <summary>
    ''' CURSORWAITFOR is a leading part of CURSORWAITFORCHANGE, so exact comparison is needed.
    ''' WaitForCursor's CURSORWAITTYPE is another, separate key.
    ''' </summary>
    Public Const gstrEP_ENTERKEY_CURSOR_MAXWAIT As String = "CURSORMAXWAIT"
    Public Const gstrEP_ENTERKEY_CURSOR_WAITFORCHANGE As String = "CURSORWAITFORCHANGE"
    Public Const gstrEP_ENTERKEY_CURSOR_WAITFOR As String = "CURSORWAITFOR"


#End Region

#Region "Action: FileExists"

    Public Const gstrEP_FILE_INCLUDE_SUBFOLDERS As String = "INCLUDESUBFOLDERS"
    Public Const gstrEP_FILE_AVIOD_NAMING_CONFLICTS As String = "AVIODNAMINGCONFLICTS"
    ''' <summary>
    ''' Each attribute has a flag key and a matching _VALUE key. The flag text is a leading part of
    ''' its _VALUE text, so ATTRIBUTE_HIDDEN also prefixes ATTRIBUTE_HIDDEN_VALUE.
    ''' </summary>
    Public Const gstrEP_FILE_ATTRIBUTES As String = "ATTRIBUTES"
    Public Const gstrEP_FILE_ATTRIBUTE_READONLY As String = "ATTRIBUTE_READONLY"
    Public Const gstrEP_FILE_ATTRIBUTE_ARCHIVE As String = "ATTRIBUTE_ARCHIVE"
    Public Const gstrEP_FILE_ATTRIBUTE_HIDDEN As String = "ATTRIBUTE_HIDDEN"
    Public Const gstrEP_FILE_ATTRIBUTE_SYSTEM As String = "ATTRIBUTE_SYSTEM"
    Public Const gstrEP_FILE_ATTRIBUTE_COMPRESSED As String = "ATTRIBUTE_COMPRESSED"

    Public Const gstrEP_FILE_ATTRIBUTE_ARCHIVE_VALUE As String = "ATTRIBUTE_ARCHIVE_VALUE"
    Public Const gstrEP_FILE_ATTRIBUTE_READONLY_VALUE As String = "ATTRIBUTE_READONLY_VALUE"
    Public Const gstrEP_FILE_ATTRIBUTE_HIDDEN_VALUE As String = "ATTRIBUTE_HIDDEN_VALUE"
    Public Const gstrEP_FILE_ATTRIBUTE_SYSTEM_VALUE As String = "ATTRIBUTE_SYSTEM_VALUE"
    Public Const gstrEP_FILE_ATTRIBUTE_COMPRESSED_VALUE As String = "ATTRIBUTE_COMPRESSED_VALUE"

#Region "FindFiles"

    ''' <summary>
    ''' The three search criteria (created date, modified date, size) each have a base key plus
    ''' _OPERATOR and _VALUE. File size adds _VALUE_STR, whose text extends FILESIZE_VALUE.
    ''' </summary>
    Public Const gstrEP_FILE_CREATEDDATE As String = "CREATEDDATE"
    Public Const gstrEP_FILE_CREATEDDATE_OPERATOR As String = "CREATEDDATE_OPERATOR"
    Public Const gstrEP_FILE_CREATEDDATE_VALUE As String = "CREATEDDATE_VALUE"
    Public Const gstrEP_FILE_MODIFIEDDATE As String = "MODIFIEDDATE"
    Public Const gstrEP_FILE_MODIFIEDDATE_OPERATOR As String = "MODIFIEDDATE_OPERATOR"
    Public Const gstrEP_FILE_MODIFIEDDATE_VALUE As String = "MODIFIEDDATE_VALUE"
    Public Const gstrEP_FILE_FILESIZE As String = "FILESIZE"
    Public Const gstrEP_FILE_FILESIZE_OPERATOR As String = "FILESIZE_OPERATOR"
    Public Const gstrEP_FILE_FILESIZE_VALUE As String = "FILESIZE_VALUE"
    Public Const gstrEP_FILE_FILESIZE_VALUE_STR As String = "FILESIZE_VALUE_STR"

#End Region

#End Region

#Region "Action: FileFolderPrompt"

    ''' <summary>
    ''' Unlike most action keys, these texts repeat the action name as their prefix,
    ''' FILEFOLDERPROMPT_.
    ''' </summary>
    Public Const gstrEP_FILEFOLDERPROMPT_SHOWINSTRUCTIONS As String = "FILEFOLDERPROMPT_SHOWINSTRUCTIONS"
    Public Const gstrEP_FILEFOLDERPROMPT_INSTRUCTIONS As String = "FILEFOLDERPROMPT_INSTRUCTIONS"
    Public Const gstrEP_FILEFOLDERPROMPT_HIDECANCEL As String = "FILEFOLDERPROMPT_HIDECANCEL"
    Public Const gstrEP_FILEFOLDERPROMPT_SPECIFICFILETYPES As String = "FILEFOLDERPROMPT_SPECIFICFILETYPES"
    Public Const gstrEP_FILEFOLDERPROMPT_FILETYPES As String = "FILEFOLDERPROMPT_FILETYPES"
    Public Const gstrEP_FILEFOLDERPROMPT_DEFAULTFILEEXTINDEX As String = "FILEFOLDERPROMPT_DEFAULTFILEEXTINDEX"
    Public Const gstrEP_FILEFOLDERPROMPT_DEFAULTFOLDER As String = "FILEFOLDERPROMPT_DEFAULTFOLDER"
    Public Const gstrEP_FILEFOLDERPROMPT_DEFAULTFILENAME As String = "FILEFOLDERPROMPT_DEFAULTFILENAME"
    ''' <summary>
    ''' The path and the pressed button are sent to two separate destinations.
    ''' </summary>
    Public Const gstrEP_FILEFOLDERPROMPT_SAVEPATHTO As String = "FILEFOLDERPROMPT_SAVEPATHTO"
    Public Const gstrEP_FILEFOLDERPROMPT_SAVEBUTTONTO As String = "FILEFOLDERPROMPT_SAVEBUTTONTO"

#End Region

#Region "Action: FillCells"

    Public Const gstrEP_EXCEL_FILLCELLS_FILLTYPE As String = "FILLTYPE"

#End Region

#Region "Action: FlipImage"

    ''' <summary>
    ''' FlipImage has three display values, the last combining both directions.
    ''' </summary>
    Public Const gstrEP_FLIPIMAGE_FLIPIMAGETYPE As String = "FLIPIMAGETYPE"

    Public Const gstrFLIPIMAGETYPE_FLIPHORIZONTALLY As String = "Horizontally"
    Public Const gstrFLIPIMAGETYPE_FLIPVERTICALLY As String = "Vertically"
    Public Const gstrFLIPIMAGETYPE_FLIPHORIZONTALLYANDVERTICALLY As String = "Horizontally and vertically"

#End Region

#Region "Action: Format Cell Column Row"

    ''' <summary>
    ''' Eleven formatting properties each have a CHANGE key paired with a SETTING key. There are
    ''' font name, font size, bold, italic, underline, strikethrough, horizontal alignment, indent,
    ''' vertical alignment, wrap text and border.
    ''' </summary>
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_CHANGEFONTNAME As String = "CHANGEFONTNAME"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_FONTNAMESETTING As String = "FONTNAMESETTING"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_CHANGEFONTSIZE As String = "CHANGEFONTSIZE"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_FONTSIZESETTING As String = "FONTSIZESETTING"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_CHANGEBOLD As String = "CHANGEBOLD"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_BOLDSETTING As String = "BOLDSETTING"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_CHANGEITALIC As String = "CHANGEITALIC"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_ITALICSETTING As String = "ITALICSETTING"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_CHANGEUNDERLINE As String = "CHANGEUNDERLINE"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_UNDERLINESETTING As String = "UNDERLINESETTING"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_CHANGESTRIKETHROUGH As String = "CHANGESTRIKETHROUGH"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_STRIKETHROUGHSETTING As String = "STRIKETHROUGHSETTING"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_CHANGEHORIZONTALALIGNMENT As String = "CHANGEHORIZONTALALIGNMENT"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_HORIZONTALALIGNMENTSETTING As String = "HORIZONTALALIGNMENTSETTING"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_CHANGEINDENT As String = "CHANGEINDENT"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_INDENTSETTING As String = "INDENTSETTING"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_CHANGEVERTICALALIGNMENT As String = "CHANGEVERTICALALIGNMENT"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_VERTICALALIGNMENTSETTING As String = "VERTICALALIGNMENTSETTING"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_CHANGEWRAPTEXT As String = "CHANGEWRAPTEXT"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_WRAPTEXTSETTING As String = "WRAPTEXTSETTING"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_CHANGEBORDER As String = "CHANGEBORDER"
    Public Const gstrEP_EXCEL_FORMATCELLCOLUMNROW_BORDERSETTING As String = "BORDERSETTING"

#End Region

#Region "Action: Formula"

    ''' <summary>
    ''' SENDRESULTSTO has the same text as the GetTargetInfo key.
    ''' </summary>
    Public Const gstrEP_FORMULA_FORMULA As String = "FORMULA"
    Public Const gstrEP_FORMULA_SENDRESULTSTO As String = "SENDRESULTSTO"

#End Region

#Region "Action: Freeze Panes"

    ''' <summary>
    ''' The freeze type key is EXCELFREEZETYPE, with an EXCEL prefix in the text itself.
    ''' </summary>
    Public Const gstrEP_EXCEL_FREEZEPANES_FREEZETYPE As String = "EXCELFREEZETYPE"

#End Region

#Region "Action: FtpCreateFolder"

    Public Const gstrEP_FTPCREATEFOLDER_NEWFOLDERNAME As String = "NEWFOLDERNAME"

#End Region

#Region "Action: FtpDelete"

    Public Const gstrEP_FTPDELETE_FILETODELETE As String = "FILETODELETE"

#End Region

#Region "Action: FtpDownload"

    Public Const gstrEP_FTPDOWNLOAD_FILETODOWNLOAD As String = "FILETODOWNLOAD"
    Public Const gstrEP_FTPDOWNLOAD_TARGETFOLDER As String = "TARGETFOLDER"
    Public Const gstrEP_FTPDOWNLOAD_OVERWRITEFILE As String = "OVERWRITEFILE"

#End Region

#Region "Action: FtpGoToFolder"

    ''' <summary>
    ''' FtpGoToFolder uses a navigation type with a folder path or a count of parent levels, plus a
    ''' STOPATROOT flag.
    ''' </summary>
    Public Const gstrEP_FTPGOTOFOLDER_NAVTYPE As String = "NAVTYPE"
    Public Const gstrEP_FTPGOTOFOLDER_FOLDERPATH As String = "FOLDERPATH"
    Public Const gstrEP_FTPGOTOFOLDER_PARENTLEVELS As String = "PARENTLEVELS"
    Public Const gstrEP_FTPGOTOFOLDER_STOPATROOT As String = "STOPATROOT"

#End Region

#Region "Action: FtpRename"

    ''' <summary>
    ''' FILETORENAME and NEWFILENAME are distinct from the download and upload file keys.
    ''' </summary>
    Public Const gstrEP_FTPRENAME_FILETORENAME As String = "FILETORENAME"
    Public Const gstrEP_FTPRENAME_NEWFILENAME As String = "NEWFILENAME"

#End Region

#Region "Action: FtpUpload"

    Public Const gstrEP_FTPUPLOAD_FILETOUPLOAD As String = "FILETOUPLOAD"
    Public Const gstrEP_FTPUPLOAD_OVERWRITEFILE As String = "OVERWRITEFILE"

#End Region

#Region "Action: Full Screen"

    Public Const gstrEP_EXCEL_FULLSCREENMODE_ON As String = "FULLSCREENMODEON"

#End Region

#Region "Action: GetTargetInfo"

    ''' <summary>
    ''' INFOITEM names what to fetch, and SENDRESULTSTO is shared with Formula.
    ''' </summary>
    Public Const gstrEP_GETTARGETINFO_INFOITEM As String = "INFOITEM"
    Public Const gstrEP_GETTARGETINFO_SENDRESULTSTO As String = "SENDRESULTSTO"

#End Region

#Region "Action: GoToLabel"

    ''' <summary>
    ''' LABELNAME is also the Label action's name key.
    ''' </summary>
    Public Const gstrEP_GOTOLABEL_LABELNAME As String = "LABELNAME"

#End Region

#Region "Action: GoToRecord"

    ''' <summary>
    ''' RECORD, SPECIFICRECORD and the skip and mark flags are separate keys. SPECIFICRECORD is
    ''' shared with Mark and Unmark Record.
    ''' </summary>
    Public Const gstrEP_GOTORECORD_RECORD As String = "RECORD"
    Public Const gstrEP_GOTORECORD_SPECIFICRECORD As String = "SPECIFICRECORD"
    Public Const gstrEP_GOTORECORD_SKIPRECORD As String = "SKIPRECORD"
    Public Const gstrEP_GOTORECORD_SKIPRECORDMARKED As String = "SKIPRECORDMARKED"
    Public Const gstrEP_GOTORECORD_MARKRECORD As String = "MARKRECORD"

#End Region

#Region "Action: GoToStart"

    Public Const gstrEP_GOTOSTART_STARTLOCATION As String = "STARTLOCATION"

#End Region

#Region "Action: HoverKey"

    Public Const gstrEP_HOVER_HOVERTIME As String = "HOVERTIME"

#End Region

#Region "Action: If"

    'Environment Pane Property Names
    Public Const gstrEP_IF_GUID As String = "IFGUID"
    ''' <summary>
    ''' A comparison is stored as ITEMA, OPERATOR and ITEMB, with COMPLEX, COMPARISONTYPE and
    ''' CASESENSITIVE beside them.
    ''' </summary>
    Public Const gstrEP_IF_ITEMA As String = "ITEMA"
    Public Const gstrEP_IF_OPERATOR As String = "OPERATOR"
    Public Const gstrEP_IF_ITEMB As String = "ITEMB"
    Public Const gstrEP_IF_COMPLEX As String = "COMPLEX"
    Public Const gstrEP_IF_COMPARISONTYPE As String = "COMPARISONTYPE"
    Public Const gstrEP_IF_CASESENSITIVE As String = "CASESENSITIVE"
    Public Const gstrEP_IF_INTERACTIVE As String = "INTERACTIVE"
    ''' <summary>
    ''' The constant says COPYLENGTH, but the text is plain LENGTH, the same as Copy Data's.
    ''' </summary>
    Public Const gstrEP_IF_COPYLENGTH As String = "LENGTH"
    Public Const gstrEP_IF_IGNORESPACES As String = "IGNORESPACES"
    Public Const gstrEP_IF_REMOVEACCELERATORAMPERSANDS As String = "REMOVEACCELERATORAMPERSANDS"

#End Region

#Region "Action: If: Pixel Exists"

    ''' <summary>
    ''' COLOR here has the same text as the Actions table COLOR column.
    ''' </summary>
    Public Const gstrEP_PIXELEXISTS_XCOORDINATE As String = "XCOORDINATE"
    Public Const gstrEP_PIXELEXISTS_YCOORDINATE As String = "YCOORDINATE"
    Public Const gstrEP_PIXELEXISTS_COLOR As String = "COLOR"
    Public Const gstrEP_PIXELEXISTS_SAVETOVARIABLE As String = "SAVETOVARIABLE"
    Public Const gstrEP_PIXELEXISTS_ANCHOR As String = "ANCHOR"
    Public Const gstrEP_PIXELEXISTS_IMAGE As String = "IMAGE"
    Public Const gstrEP_PIXELEXISTS_COLORTYPE As String = "COLORTYPE"
    Public Const gstrEP_PIXELEXISTS_CONTRASTVALUE As String = "CONTRASTVALUE"
    Public Const gstrEP_PIXELEXISTS_ISCLIENTAREA As String = "ISCLIENTAREA"

#End Region

#Region "Action: Open/Save Image"

    ''' <summary>
    ''' Image actions choose a target type, then a file path, a preview speed, an overwrite flag, a
    ''' save path and a save type.
    ''' </summary>
    Public Const gstrEP_IMAGEACTIONS_TARGETIMAGETYPE As String = "TARGETIMAGETYPE"
    Public Const gstrEP_IMAGEACTIONS_TARGETIMAGEFILEPATH As String = "TARGETIMAGEFILEPATH"
    Public Const gstrEP_IMAGEACTIONS_IMAGEPREVIEWSPEED As String = "IMAGEPREVIEWSPEED"
    Public Const gstrEP_IMAGEACTIONS_OVERWRITEEXISTINGFILE As String = "OVERWRITEEXISTINGFILE"
    Public Const gstrEP_IMAGEACTIONS_SAVETOFILEPATH As String = "SAVETOFILEPATH"
    Public Const gstrEP_IMAGEACTIONS_SAVEIMAGETOTYPE As String = "SAVEIMAGETOTYPE"

    ''' <summary>
    ''' These are mixed-case phrases with spaces, so they match only the exact stored text.
    ''' </summary>
    Public Const gstrIMAGEACTIONS_TARGETIMAGE_OPENIMAGE As String = "The open image"
    Public Const gstrIMAGEACTIONS_TARGETIMAGE_IMAGEFROMFILE As String = "Image file"

    Public Const gstrIMAGEACTIONS_SAVEIMAGETO_NEWFILE As String = "New file"
    Public Const gstrIMAGEACTIONS_SAVEIMAGETO_EXISTINGFILE As String = "Existing file"

    ''' <summary>
    ''' There are five preview speeds, from None to Very Slow. Only Very Slow contains a space.
    ''' </summary>
    Public Const gstrIMAGEACTIONS_PREVIEWSPEED_NONE As String = "None"
    Public Const gstrIMAGEACTIONS_PREVIEWSPEED_FAST As String = "Fast"
    Public Const gstrIMAGEACTIONS_PREVIEWSPEED_MEDIUM As String = "Medium"
    Public Const gstrIMAGEACTIONS_PREVIEWSPEED_SLOW As String = "Slow"
    Public Const gstrIMAGEACTIONS_PREVIEWSPEED_VERYSLOW As String = "Very Slow"

#End Region

#Region "Action: Join Images"

    ''' <summary>
    ''' The constant says JOINIMAGESTYPE, but the text is JOINIMAGETYPE in the singular.
    ''' </summary>
    Public Const gstrEP_JOINIMAGES_SPACESIZE As String = "SPACESIZE"
    Public Const gstrEP_JOINIMAGES_JOINIMAGESTYPE As String = "JOINIMAGETYPE"
    Public Const gstrEP_JOINIMAGES_IMAGETOJOIN As String = "IMAGETOJOIN"
    Public Const gstrEP_JOINIMAGES_RGBRED As String = "RGBRED"
    Public Const gstrEP_JOINIMAGES_RGBGREEN As String = "RGBGREEN"
    Public Const gstrEP_JOINIMAGES_RGBBLUE As String = "RGBBLUE"

    ''' <summary>
    ''' There are four join sides. Left and Right also appear inside the Rotate phrases, but never
    ''' as whole values there.
    ''' </summary>
    Public Const gstrJOINIMAGES_JOINIMAGESTYPE_BOTTOM As String = "Bottom"
    Public Const gstrJOINIMAGES_JOINIMAGESTYPE_LEFT As String = "Left"
    Public Const gstrJOINIMAGES_JOINIMAGESTYPE_RIGHT As String = "Right"
    Public Const gstrJOINIMAGES_JOINIMAGESTYPE_TOP As String = "Top"

    Public Const gstrJOINIMAGES_JOINIMAGESCOLORBLACK As String = "Black"
    Public Const gstrJOINIMAGES_JOINIMAGESCOLORWHITE As String = "White"
    Public Const gstrJOINIMAGES_JOINIMAGESCOLORCUSTOM As String = "Custom"

#End Region

#Region "Action: Insert Cell"

    Public Const gstrEP_EXCEL_INSERTCELL_SHIFTRIGHT As String = "SHIFTRIGHT"

#End Region

#Region "Action: Insert Copied Cell"

    Public Const gstrEP_EXCEL_INSERTCOPIEDCELL_SHIFTRIGHT As String = "SHIFTRIGHT"

#End Region

#Region "Action: KillProcess"

    ''' <summary>
    ''' PROCESS is shared with StartProcess.
    ''' </summary>
    Public Const gstrEP_KILLPROCESS_PROCESS As String = "PROCESS"

#End Region

#Region "Action: Label"

    ''' <summary>
    ''' DESCRIPTION is also the RunVBScript description key.
    ''' </summary>
    Public Const gstrEP_LABEL_NAME As String = "LABELNAME"
    Public Const gstrEP_LABEL_DESCRIPTION As String = "DESCRIPTION"

#End Region

#Region "Action: LabelImage"

    Public Const gstrEP_LABELIMAGE_LABELTEXT As String = "LABELTEXT"

#End Region

#Region "Action: LaunchApp"

    ''' <summary>
    ''' The constant abbreviates, but the command-line key text is COMMANDLINEPARAMS.
    ''' </summary>
    Public Const gstrEP_LAUNCHAPP_APPNAME As String = "APPNAME"
    Public Const gstrEP_LAUNCHAPP_EXEPATH As String = "EXEPATH"
    Public Const gstrEP_LAUNCHAPP_CMDLNPARAMS As String = "COMMANDLINEPARAMS"
    Public Const gstrEP_LAUNCHAPP_MULTIPLEINSTANCE As String = "MULTIPLEINSTANCE"

#End Region

#Region "Action: Lock"

    Public Const gstrEP_LOCK_TYPE As String = "LOCKTYPE"

#End Region

#Region "Action: Log"

    ''' <summary>
    ''' LOGNAMES is plural and is separate from ClearLog's LOGNAME.
    ''' </summary>
    Public Const gstrEP_LOG_LOGNAMES As String = "LOGNAMES"
    Public Const gstrEP_LOG_LOGMESSAGE As String = "LOGMESSAGE"
    Public Const gstrEP_LOG_LOGMESSAGETYPE As String = "LOGMESSAGETYPE"

#End Region

#Region "Action: Loop"

    ''' <summary>
    ''' The constant names say STARTAT and ENDAT, but the texts are LOOPSTARTTYPE, LOOPSTARTVALUE,
    ''' LOOPENDTYPE and LOOPENDVALUE.
    ''' </summary>
    Public Const gstrEP_LOOP_GUID As String = "LOOPGUID"
    Public Const gstrEP_LOOP_TYPE As String = "LOOPTYPE"
    Public Const gstrEP_LOOP_LISTNAME As String = "LOOPLISTNAME"
    Public Const gstrEP_LOOP_STARTATTYPE As String = "LOOPSTARTTYPE"
    Public Const gstrEP_LOOP_STARTATVALUE As String = "LOOPSTARTVALUE"
    Public Const gstrEP_LOOP_ENDATTYPE As String = "LOOPENDTYPE"
    Public Const gstrEP_LOOP_ENDATVALUE As String = "LOOPENDVALUE"
    ''' <summary>
    ''' ITERATION and INCREMENT are separate keys. The go-to type/value pair uses LOOPGOTOTYPE and
    ''' LOOPGOTOVALUE.
    ''' </summary>
    Public Const gstrEP_LOOP_ITERATION As String = "LOOPITERATION"
    Public Const gstrEP_LOOP_INCREMENT As String = "LOOPINCREMENT"
    Public Const gstrEP_LOOP_GOTOLOOPTYPE As String = "LOOPGOTOTYPE"
    Public Const gstrEP_LOOP_GOTOLOOPVALUE As String = "LOOPGOTOVALUE"

#End Region

#Region "Action: MarkRecord"

    ''' <summary>
    ''' TARGETRECORD and SPECIFICRECORD match Unmark Record. The range keys carry a MARKRECORD
    ''' prefix, so they differ from Unmark's.
    ''' </summary>
    Public Const gstrEP_MARKRECORD_TARGETRECORD As String = "TARGETRECORD"
    Public Const gstrEP_MARKRECORD_SPECIFICRECORD As String = "SPECIFICRECORD"

    Public Const gstrEP_MARKRECORD_STARTRECORD As String = "MARKRECORDSTARTRECORD"
    Public Const gstrEP_MARKRECORD_ENDRECORD As String = "MARKRECORDENDRECORD"

#End Region

#Region "Action: MenuClick"

    Public Const gstrEP_MENUCLICK_MENUTYPE As String = "MENUTYPE"

#End Region

#Region "Action: Merge Cells"

    Public Const gstrEP_EXCEL_MERGECELLS_MERGETYPE As String = "MERGETYPE"

#End Region

#Region "Action: MnemonicKey"

    Public Const gstrEP_MNEMONICKEY_MNEMONIC As String = "MNEMONIC"


#End Region

#Region "Action: MouseButton"

    ''' <summary>
    ''' MOUSEBUTTON is shared with Super Click.
    ''' </summary>
    Public Const gstrEP_MOUSEBUTTON_GUID As String = "MOUSEBUTTONGUID"
    Public Const gstrEP_MOUSEBUTTON_MOUSEBUTTON As String = "MOUSEBUTTON"

#End Region

#Region "Action: MouseSequence"

    Public Const gstrEP_MOUSESEQUENCE_SEQGUID As String = "SEQGUID"

#End Region

#Region "Action: Move Cursor"

    ''' <summary>
    ''' Move Cursor has one type key and separate vertical and horizontal keys for change and for
    ''' row/column counts.
    ''' </summary>
    Public Const gstrEP_MOVECURSOR_MOVETYPE As String = "MOVETYPE"
    Public Const gstrEP_MOVECURSOR_VERTICALCHANGE As String = "VERTICALCHANGE"
    Public Const gstrEP_MOVECURSOR_HORIZCHANGE As String = "HORIZCHANGE"
    Public Const gstrEP_MOVECURSOR_VERTICALROWS As String = "VERTICALROWS"
    Public Const gstrEP_MOVECURSOR_HORIZCOLS As String = "HORIZCOLS"

#End Region

#Region "Action: Move Highlight"

    ''' <summary>
    ''' Rows and columns each have a TYPE key and a NUM key.
    ''' </summary>
    Public Const gstrEP_MOVEHIGHLIGHT_ROW_TYPE As String = "ROWTYPE"
    Public Const gstrEP_MOVEHIGHLIGHT_ROW_NUM As String = "ROWNUM"
    Public Const gstrEP_MOVEHIGHLIGHT_COL_TYPE As String = "COLTYPE"
    Public Const gstrEP_MOVEHIGHLIGHT_COL_NUM As String = "COLNUM"

#End Region

#Region "Action: MoveMouse"

    Public Const gstrEP_MOVEMOUSE_MOVEMOUSETYPE As String = "MOVEMOUSETYPE"

#End Region

#Region "Action: Move Selection"

    ''' <summary>
    ''' Each axis has a move flag, a direction flag, a distance and an include-hidden flag.
    ''' </summary>
    Public Const gstrEP_EXCEL_MOVESELECTION_MOVECOLUMN As String = "MOVECOLUMN"
    Public Const gstrEP_EXCEL_MOVESELECTION_MOVECOLUMNRIGHT As String = "MOVECOLUMNRIGHT"
    Public Const gstrEP_EXCEL_MOVESELECTION_COLUMNDISTANCE As String = "COLUMNDISTANCE"
    Public Const gstrEP_EXCEL_MOVESELECTION_INCLUDEHIDDENCOLUMNS As String = "INCLUDEHIDDENCOLUMNS"
    Public Const gstrEP_EXCEL_MOVESELECTION_MOVEROW As String = "MOVEROW"
    Public Const gstrEP_EXCEL_MOVESELECTION_MOVEROWDOWN As String = "MOVEROWDOWN"
    Public Const gstrEP_EXCEL_MOVESELECTION_ROWDISTANCE As String = "ROWDISTANCE"
    Public Const gstrEP_EXCEL_MOVESELECTION_INCLUDEHIDDENROWS As String = "INCLUDEHIDDENROWS"

#End Region

#Region "Action: Move Sheet"

    ''' <summary>
    ''' DIRECTION and the MOVERIGHT, MOVELEFT and SPECIFICPOSITION keys add to the shared
    ''' sheet-targeting trio.
    ''' </summary>
    Public Const gstrEP_EXCEL_MOVESHEET_TARGETSHEETTYPE As String = "TARGETSHEETTYPE"
    Public Const gstrEP_EXCEL_MOVESHEET_SHEETNAME As String = "SHEETNAME"
    Public Const gstrEP_EXCEL_MOVESHEET_SHEETNUMBER As String = "SHEETNUMBER"
    Public Const gstrEP_EXCEL_MOVESHEET_DIRECTION As String = "DIRECTION"
    Public Const gstrEP_EXCEL_MOVESHEET_MOVERIGHT As String = "MOVERIGHT"
    Public Const gstrEP_EXCEL_MOVESHEET_MOVELEFT As String = "MOVELEFT"
    Public Const gstrEP_EXCEL_MOVESHEET_SPECIFICPOSITION As String = "SPECIFICPOSITION"

#End Region

#Region "Action: MoveTo"

    Public Const gstrEP_MOVETO_ROW As String = "ROW"
    Public Const gstrEP_MOVETO_COLUMN As String = "COLUMN"

#End Region

#Region "Action: MoveUp/Down/Left/Right"

    ''' <summary>
    ''' The four directional moves share these three texts under MOVEUP constant names.
    ''' </summary>
    Public Const gstrEP_MOVEUP_OPTION As String = "OPTION"
    Public Const gstrEP_MOVEUP_TIMES As String = "TIMES"
    Public Const gstrEP_MOVEUP_PREVENTWRAP As String = "PREVENTWRAP"

#End Region

#Region "Action: Move Window"

    ''' <summary>
    ''' DISABLEAUTOCORRECTION is a separate flag beside the location and specific X/Y keys.
    ''' </summary>
    Public Const gstrEP_MOVEWINDOW_LOCATION As String = "LOCATION"
    Public Const gstrEP_MOVEWINDOW_SPECIFICX As String = "SPECIFICX"
    Public Const gstrEP_MOVEWINDOW_SPECIFICY As String = "SPECIFICY"
    Public Const gstrEP_MOVEWINDOW_DISABLEAUTOCORRECTION As String = "DISABLEAUTOCORRECTION"

#End Region

#Region "Action: MUTEUNMUTE"

    ''' <summary>
    ''' TYPE is shared with NavigateWeb and SelectItem.
    ''' </summary>
    Public Const gstrEP_MUTEUNMUTE_TYPE As String = "TYPE"

#End Region

#Region "Action: NavigateWeb"

    Public Const gstrEP_NAVIGATEWEB_TYPE As String = "TYPE"
    Public Const gstrEP_NAVIGATEWEB_SPECIFIC_URL As String = "URL"

#End Region

#Region "Action: OpenData"

    ''' <summary>
    ''' OpenData has source, type, table, destination and delimiter keys plus start and stop rules.
    ''' FIELDCOUNT and FIELDDEFN describe the field definitions.
    ''' </summary>
    Public Const gstrEP_OPENDATA_SOURCE_PATH As String = "SOURCEPATH"
    Public Const gstrEP_OPENDATA_DATABASE_TYPE As String = "DATABASETYPE"
    Public Const gstrEP_OPENDATA_TABLENAME As String = "TABLENAME"
    Public Const gstrEP_OPENDATA_DESTINATION_PATH As String = "DESTINATIONPATH"
    Public Const gstrEP_OPENDATA_OVERWRITE_DEST_FILE As String = "OVERWRITEDESTFILE"
    Public Const gstrEP_OPENDATA_DELIMITER_TYPE As String = "DELIMITERTYPE"
    Public Const gstrEP_OPENDATA_DELIMITER_OTHER As String = "DELIMITEROTHER"
    Public Const gstrEP_OPENDATA_START_AT As String = "STARTAT"
    Public Const gstrEP_OPENDATA_START_AT_ROW As String = "STARTATROW"
    Public Const gstrEP_OPENDATA_FIELDNAMES_IN_FIRST_ROW As String = "FIELDNAMESINFIRSTROW"
    Public Const gstrEP_OPENDATA_STOP_AT As String = "STOPAT"
    Public Const gstrEP_OPENDATA_STOP_AT_ROW As String = "STOPATROW"
    Public Const gstrEP_OPENDATA_FIELD_DEFN_COUNT As String = "FIELDCOUNT"
    Public Const gstrEP_OPENDATA_FIELD_DEFN As String = "FIELDDEFN"

#End Region

#Region "Action: OpenDocument"

    ''' <summary>
    ''' FILEPATH is shared with OpenPDF and Open Workbook.
    ''' </summary>
    Public Const gstrEP_OPENDOCUMENT_FILEPATH As String = "FILEPATH"

#End Region

#Region "Action: OpenFile"

    Public Const gstrEP_OPENFILE_FILETOOPEN As String = "FILETOOPEN"

#End Region

#Region "Action: OpenFolder"

    Public Const gstrEP_OPENFOLDER_FOLDER As String = "FOLDER"

#End Region

#Region "Action: OpenImage"

    Public Const gstrEP_OPENIMAGE_IMAGEFILEPATH As String = "IMAGEFILEPATH"

#End Region

#Region "Action: OpenPDF"

    Public Const gstrEP_PDF_OPENPDF_FILEPATH As String = "FILEPATH"
    Public Const gstrEP_PDF_OPENPDF_LETTERTOASSIGN As String = "LETTERTOASSIGN"
    Public Const gstrEP_PDF_OPENPDF_PDFAPP As String = "PDFAPP"

#End Region

#Region "Action: Open Workbook"

    Public Const gstrEP_EXCEL_OPENWORKBOOK_FILEPATH As String = "FILEPATH"
    Public Const gstrEP_EXCEL_OPENWORKBOOK_LETTERTOASSIGN As String = "LETTERTOASSIGN"
    ''' <summary>
    ''' USEPWTOOPEN is the flag and PWTOOPEN the value.
    ''' </summary>
    Public Const gstrEP_EXCEL_OPENWORKBOOK_USEPWTOOPEN As String = "USEPWTOOPEN"
    Public Const gstrEP_EXCEL_OPENWORKBOOK_PWTOOPEN As String = "PWTOOPEN"

#End Region

#Region "Action: PadImage"

    ''' <summary>
    ''' Padding is given per side, with three RGB keys shared with Border and Join Images.
    ''' </summary>
    Public Const gstrEP_PADIMAGE_PADIMAGETYPE As String = "PADIMAGETYPE"
    Public Const gstrEP_PADIMAGE_RGBRED As String = "RGBRED"
    Public Const gstrEP_PADIMAGE_RGBGREEN As String = "RGBGREEN"
    Public Const gstrEP_PADIMAGE_RGBBLUE As String = "RGBBLUE"
    Public Const gstrEP_PADIMAGE_PADRIGHT As String = "PADRIGHT"
    Public Const gstrEP_PADIMAGE_PADLEFT As String = "PADLEFT"
    Public Const gstrEP_PADIMAGE_PADTOP As String = "PADTOP"
    Public Const gstrEP_PADIMAGE_PADBOTTOM As String = "PADBOTTOM"

    Public Const gstrPADIMAGE_PADIMAGECOLORBLACK As String = "Black"
    Public Const gstrPADIMAGE_PADIMAGECOLORWHITE As String = "White"
    Public Const gstrPADIMAGE_PADIMAGECOLORCUSTOM As String = "Custom"

#End Region

#Region "Action: PlaySound"

    ''' <summary>
    ''' AUTOUNMUTE is a flag beside the SOUND key.
    ''' </summary>
    Public Const gstrEP_PLAYSOUND_SOUND As String = "SOUND"
    Public Const gstrEP_PLAYSOUND_AUTOUNMUTE As String = "AUTOUNMUTE"

    ''' <summary>
    ''' There are twenty sound names, each a single capitalised word.
    ''' </summary>
    Public Const gstrSOUNDNAME_ALARM As String = "Alarm"
    Public Const gstrSOUNDNAME_BEEP As String = "Beep"
    Public Const gstrSOUNDNAME_BENCHMARK As String = "Benchmark"
    Public Const gstrSOUNDNAME_BOW As String = "Bow"
    Public Const gstrSOUNDNAME_COMPLETE As String = "Complete"
    Public Const gstrSOUNDNAME_ERROR As String = "Error"
    Public Const gstrSOUNDNAME_FINALE As String = "Finale"
    Public Const gstrSOUNDNAME_FLUTE As String = "Flute"
    Public Const gstrSOUNDNAME_INFO As String = "Info"
    Public Const gstrSOUNDNAME_KEYS As String = "Keys"
    Public Const gstrSOUNDNAME_PROBLEM As String = "Problem"
    Public Const gstrSOUNDNAME_RAPID As String = "Rapid"
    Public Const gstrSOUNDNAME_SMOOTH As String = "Smooth"
    Public Const gstrSOUNDNAME_STEPS As String = "Steps"
    Public Const gstrSOUNDNAME_SUCCESS As String = "Success"
    Public Const gstrSOUNDNAME_TAP As String = "Tap"
    Public Const gstrSOUNDNAME_TICK As String = "Tick"
    Public Const gstrSOUNDNAME_TINKER As String = "Tinker"
    Public Const gstrSOUNDNAME_UPBEAT As String = "Upbeat"
    Public Const gstrSOUNDNAME_WARP As String = "Warp"

#End Region

#Region "Action: PrintPDF"

    ''' <summary>
    ''' PRINTCOPIES is shared with PrintWorkbook.
    ''' </summary>
    Public Const gstrEP_PDF_PRINTPDF_PRINTCOPIES As String = "PRINTCOPIES"

#End Region

#Region "Action: PrintReport"

    ''' <summary>
    ''' The constant names a report type, but the key text is REPORTTOPRINT.
    ''' </summary>
    Public Const gstrEP_PRINTREPORT_REPORTTYPE As String = "REPORTTOPRINT"

#End Region

#Region "Action: PrintWorkbook"

    Public Const gstrEP_EXCEL_PRINTWORKBOOK_PRINTCOPIES As String = "PRINTCOPIES"

#End Region

#Region "Action: Protect Sheet"

    ''' <summary>
    ''' USEPASSWORD and PASSWORD are identical to the Unprotect Sheet keys.
    ''' </summary>
    Public Const gstrEP_EXCEL_PROTECTSHEET_USEPASSWORD As String = "USEPASSWORD"
    Public Const gstrEP_EXCEL_PROTECTSHEET_PASSWORD As String = "PASSWORD"
    Public Const gstrEP_EXCEL_PROTECTSHEET_TARGETSHEETTYPE As String = "TARGETSHEETTYPE"
    Public Const gstrEP_EXCEL_PROTECTSHEET_SHEETNAME As String = "SHEETNAME"
    Public Const gstrEP_EXCEL_PROTECTSHEET_SHEETNUMBER As String = "SHEETNUMBER"

#End Region

#Region "Action: Question"

    ''' <summary>
    ''' QUESTION is a leading part of QUESTIONPLAINTEXT, so exact comparison is needed.
    ''' </summary>
    Public Const gstrEP_QUESTION_QUESTION As String = "QUESTION"
    Public Const gstrEP_QUESTION_QUESTIONPLAINTEXT As String = "QUESTIONPLAINTEXT"
    Public Const gstrEP_QUESTION_ANSWERS As String = "ANSWERS"
    Public Const gstrEP_QUESTION_DEFAULTANSWER As String = "DEFAULTANSWER"
    Public Const gstrEP_QUESTION_CANCELANSWER As String = "CANCELANSWER"
    Public Const gstrEP_QUESTION_AUTOANSWER As String = "AUTOANSWER"
    ''' <summary>
    ''' The countdown is a value key plus a units key.
    ''' </summary>
    Public Const gstrEP_QUESTION_COUNTDOWNVALUE As String = "COUNTDOWNVALUE"
    Public Const gstrEP_QUESTION_COUNTDOWNUNITS As String = "COUNTDOWNUNITS"
    Public Const gstrEP_QUESTION_SAVEANSWERTO As String = "SAVEANSWERTO"
    Public Const gstrEP_QUESTION_HIDEINSILENTMODE As String = "HIDEINSILENTMODE"

#End Region

#Region "Action: Reflection NewDocument"

    ''' <summary>
    ''' These keys start with the digits 3270 after TEMPLATE. The leading digits are part of the
    ''' string.
    ''' </summary>
    Public Const gstrEP_REFLECTION_NEWDOCUMENT_TEMPLATE As String = "TEMPLATE"
    Public Const gstrEP_REFLECTION_NEWDOCUMENT_3270_HOSTNAME As String = "3270_HOSTNAME"
    Public Const gstrEP_REFLECTION_NEWDOCUMENT_3270_PORT As String = "3270_PORT"
    Public Const gstrEP_REFLECTION_NEWDOCUMENT_3270_DEVICENAME As String = "3270_DEVICENAME"
    Public Const gstrEP_REFLECTION_NEWDOCUMENT_3270_CONNECT As String = "3270_CONNECT"
    Public Const gstrEP_REFLECTION_NEWDOCUMENT_WEB_URL As String = "WEB_URL"

#End Region

#Region "Action: Rename Sheet"

    Public Const gstrEP_EXCEL_RENAMESHEET_TARGETSHEETTYPE As String = "TARGETSHEETTYPE"
    Public Const gstrEP_EXCEL_RENAMESHEET_SHEETNAME As String = "SHEETNAME"
    Public Const gstrEP_EXCEL_RENAMESHEET_SHEETNUMBER As String = "SHEETNUMBER"
    Public Const gstrEP_EXCEL_RENAMESHEET_NEWSHEETTEXT As String = "NEWSHEETTEXT"
    ''' <summary>
    ''' BEHAVIOR is shared with SelectItem and SendData.
    ''' </summary>
    Public Const gstrEP_EXCEL_RENAMESHEET_BEHAVIOR As String = "BEHAVIOR"

#End Region

#Region "Action: ResizeImage"

    Public Const gstrEP_RESIZEIMAGE_RESIZEIMAGETYPE As String = "RESIZEIMAGETYPE"
    Public Const gstrEP_RESIZEIMAGE_RESIZEIMAGEWIDTH As String = "RESIZEIMAGEWIDTH"
    Public Const gstrEP_RESIZEIMAGE_RESIZEIMAGEHEIGHT As String = "RESIZEIMAGEHEIGHT"

    ''' <summary>
    ''' Percentage appears twice, and Pixel serves both pad-to-fit and the no-aspect pixel mode. A
    ''' stored value alone cannot say which mode it came from, so the aspect setting must be known
    ''' separately.
    ''' </summary>
    Public Const gstrRESIZEIMAGE_MAINTAINASPECTPERCENTAGE As String = "Percentage"
    Public Const gstrRESIZEIMAGE_MAINTAINASPECTPIXELWIDTH As String = "Pixel width"
    Public Const gstrRESIZEIMAGE_MAINTAINASPECTPIXELHEIGHT As String = "Pixel height"
    Public Const gstrRESIZEIMAGE_MAINTAINASPECTPIXELPADTOFIT As String = "Pixel"

    Public Const gstrRESIZEIMAGE_DONOTMAINTAINASPECTPERCENTAGE As String = "Percentage"
    Public Const gstrRESIZEIMAGE_DONOTMAINTAINASPECTPIXEL As String = "Pixel"

#End Region

#Region "Action: ResizeWindow"

    ''' <summary>
    ''' SIZE selects the mode, with SPECIFICWIDTH and SPECIFICHEIGHT as separate keys.
    ''' </summary>
    Public Const gstrEP_RESIZEWINDOW_SIZE As String = "SIZE"
    Public Const gstrEP_RESIZEWINDOW_SPECIFICWIDTH As String = "SPECIFICWIDTH"
    Public Const gstrEP_RESIZEWINDOW_SPECIFICHEIGHT As String = "SPECIFICHEIGHT"

#End Region

#Region "Action: ResumeScript"

    ''' <summary>
    ''' ResumeScript has a type, a label name, a task name and two flags about jumping.
    ''' </summary>
    Public Const gstrEP_RESUMESCRIPT_RESUMETYPE As String = "RESUMETYPE"
    Public Const gstrEP_RESUMESCRIPT_RESUMELABELNAME As String = "RESUMELABELNAME"
    Public Const gstrEP_RESUMESCRIPT_JUMPBACKWARD As String = "JUMPBACKWARD"
    Public Const gstrEP_RESUMESCRIPT_RESTRICTJUMP As String = "RESTRICTJUMP"
    Public Const gstrEP_RESUMESCRIPT_RESUMETASKNAME As String = "RESUMETASKNAME"

#End Region

#Region "Action: RotateImage"

    Public Const gstrEP_ROTATEIMAGE_ROTATEIMAGETYPE As String = "ROTATEIMAGETYPE"
    Public Const gstrEP_ROTATEIMAGE_CUSTOMANGLE As String = "CUSTOMANGLE"

    ''' <summary>
    ''' There are eight rotation phrases. The two custom ones go with the CUSTOMANGLE key.
    ''' </summary>
    Public Const gstrROTATEIMAGETYPE_RIGHT90DEGREES As String = "Right 90 degrees"
    Public Const gstrROTATEIMAGETYPE_LEFT90DEGREES As String = "Left 90 degrees"
    Public Const gstrROTATEIMAGETYPE_RIGHT180DEGREES As String = "Right 180 degrees"
    Public Const gstrROTATEIMAGETYPE_LEFT180DEGREES As String = "Left 180 degrees"
    Public Const gstrROTATEIMAGETYPE_RIGHT270DEGREES As String = "Right 270 degrees"
    Public Const gstrROTATEIMAGETYPE_LEFT270DEGREES As String = "Left 270 degrees"
    Public Const gstrROTATEIMAGETYPE_RIGHTCUSTOM As String = "Right custom"
    Public Const gstrROTATEIMAGETYPE_LEFTCUSTOM As String = "Left custom"

#End Region

#Region "Action: Run Excel Macro"

    Public Const gstrEP_EXCEL_RUNEXCELMACRO_MACRONAME As String = "MACRONAME"

#End Region

#Region "Action: Run Once"

    ''' <summary>
    ''' The constant names do not match the texts: DONERUNNING stores ALREADYRUN and CURRENTHITCOUNT
    ''' stores CURRENTENCOUNTER. TASKNAME is shared with RunTask and SetErrorTask.
    ''' </summary>
    Public Const gstrEP_RUNONCE_TASKNAME As String = "TASKNAME"
    Public Const gstrEP_RUNONCE_WHENTORUN As String = "WHENTORUN"
    Public Const gstrEP_RUNONCE_ENCOUNTER As String = "ENCOUNTER"
    Public Const gstrEP_RUNONCE_DONERUNNING As String = "ALREADYRUN"
    Public Const gstrEP_RUNONCE_CURRENTHITCOUNT As String = "CURRENTENCOUNTER"

#End Region

#Region "Action: RunTask"

    Public Const gstrEP_RUNTASK_TASKNAME As String = "TASKNAME"

#End Region

#Region "Action: RunVBScript"

    ''' <summary>
    ''' USEEXTERNALFILE and EXTERNALFILEPATH are a flag and value pair.
    ''' </summary>
    Public Const gstrEP_RUNVBSCRIPT_DESCRIPTION As String = "DESCRIPTION"
    Public Const gstrEP_RUNVBSCRIPT_CODE As String = "CODE"
    Public Const gstrEP_RUNVBSCRIPT_USEEXTERNALFILE As String = "USEEXTERNALFILE"
    Public Const gstrEP_RUNVBSCRIPT_EXTERNALFILEPATH As String = "EXTERNALFILEPATH"

#End Region


#Region "Action: SavePDF"

    Public Const gstrEP_PDF_SAVEPDF_SAVEAS As String = "SAVEAS"
    Public Const gstrEP_PDF_SAVEPDF_NEWFILEPATH As String = "NEWFILEPATH"
    Public Const gstrEP_PDF_SAVEPDF_OVERWRITE As String = "OVERWRITE"

#End Region

#Region "Action: SaveProject"

    Public Const gstrEP_SAVEPROJECT_ONLYWHENRUNNING As String = "ONLYWHENRUNNING"

#End Region

#Region "Action: SaveWorkbook"

    Public Const gstrEP_EXCEL_SAVEWORKBOOK_SAVEAS As String = "SAVEAS"
    Public Const gstrEP_EXCEL_SAVEWORKBOOK_NEWFILEPATH As String = "NEWFILEPATH"
    Public Const gstrEP_EXCEL_SAVEWORKBOOK_OVERWRITE As String = "OVERWRITE"

#End Region

#Region "Action: Screenshot"

    ''' <summary>
    ''' Screenshot has destination, format, notes, resize, watermark, grayscale, delay and target
    ''' keys. The watermark keys all begin with WATERMARK.
    ''' </summary>
    Public Const gstrEP_SCREENSHOT_DESTINATIONFILE As String = "DESTINATIONFILE"
    Public Const gstrEP_SCREENSHOT_FILEFORMAT As String = "FILEFORMAT"
    Public Const gstrEP_SCREENSHOT_ADDIMAGENOTES As String = "ADDIMAGENOTES"
    Public Const gstrEP_SCREENSHOT_IMAGENOTES As String = "IMAGENOTES"
    Public Const gstrEP_SCREENSHOT_RESIZESCALE As String = "RESIZESCALE"
    Public Const gstrEP_SCREENSHOT_ADDWATERMARK As String = "ADDWATERMARK"
    Public Const gstrEP_SCREENSHOT_WATERMARKTEXT As String = "WATERMARKTEXT"
    Public Const gstrEP_SCREENSHOT_WATERMARKFONTCOLOR As String = "WATERMARKFONTCOLOR"
    Public Const gstrEP_SCREENSHOT_WATERMARKFONTNAME As String = "WATERMARKFONTNAME"
    Public Const gstrEP_SCREENSHOT_WATERMARKFONTSIZE As String = "WATERMARKFONTSIZE"
    Public Const gstrEP_SCREENSHOT_WATERMARKVISIBILITY As String = "WATERMARKVISIBILITY"
    Public Const gstrEP_SCREENSHOT_WATERMARKROTATION As String = "WATERMARKROTATION"
    Public Const gstrEP_SCREENSHOT_CONVERTTOGRAYSCALE As String = "CONVERTTOGRAYSCALE"
    ''' <summary>
    ''' The delay is a value key plus a unit key, like the Question countdown.
    ''' </summary>
    Public Const gstrEP_SCREENSHOT_DELAYVALUE As String = "DELAYVALUE"
    Public Const gstrEP_SCREENSHOT_DELAYUNIT As String = "DELAYUNIT"
    Public Const gstrEP_SCREENSHOT_IMAGETARGET As String = "IMAGETARGET"

    ''' <summary>
    ''' These are two full sentences used as values, and they match only exactly.
    ''' </summary>
    Public Const gstrSCREENSHOT_SAVETOFILE As String = "Save it to a file"
    Public Const gstrSCREENSHOT_OPENINIMAGEVIEWER As String = "Open it in the Image Viewer"

#End Region

#Region "Action: Search"

    ''' <summary>
    ''' The texts mostly drop the SEARCH_ part of the constant names, apart from SEARCHSTRING and
    ''' SEARCHSCOPE.
    ''' </summary>
    Public Const gstrEP_SEARCH_STRING As String = "SEARCHSTRING"
    Public Const gstrEP_SEARCH_ALLOW_WILDCARDS As String = "ALLOWWILDCARDS"
    Public Const gstrEP_SEARCH_BEGINS_AT As String = "BEGINSAT"
    Public Const gstrEP_SEARCH_IGNORE_CASE As String = "IGNORECASE"
    Public Const gstrEP_SEARCH_PARTIAL_MATCH As String = "PARTIALMATCH"
    Public Const gstrEP_SEARCH_IGNORE_BEG_END_SPACES As String = "IGNOREBEGENDSPACES"
    Public Const gstrEP_SEARCH_RESULT_DESTINATION As String = "RESULTDESTINATION"
    Public Const gstrEP_SEARCH_SCOPE As String = "SEARCHSCOPE"
    Public Const gstrEP_SEARCH_SPECIFIC_COLUMN As String = "SPECIFICCOLUMN"

#End Region

#Region "Action: SearchCells"

    ''' <summary>
    ''' SEARCHSTRING, SEARCHDIRECTION, STARTFROM and MATCHCASE are shared with SearchScreen.
    ''' </summary>
    Public Const gstrEP_EXCEL_SEARCHCELLS_SEARCHITEM As String = "SEARCHITEM"
    Public Const gstrEP_EXCEL_SEARCHCELLS_SEARCHOPERATOR As String = "SEARCHOPERATOR"
    Public Const gstrEP_EXCEL_SEARCHCELLS_SEARCHSTRING As String = "SEARCHSTRING"
    Public Const gstrEP_EXCEL_SEARCHCELLS_SEARCHDIRECTION As String = "SEARCHDIRECTION"
    Public Const gstrEP_EXCEL_SEARCHCELLS_STARTFROM As String = "STARTFROM"
    Public Const gstrEP_EXCEL_SEARCHCELLS_SELECTIONTYPE As String = "SELECTIONTYPE"
    Public Const gstrEP_EXCEL_SEARCHCELLS_MATCHCASE As String = "MATCHCASE"
    Public Const gstrEP_EXCEL_SEARCHCELLS_IGNORESPACES As String = "IGNORESPACES"
    Public Const gstrEP_EXCEL_SEARCHCELLS_IGNOREEMPTYCELLS As String = "IGNOREEMPTYCELLS"
    Public Const gstrEP_EXCEL_SEARCHCELLS_STORESUCCESS As String = "STORESUCCESS"
    Public Const gstrEP_EXCEL_SEARCHCELLS_SUCCESSDESTINATION As String = "SUCCESSDESTINATION"
    Public Const gstrEP_EXCEL_SEARCHCELLS_STORECELLCOUNT As String = "STORECELLCOUNT"
    Public Const gstrEP_EXCEL_SEARCHCELLS_CELLCOUNTDESTINATION As String = "CELLCOUNTDESTINATION"

#End Region

#Region "Action: SearchScreen"

    Public Const gstrEP_SEARCHSCREEN_SEARCHSTRING As String = "SEARCHSTRING"
    Public Const gstrEP_SEARCHSCREEN_SEARCHDIRECTION As String = "SEARCHDIRECTION"
    Public Const gstrEP_SEARCHSCREEN_STARTFROM As String = "STARTFROM"
    Public Const gstrEP_SEARCHSCREEN_MATCHCASE As String = "MATCHCASE"
    Public Const gstrEP_SEARCHSCREEN_MOVECURSOR As String = "MOVECURSOR"
    Public Const gstrEP_SEARCHSCREEN_SUCCESSDESTINATION As String = "SUCCESSDESTINATION"

#End Region

#Region "Action: Select Cell Column Row"

    ''' <summary>
    ''' The key text carries its own SELECTCELLCOLUMNROW_ prefix, so it is a different string from
    ''' SearchCells' SELECTIONTYPE.
    ''' </summary>
    Public Const gstrEP_EXCEL_SELECTCELLCOLUMNROW_SELECTIONTYPE As String = "SELECTCELLCOLUMNROW_SELECTIONTYPE"

#End Region

#Region "Action: SelectItem"

    ''' <summary>
    ''' SPECIFICITEM is a leading part of SPECIFICITEMVALUE. TYPE and BEHAVIOR are shared texts.
    ''' </summary>
    Public Const gstrEP_SELECTITEM_TYPE As String = "TYPE"
    Public Const gstrEP_SELECTITEM_SPECIFICITEM As String = "SPECIFICITEM"
    Public Const gstrEP_SELECTITEM_SPECIFICITEM_VAL As String = "SPECIFICITEMVALUE"
    Public Const gstrEP_SELECTITEM_MULTISELECT As String = "MULTISELECT"
    Public Const gstrEP_SELECTITEM_BEHAVIOR As String = "BEHAVIOR"

#End Region

#Region "Action: Select Sheet"

    Public Const gstrEP_EXCEL_SELECTSHEET_TARGETSHEETTYPE As String = "TARGETSHEETTYPE"
    Public Const gstrEP_EXCEL_SELECTSHEET_SHEETNAME As String = "SHEETNAME"
    Public Const gstrEP_EXCEL_SELECTSHEET_SHEETNUMBER As String = "SHEETNUMBER"

#End Region

#Region "Action: SendData"

    Public Const gstrEP_SENDDATA_DATA As String = "DATA"
    Public Const gstrEP_SENDDATA_CAPITALIZE As String = "CAPITALIZE"
    Public Const gstrEP_SENDDATA_TRIM As String = "TRIM"
    Public Const gstrEP_SENDDATA_BEHAVIOR As String = "BEHAVIOR"
    Public Const gstrEP_SENDDATA_ENCRYPTED As String = "ENCRYPTED"
    ''' <summary>
    ''' KEYBOARD is a leading part of KEYBOARDOVERRIDE, so exact comparison is needed.
    ''' </summary>
    Public Const gstrEP_SENDDATA_KEYBOARD As String = "KEYBOARD"
    Public Const gstrEP_SENDDATA_KEYBOARDOVERRIDE As String = "KEYBOARDOVERRIDE"
    Public Const gstrEP_SENDDATA_CLICK_TARGET_BEFORE_SEND As String = "CLICK_TARGET_BEFORE_SEND"
    Public Const gstrEP_SENDDATA_TAB_OUT_AFTER_SEND As String = "TAB_OUT_AFTER_SEND"
    ''' <summary>
    ''' The confirm key is SENDDATACONFIRM, which unlike its neighbours includes the action name.
    ''' </summary>
    Public Const gstrEP_SENDDATA_CONFIRM As String = "SENDDATACONFIRM"

#End Region

#Region "Action: Sequence"

    ''' <summary>
    ''' Both Sequence keys begin with SEQUENCE_.
    ''' </summary>
    Public Const gstrEP_SEQUENCE_TYPE As String = "SEQUENCE_TYPE"
    Public Const gstrEP_SEQUENCE_ACTION_TYPE_TO_DISPLAY As String = "SEQUENCE_ACTION_TYPE_TO_DISPLAY"

#End Region

#Region "Action: SetBackground"

    Public Const gstrEP_EXCEL_SETBACKGROUND_BACKGROUNDFILE As String = "BACKGROUNDFILE"

#End Region

#Region "Action: SetClipboard"

    Public Const gstrEP_SETCLIPBOARD_VALUE As String = "VALUE"

#End Region

#Region "Action: Set Column Width"

    ''' <summary>
    ''' AUTOFIT is shared with Set RowHeight.
    ''' </summary>
    Public Const gstrEP_EXCEL_SETCOLUMNWIDTH_AUTOFIT As String = "AUTOFIT"
    Public Const gstrEP_EXCEL_SETCOLUMNWIDTH_COLUMNWIDTH As String = "COLUMNWIDTH"

#End Region

#Region "Action: SetConnection"

    ''' <summary>
    ''' WORKBOOKNAME and PDFNAME have the same text as the Excel and PDF connection columns.
    ''' </summary>
    Public Const gstrEP_SETCONNECTION_LETTERTOSET As String = "LETTERTOSET"
    Public Const gstrEP_SETCONNECTION_WORKBOOKNAME As String = "WORKBOOKNAME"
    Public Const gstrEP_SETCONNECTION_PDFNAME As String = "PDFNAME"
    Public Const gstrEP_SETCONNECTION_NEWNOTE As String = "NEWNOTE"

#End Region

#Region "Action: SetErrorTask"

    ''' <summary>
    ''' USESPECIFICTASKNAME is the flag and TASKNAME the value.
    ''' </summary>
    Public Const gstrEP_SETERRORTASK_USESPECIFICTASKNAME As String = "USESPECIFICTASKNAME"
    Public Const gstrEP_SETERRORTASK_TASKNAME As String = "TASKNAME"

#End Region

#Region "Action: SetField"

    Public Const gstrEP_SETFIELD_FIELD As String = "FIELD"
    Public Const gstrEP_SETFIELD_VALUE As String = "VALUE"

#End Region

#Region "Action: Set Orientation"

    Public Const gstrEP_EXCEL_SETORIENTATION_ORIENTATION As String = "ORIENTATION"

#End Region

#Region "Action: Set Print Area"

    Public Const gstrEP_EXCEL_SETPRINTAREA_ADDTOPRINTAREA As String = "ADDTOPRINTAREA"

#End Region

#Region "Action: Set RowHeight"

    Public Const gstrEP_EXCEL_SETROWHEIGHT_AUTOFIT As String = "AUTOFIT"
    Public Const gstrEP_EXCEL_SETROWHEIGHT_ROWHEIGHT As String = "ROWHEIGHT"

#End Region

#Region "Action: SetVariable"

    Public Const gstrEP_SETVARIABLE_VARIABLE As String = "VARIABLE"
    Public Const gstrEP_SETVARIABLE_VALUE As String = "VALUE"

#End Region

#Region "Action: ShowMessage"

    ''' <summary>
    ''' TITLE and MESSAGE are shared with ShowPrompt. MESSAGE is also the Email and text-message
    ''' key.
    ''' </summary>
    Public Const gstrEP_SHOWMESSAGE_TITLE As String = "TITLE"
    Public Const gstrEP_SHOWMESSAGE_MESSAGE As String = "MESSAGE"
    Public Const gstrEP_SHOWMESSAGE_ICON As String = "ICON"
#End Region

#Region "Action: ShowPrompt"

    Public Const gstrEP_SHOWPROMPT_TITLE As String = "TITLE"
    Public Const gstrEP_SHOWPROMPT_MESSAGE As String = "MESSAGE"
    Public Const gstrEP_SHOWPROMPT_HIDECANCELBUTTON As String = "HIDECANCELBUTTON"
    Public Const gstrEP_SHOWPROMPT_REQUIRECONFIRMATION As String = "REQUIRECONFIRMATION"
    Public Const gstrEP_SHOWPROMPT_MASKINPUT As String = "MASKINPUT"
    Public Const gstrEP_SHOWPROMPT_FORMAT As String = "FORMAT"

    ''' <summary>
    ''' SHOWDEFAULTVALUE is the flag and DEFAULTVALUE the value.
    ''' </summary>
    Public Const gstrEP_SHOWPROMPT_SHOWDEFAULTVALUE As String = "SHOWDEFAULTVALUE"
    Public Const gstrEP_SHOWPROMPT_DEFAULTVALUE As String = "DEFAULTVALUE"

    ''' <summary>
    ''' There are four text options: MULTILINE, ALLOWBLANK, and LIMITLENGTH with LENGTH as its
    ''' value.
    ''' </summary>
    Public Const gstrEP_SHOWPROMPT_TEXT_MULTILINE As String = "MULTILINE"
    Public Const gstrEP_SHOWPROMPT_TEXT_ALLOWBLANK As String = "ALLOWBLANK"
    Public Const gstrEP_SHOWPROMPT_TEXT_LIMITLENGTH As String = "LIMITLENGTH"
    Public Const gstrEP_SHOWPROMPT_TEXT_LENGTH As String = "LENGTH"
    ''' <summary>
    ''' The number bounds are enforce flags paired with MIN and MAX values. CURRENCY is a separate
    ''' key.
    ''' </summary>
    Public Const gstrEP_SHOWPROMPT_NUMBER_ENFORCEMIN As String = "ENFORCEMIN"
    Public Const gstrEP_SHOWPROMPT_NUMBER_MIN As String = "MIN"
    Public Const gstrEP_SHOWPROMPT_NUMBER_ENFORCEMAX As String = "ENFORCEMAX"
    Public Const gstrEP_SHOWPROMPT_NUMBER_MAX As String = "MAX"
    Public Const gstrEP_SHOWPROMPT_NUMBER_CURRENCY As String = "CURRENCY"

    ''' <summary>
    ''' SENDINPUTTO and SENDRESPONSETO are two different destinations.
    ''' </summary>
    Public Const gstrEP_SHOWPROMPT_SENDINPUTTO As String = "SENDINPUTTO"
    Public Const gstrEP_SHOWPROMPT_SENDRESPONSETO As String = "SENDRESPONSETO"

#End Region

#Region "Action: SortList"

    ''' <summary>
    ''' COMPARISONTYPE and IGNORESPACES are also If action keys.
    ''' </summary>
    Public Const gstrEP_SORTLIST_LISTNAME As String = "LISTNAME"
    Public Const gstrEP_SORTLIST_COLUMN As String = "COLUMN"
    Public Const gstrEP_SORTLIST_SORTMODE As String = "SORTMODE"
    Public Const gstrEP_SORTLIST_COMPARISONTYPE As String = "COMPARISONTYPE"
    Public Const gstrEP_SORTLIST_IGNORESPACES As String = "IGNORESPACES"

#End Region

#Region "Action: Speak"

    Public Const gstrEP_SPEAK_TEXTTOSPEAK As String = "TEXTTOSPEAK"

#End Region

#Region "Action: StartHighlight"

    ''' <summary>
    ''' The highlight start is a row position and a column position.
    ''' </summary>
    Public Const gstrEP_STARTHIGHLIGHT_ROW_POS As String = "ROWPOS"
    Public Const gstrEP_STARTHIGHLIGHT_COL_POS As String = "COLPOS"

#End Region

#Region "Action: StartProcess"

    Public Const gstrEP_STARTPROCESS_PROCESS As String = "PROCESS"

#End Region

#Region "Action: StopTask"
    Public Const gstrEP_STOPTASK_MSGTYPE As String = "MSGTYPE"
#End Region


#Region "Action: Super Click"

    ''' <summary>
    ''' MOUSEBUTTON is shared with the MouseButton action. CLICKSPEED and CLICKREPEATSPEED are
    ''' distinct keys.
    ''' </summary>
    Public Const gstrEP_SUPERCLICK_MOUSEBUTTON As String = "MOUSEBUTTON"
    Public Const gstrEP_SUPERCLICK_CLICKCOUNT As String = "CLICKCOUNT"
    Public Const gstrEP_SUPERCLICK_CLICKREPEATSPEED As String = "CLICKREPEATSPEED"
    Public Const gstrEP_SUPERCLICK_CLICKSPEED As String = "CLICKSPEED"

#End Region

#Region "Action: Switch View"

    ''' <summary>
    ''' The constant says VIEW, but the key text is SWITCHVIEW.
    ''' </summary>
    Public Const gstrEP_SWITCHVIEW_VIEW As String = "SWITCHVIEW"

#End Region

#Region "Action: SendTextMessage"

    ''' <summary>
    ''' The recipient is described by name, carrier, number and note.
    ''' </summary>
    Public Const gstrEP_TEXTMESSAGE_MESSAGE As String = "MESSAGE"
    Public Const gstrEP_TEXTMESSAGE_RECIPIENTNAME As String = "RECIPIENTNAME"
    Public Const gstrEP_TEXTMESSAGE_PHONECARRIER As String = "PHONECARRIER"
    Public Const gstrEP_TEXTMESSAGE_PHONENUMBER As String = "PHONENUMBER"
    Public Const gstrEP_TEXTMESSAGE_RECIPIENTNOTE As String = "RECIPIENTNOTE"

#End Region

#Region "Action: Trim Image"

    ''' <summary>
    ''' TRIMBASEDON selects the basis, and there is one TRIMAWAY key per side.
    ''' </summary>
    Public Const gstrEP_TRIMIMAGE_TRIMBASEDON As String = "TRIMBASEDON"
    Public Const gstrEP_TRIMIMAGE_TRIMAWAYTOP As String = "TRIMAWAYTOP"
    Public Const gstrEP_TRIMIMAGE_TRIMAWAYBOTTOM As String = "TRIMAWAYBOTTOM"
    Public Const gstrEP_TRIMIMAGE_TRIMAWAYLEFT As String = "TRIMAWAYLEFT"
    Public Const gstrEP_TRIMIMAGE_TRIMAWAYRIGHT As String = "TRIMAWAYRIGHT"

    ''' <summary>
    ''' There are six trim bases: four corner pixel colours plus white and black.
    ''' </summary>
    Public Const gstrTRIMIMAGEBASEDON_TOPLEFTPIXELCOLOR As String = "Top Left Pixel Color"
    Public Const gstrTRIMIMAGEBASEDON_TOPRIGHTPIXELCOLOR As String = "Top Right Pixel Color"
    Public Const gstrTRIMIMAGEBASEDON_BOTTOMLEFTPIXELCOLOR As String = "Bottom Left Pixel Color"
    Public Const gstrTRIMIMAGEBASEDON_BOTTOMRIGHTPIXELCOLOR As String = "Bottom Right Pixel Color"
    Public Const gstrTRIMIMAGEBASEDON_WHITEPIXELS As String = "White Pixels"
    Public Const gstrTRIMIMAGEBASEDON_BLACKPIXELS As String = "Black Pixels"

#End Region

#Region "Action: Unlock"

    ''' <summary>
    ''' Both texts carry the UNLOCK_ prefix in the key itself.
    ''' </summary>
    Public Const gstrEP_UNLOCK_PASSWORD As String = "UNLOCK_PASSWORD"
    Public Const gstrEP_UNLOCK_DELAYTIME As String = "UNLOCK_DELAYTIME"

#End Region

#Region "Action: UnmarkRecord"

    ''' <summary>
    ''' The range keys use an UNMARKRECORD prefix, so they never equal the Mark Record texts.
    ''' </summary>
    Public Const gstrEP_UNMARKRECORD_TARGETRECORD As String = "TARGETRECORD"
    Public Const gstrEP_UNMARKRECORD_SPECIFICRECORD As String = "SPECIFICRECORD"

    Public Const gstrEP_UNMARKRECORD_STARTRECORD As String = "UNMARKRECORDSTARTRECORD"
    Public Const gstrEP_UNMARKRECORD_ENDRECORD As String = "UNMARKRECORDENDRECORD"

#End Region

#Region "Action: Unprotect Sheet"

    Public Const gstrEP_EXCEL_UNPROTECTSHEET_USEPASSWORD As String = "USEPASSWORD"
    Public Const gstrEP_EXCEL_UNPROTECTSHEET_PASSWORD As String = "PASSWORD"
    Public Const gstrEP_EXCEL_UNPROTECTSHEET_TARGETSHEETTYPE As String = "TARGETSHEETTYPE"
    Public Const gstrEP_EXCEL_UNPROTECTSHEET_SHEETNAME As String = "SHEETNAME"
    Public Const gstrEP_EXCEL_UNPROTECTSHEET_SHEETNUMBER As String = "SHEETNUMBER"

#End Region

#Region "Action: WaitForCursor"

    ''' <summary>
    ''' TARGETROW and TARGETCOLUMN go with CURSORWAITTYPE.
    ''' </summary>
    Public Const gstrEP_WAITFORCURSOR_WAITTYPE As String = "CURSORWAITTYPE"
    Public Const gstrEP_WAITFORCURSOR_TARGETROW As String = "TARGETROW"
    Public Const gstrEP_WAITFORCURSOR_TARGETCOLUMN As String = "TARGETCOLUMN"

#End Region

#Region "Action: WaitForFile"

    Public Const gstrEP_WAITFORFILE_TARGETFILEPATH As String = "TARGETFILEPATH"
    ''' <summary>
    ''' WAITTYPE is the same text across WaitForFile, WaitForFolder, WaitForTarget and WaitForText.
    ''' </summary>
    Public Const gstrEP_WAITFORFILE_WAITTYPE As String = "WAITTYPE"

#End Region

#Region "Action: WaitForFolder"

    Public Const gstrEP_WAITFORFOLDER_TARGETFOLDER As String = "TARGETFOLDER"
    Public Const gstrEP_WAITFORFOLDER_WAITTYPE As String = "WAITTYPE"

#End Region

#Region "Action: WaitForTarget"

    Public Const gstrEP_WAITFORTARGET_WAITTYPE As String = "WAITTYPE"

#End Region

#Region "Action: WaitForText"

    Public Const gstrEP_WAITFORTEXT_WAITTYPE As String = "WAITTYPE"
    ''' <summary>
    ''' MATCHCASE is shared with SearchCells and SearchScreen.
    ''' </summary>
    Public Const gstrEP_WAITFORTEXT_TARGETTEXT As String = "TARGETTEXT"
    Public Const gstrEP_WAITFORTEXT_MATCHCASE As String = "MATCHCASE"

#End Region

#Region "Action: WindowControl"

    Public Const gstrEP_WINDOWCONTROL_ACTION As String = "ACTION"

#End Region

#Region "Action: WriteData"

    ''' <summary>
    ''' DATANAMES is plural and differs from ClearData's DATANAME.
    ''' </summary>
    Public Const gstrEP_WRITEDATA_DATANAMES As String = "DATANAMES"

#End Region

#Region "Action: WriteDataFile"
    ''' <summary>
    ''' TEMPLATENAMES is shared with ClearDataFile.
    ''' </summary>
    Public Const gstrEP_WRITEDATAFILE_TEMPLATENAMES As String = "TEMPLATENAMES"
    Public Const gstrEP_WRITEDATAFILE_CUSTOMMESSAGE As String = "CUSTOMMESSAGE"
    Public Const gstrEP_WRITEDATAFILE_MESSAGETYPE As String = "MESSAGETYPE"

#End Region

#Region "Action: Zoom Workbook"

    ''' <summary>
    ''' ZOOMAMOUNT is shared with Zoom Browser.
    ''' </summary>
    Public Const gstrEP_EXCEL_ZOOMWORKBOOK_ZOOMAMOUNT As String = "ZOOMAMOUNT"
    Public Const gstrEP_EXCEL_ZOOMWORKBOOK_FITSELECTION As String = "FITSELECTION"

#End Region

#Region "Action: Zoom Browser"

    Public Const gstrEP_ZOOMBROWSER_ZOOMAMOUNT As String = "ZOOMAMOUNT"
    Public Const gstrEP_ZOOMBROWSER_ZOOMSELECTION As String = "ZOOMSELECTION"

#End Region

#Region "Action: Zip"

    ''' <summary>
    ''' BROWSERTYPE sits in the Zip region. Regions do not scope constants, so it is available
    ''' module-wide like every other key.
    ''' </summary>
    Public Const gstrEP_BROWSER_TYPE As String = "BROWSERTYPE"


    ''' <summary>
    ''' The Zip keys give the archive name, the uncompressed path and two modes, one for overwriting
    ''' and one for duplicates.
    ''' </summary>
    Public Const gstrEP_ZIP_ZIPFILENAME As String = "ZIPFILENAME"
    Public Const gstrEP_ZIP_UNCOMPRESSEDPATH As String = "UNCOMPRESSEDPATH"
    Public Const gstrEP_ZIP_ZIPOVERWRITEMODE As String = "ZIPOVERWRITEMODE"
    Public Const gstrEP_ZIP_DUPLICATESMODE As String = "DUPLICATESMODE"

#End Region

#End Region 'Action Specific Env Prop Names

End Module
