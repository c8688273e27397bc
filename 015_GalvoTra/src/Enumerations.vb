Public Enum genmFunctionCategory
    MSScriptEngine
    ValreLix
    ' Meanings the parts name that the members above did not hold.
    Common = 2
    Custom = 3
    Expression = 4
    Special = 5
End Enum

Public Enum genmFunctionGroups
    Unknown
    Conversion
    DataTime
    Logic
    Math
    Text
    Translation
    ' Meanings the parts name that the members above did not hold.
    ConversionFunctions = 7
    DateTimeFunctions = 8
    LogicalFunctions = 9
    MathFunctions = 10
    StateFunctions = 11
    TextFunctions = 12
End Enum

Public Enum genmFunctionParamType
    Unknown
    CString
    CFormula
    CFunction
    ' Meanings the parts name that the members above did not hold.
    fptConstant = 4
    fptNativeFunction = 5
    fptPropertyFunction = 6
    fptUndefined = 7
End Enum

Public Enum genmFlipImageType
    Unknown = 0
    FlipHorizontally = 1
    FlipVertically = 2
    ''' <summary>
    ''' 3 equals FlipHorizontally Or FlipVertically (1 Or 2).
    ''' </summary>
    FlipHorizontallyAndVertically = 3
    ' Meanings the parts name that the members above did not hold.
    fitVertical = 4
    genmFlipImageType_BOTH = 5
    genmFlipImageType_HORIZONTAL = 6
    HorizontalFlip = 7
    RotateImage = 8
    VerticalFlip = 9
    ' Other names the parts use for the members above; each reads back as that member.
    genmFlipImageType_VERTICAL = fitVertical
    enmFlipImageType_Horizontally = FlipHorizontally
    enmFlipImageType_HorizontallyAndVertically = FlipHorizontallyAndVertically
    enmFlipImageType_Vertically = FlipVertically
End Enum

''' <summary>
''' The values are implicit (Unknown = 0 up to EnterpriseEdition = 6). Reordering or inserting
''' members changes the number of every later member.
''' </summary>
Public Enum genmFoxtrotProductLevel
    Unknown
    Custom
    DesktopEdition
    ProEdition1
    ProEdition3
    ProEditionUnlimited
    EnterpriseEdition
End Enum

''' <summary>
''' The numbering has gaps: 6, 13 to 19, 29, 30 and 33 have no name. Casting an integer to this type
''' can give a value no member matches, so a Select Case on it needs a Case Else.
''' </summary>
Public Enum genmHLLAPIReturnCode
    'Generic Return Codes
    WHLLOK = 0
    ''' <summary>
    ''' Several codes share a number (1, 2 and 4 each have two names), so a returned value cannot
    ''' tell those names apart. Its meaning depends on which function produced it, and converting
    ''' the value to text shows only one of the names.
    ''' </summary>
    WHLLBLOCKNOTAVAIL = 1
    WHLLNOTCONNECTED = 1
    WHLLPARAMETERERROR = 2
    WHLLBLOCKIDINVALID = 2
    WHLLFTXCOMPLETE = 3
    WHLLPSBUSY = 4
    WHLLFTXSEGMENTED = 4
    WHLLINHIBITED = 5
    WHLLTRUNCATED = 7
    WHLLNOTAVAILABLE = 8
    WHLLSYSERROR = 9
    WHLLNOTSUPPORTED = 10
    WHLLUNAVAILABLE = 11
    WHLLSENDED = 12

    'Keyboard Return Codes
    WHLLUNDEFINEDKEY = 20
    WHLLOIAUPDATE = 21
    WHLLPSUPDATE = 22
    WHLLBOTHUPDATE = 23

    'Copy Presentation Space Return Codes
    WHLLNOFIELD = 24

    'Copy from Field to String Return Codes
    WHLLNOKEYSTROKES = 25

    'Cursor Position Return Codes
    WHLLPSCHANGED = 26

    'File Transfer Return Codes
    WHLLFTXABORTED = 27

    'Copy from String to Field Codes
    WHLLZEROLENFIELD = 28

    'Keystroke Intercept Return Codes
    WHLLKEYOVERFLOW = 31

    'Communication Status Return Codes
    WHLLSFACONN = 32

    'Application Close Intercept
    WHLLTRANCANCLI = 34
    WHLLTRANCANCL = 35
    WHLLHOSTCLOST = 36
    WHLLOKDISABLED = 37

    'SNA State Changes
    WHLLNOTCOMPLETE = 38
    WHLLSFDDM = 39
    WHLLSFDPEND = 40

    'Keystroke Intercept Return Codes
    WHLLBUFFINUSE = 41
    WHLLNOMATCH = 42
    WHLLLOCKERROR = 43

    'ShortNames Return Codes
    WHLLINVALIDFUNCTIONNUM = 301
    WHLLFILENOTFOUND = 302
    WHLLACCESSDENIED = 305
    WHLLMEMORY = 308
    WHLLINVALIDENVIRONMENT = 310
    WHLLINVALIDFORMAT = 311

    ''' <summary>
    ''' These two sit apart from the 300 range, at 9998 and 9999.
    ''' </summary>
    WHLLINVALIDPSID = 9998
    WHLLINVALIDRC = 9999

    'WE/WD Advanced Features Return Codes
    WHLLREADY = &HF000
    ''' <summary>
    ''' This block starts at &amp;HF000, which is 61440, far above the other codes. The block runs
    ''' up to &amp;HF004 = 61444.
    ''' </summary>
    WHLLINVALID = &HF001
    WHLLCANCEL = &HF002
    WHLLSYSNOTREADY = &HF003
    WHLLVERNOTSUPPORTED = &HF004

    ' Meanings the parts name that the members above did not hold.
    genmHllapiReturnCodeInvalidLink = 61445
    genmHllapiReturnCodeSessionBusy = 61446
    genmHllapiReturnCodeSessionLocked = 61447
    genmHllapiReturnCodeSuccessful = 61448
    genmHllapiReturnCodeSystemBusy = 61449
    genmHllapiReturnCodeSystemError = 61450
    gintRETURN_CODE_OIA_NOT_AVAILABLE = 61451
    gintRETURN_CODE_SUCCESS = 61452
    InputInhibited = 61453
    InvalidAnnounceMode = 61454
    ReturnCode_STATUS_SUCCESSFUL = 61455
End Enum

Public Enum genmHostType
    Unknown
    IBM3270
    IBM5250
    Tandem
    UnisysA
    Unisys1100
    Unix
    ' Meanings the parts name that the members above did not hold.
    genmHost3270 = 7
    genmHostD200 = 8
    genmHostDecVT = 9
    genmHostHP = 10
    genmHostOS400 = 11
    genmHostVIP = 12
    gintHostTypeAS400 = 13
    gintHostTypeMainframe = 14
    gintHostTypeNull = 15
    Manual = 16
    NONE = 17
    tn3270 = 18
    tn5250 = 19
    Visionware = 20
    vt3270 = 21
    Zephyr = 22
    ' Other names the parts use for the members above; each reads back as that member.
    gintHostTypeTandem = Tandem
    gintHostTypeUnix = Unix
    genmHostUnknown = Unknown
End Enum

Public Enum genmHTMLDocStatus
    DocReady
    DocLoading
End Enum

''' <summary>
''' The numbering differs from genmHTMLEventType: OnKeyDown is 1 here and 4 there. A value therefore
''' cannot be cast from one type to the other.
''' </summary>
Public Enum genmHTMLDocEvent
    Unknown
    OnKeyDown
    OnKeyPress
    OnKeyUp
End Enum

Public Enum genmHTMLDocumentClassType
    Unknown
    WithoutOnClick
    WithOnClick
    WithoutClickOrFocus
    ' Meanings the parts name that the members above did not hold.
    gintHTMLDocumentClass_ScriptTargeting = 4
    NULL_TYPE = 5
End Enum

Public Enum genmHTMLEventType
    Unknown
    OnClick
    OnFocusIn
    OnFocusOut
    OnKeyDown
    OnKeyPress
    OnKeyUp
    OnMouseDown
    OnMouseMove
    OnMouseOver
    OnMouseUp
    ' Meanings the parts name that the members above did not hold.
    eHEClick = 11
    eHEFocusIn = 12
    eHEFocusOut = 13
    eHEKeyDown = 14
    eHEKeyPress = 15
    eHEKeyUp = 16
    eHEMouseDown = 17
    eHEMouseMove = 18
    eHEMouseOver = 19
    eHEMouseUp = 20
    gevntHTMLEventType_Click = 21
    gevntHTMLEventType_FocusIn = 22
    gevntHTMLEventType_FocusOut = 23
    gevntHTMLEventType_KeyDown = 24
    gevntHTMLEventType_KeyPress = 25
    gevntHTMLEventType_KeyUp = 26
    gevntHTMLEventType_MouseDown = 27
    gevntHTMLEventType_MouseMove = 28
    gevntHTMLEventType_MouseOver = 29
    gevntHTMLEventType_MouseUp = 30
    heOnClick = 31
    heOnFocusIn = 32
    heOnFocusOut = 33
    heOnKeyDown = 34
    heOnKeyPress = 35
    heOnKeyUp = 36
    heOnMouseDown = 37
    heOnMouseMove = 38
    heOnMouseOver = 39
    heOnMouseUp = 40
    hetClick = 41
    hetFocusIn = 42
    hetFocusOut = 43
    hetKeyDown = 44
    hetKeyPress = 45
    hetKeyUp = 46
    hetMouseDown = 47
    hetMouseMove = 48
    hetMouseOver = 49
    hetMouseUp = 50
    htmlIHTMLEventObj = 51
    htmlOnreadystatechange = 52
    ' Other names the parts use for the members above; each reads back as that member.
    Click = hetClick
    FocusIn = hetFocusIn
    FocusOut = hetFocusOut
    KeyDown = hetKeyDown
    KeyPress = hetKeyPress
    KeyUp = hetKeyUp
    MouseDown = hetMouseDown
    MouseMove = hetMouseMove
    MouseOver = hetMouseOver
    MouseUp = hetMouseUp
    genmHTMLEventType_OnClick = OnClick
    gHTMLEventType_OnClick = OnClick
    htmlOnclick = OnClick
    genmHTMLEventType_OnFocusIn = OnFocusIn
    gHTMLEventType_OnFocusIn = OnFocusIn
    genmHTMLEventType_OnFocusOut = OnFocusOut
    gHTMLEventType_OnFocusOut = OnFocusOut
    genmHTMLEventType_OnKeyDown = OnKeyDown
    gHTMLEventType_OnKeyDown = OnKeyDown
    genmHTMLEventType_OnKeyPress = OnKeyPress
    gHTMLEventType_OnKeyPress = OnKeyPress
    genmHTMLEventType_OnKeyUp = OnKeyUp
    gHTMLEventType_OnKeyUp = OnKeyUp
    genmHTMLEventType_OnMouseDown = OnMouseDown
    gHTMLEventType_OnMouseDown = OnMouseDown
    genmHTMLEventType_OnMouseMove = OnMouseMove
    gHTMLEventType_OnMouseMove = OnMouseMove
    genmHTMLEventType_OnMouseOver = OnMouseOver
    gHTMLEventType_OnMouseOver = OnMouseOver
    genmHTMLEventType_OnMouseUp = OnMouseUp
    gHTMLEventType_OnMouseUp = OnMouseUp
End Enum

''' <summary>
''' No member is 0, so an unset variable of this type matches no member.
''' </summary>
Public Enum genmFileNameParts
    FileName = 1
    FileExt = 2
    ''' <summary>
    ''' The members are bit values: FileNameAndExt is 1 + 2 = 3 and FileNameAndPath is 1 + 4 = 5.
    ''' Path with extension (6) and all three parts (7) have no name but are still valid
    ''' combinations. Test a part with And, e.g. (value And FilePath) &lt;&gt; 0. Without the Flags
    ''' attribute, an unnamed combination prints as its number.
    ''' </summary>
    FileNameAndExt = FileName + FileExt
    FilePath = 4
    FileNameAndPath = FileName + FilePath
