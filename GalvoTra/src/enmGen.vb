' Declares named integer constants for run states, report kinds, restore points, recorded input
' events, image and window operations, resource numbers and similar choices. There is no
' executable code here, so behavior depends only on how other code compares and stores these
' numbers. Most enumerations end with alias members that reuse an earlier member's value, so an
' alias and its original are the same number and match in any equality test or Select Case. With
' Option Strict on, an Integer needs an explicit CType or DirectCast before it can be stored in
' one of these types. A field of any of these types holds 0 until it is assigned.
Option Explicit On
Option Strict On

''' <summary>
''' The NEW_ aliases have no values of their own, so genmReflectionTemplate_NEW_VT is 3, the same as
''' enmVT, and code may use either name.
''' </summary>
Public Enum genmReflectionTemplate
    enmUnknown = 0
    enm3270 = 1
    enm5250 = 2
    enmVT = 3
    enmWeb = 4
    ' Aliases of the members above.
    genmReflectionTemplate_NEW_3270 = enm3270
    genmReflectionTemplate_NEW_5250 = enm5250
    genmReflectionTemplate_NEW_VT = enmVT
    genmReflectionTemplate_NEW_WEB_FORM = enmWeb
End Enum

''' <summary>
''' States 0 through 18 are distinct numbers. The alias block maps many names onto only Pause,
''' Ready, Run, StopScript and Uninitialized. For example, RUNSTATE_PAUSED and
''' genRunStateHaltedUserClickedBreakButton are both 4, so code holding the value cannot tell which
''' name produced it.
''' </summary>
Public Enum genmRunState
    ''' <summary>
    ''' _minAccessType and _maxAccessType share 0 and 9 with Uninitialized and seAllMarked, and so
    ''' bound the first ten states. Members from genmRunStateErrorSuppressed (10) through
    ''' RUNSTATE_DEBUGSTART (18) lie above that upper bound.
    ''' </summary>
    _minAccessType = 0
    Uninitialized = 0
    NotReady = 1
    Ready = 2
    Run = 3
    Pause = 4
    StopScript = 5
    CtlKeyStop = 6
    FatalError = 7
    GenError = 8
    seAllMarked = 9
    _maxAccessType = 9
    genmRunStateErrorSuppressed = 10
    genmRunStateStep = 11
    genRunStateCantRunNoCodeLoaded = 12
    genRunStateCantRunTestStackIsbusy = 13
    genRunStateFinished = 14
    genRunStateHaltedErrTestStackIsBusyUserClickedRun = 15
    genRunStateHaltedErrTryingToAddBreakpointNoCodeLoaded = 16
    genRunStateHaltedUserClickedSingleStep = 17
    RUNSTATE_DEBUGSTART = 18
    ' Aliases of the members above.
    enmRunState_Paused = Pause
    ePause = Pause
    genmRunState_Pause = Pause
    genmRunStatePausing = Pause
    genRunStateHaltedUserAddedBreakpointToRunningCode = Pause
    genRunStateHaltedUserClickedBreakButton = Pause
    RUNSTATE_DEBUGPAUSE = Pause
    RUNSTATE_PAUSED = Pause
    genRunStateReadyToRunNoError = Ready
    genRunStateRunning = Run
    gintSTATE_RUNNING = Run
    RunEverything = Run
    Running = Run
    RUNSTATE_DEBUGREGULAR = Run
    RUNSTATE_RUNNING = Run
    genmRunState_Stop = StopScript
    genmRunStateStopped = StopScript
    gintCS_ABORTED = StopScript
    rsAborted = StopScript
    RUNSTATE_STOPPED = StopScript
    ''' <summary>
    ''' STOP is a Visual Basic keyword, so the brackets let it be used as a member name; its value
    ''' is 5, the same as StopScript.
    ''' </summary>
    [STOP] = StopScript
    ''' <summary>
    ''' InitialSessionStart is 0, so a run-state field that was never assigned reads as both
    ''' InitialSessionStart and Uninitialized.
    ''' </summary>
    InitialSessionStart = Uninitialized
End Enum


''' <summary>
''' The values are 0, 1 and 3. No member holds 2, so a 2 converted into this type matches no name.
''' </summary>
Public Enum genmRefreshConstants
    enmREFRESH_NORMAL = 0
    enmREFRESH_IFEXPIRED = 1
    enmREFRESH_COMPLETELY = 3
    ' Aliases of the members above.
    REFRESH_COMPLETELY = enmREFRESH_COMPLETELY
