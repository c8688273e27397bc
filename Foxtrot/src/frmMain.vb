' Declares the main window's state: the child controls and panels it hosts, the string keys for
' its main, diagnostics, popup and hotkey menu entries, a few fixed numbers, and the session, run,
' startup-message, account-panel and editor-window objects it holds. Of the reference-type fields,
' all but mobjBuildDef, mobjMainImageList and mobjItemsView are WithEvents, so a Handles clause in
' frmMain can bind to them. Assigning a new instance to a WithEvents field moves its bound
' handlers to that instance, and setting it to Nothing detaches them. Menu entries are matched by
' the string value of a key, not by the constant's name, so two constants with equal values name
' the same key. Every Const here is a compile-time value copied into each place it is used, so a
' change needs a rebuild of the code that uses it.
Imports System.ComponentModel
Imports FOXCollection
Imports FOXCommonControls
Imports FOXConstants
Imports FOXControls
Imports FOXCore
Imports FOXDiag
Imports FOXEncryptionHelper
Imports FOXEnum
Imports FOXLanguage
Imports FOXLicenseControls
Imports FOXProject.CTaskStepTypeGroup
Imports FOXSession
Imports FOXTechRPABot
Imports FOXThemes
Imports FOXTimer
Imports FOXWin32API

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
   Inherits System.Windows.Forms.Form

   'Required by the Windows Form Designer

   Private WithEvents pnlSplash As System.Windows.Forms.Panel
   ''' <summary>
   ''' An ImageList held apart from mobjMainImageList further down; as two fields they refer to one
   ''' list only if both are assigned the same ImageList object.
   ''' </summary>
   Private WithEvents ilMain As System.Windows.Forms.ImageList
   ''' <summary>
   ''' The project, builder, task editor and items view controls are WithEvents. A handler written
   ''' with Handles against one of these fields receives only that field's events, even where the
   ''' types match.
   ''' </summary>
   Private WithEvents ucProjectBar1 As FOXControls.ucProjectBar
   Private WithEvents ucBuilderBar1 As FOXControls.ucBuilderBar
   Private WithEvents ucTaskEditor1 As FOXControls.ucTaskEditor
   Private WithEvents ucItemsView1 As FOXControls.ucItemsView
   ''' <summary>
   ''' tbrMain is one of three ccToolbar fields, with tbrSearch and tbrDiag. Handles binds per
   ''' field, so a click handler written for tbrMain does not fire for the search or diagnostics
   ''' toolbar.
   ''' </summary>
   Private WithEvents tbrMain As FOXCommonControls.ccToolbar
   ''' <summary>
   ''' Like the other WithEvents controls, the run bar's handlers follow whatever instance this
   ''' field holds at the moment.
   ''' </summary>
   Private WithEvents ucRunBar1 As FOXControls.ucRunBar
   Private WithEvents ccInfoPanel1 As FOXCommonControls.ccInfoPanel

   ''' <summary>
   ''' Two plain Panels, pnlHome and pnlProject. A Panel only hosts child controls, so each field
   ''' stands for one container whose contents are swapped in and out as a group.
   ''' </summary>
   Private WithEvents pnlHome As System.Windows.Forms.Panel
   Private WithEvents pnlProject As System.Windows.Forms.Panel
   Private WithEvents picFoxtrotLogo As System.Windows.Forms.PictureBox
   ''' <summary>
   ''' Label for startup status text, kept beside the logo picture box in the declarations.
   ''' </summary>
   Private WithEvents lblStartupStatus As System.Windows.Forms.Label
   Private WithEvents ucHomeScreen1 As FOXControls.ucHomeScreen
   ''' <summary>
   ''' One ToolTip component serves any number of controls, each given its own text through
   ''' SetToolTip, so a single field covers the whole form.
   ''' </summary>
   Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
   Private WithEvents ucNotificationBar1 As FOXControls.ucNotificationBar
   Private WithEvents tbrSearch As FOXCommonControls.ccToolbar
   ''' <summary>
   ''' pnlDivider uses the ccDoubleBufferedPanel type from FOXCommonControls rather than a plain
   ''' Panel.
   ''' </summary>
   Private WithEvents pnlDivider As FOXCommonControls.ccDoubleBufferedPanel
   ''' <summary>
   ''' The notification, trial countdown and unpublished bars are WithEvents FOXControls bars, each
   ''' with its own field for Handles binding.
   ''' </summary>
   Private WithEvents ucTrialCountdownBar1 As FOXControls.ucTrialCountdownBar
   Private WithEvents tbrDiag As FOXCommonControls.ccToolbar
   ''' <summary>
   ''' The name starts with a capital Uc, unlike the other control fields. Visual Basic names ignore
   ''' case, so a Handles clause spelled ucUnpublishedBar1 binds to this same field.
   ''' </summary>
   Private WithEvents UcUnpublishedBar1 As FOXControls.ucUnpublishedBar

   ''' <summary>
   ''' Fixed at 2 as an Integer Const. A different threshold means editing this line and rebuilding.
   ''' </summary>
   Private Const mintREQUIRED_CORE_COUNT As Integer = 2