End Enum

Public Enum genmFileFolderItemListType
    FilesOnly = 1
    FoldersOnly = 2
    ''' <summary>
    ''' FilesAndFolders is 1 + 2 = 3, so testing it with And against FilesOnly or FoldersOnly is
    ''' nonzero in both cases.
    ''' </summary>
    FilesAndFolders = FilesOnly + FoldersOnly
    ' Meanings the parts name that the members above did not hold.
    eAllFilesAndFolders = 4
    genmFileFolderItemListType_Files = 5
    genmFileFolderItemListType_Folders = 6
    ' Other names the parts use for the members above; each reads back as that member.
    eFilesOnly = FilesOnly
    eFoldersOnly = FoldersOnly
End Enum

''' <summary>
''' Because Custom is -1, Unknown is 0 and the rest count up from AllFiles = 1 in written order.
''' Inserting a member here shifts the number of every member after it.
''' </summary>
Public Enum genmFileType
    Custom = -1
    Unknown
    AllFiles
    ExcelFiles
    TextFiles
    CSVFiles
    WordDocuments
    BitmapFiles
    JPEG
    GIF
    TIFF
    PNG
    AllPictureFiles
    PDF
    ZIP
    PowerpointPresentation
    AccessFiles
    ' Meanings the parts name that the members above did not hold.
    genmAllPictures = 16
    genmBMP = 17
    genmCommaDelimitedFiles = 18
    genmNone = 19
    genmPDFFiles = 20
    genmPowerPointFiles = 21
    genmWordFiles = 22
    genmZipFiles = 23
    ' Other names the parts use for the members above; each reads back as that member.
    genmAccessFiles = AccessFiles
    genmAllFiles = AllFiles
    genmCustom = Custom
    genmExcelFiles = ExcelFiles
    genmGIF = GIF
    genmJPEG = JPEG
    genmPNG = PNG
    genmTextFiles = TextFiles
    genmTIFF = TIFF
End Enum

Public Enum genmFrameNameMethod
    BasedOnActionVersion
    DocsFirstChildFrameName
    DocsOwnerFrameName
    ' Meanings the parts name that the members above did not hold.
    FULL = 3
    gFNM_Exact = 4
    gFNM_First = 5
    gFNM_OnlyIfSingle = 6
    nmDefault = 7
End Enum