End Enum

''' <summary>
''' The six distinct values run from 0 to 5. The aliases point only at ScriptReport, VariablesReport
''' and VariableDetailsReport, so constREPORT_DATA and rtySilent have no second name.
''' </summary>
Public Enum genmReportType
    Unknown = 0
    ScriptReport = 1
    VariablesReport = 2
    VariableDetailsReport = 3
    constREPORT_DATA = 4
    rtySilent = 5
    ' Aliases of the members above.
    constREPORT_TASK = ScriptReport
    genmReportType_SCRIPT = ScriptReport
    genmReportType_VARIABLEDETAILS = VariableDetailsReport
    constREPORT_VARIABLE = VariablesReport
    genmReportType_VARIABLES = VariablesReport
End Enum

''' <summary>
''' The bounds members span exactly the three options, so a value is in range when it lies between
''' _minAccessType (0) and _maxAccessType (2) inclusive.
''' </summary>
Public Enum genmRPMCalcOpt
    _minAccessType = 0
    RPMOfCurRec = 0
    RPMFromStart = 1
    RPMOfXRecs = 2
    _maxAccessType = 2
End Enum

''' <summary>
''' The seven options are numbered 0 to 6 in order, and each genmRunOnce_ alias shares one of them.
''' For example, genmRunOnce_LastRecord is 6, like VeryLastRec. An unset field holds 0, which is
''' FirstEncounter.
''' </summary>
Public Enum genmRunOnce_WhenToRun
    FirstEncounter = 0
    RecurringEncounter = 1
    SpecificEncounter = 2
    FirstUnmarkedRec = 3
    VeryFirstRec = 4
    LastUnmarkedRec = 5
    VeryLastRec = 6
    ' Aliases of the members above.
    genmRunOnce_FirstUnEncountered = FirstEncounter
    genmRunOnce_FirstUnmarkedRecord = FirstUnmarkedRec
    genmRunOnce_LastUnmarkedRecord = LastUnmarkedRec
    genmRunOnce_Repeating = RecurringEncounter
    genmRunOnce_Specific = SpecificEncounter
    genmRunOnce_FirstRecord = VeryFirstRec
    genmRunOnce_LastRecord = VeryLastRec
End Enum

''' <summary>
''' Every number is written out by hand and grouped in blocks by purpose, with gaps between the
''' blocks. The 1000 to 1227 block holds connection, task-library and database messages, 1300 upward
''' holds script errors, 1400 upward holds other messages and editor errors, and 2000 upward holds
''' tooltips. Adding a member therefore means picking an unused number within the right block.
''' </summary>
Public Enum genmResourceStrID
    '-- Generic tasks
    NOT_CON = 1000
    NOT_CON_TITLE = 1001
    INP_INHIB = 1002
    INP_INHIB_TITLE = 1003
    RESET_CLK = 1004
    RESET_CLK_TITLE = 1005

    '-- SendKeys:  input values error numbers and messages
    SENDKEY_ERR1 = 1013
    SENDKEY_ERR2 = 1014
    SENDKEY_ERR3 = 1015
    SENDKEY_ERR4 = 1016
    SENDKEY_ERR5 = 1017

    '-- Output window error messages
    ERROR_NUM = 1018

    '-- Screen connection (ACTIVATE, CONNECT, and DISCONNECT)
    PS_NOT_CONNECTED = 1028
    PS_NOT_AVAIL = 1029
    HLLAPI_SYS_ERR = 1030

    '-- Task Library error messages
    ERR_EMPTY_TASK_NAME = 1100
    ERR_INVALID_TASK_TYPE = 1101
    ERR_EMPTY_ITEM_DATA = 1102

    '-- Database functions (Import, LOAD DATABASE, EXCLUDE)
    ERR_NO_REC_TO_IMPORT = 1200
    ERR_NOT_UPDATEABLE1 = 1201
    ERR_NOT_UPDATEABLE2 = 1202
    ERR_NOT_UPDATEABLE3 = 1203
    ERR_INVALID_IMPORT_FMT = 1204
    ERR_DB_INIT_FAILED = 1205
    ERR_TABLE_INDEX = 1206
    ERR_DB_OPEN_FAILED = 1207
    ERR_MEMO_FIELDS = 1208
    ERR_INVALID_DB_NAME1 = 1209
    ERR_INVALID_DB_NAME2 = 1210
    ERR_DB_TYPE_MISMATCH = 1211
    ERR_REC_SIZE_OVERFLOW = 1212
    ERR_FLDNAME_SIZE_OVERFLOW1 = 1213
    ERR_FLDNAME_SIZE_OVERFLOW2 = 1214
    ERR_UNSUPPORTED_DBASE_TYPE = 1215
    ERR_DB_LOAD = 1216

    '-- Screen Recognition 
    ERR_EMUL_TYPE = 1217
    ERR_NO_DB_LOADED = 1218
    ERR_MISSING_FLD = 1219
    ERR_WRONG_DB = 1220

    '-- Mark Rec, Unmark Rec, Goto Rec errors
    ERR_DB_INDX_OUT_OF_RANGE = 1221
    ERR_MOVE_TO_FAILED = 1222
    ERR_EMPTY_DB = 1223

    '-- Send/Compare Field Data
    ERR_WRONG_DB_OR_TASK = 1224
    ERR_INVLD_DATA = 1225
    ERR_TYPE_MISMATCH = 1226

    '-- Create Excel Connections
    ERR_INVALID_FILEPATH = 1227

    '-- Mark/Unmark, If, Variables errors
    ERR_NO_MARK_SET1 = 1300
    ERR_NO_MARK_SET2 = 1301
    ERR_MISSING_LfT_PAREN = 1302
    ERR_MISSING_RT_PAREN = 1303
    ERR_INVLD_FORMULA1 = 1304
    ERR_INVLD_FORMULA2 = 1305
    ERR_TEXT_TO_NUM_COPY = 1306

    '-- Wait for screen task errors
    ERR_CHK_SCRN_STOP1 = 1307
    ERR_CHK_SCRN_STOP2 = 1308

    '-- Script execution error numbers (RTN, RTN_MAIN)
    ERR_CYCLICAL_SCRIPTING = 1309
    ERR_CYCLICAL_SCRIPTING_TITLE = 1310
    ERR_INVLD_SCRPT_RTN_MAIN = 1311
    '-- General scripting error task
    ERR_INVLD_SCRPT_RTN = 1312
    '-- Script execution task errors
    ERR_SCRPT_SRCH_STOP1 = 1313
    ERR_SCRPT_SRCH_STOP2 = 1314
    SCRPT_WAIT_TITLE = 1315
    ERR_INVLD_SCRPT_CMD = 1316

    '-- SUPPORT FOR OTHER PRODUCTS
    SYS_ERR = 1400
    BUSY_MSG = 1401
    INPUT_INHIB = 1402
    DISCON_MSG = 1403
    HOST_STATUS = 1404
    ERR_LOAD_FAILED = 1405
    ERR_REC_ALRDY_RUN = 1406

    RUNSCRIPT_TITLE = 1407
    ALL_RECS_MARKED = 1408
    RUNSCRIPT_FINISHED = 1409

    '-- User variables editor errors
    ERR_ADD_EXISTING_VAR = 1450
    ERR_EDIT_MISSING_VAR = 1451
    ERR_MISSING_VAR = 1452

    '-- User id editor errors
    ERR_ADD_EXISTING_USER = 1453

    '-- Run script errors
    MAIN_SCRIPT_TYPE = 1500
    NEXT_SCRIPT_TYPE = 1501

    '-- COMPARE_FIELD_DATA command
    ERR_FNCT_ARG_IS_NOTHING = 1550
    ERR_INVLD_FUNCT_ARG = 1551

    '-- Session editor errors
    ERR_ADD_EXISTING_SESSION = 1600
    ERR_REMOVE_SESSION_FAILED = 1601
    ERR_REMOVE_USER_FAILED = 1602
    ERR_REMOVE_MACHINE_FAILED = 1603


    '-- toolbar button tooltips
    CALC_TIP = 2000
    MENU_TIP = 2001
    CLICK_TIP = 2002
    CLEAR_MSG_LOG_TIP = 2003
    COMMENT_TIP = 2004
    DBASE_FLD_TIP = 2005
    ENC_TXT_TIP = 2006
    SEND_TEXT_TIP = 2007
    FRMT_DATE_TIP = 2008
    FRMT_NUM_TIP = 2009
    SEND_DATA_TIP = 2010
    LOG_TRANS_TIP = 2011
    NEXT_SCRPT_TIP = 2012
    FRMT_TEXT_TIP = 2013
    PAUSE_TIP = 2014
    DOUBLE_CLICK_TIP = 2015
    RIGHT_CLICK_TIP = 2016
    SCRPT_CMPR_TIP = 2017
    SCRPT_CPY_TIP = 2018
    SCRPT_EXIT_TIP = 2019
    SCRPT_GO_TO_COMMENT_TIP = 2020
    SCRPT_GO_TO_REC_TIP = 2021
    SCROLL_TIP = 2022
    SCRPT_IF_REC_TIP = 2023
    SCRPT_NAME_TIP = 2024
    SCRPT_RESET_VARS_TIP = 2025
    SCRPT_RESTORE_VARS_TIP = 2026
    SCRPT_RTN_TIP = 2027
    SCRPT_RTN_MAIN_TIP = 2028
    SCRPT_SAVE_VARS_TIP = 2029
    SCRPT_SRCH_TIP = 2030
    COMBO_TIP = 2031
    SCRPT_UNMARK_ALL_TIP = 2032
    SCRPT_WAIT_TIP = 2033
    SCRPT_WRITE_CSV_TIP = 2034
    START_APPLICATION_TIP = 2035
    VARS_TIP = 2036
    SELECT_COMBO_TIP = 2038
    'Full Internet Prev button tooltip
    INET_PREV_TIP = 2039
    'Full Internet Next button tooltip
    INET_NEXT_TIP = 2040
    'Full Internet stop button tooltip
    INET_STOP_TIP = 2041
    'Full Internet refresh button tooltip
    INET_REFRESH_TIP = 2042
    'Full Internet home button tooltip
    INET_HOME_TIP = 2043
    'Full Internet search button tooltip
    INET_SEARCH_TIP = 2044
    'Full Internet go to address tooltip
    INET_GO_TO_ADDRESS_TIP = 2045
    CLICK_TABLE_CELL = 2046
    VALIDATE_TABLE_POS = 2047
    NAVIGATE_TABLE = 2048
    'Full Internet save webpage button as tooltip
    SAVEWEBPAGE_TIP = 2049
    'Full Internet email webpage button tooltip
    EMAILWEBPAGE_TIP = 2050
    'clear entire clipboard
    CLEAR_CLIPBOARD_TIP = 2051
    'tabs
    TABS_TIP = 2164
    LIST_TIP = 2165
    LISTVIEW_TIP = 2166
    TREEVIEW_TIP = 2167
    VALIDATE_TIP = 2168

    '-- Toolbar "keyboard keys" button tooltips
    BKSPC_TIP = 2100
    BKTAB_TIP = 2101
    CLR_SCRN_TIP = 2102
    DOWN_TIP = 2103
    ENTER_TIP = 2104
    ERASE_EOF_TIP = 2105
    FLD_EXIT_TIP = 2106
    HOME_TIP = 2107
    LEFT_TIP = 2108
    PG_DOWN_TIP = 2109
    PG_UP_TIP = 2110
    PRNT_SCRN_TIP = 2111
    RESET_TIP = 2112
    RIGHT_TIP = 2113
    TAB_TIP = 2114
    UP_TIP = 2115

    '-- Toolbar "Function keys" button tooltips

    FUNCTION_TIP = 2145
    MENU_SELECT = 2146
    ''' <summary>
    ''' F1_TIP through F24_TIP run consecutively from 2150, so the number for key Fn is 2149 plus n;
    ''' F10_TIP, for instance, is 2159.
    ''' </summary>
    F1_TIP = 2150
    F2_TIP = 2151
    F3_TIP = 2152
    F4_TIP = 2153
    F5_TIP = 2154
    F6_TIP = 2155
    F7_TIP = 2156
    F8_TIP = 2157
    F9_TIP = 2158
    F10_TIP = 2159
    F11_TIP = 2160
    F12_TIP = 2161
    F13_TIP = 2162
    F14_TIP = 2163
    F15_TIP = 2164
    F16_TIP = 2165
    F17_TIP = 2166
    F18_TIP = 2167
    F19_TIP = 2168
    F20_TIP = 2169
    F21_TIP = 2170
    F22_TIP = 2171
    F23_TIP = 2172
    F24_TIP = 2173
End Enum


''' <summary>
''' Only Unknown has an explicit value, and every later member is one more than the one before it.
''' So Action_Edit is 1, Variable_Add is 13, Task_Add is 40 and MultipleConnections_Add is 43.
''' Inserting, removing or reordering a member shifts the number behind every later name.
''' </summary>
Public Enum genmRestorePointType
    Unknown = 0
    '// Action restore points
    Action_Edit
    Action_Create
    Action_Delete
    Action_MoveUp
    Action_MoveDown
    Action_Paste
    Action_ToggleEnabled
    Action_Cut
    Action_ToggleLock
    Action_ToggleBreakpoint
    Action_Color
    Action_Connection
    '// Variable restore points
    Variable_Add
    Variable_Edit
    Variable_Delete
    Variable_Duplicate
    Variable_ClearAll
    '// Deployment restore points
    Deployment_Add
    Deployment_Delete
    Deployment_Edit
    '// List restore points
    List_Add
    List_Delete
    List_Edit
    '// FileTemplate restore points
    FileTemplate_Add
    FileTemplate_Delete
    FileTemplate_Edit
    '// ExcelConnection restore points
    ExcelConnection_Add
    ExcelConnection_Delete
    ExcelConnection_Edit
    '// EmulatorConnection restore points
    EmulatorConnection_Add
    EmulatorConnection_Delete
    EmulatorConnection_Edit
    '// FTPConnection restore points
    FTPConnection_Add
    FTPConnection_Delete
    FTPConnection_Edit
    '// PDFConnection restore points
    PDFConnection_Add
    PDFConnection_Delete
    PDFConnection_Edit
    '// Project Properties restore points
    ProjectProperties_Change
    '// Task restore points
    Task_Add
    Task_Delete
    Task_Edit
    '// Multiple restore points
    MultipleConnections_Add
    ' Aliases of the members above.
    geRestorePointType_ActionColor = Action_Color
    geRestorePointType_ActionConnection = Action_Connection
    geRestorePointType_ActionCreate = Action_Create
    geRestorePointType_ActionCut = Action_Cut
    geRestorePointType_ActionDelete = Action_Delete
    geRestorePointType_ActionEdit = Action_Edit
    geRestorePointType_ActionMoveDown = Action_MoveDown
    geRestorePointType_ActionMoveUp = Action_MoveUp
    geRestorePointType_ActionPaste = Action_Paste
    geRestorePointType_ActionToggleBreakpoint = Action_ToggleBreakpoint
    geRestorePointType_ActionToggleEnabled = Action_ToggleEnabled
    geRestorePointType_ActionToggleLock = Action_ToggleLock
    geRestorePointType_DeploymentAdd = Deployment_Add
    geRestorePointType_DeploymentDelete = Deployment_Delete
    geRestorePointType_DeploymentEdit = Deployment_Edit
    geRestorePointType_EmulatorConnectionAdd = EmulatorConnection_Add
    geRestorePointType_EmulatorConnectionDelete = EmulatorConnection_Delete
    geRestorePointType_EmulatorConnectionEdit = EmulatorConnection_Edit
    geRestorePointType_ExcelConnectionAdd = ExcelConnection_Add
    geRestorePointType_ExcelConnectionDelete = ExcelConnection_Delete
    geRestorePointType_ExcelConnectionEdit = ExcelConnection_Edit
    geRestorePointType_FileTemplateAdd = FileTemplate_Add
    geRestorePointType_FileTemplateDelete = FileTemplate_Delete
    geRestorePointType_FileTemplateEdit = FileTemplate_Edit
    geRestorePointType_FTPConnectionAdd = FTPConnection_Add
    geRestorePointType_FTPConnectionDelete = FTPConnection_Delete
    geRestorePointType_FTPConnectionEdit = FTPConnection_Edit
    geRestorePointType_ListAdd = List_Add
    geRestorePointType_ListDelete = List_Delete
    geRestorePointType_ListEdit = List_Edit
    geRestorePointType_PDFConnectionAdd = PDFConnection_Add
    geRestorePointType_PDFConnectionDelete = PDFConnection_Delete
    geRestorePointType_PDFConnectionEdit = PDFConnection_Edit
    geRestorePointType_ProjectPropertiesChange = ProjectProperties_Change
    geRestorePointType_TaskAdd = Task_Add
    geRestorePointType_TaskDelete = Task_Delete
    geRestorePointType_TaskEdit = Task_Edit
    geRestorePointType_VariableAdd = Variable_Add
    geRestorePointType_VariableDelete = Variable_Delete
    geRestorePointType_VariableDuplicate = Variable_Duplicate
    geRestorePointType_VariableEdit = Variable_Edit