#Region " Menu keys"
   'Diagnostics menu
   Private Const mstrDIAGMENUKEY_LOG As String = "mnuLog"
   ''' <summary>
   ''' Diagnostics keys. Separator entries carry keys of their own (the DIV constants), numbered
   ''' within each submenu, such as mnuLogDiv1, so every separator key stays distinct.
   ''' </summary>
   Private Const mstrDIAGMENUKEY_LOG_STARTTOFILE As String = "mnuLogStartToFile"
   Private Const mstrDIAGMENUKEY_LOG_DIV1 As String = "mnuLogDiv1"
   Private Const mstrDIAGMENUKEY_LOG_START As String = "mnuLogStart"
   Private Const mstrDIAGMENUKEY_LOG_STOP As String = "mnuLogStop"
   Private Const mstrDIAGMENUKEY_LOG_CANCEL As String = "mnuLogCancel"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY As String = "mnuTechnology"
   ''' <summary>
   ''' Technology keys are built as mnuTechnology_&lt;technology&gt;_&lt;action&gt;, with
   ''' underscores between parts. Most Log and Tools keys run the words together instead, so a
   ''' search for a key must use its exact text.
   ''' </summary>
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_REFRESHALL As String = "mnuTechnology_RefreshAll"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_DIV1 As String = "mnuTechnology_Div1"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_CHROME As String = "mnuTechnology_Chrome"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_CHROME_UNAVAILABLE As String = "mnuTechnology_Chrome_Unavailable"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS As String = "mnuTechnology_Emulators"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_REFRESH As String = "mnuTechnology_Emulators_Refresh"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_VIEWEMULATORS As String = "mnuTechnology_Emulators_ViewEmulators"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_DIV1 As String = "mnuTechnology_Emulators_Div1"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_DICTIONARY As String = "mnuTechnology_Emulators_Dictionary"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_DIV2 As String = "mnuTechnology_Emulators_Div2"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_CONNECTIONDETAILS As String = "mnuTechnology_Emulators_ConnectionDetails"
   ''' <summary>
   ''' This key is four levels deep. Each level extends its parent's value with a suffix, so the
   ''' parent key mnuTechnology_Emulators_ConnectionDetails is a prefix of this one.
   ''' </summary>
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_CONNECTIONDETAILS_NOCONNECTIONS As String = "mnuTechnology_Emulators_ConnectionDetails_NoConnections"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_EXCEL As String = "mnuTechnology_Excel"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_EXCEL_REFRESH As String = "mnuTechnology_Excel_Refresh"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_EXCEL_VIEWWORKBOOKS As String = "mnuTechnology_Excel_ViewWorkbooks"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_IE As String = "mnuTechnology_IE"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_IE_REFRESH As String = "mnuTechnology_IE_Refresh"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_IE_VIEWIES As String = "mnuTechnology_IE_ViewIEs"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_IE_DIV1 As String = "mnuTechnology_IE_Div1"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_IE_OPENIEDETAILS As String = "mnuTechnology_IE_OpenIEDetails"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_IE_SAVEHTMLSOURCE As String = "mnuTechnology_IE_SaveHtmlSource"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_PDF As String = "mnuTechnology_PDF"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_PDF_REFRESH As String = "mnuTechnology_PDF_Refresh"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_PDF_VIEWPDFS As String = "mnuTechnology_PDF_ViewPDFs"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_SAP As String = "mnuTechnology_SAP"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_SAP_REFRESH As String = "mnuTechnology_SAP_Refresh"
   ''' <summary>
   ''' The constant name ends in INSPECT, but its value ends in _Inspector. Matching uses the value.
   ''' </summary>
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_SAP_INSPECT As String = "mnuTechnology_SAP_Inspector"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_SAP_DIV1 As String = "mnuTechnology_SAP_Div1"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_SAP_OPENFILE As String = "mnuTechnology_SAP_OpenFile"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_SAP_DIV2 As String = "mnuTechnology_SAP_Div2"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_SAP_DISABLEONCE As String = "mnuTechnology_SAP_DisableOnce"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_UIA As String = "mnuTechnology_UIA"
   ''' <summary>
   ''' As with the SAP inspector key, the name says INSPECT while the value ends in _Inspector.
   ''' </summary>
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_UIA_INSPECT As String = "mnuTechnology_UIA_Inspector"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_UIA_INSPECTDELAYED As String = "mnuTechnology_UIA_InspectDelayed"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_UIA_DIV1 As String = "mnuTechnology_UIA_Div1"
   Private Const mstrDIAGMENUKEY_TECHNOLOGY_UIA_OPENFILE As String = "mnuTechnology_UIA_OpenFile"
   ''' <summary>
   ''' Holds the same text, mnuTools, as mstrMENUKEY_TOOLS in the main menu block. The two keys
   ''' compare equal.
   ''' </summary>
   Private Const mstrDIAGMENUKEY_TOOLS As String = "mnuTools"
   Private Const mstrDIAGMENUKEY_TOOLS_ENCRYPTVIEWER As String = "mnuToolsEncryptViewer"
   Private Const mstrDIAGMENUKEY_TOOLS_STACK As String = "mnuToolsStack"
   Private Const mstrDIAGMENUKEY_TOOLS_LOOPTRACKERS As String = "mnuToolsLoopTrackers"
   Private Const mstrDIAGMENUKEY_TOOLS_HISTORY As String = "mnuToolsHistory"
   Private Const mstrDIAGMENUKEY_TOOLS_UNLOCKERSTATUS As String = "mnuToolsUnlockerStatus"
   Private Const mstrDIAGMENUKEY_TOOLS_DIV1 As String = "mnuToolsDiv1"
   Private Const mstrDIAGMENUKEY_TOOLS_DISSECTLAYOUT As String = "mnuToolsDissectLayout"
   Private Const mstrDIAGMENUKEY_TOOLS_SAVEPROJECTDETAILS As String = "mnuToolsSaveProjectDetails"
   Private Const mstrDIAGMENUKEY_TOOLS_DIV2 As String = "mnuToolsDiv2"
   Private Const mstrDIAGMENUKEY_TOOLS_POWERTARGETING As String = "mnuToolsPowerTargeting"
   Private Const mstrDIAGMENUKEY_TOOLS_POWERTARGETING_OFF As String = "mnuToolsPowerTargetingOff"
   Private Const mstrDIAGMENUKEY_TOOLS_POWERTARGETING_SIMPLE As String = "mnuToolsPowerTargetingSimple"
   ''' <summary>
   ''' The constant name is spelled POWERTARGETIN, while its value ends in PowerTargetingRobust.
   ''' Code must use the name as spelled here.
   ''' </summary>
   Private Const mstrDIAGMENUKEY_TOOLS_POWERTARGETIN_ROBUST As String = "mnuToolsPowerTargetingRobust"
   ''' <summary>
   ''' SHOWFUTUREFEATURES and CLEAREXPERIENCELEVEL each sit between their own numbered Tools
   ''' separators, Div2 through Div4.
   ''' </summary>
   Private Const mstrDIAGMENUKEY_TOOLS_SHOWFUTUREFEATURES As String = "mnuToolsShowFutureFeatures"
   Private Const mstrDIAGMENUKEY_TOOLS_DIV3 As String = "mnuToolsDiv3"
   Private Const mstrDIAGMENUKEY_TOOLS_CLEAREXPERIENCELEVEL As String = "mnuToolsClearExperienceLevel"
   Private Const mstrDIAGMENUKEY_TOOLS_DIV4 As String = "mnuToolsDiv4"
   Private Const mstrDIAGMENUKEY_TOOLS_TESTLANGUAGEENGINE As String = "mnuToolsTestLanguageEngine"
   Private Const mstrDIAGMENUKEY_TOOLS_TESTLANGUAGENUMBERED As String = "mnuToolsTestLanguageNumbered"
   Private Const mstrDIAGMENUKEY_TOOLS_DIV5 As String = "mnuToolsDiv5"
   ''' <summary>
   ''' The decrypter key is a parent whose File and Folder children append _File and _Folder to its
   ''' value.
   ''' </summary>
   Private Const mstrDIAGMENUKEY_TOOLS_DECRYPTER As String = "mnuToolsDecrypter"
   Private Const mstrDIAGMENUKEY_TOOLS_DECRYPTER_FILE As String = "mnuToolsDecrypter_File"
   Private Const mstrDIAGMENUKEY_TOOLS_DECRYPTER_FOLDER As String = "mnuToolsDecrypter_Folder"
   Private Const mstrDIAGMENUKEY_TOOLS_DIV6 As String = "mnuToolsDiv6"
   ''' <summary>
   ''' The audit keys use an underscore after mnuTools (mnuTools_Audit), unlike most other Tools
   ''' keys.
   ''' </summary>
   Private Const mstrDIAGMENUKEY_TOOLS_AUDIT As String = "mnuTools_Audit"
   Private Const mstrDIAGMENUKEY_TOOLS_AUDIT_RUNCOUNT As String = "mnuTools_Audit_RunCount"

   'Main menu
   Private Const mstrMENUKEY_RETURNTOPROJECT As String = "RETURNTOPROJECT"
   ''' <summary>
   ''' Unlike RETURNTOPROJECT just above, every main menu key starts with mnu.
   ''' </summary>
   Private Const mstrMENUKEY_PROJECT As String = "mnuProject"
   Private Const mstrMENUKEY_PROJECT_NEWPROJECT As String = "mnuProjectNewProject"
   Private Const mstrMENUKEY_PROJECT_OPENPROJECT As String = "mnuProjectOpenProject"
   Private Const mstrMENUKEY_PROJECT_CLOSEPROJECT As String = "mnuProjectCloseProject"
   Private Const mstrMENUKEY_PROJECT_DIV1 As String = "mnuProjectDiv1"
   Private Const mstrMENUKEY_PROJECT_SAVE As String = "mnuProjectSave"
   Private Const mstrMENUKEY_PROJECT_SAVEAS As String = "mnuProjectSaveAs"
   Private Const mstrMENUKEY_PROJECT_DIV2 As String = "mnuProjectDiv2"
   Private Const mstrMENUKEY_PROJECT_EXIT As String = "mnuProjectExit"
   Private Const mstrMENUKEY_EDIT As String = "mnuEdit"
   ''' <summary>
   ''' mnuEditEdit is the Edit command inside the Edit menu, keyed apart from the parent mnuEdit.
   ''' </summary>
   Private Const mstrMENUKEY_EDIT_EDIT As String = "mnuEditEdit"
   Private Const mstrMENUKEY_EDIT_QUICKEDIT As String = "mnuEditQuickEdit"
   ''' <summary>
   ''' Under Quick Edit, a header key comes first, followed by eight connection keys: email,
   ''' emulator, Excel, FTP, NWC, PDF, Slack and SQL.
   ''' </summary>
   Private Const mstrMENUKEY_EDIT_QUICKEDIT_HEADERALLACTIONS As String = "mnuEditQuickEditHeaderAllActions"
   Private Const mstrMENUKEY_EDIT_QUICKEDIT_EMAILCONNECTION As String = "mnuEditQuickEditEmailConnection"
   Private Const mstrMENUKEY_EDIT_QUICKEDIT_EMULATORCONNECTION As String = "mnuEditQuickEditEmulatorConnection"
   Private Const mstrMENUKEY_EDIT_QUICKEDIT_EXCELCONNECTION As String = "mnuEditQuickEditExcelConnection"
   Private Const mstrMENUKEY_EDIT_QUICKEDIT_FTPCONNECTION As String = "mnuEditQuickEditFTPConnection"
   Private Const mstrMENUKEY_EDIT_QUICKEDIT_NWCCONNECTION As String = "mnuEditQuickEditNWCConnection"
   Private Const mstrMENUKEY_EDIT_QUICKEDIT_PDFCONNECTION As String = "mnuEditQuickEditPDFConnection"
   Private Const mstrMENUKEY_EDIT_QUICKEDIT_SLACKCONNECTION As String = "mnuEditQuickEditSlackConnection"
   Private Const mstrMENUKEY_EDIT_QUICKEDIT_SQLCONNECTION As String = "mnuEditQuickEditSQLConnection"
   Private Const mstrMENUKEY_EDIT_NOTE As String = "mnuEditNote"
   Private Const mstrMENUKEY_EDIT_LOOP As String = "mnuEditLoop"
   ''' <summary>
   ''' Loop navigation has four stepping keys (restart, previous, next, last), then a separator
   ''' before Go To Loop.
   ''' </summary>
   Private Const mstrMENUKEY_EDIT_LOOP_RESTARTLOOP As String = "mnuEditLoopRestartLoop"
   Private Const mstrMENUKEY_EDIT_LOOP_PREVIOUSLOOP As String = "mnuEditLoopPreviousLoop"
   Private Const mstrMENUKEY_EDIT_LOOP_NEXTLOOP As String = "mnuEditLoopNextLoop"
   Private Const mstrMENUKEY_EDIT_LOOP_LASTLOOP As String = "mnuEditLoopLastLoop"
   Private Const mstrMENUKEY_EDIT_LOOP_DIV1 As String = "mnuEditLoopDiv1"
   Private Const mstrMENUKEY_EDIT_LOOP_GOTOLOOP As String = "mnuEditLoopGoToLoop"
   Private Const mstrMENUKEY_EDIT_COLOR As String = "mnuEditColor"
   ''' <summary>
   ''' The color submenu has a palette entry, then a separator, then a no-color entry.
   ''' </summary>
   Private Const mstrMENUKEY_EDIT_COLOR_PALETTE As String = "mnuEditColorPalette"
   Private Const mstrMENUKEY_EDIT_COLOR_DIV1 As String = "mnuEditColorDiv1"
   Private Const mstrMENUKEY_EDIT_COLOR_NOCOLOR As String = "mnuEditColorNoColor"
   Private Const mstrMENUKEY_EDIT_DIV1 As String = "mnuEditDiv1"
   Private Const mstrMENUKEY_EDIT_CUT As String = "mnuEditCut"
   Private Const mstrMENUKEY_EDIT_COPY As String = "mnuEditCopy"
   Private Const mstrMENUKEY_EDIT_PASTE As String = "mnuEditPaste"
   Private Const mstrMENUKEY_EDIT_DELETE As String = "mnuEditDelete"
   Private Const mstrMENUKEY_EDIT_MOVEUP As String = "mnuEditMoveUp"
   Private Const mstrMENUKEY_EDIT_MOVEDOWN As String = "mnuEditMoveDown"
   Private Const mstrMENUKEY_EDIT_DIV2 As String = "mnuEditDiv2"
   Private Const mstrMENUKEY_EDIT_GOHERE As String = "mnuEditGoHere"
   Private Const mstrMENUKEY_EDIT_DIV3 As String = "mnuEditDiv3"
   Private Const mstrMENUKEY_EDIT_DISABLE As String = "mnuEditDisable"
   Private Const mstrMENUKEY_EDIT_LOCK As String = "mnuEditLock"
   ''' <summary>
   ''' Separator keys in the Edit menu are named by purpose (LockDiv, DetailsDiv) as well as by
   ''' number (Div1 to Div3).
   ''' </summary>
   Private Const mstrMENUKEY_EDIT_LOCK_DIV As String = "mnuEditLockDiv"
   Private Const mstrMENUKEY_EDIT_BOOKMARK As String = "mnuEditBookmark"
   Private Const mstrMENUKEY_EDIT_BREAKPOINT As String = "mnuEditBreakpoint"
   Private Const mstrMENUKEY_EDIT_DETAILSDIV As String = "mnuEditDetailsDiv"
   Private Const mstrMENUKEY_EDIT_DETAILS As String = "mnuEditDetails"
   Private Const mstrMENUKEY_DATA As String = "mnuData"
   ''' <summary>
   ''' Data keys for opening a file source, opening SQL, and closing the data.
   ''' </summary>
   Private Const mstrMENUKEY_DATA_OPENDATA As String = "mnuDataOpenData"
   Private Const mstrMENUKEY_DATA_OPENSQL As String = "mnuDataOpenSQL"
   Private Const mstrMENUKEY_DATA_CLOSEDATA As String = "mnuDataCloseData"
   Private Const mstrMENUKEY_DATA_DIV1 As String = "mnuDataDiv1"
   Private Const mstrMENUKEY_DATA_TURNON As String = "mnuDataTurnOn"
   ''' <summary>
   ''' The Turn On and Turn Off submenus mirror each other. Each has all records, then a separator,
   ''' then current, tagged and untagged records, and only the On/Off word differs in their values.
   ''' </summary>
   Private Const mstrMENUKEY_DATA_TURNON_ALLRECORDS As String = "mnuDataTurnOnAllRecords"
   Private Const mstrMENUKEY_DATA_TURNON_DIV1 As String = "mnuDataTurnOnDiv1"
   Private Const mstrMENUKEY_DATA_TURNON_CURRENTRECORD As String = "mnuDataTurnOnCurrentRecord"
   Private Const mstrMENUKEY_DATA_TURNON_TAGGEDRECORDS As String = "mnuDataTurnOnTaggedRecords"
   Private Const mstrMENUKEY_DATA_TURNON_UNTAGGEDRECORDS As String = "mnuDataTurnOnUntaggedRecords"
   Private Const mstrMENUKEY_DATA_TURNOFF As String = "mnuDataTurnOff"
   Private Const mstrMENUKEY_DATA_TURNOFF_ALLRECORDS As String = "mnuDataTurnOffAllRecords"
   Private Const mstrMENUKEY_DATA_TURNOFF_DIV1 As String = "mnuDataTurnOffDiv1"
   Private Const mstrMENUKEY_DATA_TURNOFF_CURRENTRECORD As String = "mnuDataTurnOffCurrentRecord"
   Private Const mstrMENUKEY_DATA_TURNOFF_TAGGEDRECORDS As String = "mnuDataTurnOffTaggedRecords"
   Private Const mstrMENUKEY_DATA_TURNOFF_UNTAGGEDRECORDS As String = "mnuDataTurnOffUntaggedRecords"
   ''' <summary>
   ''' Same value, mnuTools, as mstrDIAGMENUKEY_TOOLS. If both menus resolve keys in one lookup,
   ''' they meet at one key.
   ''' </summary>
   Private Const mstrMENUKEY_TOOLS As String = "mnuTools"
   Private Const mstrMENUKEY_TOOLS_IMAGEEDITOR As String = "mnuToolsImageEditor"
   Private Const mstrMENUKEY_TOOLS_RECORDMOUSE As String = "mnuToolsRecordMouse"
   Private Const mstrMENUKEY_REPORTS As String = "mnuReports"
   ''' <summary>
   ''' Report keys, one each for passwords, tasks and variables.
   ''' </summary>
   Private Const mstrMENUKEY_REPORTS_PASSWORDS As String = "mnuReportsPasswords"
   Private Const mstrMENUKEY_REPORTS_TASKS As String = "mnuReportsTasks"
   Private Const mstrMENUKEY_REPORTS_VARIABLES As String = "mnuReportsVariables"
   ''' <summary>
   ''' mnuVersion is a single key with no children declared under it.
   ''' </summary>
   Private Const mstrMENUKEY_VERSION As String = "mnuVersion"
   Private Const mstrMENUKEY_VIEW As String = "mnuView"
   ''' <summary>
   ''' View keys for sidebars, stay-on-top and reset window, with a separator before reset.
   ''' </summary>
   Private Const mstrMENUKEY_VIEW_SHOWSIDEBARS As String = "mnuViewShowSidebars"
   Private Const mstrMENUKEY_VIEW_STAYONTOP As String = "mnuViewStayOnTop"
   Private Const mstrMENUKEY_VIEW_DIV1 As String = "mnuViewDiv1"
   Private Const mstrMENUKEY_VIEW_RESETWINDOW As String = "mnuViewResetWindow"
   Private Const mstrMENUKEY_HELP As String = "mnuHelp"
   ''' <summary>
   ''' Help keys: help, then separator Div1, then new features and check for updates, then separator
   ''' Div2, then About.
   ''' </summary>
   Private Const mstrMENUKEY_HELP_HELP As String = "mnuHelpHelp"
   Private Const mstrMENUKEY_HELP_DIV1 As String = "mnuHelpDiv1"
   Private Const mstrMENUKEY_HELP_NEWFEATURES As String = "mnuHelpNewFeatures"
   Private Const mstrMENUKEY_HELP_CHECKFORUPDATES As String = "mnuHelpCheckForUpdates"
   Private Const mstrMENUKEY_HELP_DIV2 As String = "mnuHelpDiv2"
   Private Const mstrMENUKEY_HELP_ABOUT As String = "mnuHelpAbout"
   ''' <summary>
   ''' mnuAccount is a single key. The account UI is held in the mobjAccountPanel fields below.
   ''' </summary>
   Private Const mstrMENUKEY_ACCOUNT As String = "mnuAccount"

   'Popup menus
   Private Const mstrMENUKEY_POPUP_BUTTONS As String = "mnuPopupButtons"
   ''' <summary>
   ''' Popup keys mostly follow the pattern &lt;parent&gt;Add, Edit, Delete, Duplicate. The buttons
   ''' popup stops at Delete.
   ''' </summary>
   Private Const mstrMENUKEY_POPUP_BUTTONS_ADD As String = "mnuPopupButtonsAdd"
   Private Const mstrMENUKEY_POPUP_BUTTONS_EDIT As String = "mnuPopupButtonsEdit"
   Private Const mstrMENUKEY_POPUP_BUTTONS_DELETE As String = "mnuPopupButtonsDelete"
   ''' <summary>
   ''' The blank-data popup carries only an Open Data entry, separate from the main menu's
   ''' mnuDataOpenData.
   ''' </summary>
   Private Const mstrMENUKEY_POPUP_BLANKDATA As String = "mnuPopupBlankData"
   Private Const mstrMENUKEY_POPUP_BLANKDATA_OPENDATA As String = "mnuPopupBlankDataOpenData"
   Private Const mstrMENUKEY_POPUP_DATA As String = "mnuPopupData"
   ''' <summary>
   ''' Data popup entries: edit, then separator, then copy and paste value, then separator, then
   ''' clear. The variables popup below repeats this layout.
   ''' </summary>
   Private Const mstrMENUKEY_POPUP_DATA_EDIT As String = "mnuPopupDataEdit"
   Private Const mstrMENUKEY_POPUP_DATA_DIV1 As String = "mnuPopupDataDiv1"
   Private Const mstrMENUKEY_POPUP_DATA_COPYVALUE As String = "mnuPopupDataCopyValue"
   Private Const mstrMENUKEY_POPUP_DATA_PASTEVALUE As String = "mnuPopupDataPasteValue"
   Private Const mstrMENUKEY_POPUP_DATA_DIV2 As String = "mnuPopupDataDiv2"
   Private Const mstrMENUKEY_POPUP_DATA_CLEAR As String = "mnuPopupDataClear"
   Private Const mstrMENUKEY_POPUP_DATAFILTER As String = "mnuPopupDataFilter"
   ''' <summary>
   ''' Filter choices all, pending, done and find, then a separator before Go To.
   ''' </summary>
   Private Const mstrMENUKEY_POPUP_DATAFILTER_ALL As String = "mnuPopupDataFilterAll"
   Private Const mstrMENUKEY_POPUP_DATAFILTER_PENDING As String = "mnuPopupDataFilterPending"
   Private Const mstrMENUKEY_POPUP_DATAFILTER_DONE As String = "mnuPopupDataFilterDone"
   Private Const mstrMENUKEY_POPUP_DATAFILTER_FIND As String = "mnuPopupDataFilterFind"
   Private Const mstrMENUKEY_POPUP_DATAFILTER_DIV1 As String = "mnuPopupDataFilterDiv1"
   Private Const mstrMENUKEY_POPUP_DATAFILTER_GOTO As String = "mnuPopupDataFilterGoTo"
   Private Const mstrMENUKEY_POPUP_EMAILACCOUNT As String = "mnuPopupEmailAccount"
   ''' <summary>
   ''' Email account entries add Duplicate and a Details entry behind its own separator, DetailsDiv.
   ''' </summary>
   Private Const mstrMENUKEY_POPUP_EMAILACCOUNT_ADD As String = "mnuPopupEmailAccountAdd"
   Private Const mstrMENUKEY_POPUP_EMAILACCOUNT_EDIT As String = "mnuPopupEmailAccountEdit"
   Private Const mstrMENUKEY_POPUP_EMAILACCOUNT_DELETE As String = "mnuPopupEmailAccountDelete"
   Private Const mstrMENUKEY_POPUP_EMAILACCOUNT_DUPLICATE As String = "mnuPopupEmailAccountDuplicate"
   Private Const mstrMENUKEY_POPUP_EMAILACCOUNT_DETAILSDIV As String = "mnuPopupEmailAccountDetailsDiv"
   Private Const mstrMENUKEY_POPUP_EMAILACCOUNT_DETAILS As String = "mnuPopupEmailAccountDetails"
   Private Const mstrMENUKEY_POPUP_EMAILMESSAGE As String = "mnuPopupEmailMessage"
   ''' <summary>
   ''' Email message entries include read and unread marks and delete, plus separate keys for
   ''' deleted and moved placeholders.
   ''' </summary>
   Private Const mstrMENUKEY_POPUP_EMAILMESSAGE_MARKREAD As String = "mnuPopupEmailMessageMarkRead"
   Private Const mstrMENUKEY_POPUP_EMAILMESSAGE_MARKUNREAD As String = "mnuPopupEmailMessageMarkUnread"
   Private Const mstrMENUKEY_POPUP_EMAILMESSAGE_MARKUNREADDIV As String = "mnuPopupEmailMessageMarkUnreadDiv"
   Private Const mstrMENUKEY_POPUP_EMAILMESSAGE_DISABLE As String = "mnuPopupEmailMessageDisable"
   Private Const mstrMENUKEY_POPUP_EMAILMESSAGE_DELETE As String = "mnuPopupEmailMessageDelete"
   Private Const mstrMENUKEY_POPUP_EMAILMESSAGE_DELETEDPLACEHOLDER As String = "mnuPopupEmailMessageDeletedPlaceholder"
   Private Const mstrMENUKEY_POPUP_EMAILMESSAGE_MOVEDPLACEHOLDER As String = "mnuPopupEmailMessageMovedPlaceholder"
   Private Const mstrMENUKEY_POPUP_EMAILMESSAGE_DETAILSDIV As String = "mnuPopupEmailMessageDetailsDiv"
   Private Const mstrMENUKEY_POPUP_EMAILMESSAGE_DETAILS As String = "mnuPopupEmailMessageDetails"
   Private Const mstrMENUKEY_POPUP_EMULATORS As String = "mnuPopupEmulators"
   ''' <summary>
   ''' Emulator, Excel, FTP, list, log, NWC, PDF, Slack and SQL popups each use the same four
   ''' actions: add, edit, delete and duplicate.
   ''' </summary>
   Private Const mstrMENUKEY_POPUP_EMULATORS_ADD As String = "mnuPopupEmulatorsAdd"
   Private Const mstrMENUKEY_POPUP_EMULATORS_EDIT As String = "mnuPopupEmulatorsEdit"
   Private Const mstrMENUKEY_POPUP_EMULATORS_DELETE As String = "mnuPopupEmulatorsDelete"
   Private Const mstrMENUKEY_POPUP_EMULATORS_DUPLICATE As String = "mnuPopupEmulatorsDuplicate"
   Private Const mstrMENUKEY_POPUP_EXCEL As String = "mnuPopupExcel"
   Private Const mstrMENUKEY_POPUP_EXCEL_ADD As String = "mnuPopupExcelAdd"
   Private Const mstrMENUKEY_POPUP_EXCEL_EDIT As String = "mnuPopupExcelEdit"
   Private Const mstrMENUKEY_POPUP_EXCEL_DELETE As String = "mnuPopupExcelDelete"
   Private Const mstrMENUKEY_POPUP_EXCEL_DUPLICATE As String = "mnuPopupExcelDuplicate"
   Private Const mstrMENUKEY_POPUP_FTP As String = "mnuPopupFTP"
   Private Const mstrMENUKEY_POPUP_FTP_ADD As String = "mnuPopupFTPAdd"
   Private Const mstrMENUKEY_POPUP_FTP_EDIT As String = "mnuPopupFTPEdit"
   Private Const mstrMENUKEY_POPUP_FTP_DELETE As String = "mnuPopupFTPDelete"
   Private Const mstrMENUKEY_POPUP_FTP_DUPLICATE As String = "mnuPopupFTPDuplicate"
   Private Const mstrMENUKEY_POPUP_LISTS As String = "mnuPopupLists"
   Private Const mstrMENUKEY_POPUP_LISTS_ADD As String = "mnuPopupListsAdd"
   Private Const mstrMENUKEY_POPUP_LISTS_EDIT As String = "mnuPopupListsEdit"
   Private Const mstrMENUKEY_POPUP_LISTS_DELETE As String = "mnuPopupListsDelete"
   Private Const mstrMENUKEY_POPUP_LISTS_DUPLICATE As String = "mnuPopupListsDuplicate"
   Private Const mstrMENUKEY_POPUP_LOGS As String = "mnuPopupLogs"
   Private Const mstrMENUKEY_POPUP_LOGS_ADD As String = "mnuPopupLogsAdd"
   Private Const mstrMENUKEY_POPUP_LOGS_EDIT As String = "mnuPopupLogsEdit"
   Private Const mstrMENUKEY_POPUP_LOGS_DELETE As String = "mnuPopupLogsDelete"
   Private Const mstrMENUKEY_POPUP_LOGS_DUPLICATE As String = "mnuPopupLogsDuplicate"
   ''' <summary>
   ''' The constants are named CREDENTIALS, but the add, edit and delete values use
   ''' mnuPopupPasswords. The lock, unlock and separator values use mnuPopupCredentials. There is no
   ''' Duplicate entry.
   ''' </summary>
   Private Const mstrMENUKEY_POPUP_CREDENTIALS As String = "mnuPopupPasswords"
   Private Const mstrMENUKEY_POPUP_CREDENTIALS_ADD As String = "mnuPopupPasswordsAdd"
   Private Const mstrMENUKEY_POPUP_CREDENTIALS_EDIT As String = "mnuPopupPasswordsEdit"
   Private Const mstrMENUKEY_POPUP_CREDENTIALS_DELETE As String = "mnuPopupPasswordsDelete"
   Private Const mstrMENUKEY_POPUP_CREDENTIALS_LOCK As String = "mnuPopupCredentialsLock"
   Private Const mstrMENUKEY_POPUP_CREDENTIALS_UNLOCK As String = "mnuPopupCredentialsUnlock"
   Private Const mstrMENUKEY_POPUP_CREDENTIALS_LOCKDIV As String = "mnuPopupCredentialsLockDiv"
   Private Const mstrMENUKEY_POPUP_NWC As String = "mnuPopupNWC"
   Private Const mstrMENUKEY_POPUP_NWC_ADD As String = "mnuPopupNWCAdd"
   Private Const mstrMENUKEY_POPUP_NWC_EDIT As String = "mnuPopupNWCEdit"
   Private Const mstrMENUKEY_POPUP_NWC_DELETE As String = "mnuPopupNWCDelete"
   Private Const mstrMENUKEY_POPUP_NWC_DUPLICATE As String = "mnuPopupNWCDuplicate"
   Private Const mstrMENUKEY_POPUP_PDF As String = "mnuPopupPDF"
   Private Const mstrMENUKEY_POPUP_PDF_ADD As String = "mnuPopupPDFAdd"
   Private Const mstrMENUKEY_POPUP_PDF_EDIT As String = "mnuPopupPDFEdit"
   Private Const mstrMENUKEY_POPUP_PDF_DELETE As String = "mnuPopupPDFDelete"
   Private Const mstrMENUKEY_POPUP_PDF_DUPLICATE As String = "mnuPopupPDFDuplicate"
   Private Const mstrMENUKEY_POPUP_RECENTLIST As String = "mnuPopupRecentList"
   ''' <summary>
   ''' Recent-list keys act on the whole list: clear it, or remove missing entries.
   ''' </summary>
   Private Const mstrMENUKEY_POPUP_RECENTLIST_CLEARLIST As String = "mnuPopupRecentListClearList"
   Private Const mstrMENUKEY_POPUP_RECENTLIST_REMOVEMISSING As String = "mnuPopupRecentListRemoveMissing"
   Private Const mstrMENUKEY_POPUP_RECENTITEM As String = "mnuPopupRecentItem"
   ''' <summary>
   ''' Recent-item keys act on one entry: open, open as copy, go to folder and remove, split by two
   ''' separators.
   ''' </summary>
   Private Const mstrMENUKEY_POPUP_RECENTITEM_OPEN As String = "mnuPopupRecentItemOpen"
   Private Const mstrMENUKEY_POPUP_RECENTITEM_OPENASCOPY As String = "mnuPopupRecentItemOpenAsCopy"
   Private Const mstrMENUKEY_POPUP_RECENTITEM_DIV1 As String = "mnuPopupRecentItemDiv1"
   Private Const mstrMENUKEY_POPUP_RECENTITEM_GOTOFOLDER As String = "mnuPopupRecentItemGoToFolder"
   Private Const mstrMENUKEY_POPUP_RECENTITEM_DIV2 As String = "mnuPopupRecentItemDiv2"
   Private Const mstrMENUKEY_POPUP_RECENTITEM_REMOVE As String = "mnuPopupRecentItemRemove"
   Private Const mstrMENUKEY_POPUP_SLACK As String = "mnuPopupSlack"
   Private Const mstrMENUKEY_POPUP_SLACK_ADD As String = "mnuPopupSlackAdd"
   Private Const mstrMENUKEY_POPUP_SLACK_EDIT As String = "mnuPopupSlackEdit"
   Private Const mstrMENUKEY_POPUP_SLACK_DELETE As String = "mnuPopupSlackDelete"
   Private Const mstrMENUKEY_POPUP_SLACK_DUPLICATE As String = "mnuPopupSlackDuplicate"
   Private Const mstrMENUKEY_POPUP_SQL As String = "mnuPopupSQL"
   Private Const mstrMENUKEY_POPUP_SQL_ADD As String = "mnuPopupSQLAdd"
   Private Const mstrMENUKEY_POPUP_SQL_EDIT As String = "mnuPopupSQLEdit"
   Private Const mstrMENUKEY_POPUP_SQL_DELETE As String = "mnuPopupSQLDelete"
   Private Const mstrMENUKEY_POPUP_SQL_DUPLICATE As String = "mnuPopupSQLDuplicate"
   Private Const mstrMENUKEY_POPUP_TASKS As String = "mnuPopupTasks"
   ''' <summary>
   ''' Task popup keys: the usual four actions, then a separator, then start here and paired
   ''' run/don't-run keys for on error, before and after.
   ''' </summary>
   Private Const mstrMENUKEY_POPUP_TASKS_ADD As String = "mnuPopupTasksAdd"
   Private Const mstrMENUKEY_POPUP_TASKS_EDIT As String = "mnuPopupTasksEdit"
   Private Const mstrMENUKEY_POPUP_TASKS_DELETE As String = "mnuPopupTasksDelete"
   Private Const mstrMENUKEY_POPUP_TASKS_DUPLICATE As String = "mnuPopupTasksDuplicate"
   Private Const mstrMENUKEY_POPUP_TASKS_DIV1 As String = "mnuPopupTasksDiv1"
   Private Const mstrMENUKEY_POPUP_TASKS_STARTHERE As String = "mnuPopupTasksStartHere"
   Private Const mstrMENUKEY_POPUP_TASKS_RUNONERROR As String = "mnuPopupTasksRunOnError"
   Private Const mstrMENUKEY_POPUP_TASKS_DONTRUNONERROR As String = "mnuPopupTasksDontRunOnError"
   ''' <summary>
   ''' The constant says RUNBEFOREDIV, but its value is mnuPopupTasksDiv2, following the numbered
   ''' separator style.
   ''' </summary>
   Private Const mstrMENUKEY_POPUP_TASKS_RUNBEFOREDIV As String = "mnuPopupTasksDiv2"
   Private Const mstrMENUKEY_POPUP_TASKS_RUNBEFORE As String = "mnuPopupTasksRunBefore"
   Private Const mstrMENUKEY_POPUP_TASKS_DONTRUNBEFORE As String = "mnuPopupTasksDontRunBefore"
   Private Const mstrMENUKEY_POPUP_TASKS_RUNAFTER As String = "mnuPopupTasksRunAfter"
   Private Const mstrMENUKEY_POPUP_TASKS_DONTRUNAFTER As String = "mnuPopupTasksDontRunAfter"
   Private Const mstrMENUKEY_POPUP_VARIABLES As String = "mnuPopupVariables"
   ''' <summary>
   ''' Variable popup keys combine the four standard actions with the copy, paste and clear layout
   ''' of the data popup.
   ''' </summary>
   Private Const mstrMENUKEY_POPUP_VARIABLES_ADD As String = "mnuPopupVariablesAdd"
   Private Const mstrMENUKEY_POPUP_VARIABLES_EDIT As String = "mnuPopupVariablesEdit"
   Private Const mstrMENUKEY_POPUP_VARIABLES_DELETE As String = "mnuPopupVariablesDelete"
   Private Const mstrMENUKEY_POPUP_VARIABLES_DUPLICATE As String = "mnuPopupVariablesDuplicate"
   Private Const mstrMENUKEY_POPUP_VARIABLES_DIV1 As String = "mnuPopupVariablesDiv1"
   Private Const mstrMENUKEY_POPUP_VARIABLES_COPYVALUE As String = "mnuPopupVariablesCopyValue"
   Private Const mstrMENUKEY_POPUP_VARIABLES_PASTEVALUE As String = "mnuPopupVariablesPasteValue"
   Private Const mstrMENUKEY_POPUP_VARIABLES_DIV2 As String = "mnuPopupVariablesDiv2"
   Private Const mstrMENUKEY_POPUP_VARIABLES_CLEAR As String = "mnuPopupVariablesClear"

   'Hotkeys
   Private Const mstrMENUKEY_HOTKEYS As String = "mnuHotkeys"
   ''' <summary>
   ''' Hotkey keys all start with mnuHotkeys. They cover diagnostics, master refresh, three
   ''' experience modes, permanent email delete, and executing a script or step.
   ''' </summary>
   Private Const mstrMENUKEY_HOTKEYS_DIAGNOSTICS As String = "mnuHotkeysDiagnostics"
   Private Const mstrMENUKEY_HOTKEYS_MASTERREFRESH As String = "mnuHotkeysMasterRefresh"
   Private Const mstrMENUKEY_HOTKEYS_BEGINNERMODE As String = "mnuHotkeysBeginnerMode"
   Private Const mstrMENUKEY_HOTKEYS_PROFESSIONALMODE As String = "mnuHotkeysProfessionalMode"
   Private Const mstrMENUKEY_HOTKEYS_EXPERTMODE As String = "mnuHotkeysExpertMode"
   ''' <summary>
   ''' The name reads PERMANENTLYDELETEMAILMESSAGE, while the value reads
   ''' PermanentlyDeleteEmailMessage. Code refers to the name as spelled.
   ''' </summary>
   Private Const mstrMENUKEY_HOTKEYS_PERMANENTLYDELETEMAILMESSAGE As String = "mnuHotkeysPermanentlyDeleteEmailMessage"
   Private Const mstrMENUKEY_HOTKEYS_EXECUTESCRIPT As String = "mnuHotkeysExecuteScript"
   Private Const mstrMENUKEY_HOTKEYS_EXECUTESTEP As String = "mnuHotkeysExecuteStep"
#End Region

   'Popup sizes
   Private Const mintPASSWORD_USER_POPUP_WIDTH As Integer = 432
   ''' <summary>
   ''' Paired with the width of 432. Together they give a ratio of about 1.55 to 1, so changing one
   ''' alone changes the popup's shape.
   ''' </summary>
   Private Const mintPASSWORD_USER_POPUP_HEIGHT As Integer = 278

#Region " Private members"
   ''' <summary>
   ''' mobjBuildDef and mobjMainImageList are not WithEvents, so no Handles clause can bind to their
   ''' events.
   ''' </summary>
   Private mobjBuildDef As CBuildDef
   Private mobjMainImageList As ImageList

   ''' <summary>
   ''' Session and run objects are WithEvents. Replacing either object moves every handler bound
   ''' with Handles to the new instance, and Nothing leaves them unbound.
   ''' </summary>
   Private WithEvents mobjSession As CSession
   Private WithEvents mobjRun As CRun

   'Startup
   ''' <summary>
   ''' WithEvents, unlike mobjStartupMsg_UnsupportedCoreCount above. Only the panels declared this
   ''' way can have their events bound with Handles.
   ''' </summary>
   Private WithEvents mobjStartupMsg_Login As ucStartupMsg_Login
   ''' <summary>
   ''' Startup message panels of separate types, each a WithEvents field, so its close, OK, login or
   ''' level-choice events go to handlers named for that field.
   ''' </summary>
   Private WithEvents mobjStartupMsg_MsgWithClose As ucStartupMsg_MsgWithClose
   Private WithEvents mobjStartupMsg_MsgWithOk As ucStartupMsg_MsgWithOk
   Private WithEvents mobjStartupMsg_SelectExperienceLevel As ucStartupMsg_SelectExperienceLevel
   ''' <summary>
   ''' A ucPassword held WithEvents apart from the startup panels. Its events bind only through this
   ''' field.
   ''' </summary>
   Private WithEvents mobjDecryptPassword_Login As ucPassword

   ''' <summary>
   ''' A second ucItemsView field beside ucItemsView1, declared without WithEvents. Events of the
   ''' object it holds cannot be bound with Handles through it.
   ''' </summary>
   Private mobjItemsView As ucItemsView


   'Account Panel
   Private WithEvents mobjAccountPanel As ucAccountPanel
   ''' <summary>
   ''' Three sub-panels of one type, ucAccountSubPanel. As with the image editor fields, Handles
   ''' clauses tell their events apart by field.
   ''' </summary>
   Private WithEvents mobjLanguagePanel As ucAccountSubPanel
   Private WithEvents mobjExperienceLevelPanel As ucAccountSubPanel
   Private WithEvents mobjThemePanel As ucAccountSubPanel
   ''' <summary>
   ''' The run settings panel has its own type, ucRunSettingsPanel, apart from the three account
   ''' sub-panels.
   ''' </summary>
   Private WithEvents mobjRunSettingsPanel As ucRunSettingsPanel
   ''' <summary>
   ''' A plain Panel held WithEvents, so its drag-drop and paint events can be handled through this
   ''' field.
   ''' </summary>
   Private WithEvents mobjDragDropSignPanel As Panel

   'forms
   ''' <summary>
   ''' Three separate fields of type frmImageEditor. A Handles clause names the field, so each
   ''' instance's events go only to handlers written against that field.
   ''' </summary>
   Private WithEvents mobjImageEditorForm As frmImageEditor
   Private WithEvents mobjImagePreviewForm As frmImageEditor
   Private WithEvents mobjPhotoEditorForm As frmImageEditor
   ''' <summary>
   ''' The field name is spelled mobjDeclairedBotflows and must be written that way wherever it is
   ''' used. It holds a frmBotflows, WithEvents.
   ''' </summary>
   Private WithEvents mobjDeclairedBotflows As frmBotflows

   'Variables

   'Startup Steps

   'Settings

   'Foxtrot logo variables

   'Foxtrot logo position constants
   Private Const mdblLOGOTOPPERCENT_MIDDLEPOS As Double = 0.3
   ''' <summary>
   ''' Both logo values are fractions between 0 and 1 rather than whole-number percents. The middle
   ''' value, 0.3, is three times the top value, 0.1.
   ''' </summary>
   Private Const mdblLOGOTOPPERCENT_TOPPOS As Double = 0.1

   'Local variables refering to Foxtrot's context menu options
   ''' <summary>
   ''' Until assigned, holds the genmAction member whose value is 0.
   ''' </summary>
   Private mvenmAddedItemActionType As genmAction

   'Switch user settings

   'Local hub registration variables

   'Search variables

   'For Decrypting

#End Region

End Class