''' <summary>
''' Legacy is 99 here but 1 in genmHistoryEventCategory, so the two Legacy members do not convert
''' into each other.
''' </summary>
Public Enum genmHistoryEventType
    Unknown
    Information
    Warning
    [Alert]
    ''' <summary>
    ''' Error is a Visual Basic keyword, hence the brackets.
    ''' </summary>
    [Error]
    Configuration
    Legacy = 99
    ' Meanings the parts name that the members above did not hold.
    gintHET_None = 100
End Enum

Public Enum genmHistoryEventCategory
    Unknown
    Legacy
    Core
    Admin
    License
    Security
    Application
    Project
    Database
    RunStatus
    ' Meanings the parts name that the members above did not hold.
    gintHEC_None = 10
End Enum

''' <summary>
''' The codes are grouped by range: 1000s for export, purge and legacy events; 2000s for
''' configuration, licence activation and users; 3000s for licence use; 4000s for login; 5000s for
''' the application and sites; 6000s for projects; 7000s for data; 8000s for run state; 9000s for
''' corruption and recovery. Every member sets its number explicitly, so adding one does not move
''' the others.
''' </summary>
Public Enum genmHistoryEventID
    Unknown
    
    'Misc
    HistoryExported = 1001
    
    'Purge History
    PurgedAllHistory = 1002
    PurgedExpiredHistory = 1003

    'Legacy History
    LegacyHistoryConverted = 1201
    LegacyEvent = 1202
       
    'Preferences:
    ConfigChanged_Configure_LocalSetupPath = 2001
    ConfigChanged_Configure_LicensePath = 2002
    ConfigChanged_Configure_SecurityPath = 2003
    ConfigChanged_Configure_GlobalDefaultsPath = 2004
    ConfigChanged_Configure_ActivityLogPath = 2005
    ConfigChanged_Configure_StoreLocalSetupPathLocally = 2006
    
    ConfigChanged_Configure_LogHistory = 2007
    ConfigChanged_Configure_LicenseType = 2008
    ConfigChanged_Configure_UnlockAction = 2009
        
    ConfigChanged_DataSettings_UseOfficeAutomation = 2051
    ConfigChanged_DataSettings_UseAccessDSN = 2052
    ConfigChanged_DataSettings_AccessDSNSetting = 2053
     
    ConfigChanged_Notification_EnableEmailNotifications = 2101
    ConfigChanged_Notification_NotificationEmailAddress = 2102
    ConfigChanged_Notification_NotificationFrequency = 2103
    ConfigChanged_Notification_ContinueToShowMessages = 2104
    ConfigChanged_Notification_EmailProfileName = 2105

    ConfigChanged_Debugging_TraceFilePath = 2151
    ConfigChanged_Debugging_EventLogPath = 2152
    
    ConfigChanged_Security_RequireLogins = 2201
    ConfigChanged_Security_AuthenticationType = 2202
    

    'Global Settings
    ConfigChanged_GlobalSettings_EnableEmailNotifications = 2251
    ConfigChanged_GlobalSettings_NotificationEmailAddress = 2252
    ConfigChanged_GlobalSettings_NotificationFrequency = 2253
    ConfigChanged_GlobalSettings_ContinueToShowMessages = 2254
    ConfigChanged_GlobalSettings_TraceFilePath = 2255
    ConfigChanged_GlobalSettings_EventLogPath = 2256
    
    ConfigChanged_GlobalSettings_DeleteHistoryAfterXDays = 2257
    
    ConfigChanged_GlobalSettings_BlockedFeature_EmailAction = 2258
    ConfigChanged_GlobalSettings_BlockedFeature_TextMessageAction = 2259
    ConfigChanged_GlobalSettings_BlockedFeature_UnlockAction = 2260
        
    'Licenses
    Licenses_SuiteLicensesActivatedByUser = 2601
    Licenses_SuiteLicensesDeactivatedByUser = 2602
    Licenses_SuiteLicensesActivatedByVendor = 2603
    Licenses_SuiteLicensesDeactivatedByVendor = 2604
        
    Licenses_FTXLicensesActivatedByUser = 2605
    Licenses_FTXLicensesDeactivatedByUser = 2606
    Licenses_FTXLicensesActivatedByVendor = 2607
    Licenses_FTXLicensesDeactivatedByVendor = 2608
        
    Licenses_FoxBotLicensesActivatedByUser = 2609
    Licenses_FoxBotLicensesDeactivatedByUser = 2610
    Licenses_FoxBotLicensesActivatedByVendor = 2611
    Licenses_FoxBotLicensesDeactivatedByVendor = 2612
    
    Licenses_BotflowLicensesActivatedByUser = 2613
    Licenses_BotflowLicensesDeactivatedByUser = 2614
    
        
    'Security Users
    Security_UserAdded_OBSOLETE = 2801
    Security_UserDeleted_OBSOLETE = 2802
    Security_AddedStandardUser = 2811
    Security_DeletedStandardUser = 2812
    Security_AddedLDAPUser = 2851
    Security_DeletedLDAPUser = 2852
    
    Security_UserListExported = 2900
        
    'Licenses
    LicenseObtained = 3001
    LicenseReleased = 3002
    LicenseUnavailable_NoLicensesFound = 3003
    LicenseUnavailable_AllInUse = 3004
    LicenseFileMissing = 3005
    LicenseFileInvalid = 3006
        
    'Login
    LoginSuccessful = 4001
    LoggedOut = 4002
    LoginAttemptsExceededClosingApp = 4003
    
    LoginFailed_InvalidUsername = 4004
    LoginFailed_InvalidPassword = 4005
    LoginFailed_AccountDisabled = 4006
    LoginFailed_AccountLocked = 4007
    LoginFailed_InsufficientPrivileges = 4008
    LoginFailed_UserProfileCorrupt = 4009
    LoginFailed_ActiveDirectoryPasswordExpired = 4010
    LoginFailed_UnexpectedActiveDirectoryError = 4011
    LoginFailed_AccountDisabledOnADServer = 4012
    LoginFailed_AccountLockedOnADServer = 4013
        
    'App Completions
    ApplicationStarted = 5001
    ApplicationStartedWithParams = 5002
    ApplicationClosed = 5003
        
    'FT2Server Sites
    Website_Declared = 5101
    Website_Deleted = 5102
    
    'Project Completions
    ProjectOpened = 6001
    ProjectClosed = 6002
    ProjectSaved = 6003
        
    'Data Completions
    DataOpened = 7001
    DataClosed = 7002
              
    'Run Status
    RunStateChanged_NotRunning = 8001
    RunStateChanged_Running = 8002
    
    'Other
    CoreFileCorrupt = 9001
    DefaultUserAccountCorrupt = 9101
    DefaultUserAccountAutoRecovered = 9102
    AdminAccountCorrupt = 9201
    AdminAccountAutoRecovered = 9202
    
    ' Meanings the parts name that the members above did not hold.
    DatabaseAdd = 9203
    eCloseDB = 9204
    Error_Database_Failed_To_Open = 9205
    genmHistoryEventCloseScriptProject = 9206
    gintHID_HistoryItemsPurged = 9207
    gintHID_HistoryItemsPurgedOlderThan = 9208
    gintHID_None = 9209
    hievScriptProjectSave = 9210
    hstOpenProject = 9211
    LogIn = 9212
    LogOutManually = 9213
    menmEndingSession_5003 = 9214
    menmSetUserFalse_4002 = 9215
    menmTerminatingnSession_3002 = 9216
    Security_Log_On = 9217
    Security_Log_On_Failure_Account_Corrupt = 9218
    Security_Log_On_Failure_Account_Disabled = 9219
    Security_Log_On_Failure_Account_Locked = 9220
    Security_Log_On_Failure_AD_Account_Disabled = 9221
    Security_Log_On_Failure_AD_Account_Locked = 9222
    Security_Log_On_Failure_Incorrect_Password = 9223
    Security_Log_On_Failure_Insufficient_Privileges = 9224
    Security_Log_On_Failure_Invalid_Username = 9225
    Security_Log_On_Failure_Password_Expired = 9226
    Security_Log_On_Failure_Threshold_Exceeded = 9227
    Security_Log_On_Failure_Unexpected_Error = 9228
    SecurityValidationPassed = 9229
    System_App_Start = 9230
    System_CommandLine = 9231
    UserAccountCreated = 9232
    UserAccountDeleted = 9233
    UserGroupCreated = 9234
    UserGroupDeleted = 9235
End Enum


Public Enum genmFTX
    Unknown
    Start_With_Windows
    Script_Project_Path
    Script_Project_Update_Path
    ' Meanings the parts name that the members above did not hold.
    fdcfgControlsPath = 4
    fdcfgCoreMacroPath = 5
    fdcfgNotifyUpdates = 6
    FTXIntegrationPackage = 7
    FTXPreferences = 8
    ' Other names the parts use for the members above; each reads back as that member.
    enmFTX_ScriptProjectPath = Script_Project_Path
    enmFTX_ScriptProjectUpdatePath = Script_Project_Update_Path
    FTXScriptProjectUpdatePath = Script_Project_Update_Path
    enmFTX_StartWithWindows = Start_With_Windows
End Enum

Public Enum genmFormMode
    AddMode
    EditMode
    DuplicateMode
    ReadOnlyMode
    ' Meanings the parts name that the members above did not hold.
    genmFormMode_AddNew = 4
    ManageWebsites = 5
End Enum