End Enum

''' <summary>
''' Classes 1 to 12 follow the same order as the commented groups in genmRestorePointType, but the
''' numbers differ. For example, class Variable is 2, while Variable_Add is 13.
''' </summary>
Public Enum genmRestorePointClass
    Unknown = 0
    Action = 1
    Variable = 2
    Deployment = 3
    List = 4
    FileTemplate = 5
    ExcelConnection = 6
    EmulatorConnection = 7
    FTPConnection = 8
    PDFConnection = 9
    ProjectProperties = 10
    Task = 11
    MultipleConnections = 12
    ' Aliases of the members above.
    geRestorePointType_ActionClass = Action
    geRestorePointType_DeploymentClass = Deployment
    geRestorePointType_EmulatorConnectionClass = EmulatorConnection
    geRestorePointType_ExcelConnectionClass = ExcelConnection
    geRestorePointType_FileTemplateClass = FileTemplate
    geRestorePointType_FTPConnectionClass = FTPConnection
    geRestorePointType_ListClass = List
    geRestorePointType_PDFConnectionClass = PDFConnection
    geRestorePointType_ProjectPropertiesClass = ProjectProperties
    geRestorePointType_TaskClass = Task
    geRestorePointType_VariableClass = Variable
End Enum

''' <summary>
''' Unknown is 0 and the four action kinds are 1 to 4; each geRestorePointModifier_ alias repeats
''' one of those four.
''' </summary>
Public Enum genmRestorePointModifier
    Unknown = 0
    Action_If = 1
    Action_MouseSequence = 2
    Action_Loop = 3
    Action_MouseButton = 4
    ' Aliases of the members above.
    geRestorePointModifier_If = Action_If
    geRestorePointModifier_Loop = Action_Loop
    geRestorePointModifier_MouseButton = Action_MouseButton
    geRestorePointModifier_MouseSequence = Action_MouseSequence
