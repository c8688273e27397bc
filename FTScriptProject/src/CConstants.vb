' Turns a member of the genmStr enumeration into a string by reflection. The member's name, not
' its number, is used to find a field of the same name on the type MiraRex.modConstants_Strings,
' and that field's value is returned. GetStrValue forwards to GetConst, so both share one lookup
' and one error path. Adding a constant therefore means adding an enum member and a field with an
' identical name. A failed lookup shows a message box, passes the error to PrintDebugMessage and
' returns Nothing.
Imports JalriRel
''' <summary>
''' Exposes the class's public members to COM clients, which create it through the parameterless
''' constructor further down.
''' </summary>
<ComClass()> _
Public Class CConstants
#Region "ENUMERATIONS"
    ''==========================================
    ''ENUMERATION: genmStr
    ''
    ''DESCRIPTION: Strings used in the project
    ''
    ''==========================================
    Public Enum genmStr
        ''' <summary>
        ''' Members are grouped in blocks of 1000. The block's first value names a file, table or
        ''' toolbar group, and the values after it, from base plus one upward, name its fields or
        ''' items; for example, 7000 is the profiles table and 7001 to 7004 are its fields. The
        ''' lookup ignores these numbers and uses only the member name. Every value must still stay
        ''' distinct, because Enum.ToString on a value shared by two members may return either name
        ''' and so read the wrong field.
        ''' </summary>
        gstrFILENAME_FTCONFIGURATION = 1000
        gstrPASSWORD_FTCONFIGURATION = 1001

        gstrSYSACCTNAME_DEFAULTUSER = 2000
        gstrSYSACCTNAME_ADMIN = 2001
        gstrSYSACCTPW_ADMIN = 2002

        ''' <summary>
        ''' The four PREFS blocks from 3000 to 6000 repeat the same seven field suffixes, one block
        ''' per table; only the middle part of each name differs, and each name must match its own
        ''' field exactly.
        ''' </summary>
        gstrTABLE_PREFSBLN = 3000
        gstrFIELD_PREFSBLN_PREFID = 3001
        gstrFIELD_PREFSBLN_PROFILEID = 3002
        gstrFIELD_PREFSBLN_APPID = 3003
        gstrFIELD_PREFSBLN_PREPNAME = 3004
        gstrFIELD_PREFSBLN_PREPVALUE = 3005
        gstrFIELD_PREFSBLN_INSTANTSAVE = 3006
        gstrFIELD_PREFSBLN_PARENTPREFID = 3007

        gstrTABLE_PREFSDATE = 4000
        gstrFIELD_PREFSDATE_PREFID = 4001
        gstrFIELD_PREFSDATE_PROFILEID = 4002
        gstrFIELD_PREFSDATE_APPID = 4003
        gstrFIELD_PREFSDATE_PREPNAME = 4004
        gstrFIELD_PREFSDATE_PREPVALUE = 4005
        gstrFIELD_PREFSDATE_INSTANTSAVE = 4006
        gstrFIELD_PREFSDATE_PARENTPREFID = 4007

        gstrTABLE_PREFSDBL = 5000
        gstrFIELD_PREFSDBL_PREFID = 5001
        gstrFIELD_PREFSDBL_PROFILEID = 5002
        gstrFIELD_PREFSDBL_APPID = 5003
        gstrFIELD_PREFSDBL_PREPNAME = 5004
        gstrFIELD_PREFSDBL_PREPVALUE = 5005
        gstrFIELD_PREFSDBL_INSTANTSAVE = 5006
        gstrFIELD_PREFSDBL_PARENTPREFID = 5007

        gstrTABLE_PREFSLNG = 6000
        gstrFIELD_PREFSLNG_PREFID = 6001
        gstrFIELD_PREFSLNG_PROFILEID = 6002
        gstrFIELD_PREFSLNG_APPID = 6003
        gstrFIELD_PREFSLNG_PREPNAME = 6004
        gstrFIELD_PREFSLNG_PREPVALUE = 6005
        gstrFIELD_PREFSLNG_INSTANTSAVE = 6006
        gstrFIELD_PREFSLNG_PARENTPREFID = 6007

        gstrTABLE_PROFILES = 7000
        gstrFIELD_PROFILES_PROFILEID = 7001
        gstrFIELD_PROFILES_USERNAME = 7002
        gstrFIELD_PROFILES_PROFILETYPE = 7003
        gstrFIELD_PROFILES_ACCESSCODE = 7004

        ''' <summary>
        ''' The six USEROBJPROP blocks from 8000 to 13000 repeat five field suffixes in the same
        ''' way, each block one table with its fields numbered 1 to 5 after the base.
        ''' </summary>
        gstrTABLE_USEROBJPROPBOOL = 8000
        gstrFIELD_USEROBJPROPBOOL_AUTOID = 8001
        gstrFIELD_USEROBJPROPBOOL_GUID = 8002
        gstrFIELD_USEROBJPROPBOOL_PROPERTY_NAME = 8003
        gstrFIELD_USEROBJPROPBOOL_VALUE = 8004
        gstrFIELD_USEROBJPROPBOOL_EXTENDED = 8005

        gstrTABLE_USEROBJPROPDATE = 9000
        gstrFIELD_USEROBJPROPDATE_AUTOID = 9001
        gstrFIELD_USEROBJPROPDATE_GUID = 9002
        gstrFIELD_USEROBJPROPDATE_PROPERTY_NAME = 9003
        gstrFIELD_USEROBJPROPDATE_VALUE = 9004
        gstrFIELD_USEROBJPROPDATE_EXTENDED = 9005

        gstrTABLE_USEROBJPROPDBL = 10000
        gstrFIELD_USEROBJPROPDBL_AUTOID = 10001
        gstrFIELD_USEROBJPROPDBL_GUID = 10002
        gstrFIELD_USEROBJPROPDBL_PROPERTY_NAME = 10003
        gstrFIELD_USEROBJPROPDBL_VALUE = 10004
        gstrFIELD_USEROBJPROPDBL_EXTENDED = 10005

        gstrTABLE_USEROBJPROPIMG = 11000
        gstrFIELD_USEROBJPROPIMG_AUTOID = 11001
        gstrFIELD_USEROBJPROPIMG_GUID = 11002
        gstrFIELD_USEROBJPROPIMG_PROPERTY_NAME = 11003
        gstrFIELD_USEROBJPROPIMG_VALUE = 11004
        gstrFIELD_USEROBJPROPIMG_EXTENDED = 11005

        gstrTABLE_USEROBJPROPLONG = 12000
        gstrFIELD_USEROBJPROPLONG_AUTOID = 12001
        gstrFIELD_USEROBJPROPLONG_GUID = 12002
        gstrFIELD_USEROBJPROPLONG_PROPERTY_NAME = 12003
        gstrFIELD_USEROBJPROPLONG_VALUE = 12004
        gstrFIELD_USEROBJPROPLONG_EXTENDED = 12005

        gstrTABLE_USEROBJPROPSTRING = 13000
        gstrFIELD_USEROBJPROPSTRING_AUTOID = 13001
        gstrFIELD_USEROBJPROPSTRING_GUID = 13002
        gstrFIELD_USEROBJPROPSTRING_PROPERTY_NAME = 13003
        gstrFIELD_USEROBJPROPSTRING_VALUE = 13004
        gstrFIELD_USEROBJPROPSTRING_EXTENDED = 13005

        gstrTABLE_LEBANDS = 14000
        gstrFIELD_LEBANDS_AUTOID = 14001
        gstrFIELD_LEBANDS_PROFILEID = 14002
        gstrFIELD_LEBANDS_USERNAME = 14003
        gstrFIELD_LEBANDS_TOOLBAR = 14004
        gstrFIELD_LEBANDS_POSITION = 14005
        gstrFIELD_LEBANDS_NEWROW = 14006

        gstrTABLE_LEEMULATORKEYS = 15000
        gstrFIELD_LEEMULATORKEYS_AUTOID = 15001
        gstrFIELD_LEEMULATORKEYS_PROFILEID = 15002
        gstrFIELD_LEEMULATORKEYS_USERNAME = 15003
        gstrFIELD_LEEMULATORKEYS_MACHINEID = 15004
        gstrFIELD_LEEMULATORKEYS_EMULATORKEY = 15005

        gstrTABLE_LEFILTERS = 16000
        gstrFIELD_LEFILTERS_AUTOID = 16001
        gstrFIELD_LEFILTERS_PROFILEID = 16002
        gstrFIELD_LEFILTERS_USERNAME = 16003
        gstrFIELD_LEFILTERS_FILTER = 16004

        gstrTABLE_LETEXTSTRINGS = 17000
        gstrFIELD_LETEXTSTRINGS_AUTOID = 17001
        gstrFIELD_LETEXTSTRINGS_PROFILEID = 17002
        gstrFIELD_LETEXTSTRINGS_USERNAME = 17003
        gstrFIELD_LETEXTSTRINGS_TEXT_OLD = 17004
        gstrFIELD_LETEXTSTRINGS_TEXTSTRING = 17005

        gstrTABLE_LETOOLBARS = 18000
        gstrFIELD_LETOOLBARS_AUTOID = 18001
        gstrFIELD_LETOOLBARS_PROFILEID = 18002
        gstrFIELD_LETOOLBARS_USERNAME = 18003
        gstrFIELD_LETOOLBARS_TOOLBAR = 18004
        gstrFIELD_LETOOLBARS_CONTROLKEY = 18005
        gstrFIELD_LETOOLBARS_POSITION = 18006

        ''' <summary>
        ''' The table member here uses LEUSERPREFS while its fields use LEPREFS. Each member is
        ''' looked up by its own name, so the matching fields must carry these exact spellings.
        ''' </summary>
        gstrTABLE_LEUSERPREFS = 19000
        gstrFIELD_LEPREFS_AUTOID = 19001
        gstrFIELD_LEPREFS_PROFILEID = 19002
        gstrFIELD_LEPREFS_USERNAME = 19003
        gstrFIELD_LEPREFS_ADD_CHK_SCREEN = 19004
        gstrFIELD_LEPREFS_ADD_POS_CURSOR = 19005
        gstrFIELD_LEPREFS_CLR_INP_INHIB = 19006
        gstrFIELD_LEPREFS_FIELD_EXIT = 19007
        gstrFIELD_LEPREFS_VIEW_DB_CENTER = 19008
        gstrFIELD_LEPREFS_VIEW_SCRIPT_CENTER = 19009
        gstrFIELD_LEPREFS_DB_REPORT_FONT_NAME = 19010
        gstrFIELD_LEPREFS_DB_REPORT_FONT_SIZE = 19011
        gstrFIELD_LEPREFS_DB_REPORT_FONT_BOLD = 19012
        gstrFIELD_LEPREFS_DB_REPORT_FONT_ITALIC = 19013
        gstrFIELD_LEPREFS_FIELDS_USED_FONT_NAME = 19014
        gstrFIELD_LEPREFS_FIELDS_USED_FONT_SIZE = 19015
        gstrFIELD_LEPREFS_FIELDS_USED_FONT_BOLD = 19016
        gstrFIELD_LEPREFS_FIELDS_USED_FONT_ITALIC = 19017
        gstrFIELD_LEPREFS_SUMMARY_REPORT_FONT_NAME = 19018
        gstrFIELD_LEPREFS_SUMMARY_REPORT_FONT_SIZE = 19019
        gstrFIELD_LEPREFS_SUMMARY_REPORT_FONT_BOLD = 19020
        gstrFIELD_LEPREFS_SUMMARY_REPORT_FONT_ITALIC = 19021
        gstrFIELD_LEPREFS_PRINT_SCRIPT_FONT_NAME = 19022
        gstrFIELD_LEPREFS_PRINT_SCRIPT_FONT_SIZE = 19023
        gstrFIELD_LEPREFS_PRINT_SCRIPT_FONT_BOLD = 19024
        gstrFIELD_LEPREFS_PRINT_SCRIPT_FONT_ITALIC = 19025
        gstrFIELD_LEPREFS_PRINT_SCREEN_FONT_NAME = 19026
        gstrFIELD_LEPREFS_PRINT_SCREEN_FONT_SIZE = 19027
        gstrFIELD_LEPREFS_PRINT_SCREEN_FONT_BOLD = 19028
        gstrFIELD_LEPREFS_PRINT_SCREEN_FONT_ITALIC = 19029
        gstrFIELD_LEPREFS_REM_CHK_SCRN = 19030
        gstrFIELD_LEPREFS_REM_POS_CURSOR = 19031
        gstrFIELD_LEPREFS_REM_POS_RELATIVE = 19032
        gstrFIELD_LEPREFS_REM_SEND_WOUT_CLR = 19033
        gstrFIELD_LEPREFS_REM_SET_MARK = 19034
        gstrFIELD_LEPREFS_RETRY_CHK_SCREEN = 19035
        gstrFIELD_LEPREFS_CHK_SCREEN_LEN = 19036
        gstrFIELD_LEPREFS_RETRY_CHK_SCREEN_TIME = 19037
        gstrFIELD_LEPREFS_RETRY_CHK_SCREEN_TIME_INTERVAL = 19038
        gstrFIELD_LEPREFS_RETRY_CHK_SCREEN_WAIT_FOR_REDRAW = 19039
        gstrFIELD_LEPREFS_UNISYS_ENTER = 19040
        gstrFIELD_LEPREFS_UNISYS_ENTER_MAX_TIME = 19041
        gstrFIELD_LEPREFS_ADD_NEXT_SCRIPT = 19042
        gstrFIELD_LEPREFS_AUTOLOAD_VARS = 19043
        gstrFIELD_LEPREFS_BEEP_CTL_KEY_STOP = 19044
        gstrFIELD_LEPREFS_BEEP_SCRPT_FIN = 19045
        gstrFIELD_LEPREFS_BEEP_SCRPT_WAIT = 19046
        gstrFIELD_LEPREFS_COMMAND_LINE = 19047
        gstrFIELD_LEPREFS_DBASE_PATH = 19048
        gstrFIELD_LEPREFS_DBASE_TYPE = 19049
        gstrFIELD_LEPREFS_DEF_DATE_FORMAT = 19050
        gstrFIELD_LEPREFS_DEF_DATE_SEP = 19051
        gstrFIELD_LEPREFS_DOUBLE_CLICK = 19052
        gstrFIELD_LEPREFS_EMAIL_ADDRESS = 19053
        gstrFIELD_LEPREFS_EMAIL_NOTIFY = 19054
        gstrFIELD_LEPREFS_FIELDNAMES_IN_FRST_REC = 19055
        gstrFIELD_LEPREFS_NEG_FORMAT = 19056
        gstrFIELD_LEPREFS_NUM_VARS = 19057
        gstrFIELD_LEPREFS_PAUSE_LEN = 19058
        gstrFIELD_LEPREFS_PROJECT_PATH = 19059
        gstrFIELD_LEPREFS_REM_ADD_NEXT_SCRPT = 19060
        gstrFIELD_LEPREFS_REM_CALC = 19061
        gstrFIELD_LEPREFS_REM_CLR_LOG_TXT = 19062
        gstrFIELD_LEPREFS_REM_DEL_SCRPT = 19063
        gstrFIELD_LEPREFS_REM_MARK_UNMARK = 19064
        gstrFIELD_LEPREFS_REM_SAVE_BEF_CLOSE = 19065
        gstrFIELD_LEPREFS_REM_SEND_NOW = 19066
        gstrFIELD_LEPREFS_REM_STOP_RUN = 19067
        gstrFIELD_LEPREFS_REPORT_PATH = 19068
        gstrFIELD_LEPREFS_RETRY_SCRPT_SRCH = 19069
        gstrFIELD_LEPREFS_RETRY_SCRPT_SRCH_MAX_TIME = 19070
        gstrFIELD_LEPREFS_RETRY_SCRPT_SRCH_TIME_INTERVAL = 19071
        gstrFIELD_LEPREFS_RETRY_SCRPT_SRCH_WAIT_FOR_REDRAW = 19072
        gstrFIELD_LEPREFS_RPM_CALC_OPT = 19073
        gstrFIELD_LEPREFS_RPM_RECS = 19074
        gstrFIELD_LEPREFS_RUN_DELAY = 19075
        gstrFIELD_LEPREFS_RUN_SPEED = 19076
        gstrFIELD_LEPREFS_SAVEVARSWFOLDER = 19077
        gstrFIELD_LEPREFS_SCRIPT_PATH = 19078
        gstrFIELD_LEPREFS_SEND_ONE_EMAIL = 19079
        gstrFIELD_LEPREFS_SHOW_ALL_KEYS = 19080
        gstrFIELD_LEPREFS_SHOW_DAILY_TIP = 19081
        gstrFIELD_LEPREFS_SHOW_GREEN_BAR = 19082
        gstrFIELD_LEPREFS_SHOW_FIELDNAME_TIPS = 19083
        gstrFIELD_LEPREFS_SHOW_ICONS_IN_LIST = 19084
        gstrFIELD_LEPREFS_SHOW_MSGS = 19085
        gstrFIELD_LEPREFS_SHOW_SCRIPTITEM_TIPS = 19086
        gstrFIELD_LEPREFS_SLI_IMAGE = 19087
        gstrFIELD_LEPREFS_SORT_FIELDNAMES = 19088
        gstrFIELD_LEPREFS_SORT_ORDER = 19089
        gstrFIELD_LEPREFS_TEMPLATE_PATH = 19090
        gstrFIELD_LEPREFS_TOOLBAR = 19091
        gstrFIELD_LEPREFS_TRIM_EXCEL_TXT_FLDS = 19092
        gstrFIELD_LEPREFS_USE_VAR_NICKS_FOR_CSV = 19093
        gstrFIELD_LEPREFS_USE_HOMEPAGE = 19094
        gstrFIELD_LEPREFS_Y2K_PIVOT_DATE = 19095

        ''' <summary>
        ''' A second file and password pair opens this block at 20000, in the same pattern as 1000
        ''' and 1001, and its table follows at 21000.
        ''' </summary>
        gstrFILENAME_FTGLOBALS = 20000
        gstrPASSWORD_FTGLOBALS = 20001

        gstrTABLE_GLOBALS = 21000
        gstrFIELD_GLOBALS_AUTOID = 21001
        gstrFIELD_GLOBALS_REQUIRELOGINS = 21002
        gstrFIELD_GLOBALS_HLLAPILOGPATH = 21003
        gstrFIELD_GLOBALS_EVENTLOGPATH = 21004
        gstrFIELD_GLOBALS_DAYSMESSAGES = 21005
        gstrFIELD_GLOBALS_DATELASTMESSGEDELETED = 21006
        gstrFIELD_GLOBALS_EMAILADDRESS = 21007
        gstrFIELD_GLOBALS_EMAILPROFILE = 21008
        gstrFIELD_GLOBALS_EMAILNOTIFY = 21009
        gstrFIELD_GLOBALS_SENDONEEMAIL = 21010
        gstrFIELD_GLOBALS_SHOWMSGS = 21011
        gstrFIELD_GLOBALS_AUTHMETHOD = 21012

        ''' <summary>
        ''' This block holds only a file name with no password member. The tables at 23000 through
        ''' 27000 have no file member of their own in this enumeration.
        ''' </summary>
        gstrFILENAME_FTSYSTEM = 22000

        gstrTABLE_HISTORY = 23000
        gstrFIELD_HISTORY_HISTORYID = 23001
        gstrFIELD_HISTORY_SESSIONHISTORYID = 23002
        gstrFIELD_HISTORY_EVENTTYPE = 23003
        gstrFIELD_HISTORY_TIMESTAMP = 23004
        gstrFIELD_HISTORY_EVENTID = 23005
        gstrFIELD_HISTORY_EVENTDESCRIPTION = 23006
        gstrFIELD_HISTORY_EVENTDETAIL1 = 23007
        gstrFIELD_HISTORY_EVENTDETAIL2 = 23008

        gstrTABLE_SESSIONS = 24000
        gstrFIELD_SESSIONS_ID = 24001
        gstrFIELD_SESSIONS_SESSIONID = 24002
        gstrFIELD_SESSIONS_SESSIONHISTORYID = 24003
        gstrFIELD_SESSIONS_WORKSTATION = 24004
        gstrFIELD_SESSIONS_DOMAIN = 24005
        gstrFIELD_SESSIONS_IPADDRESS = 24006
        gstrFIELD_SESSIONS_APPUSERNAME = 24007
        gstrFIELD_SESSIONS_WINDOWSUSERNAME = 24008
        gstrFIELD_SESSIONS_APPLICATION = 24009
        gstrFIELD_SESSIONS_VERSION = 24010
        gstrFIELD_SESSIONS_PROJECT = 24011
        gstrFIELD_SESSIONS_CURRENTTASK = 24012
        gstrFIELD_SESSIONS_DATABASE = 24013
        gstrFIELD_SESSIONS_RUNSTATUS = 24014
        gstrFIELD_SESSIONS_SPEEDPERMIN = 24015
        gstrFIELD_SESSIONS_RECSREMAINING = 24016
        gstrFIELD_SESSIONS_TIMEREMAINING = 24017
        gstrFIELD_SESSIONS_SESSIONSTARTTIME = 24018
        gstrFIELD_SESSIONS_OSNAME = 24019
        gstrFIELD_SESSIONS_OSVERSION = 24020
        gstrFIELD_SESSIONS_BROWSERNAME = 24021
        gstrFIELD_SESSIONS_BROWSERVERSION = 24022
        gstrFIELD_SESSIONS_LASTREPORTED = 24023

        gstrTABLE_SESSIONHISTORY = 25000
        gstrFIELD_SESSIONHISTORY_SESSIONHISTORYID = 25001
        gstrFIELD_SESSIONHISTORY_SESSIONID = 25002
        gstrFIELD_SESSIONHISTORY_WORKSTATION = 25003
        gstrFIELD_SESSIONHISTORY_DOMAIN = 25004
        gstrFIELD_SESSIONHISTORY_IPADDRESS = 25005
        gstrFIELD_SESSIONHISTORY_APPUSERNAME = 25006
        gstrFIELD_SESSIONHISTORY_WINDOWSUSERNAME = 25007
        gstrFIELD_SESSIONHISTORY_APPLICATION = 25008
        gstrFIELD_SESSIONHISTORY_VERSION = 25009
        gstrFIELD_SESSIONHISTORY_OSNAME = 25010
        gstrFIELD_SESSIONHISTORY_OSVERSION = 25011
        gstrFIELD_SESSIONHISTORY_BROWSERNAME = 25012
        gstrFIELD_SESSIONHISTORY_BROWSERVERSION = 25013
        gstrFIELD_SESSIONHISTORY_SESSIONSTARTTIME = 25014
        gstrFIELD_SESSIONHISTORY_SESSIONENDTIME = 25015
        gstrFIELD_SESSIONHISTORY_LEGACY = 25016

        gstrTABLE_MESSAGES = 26000
        gstrFIELD_MESSAGES_TITLE = 26001
        gstrFIELD_MESSAGES_MESSAGE = 26002
        gstrFIELD_MESSAGES_TIME = 26003
        gstrFIELD_MESSAGES_SESSIONID = 26004

        gstrTABLE_USERS = 27000
        gstrFIELD_USERS_USERNAME = 27001
        gstrFIELD_USERS_PASSWORD = 27002

        ''' <summary>
        ''' From 28000 the members name toolbars, and from 29000 toolbar buttons, rather than
        ''' database fields, yet they resolve through the same name lookup.
        ''' </summary>
        gstrTOOLBAR_CONTROL_KEYS = 28000
        gstrTOOLBAR_BASIC = 28001
        gstrTOOLBAR_SCRIPTING = 28002
        gstrTOOLBAR_FORMATTING = 28003
        gstrTOOLBAR_VARIABLES = 28004
        gstrTOOLBAR_LOGICAL_CONTROLKEYS = 28005
        gstrTOOLBAR_POSITIONING = 28006

        gstrTOOLBAR_BTN_CONTROLKEYS = 29000
        gstrTOOLBAR_BTN_POSITIONCURSOR = 29001
        gstrTOOLBAR_BTN_DELETESCRIPTITEM = 29002
        gstrTOOLBAR_BTN_CHECKSCREEN = 29003
        gstrTOOLBAR_BTN_ENTERTEXTORNUMBER = 29004
        gstrTOOLBAR_BTN_ENTER = 29005
        gstrTOOLBAR_BTN_SCRIPTRETURN = 29006
        gstrTOOLBAR_BTN_SCRIPTRETURNMAIN = 29007
        gstrTOOLBAR_BTN_SCRIPTEXIT = 29008
        gstrTOOLBAR_BTN_FORMATNUMBER = 29009
        gstrTOOLBAR_BTN_FORMATDATE = 29010
        gstrTOOLBAR_BTN_PARTOFFIELD = 29011
        gstrTOOLBAR_BTN_CALCULATIONS = 29012
        gstrTOOLBAR_BTN_VARIABLES = 29013
        gstrTOOLBAR_BTN_SCRIPTRESETVARIABLES = 29014
        gstrTOOLBAR_BTN_SCRIPTSAVEVARIABLES = 29015
        gstrTOOLBAR_BTN_SCRIPTRESTOREVARIABLES = 29016
        gstrTOOLBAR_BTN_SCRIPTCOMPARE = 29017
        gstrTOOLBAR_BTN_SCRIPTSEARCH = 29018
        gstrTOOLBAR_BTN_SCRIPTIFPOSITION = 29019
        gstrTOOLBAR_BTN_SCRIPTIFRECORD = 29020
        gstrTOOLBAR_BTN_SEPARATOR = 29021
        gstrTOOLBAR_BTN_COMMENT = 29022
        gstrTOOLBAR_BTN_SCRIPTWAIT = 29023
        gstrTOOLBAR_BTN_SCRIPTCOPY = 29024
        gstrTOOLBAR_BTN_PAUSE = 29025
        gstrTOOLBAR_BTN_BACKTAB = 29026
        gstrTOOLBAR_BTN_POSITIONRELATIVE = 29027
        gstrTOOLBAR_BTN_FIELDEXIT = 29028
        gstrTOOLBAR_BTN_SETMARK = 29029
        gstrTOOLBAR_BTN_GOTOMARK = 29030
        gstrTOOLBAR_BTN_HOME = 29031
        gstrTOOLBAR_BTN_CLEARSCREEN = 29032
        gstrTOOLBAR_BTN_LEFT = 29033
        gstrTOOLBAR_BTN_RIGHT = 29034

        gstrTABLE_LEEMULATORS = 30000
        ''' <summary>
        ''' The table part of this member's name is LEEMULATORSS. Lookups match names character for
        ''' character, so the field read for it must use that same spelling.
        ''' </summary>
        gstrFIELD_LEEMULATORSS_AUTOID = 30001
        gstrFIELD_LEEMULATORS_MACHINEID = 30002
        gstrFIELD_LEEMULATORS_AUTOCONNECT = 30003
        gstrFIELD_LEEMULATORS_DEFSHORTNAME = 30004
        gstrFIELD_LEEMULATORS_EMULATORTYPE = 30005
        gstrFIELD_LEEMULATORS_EXEPATH = 30006
        gstrFIELD_LEEMULATORS_EXTWAIT = 30007
        gstrFIELD_LEEMULATORS_EXTWAITTIME = 30008
        gstrFIELD_LEEMULATORS_HLLAPIDLL = 30009
        gstrFIELD_LEEMULATORS_HLLAPIPATH = 30010
        gstrFIELD_LEEMULATORS_HLLAPITYPE = 30011
        gstrFIELD_LEEMULATORS_KEY = 30012
        gstrFIELD_LEEMULATORS_PCOMM4 = 30013
        gstrFIELD_LEEMULATORS_PUBLICNAME = 30014
        gstrFIELD_LEEMULATORS_STARTFUNCT = 30015

        gstrTABLE_LEDLLS = 31000
        gstrFIELD_LEDLLS_AUTOID = 31001
        gstrFIELD_LEDLLS_MACHINEID = 31002
        gstrFIELD_LEDLLS_DLL = 31003

    End Enum

#End Region

    ''' <summary>
    ''' A public constructor with no arguments lets COM clients create the class. The class holds no
    ''' state, so every instance gives the same results.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#Region "PUBLIC PROPERTIES"
    ''************************************************
    ''PROPERTY: GetStrValue()
    ''
    ''DESCRIPTION: Returns the string associated with
    ''            the passed value
    ''
    ''ARGUMENTS:  venmConstant - genmStr, the constant
    ''                           to look up
    ''
    ''ASSUMPTIONS: None
    ''************************************************
    Public ReadOnly Property GetStrValue(ByVal venmConstant As genmStr) As String
        Get
            ' Forwards to GetConst, so reading this property can raise the same message box and
            ' yields Nothing on failure. As a read-only property with an argument, it reads like
            ' an indexed value to callers.
            GetStrValue = GetConst(venmConstant)
        End Get
    End Property