''' <summary>
''' All (999) lies outside the 1 to 11 category range.
''' </summary>
Public Enum genmFTOPrefCategory
    Unknown
    Actions = 1
    Data = 2
    EmailSettings = 3
    ErrorHandling = 4
    Folders = 5
    General = 6
    LookupLists = 7
    RunSettings = 8
    Targeting = 9
    Timing = 10
    Automatic = 11
    All = 999
    ' Meanings the parts name that the members above did not hold.
    pfcActionDefaults = 1000
    pfcAll = 1001
    pfcEmail = 1002
    pfcError = 1003
    pfcFTOLogging = 1004
    pfcFTOOperational = 1005
    pfcFTOPaths = 1006
    pfcFTOSelector = 1007
    pfcFTOSupport = 1008
    pfcFTOTiming = 1009
    pfcFTOView = 1010
    pfcGeneral = 1011
End Enum

''' <summary>
''' Codes go up in steps of 500 per preference group (1501, 2001, 2501 and so on). Within the
''' actions range, each action takes a block of 50, e.g. Copy File at 6751 and Copy Folder at 6801.
''' These numbers overlap genmHistoryEventID (4001 is both ShowWelcomeScreen and LoginSuccessful),
''' so never cast between the two types.
''' </summary>
Public Enum genmFTO
    Unknown = 0
    
    'GENERAL
    DefaultShowMoreInfo = 1501
    DefaultShowDescription = 1502
    DefaultGroupActions = 1503
    PreferenceStructureVersion = 1504
    
    'DATA
    DefaultDataFileType = 2001
    DefaultSQLServer = 2002
    DefaultSQLSpecificPort = 2003
    DefaultSQLPort = 2004
    DefaultSQLAuthType = 2005
    DefaultSQLUsername = 2006
    
    'EMAIL SETTINGS
    DefaultSMTPServer = 2501
    DefaultSMTPPort = 2502
    DefaultSMTPReqAuth = 2503
    DefaultSMTPUsername = 2504
    DefaultSMTPPassword = 2505
    DefaultSMTPEnableSSL = 2506
    DefaultSMTPDisplayName = 2507
    
    'ERROR HANDLING
    DefaultErrorHandling = 3001
    
    'FOLDERS
    DefaultProjectFolder = 3501
    DefaultDatabaseFolder = 3502
    DefaultFileTemplatesFolder = 3503
    DefaultFileActionsFolder = 3504
    DefaultVBScriptFolder = 3505
    DefaultImageActionsFolder = 3506
        
    'GENERAL
    ShowWelcomeScreen = 4001
    OpenLastProjectAutomatically = 4002
    ViewCenterStartupView = 4003
    StayOnTop = 4004
    
    'LOOKUP LISTS
    RecentDocCount = 4401
    RecentDoc = 4402
    
    'LOOKUP LIST ITEMS
    KeepAddingLookupListColumns = 4501
    KeepAddingLookupListRows = 4502
        
    'RUN SETTINGS
    DefaultCreateActionExecuteState = 5001
    DefaultEditActionExecuteState = 5002
    DefaultRunSpeed = 5003
    DefaultIgnoreBreakpoints = 5004
    HideDataAtMaxSpeed = 5005
        
    'TARGETING
    SelectorIcon = 5501
    RevealWindow = 5503
    RevealWindowDelay = 5504
        
    'TIMING
    DefaultTimingSetting = 6001
    DefaultCustomTiming = 6002
    
    'ACTIONS
    DefaultChangeSpeedSpeed = 6501
    BypassMouseDefault = 6551
    CheckboxClickBehavior = 6552
    
    DefaultCloseDataMarkCurrentRec = 6601
    DefaultCloseDataDeleteFile = 6602
    DefaultCloseAppSaveOption = 6651
    DefaultCloseAppOnlyWhenRunning = 6652
    DefaultCloseAppMarkRecBeforeClosing = 6653
    
    CopyDataAdjustCapitalization = 6701
    CopyDataCapitalizationDefault = 6702
    CopyDataRemoveSpaces = 6703
    CopyDataRemoveSpacesDefault = 6704
    
    ''' <summary>
    ''' The Copy File block uses 22 codes, 6751 to 6772. After Subfolders and Overwrite come
    ''' Attributes, the five attribute switches and their five operators, then the date and size
    ''' switches, their operators and their values. Move File and Rename File follow the same order.
    ''' </summary>
    CopyFileSubfolders = 6751
    CopyFileOverwrite = 6752
    CopyFileAttributes = 6753
    CopyFileArchive = 6754
    CopyFileCompressed = 6755
    CopyFileHidden = 6756
    CopyFileReadOnly = 6757
    CopyFileSystem = 6758
    CopyFileArchiveOperator = 6759
    CopyFileCompressedOperator = 6760
    CopyFileHiddenOperator = 6761
    CopyFileReadOnlyOperator = 6762
    CopyFileSystemOperator = 6763
    CopyFileCreateDate = 6764
    CopyFileModifiedDate = 6765
    CopyFileFileSize = 6766
    CopyFileCreateDateOperator = 6767
    CopyFileModifiedDateOperator = 6768
    CopyFileFileSizeOperator = 6769
    CopyFileCreateDateValue = 6770
    CopyFileModifiedDateValue = 6771
    CopyFileFileSizeValue = 6772
    
    ''' <summary>
    ''' Folder blocks have no Subfolders entry, so they use 21 codes, here 6801 to 6821.
    ''' </summary>
    CopyFolderOverwrite = 6801
    CopyFolderAttributes = 6802
    CopyFolderArchive = 6803
    CopyFolderCompressed = 6804
    CopyFolderHidden = 6805
    CopyFolderReadOnly = 6806
    CopyFolderSystem = 6807
    CopyFolderArchiveOperator = 6808
    CopyFolderCompressedOperator = 6809
    CopyFolderHiddenOperator = 6810
    CopyFolderReadOnlyOperator = 6811
    CopyFolderSystemOperator = 6812
    CopyFolderCreateDate = 6813
    CopyFolderModifiedDate = 6814
    CopyFolderFileSize = 6815
    CopyFolderCreateDateOperator = 6816
    CopyFolderModifiedDateOperator = 6817
    CopyFolderFileSizeOperator = 6818
    CopyFolderCreateDateValue = 6819
    CopyFolderModifiedDateValue = 6820
    CopyFolderFileSizeValue = 6821
            
    DefaultDDEChannel = 6851
            
    DefaultDelaySeconds = 6901
    DefaultDelayMilliseconds = 6902
    DefaultDelayMinutes = 6903
    DefaultDelayUnit = 6904
    
    ''' <summary>
    ''' Delete File keeps the same order but starts with RecycleBin in the place Copy File gives
    ''' Subfolders; Subfolders comes second.
    ''' </summary>
    DeleteFileRecycleBin = 6951
    DeleteFileSubfolders = 6952
    DeleteFileAttributes = 6953
    DeleteFileArchive = 6954
    DeleteFileCompressed = 6955
    DeleteFileHidden = 6956
    DeleteFileReadOnly = 6957
    DeleteFileSystem = 6958
    DeleteFileArchiveOperator = 6959
    DeleteFileCompressedOperator = 6960
    DeleteFileHiddenOperator = 6961
    DeleteFileReadOnlyOperator = 6962
    DeleteFileSystemOperator = 6963
    DeleteFileCreateDate = 6964
    DeleteFileModifiedDate = 6965
    DeleteFileFileSize = 6966
    DeleteFileCreateDateOperator = 6967
    DeleteFileModifiedDateOperator = 6968
    DeleteFileFileSizeOperator = 6969
    DeleteFileCreateDateValue = 6970
    DeleteFileModifiedDateValue = 6971
    DeleteFileFileSizeValue = 6972
        
    DeleteFolderRecycleBin = 7001
    DeleteFolderAttributes = 7002
    DeleteFolderArchive = 7003
    DeleteFolderCompressed = 7004
    DeleteFolderHidden = 7005
    DeleteFolderReadOnly = 7006
    DeleteFolderSystem = 7007
    DeleteFolderArchiveOperator = 7008
    DeleteFolderCompressedOperator = 7009
    DeleteFolderHiddenOperator = 7010
    DeleteFolderReadOnlyOperator = 7011
    DeleteFolderSystemOperator = 7012
    DeleteFolderCreateDate = 7013
    DeleteFolderModifiedDate = 7014
    DeleteFolderFileSize = 7015
    DeleteFolderCreateDateOperator = 7016
    DeleteFolderModifiedDateOperator = 7017
    DeleteFolderFileSizeOperator = 7018
    DeleteFolderCreateDateValue = 7019
    DeleteFolderModifiedDateValue = 7020
    DeleteFolderFileSizeValue = 7021
    
    DefaultShowMessageType = 7051
    
    DefaultEmailTo = 7102
    DefaultEmailCc = 7103
    DefaultEmailSubject = 7104
    DefaultEmailMessage = 7105
    DefaultEmailBcc = 7106
    DefaultEmailReplyTo = 7107
    DefaultEmailAttachments = 7108
    DefaultEmailPriority = 7109
    DefaultEmailFormat = 7110
    
    DefaultGoToRecNav = 7151
    DefaultMarkRec = 7152
    DefaultSkipRec = 7153
    DefaultSkipOption = 7154
            
    DefaultIfComplex = 7201
    DefaultIfCompareType = 7202
    DefaultIfIgnoreSpaces = 7203
    DefaultIfRemoveAcceleratorAmpersands = 7204
    
    DefaultLaunchAppAgain = 7251
    
    MoveFileSubfolders = 7301
    MoveFileOverwrite = 7302
    MoveFileAttributes = 7303
    MoveFileArchive = 7304
    MoveFileCompressed = 7305
    MoveFileHidden = 7306
    MoveFileReadOnly = 7307
    MoveFileSystem = 7308
    MoveFileArchiveOperator = 7309
    MoveFileCompressedOperator = 7310
    MoveFileHiddenOperator = 7311
    MoveFileReadOnlyOperator = 7312
    MoveFileSystemOperator = 7313
    MoveFileCreateDate = 7314
    MoveFileModifiedDate = 7315
    MoveFileFileSize = 7316
    MoveFileCreateDateOperator = 7317
    MoveFileModifiedDateOperator = 7318
    MoveFileFileSizeOperator = 7319
    MoveFileCreateDateValue = 7320
    MoveFileModifiedDateValue = 7321
    MoveFileFileSizeValue = 7322
    
    MoveFolderOverwrite = 7351
    MoveFolderAttributes = 7352
    MoveFolderArchive = 7353
    MoveFolderCompressed = 7354
    MoveFolderHidden = 7355
    MoveFolderReadOnly = 7356
    MoveFolderSystem = 7357
    MoveFolderArchiveOperator = 7358
    MoveFolderCompressedOperator = 7359
    MoveFolderHiddenOperator = 7360
    MoveFolderReadOnlyOperator = 7361
    MoveFolderSystemOperator = 7362
    MoveFolderCreateDate = 7363
    MoveFolderModifiedDate = 7364
    MoveFolderFileSize = 7365
    MoveFolderCreateDateOperator = 7366
    MoveFolderModifiedDateOperator = 7367
    MoveFolderFileSizeOperator = 7368
    MoveFolderCreateDateValue = 7369
    MoveFolderModifiedDateValue = 7370
    MoveFolderFileSizeValue = 7371
    
    DefaultMoveWindowLoc = 7401
    DefaultMoveWindowX = 7402
    DefaultMoveWindowY = 7403
    DefaultMoveWindowDisableAutoCorrect = 7404
    
    DefaultMuteAction = 7451
    
    DefaultNavigateWeb = 7501
    
    DefaultPlaySoundSound = 7551
    DefaultPlaySoundAutoUnmute = 7552
        
    RenameFileSubfolders = 7601
    RenameFileOverwrite = 7602
    RenameFileAttributes = 7603
    RenameFileArchive = 7604
    RenameFileCompressed = 7605
    RenameFileHidden = 7606
    RenameFileReadOnly = 7607
    RenameFileSystem = 7608
    RenameFileArchiveOperator = 7609
    RenameFileCompressedOperator = 7610
    RenameFileHiddenOperator = 7611
    RenameFileReadOnlyOperator = 7612
    RenameFileSystemOperator = 7613
    RenameFileCreateDate = 7614
    RenameFileModifiedDate = 7615
    RenameFileFileSize = 7616
    RenameFileCreateDateOperator = 7617
    RenameFileModifiedDateOperator = 7618
    RenameFileFileSizeOperator = 7619
    RenameFileCreateDateValue = 7620
    RenameFileModifiedDateValue = 7621
    RenameFileFileSizeValue = 7622
    
    RenameFolderOverwrite = 7651
    RenameFolderAttributes = 7652
    RenameFolderArchive = 7653
    RenameFolderCompressed = 7654
    RenameFolderHidden = 7655
    RenameFolderReadOnly = 7656
    RenameFolderSystem = 7657
    RenameFolderArchiveOperator = 7658
    RenameFolderCompressedOperator = 7659
    RenameFolderHiddenOperator = 7660
    RenameFolderReadOnlyOperator = 7661
    RenameFolderSystemOperator = 7662
    RenameFolderCreateDate = 7663
    RenameFolderModifiedDate = 7664
    RenameFolderFileSize = 7665
    RenameFolderCreateDateOperator = 7666
    RenameFolderModifiedDateOperator = 7667
    RenameFolderFileSizeOperator = 7668
    RenameFolderCreateDateValue = 7669
    RenameFolderModifiedDateValue = 7670
    RenameFolderFileSizeValue = 7672
    
    DefaultResizeWindowSize = 7701
    DefaultResizeWindowWidth = 7702
    DefaultResizeWindowHeight = 7703
        
    DefaultRunVBScriptUseExternalFile = 7751
        
    DefaultSelectItemOption = 7801
    
    DefaultSendDataAdjustCapitalization = 7851
    DefaultSendDataRemoveSpaces = 7852
    DefaultSendDataBehavior = 7853
    DefaultSendDataKeyboardSpeed = 7854
    DefaultSendDataKeyboardSpeedOverride = 7855
    DefaultSendDataBypassKeyboard = 7856
    DefaultSendDataClickTargetBefSend = 7858
    DefaultSendDataTabOutAftSend = 7859
        
    DefaultStopTaskMsgType = 7901

    WaitForTargetWaitType = 7951
      
    LoopTypeDefault = 8001
    LoopStartAt = 8002
    LoopEndAt = 8003
        
    DefaultSaveProjectOnlyWhenRunning = 8051
    
    DefaultSuperClickButton = 8101
    DefaultSuperClickClickCount = 8102
    DefaultSuperClickRepeatSpeed = 8103
    DefaultSuperClickClickSpeed = 8104
        
    ClearVariableClearType = 8151
    
    DefaultWaitForCursorWaitType = 8201
    DefaultCursorWaitForChange = 8251
    DefaultCursorWaitFor = 8252
    DefaultCursorMaxWait = 8253
    
    DefaultMoveHighlightRow = 8301
    DefaultMoveHighlightColumn = 8302
    
    DefaultZoomBrowserZoomAmount = 8351
    DefaultZoomBrowserZoomSelection = 8352
    
    DefaultTextMessageCarrier = 8401
    DefaultTextMessagePhoneNumber = 8402
    DefaultTextMessageMessage = 8403
    
    DefaultPrintReportType = 8451

    DefaultClearFieldClearType = 8501
    DefaultClearFieldTargetRecord = 8502
    DefaultClearFieldStartRecord = 8503
    DefaultClearFieldEndRecord = 8504

    DefaultMarkRecordTargetRecord = 8551
    DefaultMarkRecordStartRecord = 8552
    DefaultMarkRecordEndRecord = 8553
    DefaultMarkRecordSpecificRecord = 8554
    DefaultUnmarkRecordTargetRecord = 8601
    DefaultUnmarkRecordStartRecord = 8602
    DefaultUnmarkRecordEndRecord = 8603
    DefaultUnmarkRecordSpecificRecord = 8604

    DefaultBoxThickness = 8651
    DefaultBoxDisplayTime = 8652
    DefaultBoxDisplayTimeType = 8653
    DefaultBoxColor = 8654
    DefaultBoxTransparency = 8655

    DefaultPixelExistsColorMode = 8701
    DefaultPixelExistsThreshold = 8702
    DefaultPixelExistsAnchor = 8703
    
    TrimImageBaseOnType = 8751
    TrimImageTrimAwayTop = 8752
    TrimImageTrimAwayBottom = 8753
    TrimImageTrimAwayLeft = 8754
    TrimImageTrimAwayRight = 8755
    
    SaveImageSaveImageTo = 8801
    SaveImageOverwriteExistingFile = 8802
        
    CloseImageSaveImageTo = 8851
    CloseImageOverwriteExistingFile = 8852
    CloseImageSaveImageBeforeClosing = 8853
    
    RotateImageRotateImageType = 8901
    RotateImageRotateImageCustom = 8902
    
    FlipImageFlipImageType = 8951
    
    ResizeImageResizeImageType = 9001
    ResizeImageResizeImageWidth = 9002
    ResizeImageResizeImageHeight = 9003
    ResizeImageResizeImageColor = 9004
    
    PadImagePadImageType = 9051
    PadImagePadImageColor = 9052
    PadImagePadRight = 9053
    PadImagePadLeft = 9054
    PadImagePadTop = 9055
    PadImagePadBottom = 9056
    PadImagePadAllSides = 9057
    
    LabelImageLabelText = 9101

    SortListSortMode = 9151
    SortListComparisonType = 9152
    SortListIgnoreSpaces = 9153
    
    JoinImagesJoinImagesType = 9201
    JoinImagesSpaceSize = 9202
        
    BorderImageBorderSize = 9251

    ' Meanings the parts name that the members above did not hold.
    Current_Theme = 9252
    DiagnosticsShowFutureFeatures = 9253
    DiagnosticsTestLanguageInline = 9254
    DiagnosticsTestLanguageNumbered = 9255
    Divider_Loc = 9256
    eFTO_Theme = 9257
    enmFTO_WaitForWebLinkCols = 9258
    enmFTO_WaitForWebLinkNot = 9259
    enmFTO_WebLinkWindowState = 9260
    enumFTO_StartupView = 9261
    ExperienceLevel = 9262
    fdcfgAHKScriptPath = 9263
    fdcfgAnnounceEmailAddress = 9264
    fdcfgAnnouncePort = 9265
    fdcfgAnnounceSMTPPassword = 9266
    fdcfgAnnounceSMTPServer = 9267
    fdcfgAnnounceSMTPUsername = 9268
    fdcfgAnnounceUseSMTP = 9269
    fdcfgAnnounceUseSSL = 9270
    fdcfgCloseAppSaveChangesOnClose = 9271
    fdcfgConfirmOnApp = 9272
    fdcfgConfirmOnDate = 9273
    fdcfgConfirmOnDelete = 9274
    fdcfgConfirmOnExit = 9275
    fdcfgCustomEmailAddress = 9276
    fdcfgDBFScriptPath = 9277
    fdcfgDefaultAppActionType = 9278
    fdcfgDefaultBeginDateValueCopyFiles = 9279
    fdcfgDefaultBeginDateValueDeleteFiles = 9280
    fdcfgDefaultBeginDateValueFileExists = 9281
    fdcfgDefaultBeginDateValueListFiles = 9282
    fdcfgDefaultBeginDateValueMoveFiles = 9283
    fdcfgDefaultBeginDateValueReadFiles = 9284
    fdcfgDefaultBeginDateValueRenameFiles = 9285
    fdcfgDefaultBeginDateValueZipFiles = 9286
    fdcfgDefaultClearFieldEndNumber = 9287
    fdcfgDefaultClearFieldStartNumber = 9288
    fdcfgDefaultClearVariableClearType = 9289
    fdcfgDefaultClickHoldButton = 9290
    fdcfgDefaultClickType = 9291
    fdcfgDefaultClipboardAppend = 9292
    fdcfgDefaultClipboardIncludeText = 9293
    fdcfgDefaultCloseAppCloseAllInstances = 9294
    fdcfgDefaultCloseAppWaitForExit = 9295
    fdcfgDefaultCompanionScriptImageType = 9296
    fdcfgDefaultCompanionScriptMaximized = 9297
    fdcfgDefaultCompareCaseAdjustment = 9298
    fdcfgDefaultCompareMatchCase = 9299
    fdcfgDefaultCompareTrim = 9300
    fdcfgDefaultCompareWholeWord = 9301
    fdcfgDefaultCountStartNumber = 9302
    fdcfgDefaultDateOperatorCopyFiles = 9303
    fdcfgDefaultDateOperatorDeleteFiles = 9304
    fdcfgDefaultDateOperatorFileExists = 9305
    fdcfgDefaultDateOperatorListFiles = 9306
    fdcfgDefaultDateOperatorMoveFiles = 9307
    fdcfgDefaultDateOperatorReadFiles = 9308
    fdcfgDefaultDateOperatorRenameFiles = 9309
    fdcfgDefaultDateOperatorZipFiles = 9310
    fdcfgDefaultDelayLength = 9311
    fdcfgDefaultDelayRandomLength = 9312
    fdcfgDefaultDelayRandomPercent = 9313
    fdcfgDefaultDelayUnitsOfTime = 9314
    fdcfgDefaultEndDateValueCopyFiles = 9315
    fdcfgDefaultEndDateValueDeleteFiles = 9316
    fdcfgDefaultEndDateValueFileExists = 9317
    fdcfgDefaultEndDateValueListFiles = 9318
    fdcfgDefaultEndDateValueMoveFiles = 9319
    fdcfgDefaultEndDateValueReadFiles = 9320
    fdcfgDefaultEndDateValueRenameFiles = 9321
    fdcfgDefaultEndDateValueZipFiles = 9322
    fdcfgDefaultFileAgeOperatorCopyFiles = 9323
    fdcfgDefaultFileAgeOperatorDeleteFiles = 9324
    fdcfgDefaultFileAgeOperatorFileExists = 9325
    fdcfgDefaultFileAgeOperatorListFiles = 9326
    fdcfgDefaultFileAgeOperatorMoveFiles = 9327
    fdcfgDefaultFileAgeOperatorReadFiles = 9328
    fdcfgDefaultFileAgeOperatorRenameFiles = 9329
    fdcfgDefaultFileAgeOperatorZipFiles = 9330
    fdcfgDefaultFileSizeOperatorCopyFiles = 9331
    fdcfgDefaultFileSizeOperatorDeleteFiles = 9332
    fdcfgDefaultFileSizeOperatorFileExists = 9333
    fdcfgDefaultFileSizeOperatorListFiles = 9334
    fdcfgDefaultFileSizeOperatorMoveFiles = 9335
    fdcfgDefaultFileSizeOperatorReadFiles = 9336
    fdcfgDefaultFileSizeOperatorRenameFiles = 9337
    fdcfgDefaultFileSizeOperatorZipFiles = 9338
    fdcfgDefaultFlipImageAfterTargeting = 9339
    fdcfgDefaultFlipImageType = 9340
    fdcfgDefaultFormatImages = 9341
    fdcfgDefaultFormatText = 9342
    fdcfgDefaultFormatTextFiles = 9343
    fdcfgDefaultGeneralBCC = 9344
    fdcfgDefaultGeneralCC = 9345
    fdcfgDefaultGeneralFormat = 9346
    fdcfgDefaultGeneralPriority = 9347
    fdcfgDefaultGeneralRecipient = 9348
    fdcfgDefaultGeneralSubject = 9349
    fdcfgDefaultGoToBrowserZoom = 9350
    fdcfgDefaultGoToBrowserZoomPercentage = 9351
    fdcfgDefaultGoToRecLastPosition = 9352
    fdcfgDefaultGoToRecRecord = 9353
    fdcfgDefaultGoToRecRecPosition = 9354
    fdcfgDefaultGoToRecSkipRec = 9355
    fdcfgDefaultGoToRecSpecificRecord = 9356
    fdcfgDefaultJoinImagesBehaviorType = 9357
    fdcfgDefaultJoinImagesIsSpecifiedLine = 9358
    fdcfgDefaultJoinImagesNumLines = 9359
    fdcfgDefaultJoinImagesSpecifiedLine = 9360
    fdcfgDefaultJoinImagesToClipboard = 9361
    fdcfgDefaultJoinImagesToSeparateImages = 9362
    fdcfgDefaultLaunchMaximized = 9363
    fdcfgDefaultLoopEndAt = 9364
    fdcfgDefaultLoopStartAt = 9365
    fdcfgDefaultLoopType = 9366
    fdcfgDefaultMoveHighlightHorizontal = 9367
    fdcfgDefaultMoveHighlightVertical = 9368
    fdcfgDefaultMoveToWindowHorizontalLocation = 9369
    fdcfgDefaultMoveToWindowIncludeTitleBar = 9370
    fdcfgDefaultMoveToWindowMovePartialOffscreen = 9371
    fdcfgDefaultMoveToWindowRestoreSize = 9372
    fdcfgDefaultMuteUnmuteSoundType = 9373
    fdcfgDefaultNavigateWebType = 9374
    fdcfgDefaultNumberOfDaysValueCopyFiles = 9375
    fdcfgDefaultNumberOfDaysValueDeleteFiles = 9376
    fdcfgDefaultNumberOfDaysValueFileExists = 9377
    fdcfgDefaultNumberOfDaysValueListFiles = 9378
    fdcfgDefaultNumberOfDaysValueMoveFiles = 9379
    fdcfgDefaultNumberOfDaysValueReadFiles = 9380
    fdcfgDefaultNumberOfDaysValueRenameFiles = 9381
    fdcfgDefaultNumberOfDaysValueZipFiles = 9382
    fdcfgDefaultPadImageColor = 9383
    fdcfgDefaultPadImageCustomColorAlpha = 9384
    fdcfgDefaultPadImageCustomColorBlue = 9385
    fdcfgDefaultPadImageCustomColorGreen = 9386
    fdcfgDefaultPadImageCustomColorRed = 9387
    fdcfgDefaultPadImagePixels = 9388
    fdcfgDefaultPadImageType = 9389
    fdcfgDefaultPhoneAreaCode = 9390
    fdcfgDefaultPhoneCarrier = 9391
    fdcfgDefaultPhoneExchange = 9392
    fdcfgDefaultPixelExistsColorPercentageSimilar = 9393
    fdcfgDefaultPixelExistsColorType = 9394
    fdcfgDefaultPixelExistsRectangle = 9395
    fdcfgDefaultReportTypeBehavior = 9396
    fdcfgDefaultResizeImageBackgroundColor = 9397
    fdcfgDefaultResizeImageHeightPercentage = 9398
    fdcfgDefaultResizeImageType = 9399
    fdcfgDefaultResizeImageWidthPercentage = 9400
    fdcfgDefaultResizeWindowPixelHeight = 9401
    fdcfgDefaultResizeWindowPixelWidth = 9402
    fdcfgDefaultRotateImageDegrees = 9403
    fdcfgDefaultRotateImageType = 9404
    fdcfgDefaultSaveImageOverwrite = 9405
    fdcfgDefaultSaveImageType = 9406
    fdcfgDefaultSendKeysBehavior = 9407
    fdcfgDefaultSendKeysFormatKeyboard = 9408
    fdcfgDefaultSendKeysFormatText = 9409
    fdcfgDefaultSendKeysKeepClipboard = 9410
    fdcfgDefaultSendKeysKeyboard = 9411
    fdcfgDefaultSendKeysTrim = 9412
    fdcfgDefaultSendResponseSound = 9413
    fdcfgDefaultSetVariableClearFirst = 9414
    fdcfgDefaultSoundLoop = 9415
    fdcfgDefaultSounds = 9416
    fdcfgDefaultSpeakText = 9417
    fdcfgDefaultSplitImageColumns = 9418
    fdcfgDefaultSplitImageRows = 9419
    fdcfgDefaultSplitImageToClipboard = 9420
    fdcfgDefaultTargetHoursMinutes = 9421
    fdcfgDefaultTargetHoursTotal = 9422
    fdcfgDefaultTargetMouseButton = 9423
    fdcfgDefaultTargetMouseClickType = 9424
    fdcfgDefaultTargetMouseHoldTime = 9425
    fdcfgDefaultTargetMouseSpeed = 9426
    fdcfgDefaultTargetNumberRepetitions = 9427
    fdcfgDefaultTargetStartNumber = 9428
    fdcfgDefaultTaskVersion = 9429
    fdcfgDefaultTrimImageBasedOn = 9430
    fdcfgDefaultTrimImageBottom = 9431
    fdcfgDefaultTrimImageLeft = 9432
    fdcfgDefaultTrimImageRight = 9433
    fdcfgDefaultTrimImageTop = 9434
    fdcfgDefaultUpdateEndNumber = 9435
    fdcfgDefaultUpdateIncrement = 9436
    fdcfgDefaultUpdateStartNumber = 9437
    fdcfgDefaultUpdateTargetRecord = 9438
    fdcfgDefaultWaitForTargetWaitType = 9439
    fdcfgDelayWaitTime = 9440
    fdcfgEmailAddress = 9441
    fdcfgEnableSessionLogging = 9442
    fdcfgErrorHandling = 9443
    fdcfgFTOClickFlipDegrees = 9444
    fdcfgFTOClickFlipDirection = 9445
    fdcfgFTOClickNeedsFlip = 9446
    fdcfgImageFilesPath = 9447
    fdcfgIncludeCopyFilesAttributes = 9448
    fdcfgIncludeCopyFilesCreated = 9449
    fdcfgIncludeCopyFilesDestinationPath = 9450
    fdcfgIncludeCopyFilesExtension = 9451
    fdcfgIncludeCopyFilesFilename = 9452
    fdcfgIncludeCopyFilesFilterAge = 9453
    fdcfgIncludeCopyFilesFilterCreated = 9454
    fdcfgIncludeCopyFilesFilterLastModified = 9455
    fdcfgIncludeCopyFilesFilterName = 9456
    fdcfgIncludeCopyFilesFilterSize = 9457
    fdcfgIncludeCopyFilesHiddenFiles = 9458
    fdcfgIncludeCopyFilesLastModified = 9459
    fdcfgIncludeCopyFilesSize = 9460
    fdcfgIncludeCopyFilesSourcePath = 9461
    fdcfgIncludeCopyFilesSubfolders = 9462
    fdcfgIncludeCopyFilesSystemFiles = 9463
    fdcfgIncludeDeleteFilesAttributes = 9464
    fdcfgIncludeDeleteFilesCreated = 9465
    fdcfgIncludeDeleteFilesExtension = 9466
    fdcfgIncludeDeleteFilesFilename = 9467
    fdcfgIncludeDeleteFilesFilterAge = 9468
    fdcfgIncludeDeleteFilesFilterCreated = 9469
    fdcfgIncludeDeleteFilesFilterLastModified = 9470
    fdcfgIncludeDeleteFilesFilterName = 9471
    fdcfgIncludeDeleteFilesFilterSize = 9472
    fdcfgIncludeDeleteFilesHiddenFiles = 9473
    fdcfgIncludeDeleteFilesLastModified = 9474
    fdcfgIncludeDeleteFilesSize = 9475
    fdcfgIncludeDeleteFilesSourcePath = 9476
    fdcfgIncludeDeleteFilesSubfolders = 9477
    fdcfgIncludeDeleteFilesSystemFiles = 9478
    fdcfgIncludeFileExistsAttributes = 9479
    fdcfgIncludeFileExistsCreated = 9480
    fdcfgIncludeFileExistsExtension = 9481
    fdcfgIncludeFileExistsFilename = 9482
    fdcfgIncludeFileExistsFilterAge = 9483
    fdcfgIncludeFileExistsFilterCreated = 9484
    fdcfgIncludeFileExistsFilterLastModified = 9485
    fdcfgIncludeFileExistsFilterName = 9486
    fdcfgIncludeFileExistsFilterSize = 9487
    fdcfgIncludeFileExistsHiddenFiles = 9488
    fdcfgIncludeFileExistsLastModified = 9489
    fdcfgIncludeFileExistsSize = 9490
    fdcfgIncludeFileExistsSourcePath = 9491
    fdcfgIncludeFileExistsSubfolders = 9492
    fdcfgIncludeFileExistsSystemFiles = 9493
    fdcfgIncludeKeyboardInputSendKeysKeepKeyboard = 9494
    fdcfgIncludeKeyboardInputSendKeysKeepText = 9495
    fdcfgIncludeListFilesAttributes = 9496
    fdcfgIncludeListFilesCreated = 9497
    fdcfgIncludeListFilesExtension = 9498
    fdcfgIncludeListFilesFilename = 9499
    fdcfgIncludeListFilesFilterAge = 9500
    fdcfgIncludeListFilesFilterCreated = 9501
    fdcfgIncludeListFilesFilterLastModified = 9502
    fdcfgIncludeListFilesFilterName = 9503
    fdcfgIncludeListFilesFilterSize = 9504
    fdcfgIncludeListFilesHiddenFiles = 9505
    fdcfgIncludeListFilesLastModified = 9506
    fdcfgIncludeListFilesSize = 9507
    fdcfgIncludeListFilesSourcePath = 9508
    fdcfgIncludeListFilesSubfolders = 9509
    fdcfgIncludeListFilesSystemFiles = 9510
    fdcfgIncludeMoveFilesAttributes = 9511
    fdcfgIncludeMoveFilesCreated = 9512
    fdcfgIncludeMoveFilesDestinationPath = 9513
    fdcfgIncludeMoveFilesExtension = 9514
    fdcfgIncludeMoveFilesFilename = 9515
    fdcfgIncludeMoveFilesFilterAge = 9516
    fdcfgIncludeMoveFilesFilterCreated = 9517
    fdcfgIncludeMoveFilesFilterLastModified = 9518
    fdcfgIncludeMoveFilesFilterName = 9519
    fdcfgIncludeMoveFilesFilterSize = 9520
    fdcfgIncludeMoveFilesHiddenFiles = 9521
    fdcfgIncludeMoveFilesLastModified = 9522
    fdcfgIncludeMoveFilesSize = 9523
    fdcfgIncludeMoveFilesSourcePath = 9524
    fdcfgIncludeMoveFilesSubfolders = 9525
    fdcfgIncludeMoveFilesSystemFiles = 9526
    fdcfgIncludeReadFilesAttributes = 9527
    fdcfgIncludeReadFilesCreated = 9528
    fdcfgIncludeReadFilesExtension = 9529
    fdcfgIncludeReadFilesFilename = 9530
    fdcfgIncludeReadFilesFilterAge = 9531
    fdcfgIncludeReadFilesFilterCreated = 9532
    fdcfgIncludeReadFilesFilterLastModified = 9533
    fdcfgIncludeReadFilesFilterName = 9534
    fdcfgIncludeReadFilesFilterSize = 9535
    fdcfgIncludeReadFilesHiddenFiles = 9536
    fdcfgIncludeReadFilesLastModified = 9537
    fdcfgIncludeReadFilesSize = 9538
    fdcfgIncludeReadFilesSourcePath = 9539
    fdcfgIncludeReadFilesSubfolders = 9540
    fdcfgIncludeReadFilesSystemFiles = 9541
    fdcfgIncludeRenameFilesAttributes = 9542
    fdcfgIncludeRenameFilesCreated = 9543
    fdcfgIncludeRenameFilesDestinationPath = 9544
    fdcfgIncludeRenameFilesExtension = 9545
    fdcfgIncludeRenameFilesFilename = 9546
    fdcfgIncludeRenameFilesFilterAge = 9547
    fdcfgIncludeRenameFilesFilterCreated = 9548
    fdcfgIncludeRenameFilesFilterLastModified = 9549
    fdcfgIncludeRenameFilesFilterName = 9550
    fdcfgIncludeRenameFilesFilterSize = 9551
    fdcfgIncludeRenameFilesHiddenFiles = 9552
    fdcfgIncludeRenameFilesLastModified = 9553
    fdcfgIncludeRenameFilesSize = 9554
    fdcfgIncludeRenameFilesSourcePath = 9555
    fdcfgIncludeRenameFilesSubfolders = 9556
    fdcfgIncludeRenameFilesSystemFiles = 9557
    fdcfgIncludeScreenshotCursorVisible = 9558
    fdcfgIncludeZipFilesAttributes = 9559
    fdcfgIncludeZipFilesCreated = 9560
    fdcfgIncludeZipFilesDestinationPath = 9561
    fdcfgIncludeZipFilesExtension = 9562
    fdcfgIncludeZipFilesFilename = 9563
    fdcfgIncludeZipFilesFilterAge = 9564
    fdcfgIncludeZipFilesFilterCreated = 9565
    fdcfgIncludeZipFilesFilterLastModified = 9566
    fdcfgIncludeZipFilesFilterName = 9567
    fdcfgIncludeZipFilesFilterSize = 9568
    fdcfgIncludeZipFilesHiddenFiles = 9569
    fdcfgIncludeZipFilesLastModified = 9570
    fdcfgIncludeZipFilesSize = 9571
    fdcfgIncludeZipFilesSourcePath = 9572
    fdcfgIncludeZipFilesSubfolders = 9573
    fdcfgIncludeZipFilesSystemFiles = 9574
    fdcfgLastSuccessfulExecutionVersion = 9575
    fdcfgLogDocActions = 9576
    fdcfgLogESPostTransCheck = 9577
    fdcfgLogExecutionScan = 9578
    fdcfgLogMasterActions = 9579
    fdcfgMaximumRecentDocs = 9580
    fdcfgRecentDocs = 9581
    fdcfgReportFilesPath = 9582
    fdcfgSelectorDelay = 9583
    fdcfgShowGridLines = 9584
    fdcfgShowSelector = 9585
    fdcfgShowStatusBar = 9586
    fdcfgSMTPPort = 9587
    fdcfgSMTPServer = 9588
    fdcfgSMTPServerAddress = 9589
    fdcfgSoundFilesPath = 9590
    fdcfgTextFilesPath = 9591
    fdcfgTiming = 9592
    fdcfgTimingMultiplier = 9593
    fdcfgUseSMTP = 9594
    fdcfgViewCenterView = 9595
    FTO_DESKTOPPATH = 9596
    FTO_FOXTROTPATH = 9597
    FTO_USERACCESSFILEPATH = 9598
    FTO_USEROVERRIDEPATH = 9599
    FTO_USERPREFERENCESPATH = 9600
    ftoDoScriptProjectDir = 9601
    ftoEmailDisplayName = 9602
    ftoEmailEnableSsl = 9603
    ftoEmailPassword = 9604
    ftoEmailPort = 9605
    ftoEmailReqAuth = 9606
    ftoEmailSmtpServer = 9607
    ftoEmailUserName = 9608
    ftoGEN_ENCRYPTION_FOLDER = 9609
    genmFTO_Breakpoints = 9610
    genmFTO_DisplayMode = 9611
    genmFTO_FOXTROTAppearanceTheme = 9612
    genmFTO_FOXTROTSetExperienceLevel = 9613
    genmFTO_RunSpeed = 9614
    genmFTOShowSidePanels = 9615
    MainFormDividerLoc = 9616
    MainFormHeightDuringLastSave = 9617
    MainFormIsMaximized = 9618
    MainFormLocX = 9619
    MainFormLocY = 9620
    MainFormWidthDuringLastSave = 9621
    MainFormWindowHeightAsPercentageOfScreen = 9622
    MainFormWindowWidthAsPercentageOfScreen = 9623
    MainFormWorkingScreenLocX = 9624
    MainFormWorkingScreenLocY = 9625
    PowerTargetingMode = 9626
    Preference_Bot_Primary_Height = 9627
    Preference_Bot_Primary_Width = 9628
    Preference_Bot_Primary_X_Coordinate = 9629
    Preference_Bot_Primary_Y_Coordinate = 9630
    Preference_Min_Application_Height_Percent = 9631
    Preference_Min_Application_Width_Percent = 9632
    Preference_Override_Height = 9633
    Preference_Override_Maximize_On_Start = 9634
    Preference_Override_Width = 9635
    ShowFutureFeaturesDiag = 9636
    ShowSideBars = 9637
    Startup_View_Mode = 9638
    Stay_On_Top_Preference = 9639
    Targeting_PTMode = 9640
    TestLanguageNumbered = 9641
    TestLanguageSetup = 9642
    UserExperienceLevelIDE = 9643
    ' Other names the parts use for the members above; each reads back as that member.
    fdcfgDefaultBoxColor = DefaultBoxColor
    fdcfgDefaultBoxDisplayTime = DefaultBoxDisplayTime
    fdcfgDefaultBoxDisplayTimeType = DefaultBoxDisplayTimeType
    fdcfgDefaultBoxThickness = DefaultBoxThickness
    fdcfgDefaultBoxTransparency = DefaultBoxTransparency
    fdcfgDefaultClearFieldClearType = DefaultClearFieldClearType
    fdcfgDefaultClearFieldTargetRecord = DefaultClearFieldTargetRecord
    ftoDefaultProjectFolder = DefaultProjectFolder
    fdcfgDefaultResizeWindowSize = DefaultResizeWindowSize
    fdcfgDefaultStopTaskMsgType = DefaultStopTaskMsgType
    fdcfgDefaultWaitForCursorWaitType = DefaultWaitForCursorWaitType
    enumFTO_ExperienceLevel = ExperienceLevel
    Experience_Level = ExperienceLevel
    RunSpeed = genmFTO_RunSpeed
    fdcfgSelectorIcon = SelectorIcon
    fdcfgStayOnTop = StayOnTop
End Enum

Public Enum genmGetWindowCaptionMethod
    WM_GETTEXT
    InternalGetWindowText
    ' Meanings the parts name that the members above did not hold.
    CaptionMethodDefault = 2
    ceWindowText = 3
    FromWindowText = 4
    gWCap_InternalGetWindowText = 5
    gWCap_InternalGetWindowTextLength = 6
End Enum

Public Enum genmGoToRecSkipRecOptions
    ''' <summary>
    ''' No member is 0, so an unset variable of this type matches no option.
    ''' </summary>
    SkipRecMarked = 1
    SkipRecUnMarked = 2
    ' Meanings the parts name that the members above did not hold.
    srtFirst = 3