End Enum

''' <summary>
''' Success is -1 and FailPassword is 0, the integer values of True and False in Visual Basic.
''' Unknown and the rc codes sit at 1000 and above, clear of the small failure and timeout codes. A
''' field that was never assigned reads 0, which is FailPassword, not Unknown.
''' </summary>
Public Enum genmResponseCodes
    Unknown = 1000
    Timedout = -3
    NoResponse = -2
    Success = -1
    FailPassword = 0
    FailLockedOut = 1
    rcBlank = 1001
    rcError = 1002
    rcQuery = 1003
    rcRequiresReboot = 1004
    ' Aliases of the members above.
    rcSucceed = Success
End Enum

''' <summary>
''' Unlimited is 0, so an unset option means no repeat limit. menmRunRepeatOpt_Repeat1 is 1, the
''' same as Limit.
''' </summary>
Public Enum genmRunRepeatOpt
    Unlimited = 0
    Limit = 1
    PerDatabaseRec = 2
    ' Aliases of the members above.
    menmRunRepeatOpt_Repeat1 = Limit
    genmRunRepeatOpt_Infinite = Unlimited
End Enum


''' <summary>
''' Numbering starts at 1, so an unset field holding 0 matches no hook type.
''' </summary>
Public Enum genmRecorderHookType
    JournalHook = 1
    LowLevelHooks = 2
    HighLevelHooks = 3