#End Region

#Region "PUBLIC METHODS"
    ''' <summary>
    ''' Example: GetConst(genmStr.gstrFIELD_PROFILES_USERNAME) takes the name
    ''' "gstrFIELD_PROFILES_USERNAME" (not 7002), finds that field on modConstants_Strings, reads it
    ''' and returns it as a String.
    ''' </summary>
    Public Function GetConst(ByVal venmConstant As genmStr) As String
        ' From here on, any runtime error in the lookup, including a missing field, jumps to
        ' Error_Handler instead of reaching the caller.
        On Error GoTo Error_Handler
        Dim lobjTempValue As New Object
        Dim lobjValue As New Object

        'get the module that holds the constants
        lobjTempValue = GetType(MiraRex.modConstants_Strings)
        ' lobjTempValue is typed Object, so GetField and GetValue are bound late, at run time.
        ' ToString gives the member's name; a value with no member, such as CType(27005, genmStr),
        ' gives "27005" instead. GetField(String) finds only public fields, matches
        ' case-sensitively and returns Nothing when none fits, which makes the next call raise an
        ' error.
        lobjTempValue = lobjTempValue.GetField(venmConstant.ToString)
        'retrieve the value
        lobjValue = lobjTempValue.GetValue(Me)
        ' CStr converts whatever type the field holds, so a numeric field comes back as its text.
        ' A value CStr cannot convert sends control to Error_Handler.
        GetConst = CStr(lobjValue)
        ' Switches the handler off once the result is set, so nothing after this point is routed
        ' to Error_Handler.
        On Error GoTo 0

        ' Without this exit, the successful path would fall through into Error_Handler and show
        ' the error message after every lookup.
        Exit Function

' GetConst is never assigned on this path, so the caller receives Nothing, the default for String.
Error_Handler:
        ' The message names the member as ToString gives it, which is the bare number when the
        ' value has no member in the enumeration.
        MsgBox("Unable to retrieve constant '" & _
            venmConstant.ToString & "'.", MsgBoxStyle.Critical, "Error")
        ' Err still holds the failing call's number and description here, because nothing since
        ' the jump has cleared it. They are passed on with the current method after the user has
        ' been told.
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        ' This leaves the function after one report rather than continuing with the statement
        ' after the one that failed.
        Exit Function
    End Function
#End Region
End Class