End Enum

Public Enum genmGoToRecRecord
    ''' <summary>
    ''' The values start at 1, so an unset variable (0) matches no record choice.
    ''' </summary>
    FirstRec = 1
    PrevRec = 2
    NextRec = 3
    LastRec = 4
    SpecificRec = 5
    ' Meanings the parts name that the members above did not hold.
    genmGoToRec_FIRST_RECORD = 6
    genmGoToRec_LAST_RECORD = 7
    genmGoToRec_NEXT_RECORD = 8
    genmGoToRec_PREVIOUS_RECORD = 9
    genmGoToRec_SPECIFIC_RECORD = 10
    rrbToBeginning = 11
End Enum

Public Enum genmGoToStart_StartLocation
    StartupTask
    CurrentTask
    ' Meanings the parts name that the members above did not hold.
    genmGoToStart_CURRENT_START = 2
End Enum

Public Enum genmFtpLoginType
    Unknown = 0
    UsernameAndPassword = 1
    UsernameOnly = 2
    Anonymous = 3
    NoLogin = 4
End Enum

Public Enum genmFtpGoToFolderNavType
    Unknown = 0
    SpecificFolder = 1
    SubFolder = 2
    ParentFolder = 3
    RootFolder = 4
    ' Meanings the parts name that the members above did not hold.
    genmFtpGoToFolderNavType_FullPath = 5
    genmFtpGoToFolderNavType_ParentByNumOfLevels = 6
    genmFtpGoToFolderNavType_Root = 7
    genmGoTo_Absolute = 8
    genmGoTo_AbsoluteRoot = 9
    genmGoTo_Relative = 10
    genmGoTo_UpLevels = 11
    ' Other names the parts use for the members above; each reads back as that member.
    genmFtpGoToFolderNavType_SubFolder = SubFolder
End Enum

''' <summary>
''' Directory is 2 here but 16 in genmFileAttributes, so the two are not interchangeable.
''' </summary>
Public Enum genmFTPItemType
    Unknown = 0
    File = 1
    Directory = 2