End Enum

''' <summary>
''' The values are the Windows message identifiers, so a Windows message number can be converted to
''' this type and matched directly. For example, WM_LBUTTONDOWN is &amp;H201, which is 513.
''' </summary>
Public Enum genmRecordedEvents

    '// Constants for mouse events.
    WM_LBUTTONDOWN = &H201
    WM_LBUTTONUP = &H202

    WM_MBUTTONDOWN = &H207
    WM_MBUTTONUP = &H208

    WM_MOUSEHWHEEL = &H20E
    WM_MOUSEMOVE = &H200
    WM_MOUSEWHEEL = &H20A

    ''' <summary>
    ''' The non-client middle-button messages, &amp;HA7 and &amp;HA8, sit well below the client-area
    ''' mouse range of &amp;H200 to &amp;H20E.
    ''' </summary>
    WM_NCMBUTTONDOWN = &HA7
    WM_NCMBUTTONUP = &HA8

    WM_RBUTTONDOWN = &H204
    WM_RBUTTONUP = &H205
    WM_RBUTTONDBLCLK = &H206

    ' // Constants for keyboard events.
    WM_KEYDOWN = &H100
    WM_KEYUP = &H101
    WM_SYSKEYDOWN = &H104 '// WM_KEYDOWN equivalent for Alt+key combinations
    WM_SYSKEYUP = &H105