End Enum


Public Enum genmFileAttributeValue
    ''' <summary>
    ''' The values are implicit: enmOff is 0 and enmOn is 1.
    ''' </summary>
    enmOff
    enmOn
End Enum

Public Enum genmFileSizeOperator
    SmallerThan = 0
    SmallerThanOrEqualTo = 1
    LargerThan = 2
    LargerThanOrEqualTo = 3
    EqualTo = 4
    ' Meanings the parts name that the members above did not hold.
    fopEqualTo = 5
End Enum

''' <summary>
''' These values equal those of System.IO.FileAttributes, so the bits line up with a converted
''' FileAttributes value. Combine members with Or, e.g. Hidden Or ReadOnly = 3. No member is 0, so
''' an unset variable matches none.
''' </summary>
Public Enum genmFileAttributes
    [Archive] = 32
    [Compressed] = 2048
    Directory = 16
    Hidden = 2
    Normal = 128
    ''' <summary>
    ''' ReadOnly is a Visual Basic keyword, so the brackets are required.
    ''' </summary>
    [ReadOnly] = 1
    System = 4
    Temporary = 256
End Enum

''' <summary>
''' The members are bit values. None (0) selects no test, and Attributes Or FileSize = 9 selects
''' both the attribute and the size test.
''' </summary>
Public Enum genmFileOperationOptions
    None = 0
    Attributes = 1
    CreatedDate = 2
    ModifiedDate = 4
    FileSize = 8
End Enum

Public Enum genmGridColumnFormat
    Text
    QuoteWrappedText
    ''' <summary>
    ''' Long and Double are Visual Basic keywords, hence the brackets.
    ''' </summary>
    [Long]
    [Double]
    List
End Enum

Public Enum genmHighlightGridRow
    None
    RestoreOriginalHighlight
    HighlightObjectRow
End Enum

Public Enum genmHllapiFunct
    ''' <summary>
    ''' The values follow HLLAPI function numbering rather than a running sequence. Numbers in the
    ''' gaps, such as 16, 17 and 19, have no member here.
    ''' </summary>
    CONNECT_PRESENTATION_SPACE = 1
    DISCONNECT_PRESENTATION_SPACE = 2
    SEND_KEY = 3
    WAIT = 4
    COPY_PRESENTATION_SPACE = 5
    SEARCH_PRESENTATION_SPACE = 6
    QUERY_CURSOR_LOCATION = 7
    COPY_PRESENTATION_SPACE_TO_STRING = 8
    SET_SESSION_PARAMETERS = 9
    QUERY_SESSIONS = 10
    RESERVE = 11
    RELEASE = 12
    COPY_OIA = 13
    QUERY_FIELD_ATTRIBUTE = 14
    COPY_STRING_TO_PRESENTATION_SPACE = 15
    PAUSE = 18
    QUERY_SYSTEM = 20
    RESET_SYSTEM = 21
    QUERY_SESSION_STATUS = 22
    START_HOST_NOTIFICATION = 23
    QUERY_HOST_UPDATE = 24
    STOP_HOST_NOTIFICATION = 25
    SEARCH_FIELD = 30
    FIND_FIELD_POSITION = 31
    FIND_FIELD_LENGTH = 32
    COPY_STRING_TO_FIELD = 33
    COPY_FIELD_TO_STRING = 34
    SET_CURSOR = 40
    START_CLOSE_INTERCEPT = 41
    QUERY_CLOSE_INTERCEPT = 42
    STOP_CLOSE_INTERCEPT = 43
    START_KEYSTROKE_INTERCEPT = 50
    GET_KEY = 51
    POST_INTERCEPT_STATUS = 52
    STOP_KEYSTROKE_INTERCEPT = 53
    SEND_FILE = 90
    RECEIVE_FILE = 91
    CONVERT_POSITION_OR_ROWCOL = 99
    CONNECT_WINDOW_SERVICES = 101
    DISCONNECT_WINDOW_SERVICES = 102
    QUERY_WINDOW_COORDINATES = 103
    WINDOW_STATUS = 104
    CHANGE_PW_WINDOW_NAME = 106
End Enum

Public Enum genmHllapiType
    Unknown
    WinHLLAPI
    EHLLAPI
    IBMHLLAPI
    Tandem
    ' Meanings the parts name that the members above did not hold.
    genmHllapiType_BlueZone = 5
    genmHllapiType_HostData = 6
    genmHllapiType_Null = 7
    genmHllapiType_PComm4 = 8
    genmHllapiType_Reflection = 9
    genmHllapiType_ReflectionNT = 10
    genmHllapiType_Rumba = 11
    genmHllapiType_Tandem6530 = 12
    NoType = 13
    Tandem_IBM2 = 14
    Zephyr = 15
    ' Other names the parts use for the members above; each reads back as that member.
    genmRUMBA = genmHllapiType_Rumba
    gintFTHLLAPI_TANDEM = Tandem
End Enum