End Enum


''' <summary>
''' Mouse events are 1 to 8 and key events are 1000 and 1001, so the two groups never collide and a
''' key event can be told apart by its value alone. Unknown is the 0 an unset field holds.
''' </summary>
Public Enum genmRecordedEvent
    Unknown = 0
    MouseMove = 1
    LeftMouseButtonDown = 2
    LeftMouseButtonUp = 3
    MiddleMouseButtonDown = 4
    MiddleMouseButtonUp = 5
    RightMouseButtonDown = 6
    RightMouseButtonUp = 7
    MouseHover = 8
    KeyDown = 1000
    KeyUp = 1001
End Enum

''' <summary>
''' Paused is 0, so a style field that was never set reads as Paused.
''' </summary>
Public Enum genmRecorderHoverInfoBarStyle
    Paused = 0
    Instructions = 1
    Countdown = 2
End Enum

''' <summary>
''' None is 0, the value an unset field holds.
''' </summary>
Public Enum genmRunBarDetailsView
    None = 0
    RunOptions = 1
    Stats = 2
End Enum


''' <summary>
''' MaleAndFemale is 0, the default. genmGender_All, genmGender_Male and genmGender_Female are the
''' same numbers as the three options.
''' </summary>
Public Enum genmRandomNameGender
    MaleAndFemale = 0
    MaleOnly = 1
    FemaleOnly = 2
    ' Aliases of the members above.
    genmGender_Female = FemaleOnly
    genmGender_All = MaleAndFemale
    genmGender_Male = MaleOnly
End Enum

''' <summary>
''' UpperAndLower is 0, so an unset field means both cases.
''' </summary>
Public Enum genmRandomLetterCase
    UpperAndLower = 0
    UpperOnly = 1
    LowerOnly = 2
End Enum

''' <summary>
''' The eighteen sizes are numbered 0 to 17 in order. The CENTER aliases map onto the Size members;
''' for example, genmResizeWindowSize_CENTER60PERCENT is 13, like Size60Percent.
''' rswRestoreCurrentSize has no alias.
''' </summary>
Public Enum genmResizeWindowSize
    TopLeftQuarter = 0
    TopRightQuarter = 1
    BottomLeftQuarter = 2
    BottomRightQuarter = 3
    Left40Percent = 4
    Left50Percent = 5
    Left60Percent = 6
    Right40Percent = 7
    Right50Percent = 8
    Right60Percent = 9
    TopHalf = 10
    BottomHalf = 11
    Size40Percent = 12
    Size60Percent = 13
    Size80Percent = 14
    Size100Percent = 15
    SpecificSize = 16
    rswRestoreCurrentSize = 17
    ' Aliases of the members above.
    genmResizeWindowSize_BOTTOMHALF = BottomHalf
    genmResizeWindowSize_BOTTOMLEFTQUARTER = BottomLeftQuarter
    genmResizeWindowSize_BOTTOMRIGHTQUARTER = BottomRightQuarter
    genmResizeWindowSize_LEFT40PERCENT = Left40Percent
    genmResizeWindowSize_LEFT50PERCENT = Left50Percent
    genmResizeWindowSize_LEFT60PERCENT = Left60Percent
    genmResizeWindowSize_RIGHT40PERCENT = Right40Percent
    genmResizeWindowSize_RIGHT50PERCENT = Right50Percent
    genmResizeWindowSize_RIGHT60PERCENT = Right60Percent
    genmResizeWindowSize_CENTER100PERCENT = Size100Percent
    genmResizeWindowSize_CENTER40PERCENT = Size40Percent
    genmResizeWindowSize_CENTER60PERCENT = Size60Percent
    genmResizeWindowSize_CENTER80PERCENT = Size80Percent
    genmResizeWindowSize_SPECIFIC_SIZE = SpecificSize
    genmResizeWindowSize_TOPHALF = TopHalf
    genmResizeWindowSize_TOPLEFTQUARTER = TopLeftQuarter
    genmResizeWindowSize_TOPRIGHTQUARTER = TopRightQuarter
End Enum

''' <summary>
''' The six resize choices are numbered 100 to 105, while Unknown is 0. Several aliases can name one
''' value; for example, PercentSize, rsiPercentage and genmResizeImageType_PERCENTAGE are all 100,
''' like MaintainAspectPercentage.
''' </summary>
Public Enum genmResizeImageType
    Unknown = 0
    MaintainAspectPercentage = 100
    MaintainAspectPixelWidth = 101
    MaintainAspectPixelHeight = 102
    MaintainAspectPixelPadToFit = 103
    DoNotMaintainAspectPercentage = 104
    DoNotMaintainAspectPixel = 105
    ' Aliases of the members above.
    genmResizeImageType_DONT_PRESERVE = DoNotMaintainAspectPercentage
    PercentWidthHeight = DoNotMaintainAspectPercentage
    ExactSize = DoNotMaintainAspectPixel
    genmResizeImageType_CUSTOMDONTPRESERVE = DoNotMaintainAspectPixel
    genmResizeImageType_PERCENTAGE = MaintainAspectPercentage
    PercentSize = MaintainAspectPercentage
    rsiPercentage = MaintainAspectPercentage
    genmResizeImageType_HEIGHT = MaintainAspectPixelHeight
    HeightPixels = MaintainAspectPixelHeight
    FitToSize = MaintainAspectPixelPadToFit
    genmResizeImageType_CUSTOMPRESERVE = MaintainAspectPixelPadToFit
    genmResizeImageType_WIDTH = MaintainAspectPixelWidth
    WidthPixels = MaintainAspectPixelWidth
End Enum

''' <summary>
''' The hundreds digit sets the group: 1xx turns right, 2xx turns left and 3xx uses a custom angle.
''' In the right and left groups the last digit 0, 1 or 2 means 90, 180 or 270 degrees, so
''' Left270Degrees is 202. In the custom group, 0 is right and 1 is left.
''' </summary>
Public Enum genmRotateImageType
    Unknown = 0
    Right90Degrees = 100
    Right180Degrees = 101
    Right270Degrees = 102
    Left90Degrees = 200
    Left180Degrees = 201
    Left270Degrees = 202
    RightCustom = 300
    LeftCustom = 301
    ' Aliases of the members above.
    enmRotateImageType_RotateCcw180 = Left180Degrees
    genmRotateImageType_Left180 = Left180Degrees
    Rotate180Left = Left180Degrees
    enmRotateImageType_RotateCcw270 = Left270Degrees
    genmRotateImageType_Left270 = Left270Degrees
    Rotate270Left = Left270Degrees
    genmRotateImageType_Left90 = Left90Degrees
    Rotate90Left = Left90Degrees
    CustomLeft = LeftCustom
    genmRotateImageType_CustomLeft = LeftCustom
    enmRotateImageType_Rotate180 = Right180Degrees
    genmRotateImageType_Right180 = Right180Degrees
    Rotate180Right = Right180Degrees
    enmRotateImageType_Rotate270Cw = Right270Degrees
    genmRotateImageType_Right270 = Right270Degrees
    Rotate270Right = Right270Degrees
    enmRotateImageType_Rotate90Cw = Right90Degrees
    genmRotateImageType_Right90 = Right90Degrees
    ria90Degrees = Right90Degrees
    Rotate90Right = Right90Degrees
    CustomRight = RightCustom
    enmCustomAngle = RightCustom
    genmRotateImageType_CustomRight = RightCustom
End Enum

''' <summary>
''' None and Unknown are both 0. Every key alias, including Kookie, equals CollectionKey (1), and
''' both Hwnd aliases equal HwndIEServer (2).
''' </summary>
Public Enum genmRemoveBrowserBy
    Unknown = 0

    'Closes the browser window based on the key of the collection that contains the specified browser window reference

    CollectionKey = 1

    'Closes the browser window that the IE server window resides in

    HwndIEServer = 2

    'Closes the top-most parent browser window based on Hwnd

    HwndTopParentWindow = 3
    hwndWebBrowser = 4
    ' Aliases of the members above.
    entRemoveBrowserBy_Key = CollectionKey
    gdmRemBrByKey = CollectionKey
    Kookie = CollectionKey
    entRemoveBrowserBy_Hwnd = HwndIEServer
    gdmRemBrByHwnd = HwndIEServer
    entRemoveBrowserBy_hWndTopParentWindow = HwndTopParentWindow
    None = Unknown
End Enum


''' <summary>
''' Every ImageViewer alias shares the value 2 with ImageViewer, so once a value is stored it cannot
''' show which of those names was used.
''' </summary>
Public Enum genmScreenShotImageTarget
    Unknown = 0
    ImageFile = 1
    ImageViewer = 2
    genmImageTargetWindowFull = 3
    ' Aliases of the members above.
    genmScreenShotImageTarget_File = ImageFile
    DefaultImageViewer = ImageViewer
    genmScreenShotImageTarget_FoxtrotImageViewer = ImageViewer
    ImageViewer_FTLite = ImageViewer
End Enum
