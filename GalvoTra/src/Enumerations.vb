''' <summary>
''' Declares named Integer constants for script function categories, terminal host and emulator API
''' codes, HTML events, file, folder and FTP options, history event IDs and preference keys. Nothing
''' here runs code or holds state; every value is fixed when the code is compiled. An alias line
''' only gives a second name to a value already declared, so both names compare equal and convert to
''' the same number. A member without an initializer takes the previous value plus one, and the
''' first member takes 0, so inserting or reordering such members renumbers everything after them.
''' The file name part, item list, file attribute and operation option enums use separate bits that
''' combine by addition or Or.
''' </summary>
Public Enum genmFunctionCategory
    ''' <summary>
    ''' MSScriptEngine is the first member with no initializer, so it takes 0 and ValreLix takes 1;
    ''' a variable of this type that was never assigned therefore reads as MSScriptEngine, which is
    ''' also Expression.
    ''' </summary>
    MSScriptEngine
    ValreLix
    ''' <summary>
    ''' Pinning Custom at 3 leaves 2 without a name: CType(2, genmFunctionCategory) still succeeds,
    ''' but the result matches no member and Enum.IsDefined returns False for it.
    ''' </summary>
    Custom = 3
    ' Aliases of the members above.
    ' (CFunctionDefs files a function as Common or Expression; the token engine evaluates the
    ' Special ones itself, every Common one among them, and hands the rest to the script engine.)
    Expression = MSScriptEngine
    ''' <summary>
    ''' Common and Special are both 1, so nothing at run time can tell them apart; a Select Case
    ''' with Common in one Case and Special in a later Case only ever runs the first of the two.
    ''' </summary>
    Common = ValreLix
    Special = ValreLix
End Enum

''' <summary>
''' Unknown through Translation take 0 to 6 by position, and StateFunctions is pinned at 7, the
''' value its position would give anyway; a member inserted above it would push Translation to 7 and
''' silently make it an alias of StateFunctions.
''' </summary>
Public Enum genmFunctionGroups
    Unknown
    Conversion
    DataTime
    Logic
    Math
    Text
    Translation
    StateFunctions = 7
    ' Aliases of the members above.
    ConversionFunctions = Conversion
    ''' <summary>
    ''' Each Functions name equals its short form, for example MathFunctions = Math = 4 (Unknown 0,
    ''' Conversion 1, DataTime 2, Logic 3, Math 4), so code may mix the two spellings in one
    ''' comparison.
    ''' </summary>
    DateTimeFunctions = DataTime
    LogicalFunctions = Logic
    MathFunctions = Math
    TextFunctions = Text
End Enum

''' <summary>
''' Unknown to CFunction take 0 to 3 by position; fptPropertyFunction is pinned at 4, again equal to
''' its position, so the same insertion caution applies as in the function groups.
''' </summary>
Public Enum genmFunctionParamType
    Unknown
    CString
    CFormula
    CFunction
    fptPropertyFunction = 4
    ' Aliases of the members above.
    fptNativeFunction = CFunction
    fptConstant = CString
    fptUndefined = Unknown
End Enum

''' <summary>
''' The two single flips are separate bits and the combined flip is their union, 1 Or 2 = 3; so
''' (value And FlipVertically) &lt;&gt; 0 holds for both 2 and 3, and Unknown = 0 sets neither bit.
''' </summary>
Public Enum genmFlipImageType
    Unknown = 0
    FlipHorizontally = 1
    FlipVertically = 2
    FlipHorizontallyAndVertically = 3
    ' Aliases of the members above.
    ' QuaneRio's FlipImage turns the image 180 degrees for both flips.
    RotateImage = FlipHorizontallyAndVertically
    ''' <summary>
    ''' Enum.Parse on any of these prefixed names gives 1, 2 or 3. Formatting one of those values
    ''' back to text may return any of the names sharing it, because .NET does not fix which name it
    ''' picks, so stored text should not be compared against one particular spelling.
    ''' </summary>
    enmFlipImageType_Horizontally = FlipHorizontally
    genmFlipImageType_HORIZONTAL = FlipHorizontally
    HorizontalFlip = FlipHorizontally
    enmFlipImageType_HorizontallyAndVertically = FlipHorizontallyAndVertically
    genmFlipImageType_BOTH = FlipHorizontallyAndVertically
    enmFlipImageType_Vertically = FlipVertically
    fitVertical = FlipVertically
    genmFlipImageType_VERTICAL = FlipVertically
    VerticalFlip = FlipVertically
End Enum

''' <summary>
''' Members take 0 to 6 by position with no explicit values, so any value stored or compared
''' numerically depends on this order; adding a level anywhere but the end shifts every level after
''' it.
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
''' These codes are matched against numbers returned from the terminal API, so each value is written
''' out explicitly and must stay as it is; several pairs share a value, and gaps such as 6, 29, 30
''' and 33 have no name.
''' </summary>
Public Enum genmHLLAPIReturnCode
    'Generic Return Codes
    WHLLOK = 0
    WHLLBLOCKNOTAVAIL = 1
    ''' <summary>
    ''' WHLLBLOCKNOTAVAIL and WHLLNOTCONNECTED are both 1, so a returned 1 cannot be told apart by
    ''' name, and a Select Case naming both only ever reaches the first Case that lists either.
    ''' </summary>
    WHLLNOTCONNECTED = 1
    WHLLPARAMETERERROR = 2
    WHLLBLOCKIDINVALID = 2
    WHLLFTXCOMPLETE = 3
    WHLLPSBUSY = 4
    ''' <summary>
    ''' WHLLPSBUSY and WHLLFTXSEGMENTED share 4, as WHLLPARAMETERERROR and WHLLBLOCKIDINVALID share
    ''' 2; which meaning applies cannot come from the value and has to come from the call that
    ''' produced it.
    ''' </summary>
    WHLLFTXSEGMENTED = 4
    WHLLINHIBITED = 5
    ''' <summary>
    ''' No member holds 6; a 6 returned by the API still converts to this type but matches none of
    ''' the names, so a Select Case over these members needs a Case Else to catch it.
    ''' </summary>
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
    ''' <summary>
    ''' The 3xx codes are not contiguous (301, 302, 305, 308, 310, 311), so no range check such as
    ''' &gt;= 301 And &lt;= 311 picks out only named codes.
    ''' </summary>
    WHLLFILENOTFOUND = 302
    WHLLACCESSDENIED = 305
    WHLLMEMORY = 308
    WHLLINVALIDENVIRONMENT = 310
    WHLLINVALIDFORMAT = 311

    ''' <summary>
    ''' 9998 and 9999 sit between the 3xx group and the hex group, so ordered comparisons against
    ''' them also take in every lower code listed above.
    ''' </summary>
    WHLLINVALIDPSID = 9998
    WHLLINVALIDRC = 9999

    'WE/WD Advanced Features Return Codes
    WHLLREADY = &HF000
    WHLLINVALID = &HF001
    WHLLCANCEL = &HF002
    WHLLSYSNOTREADY = &HF003
    WHLLVERNOTSUPPORTED = &HF004

    ''' <summary>
    ''' These continue straight on from WHLLVERNOTSUPPORTED (61444), so 61440 to 61448 form one
    ''' unbroken run even though one half is written in hex and the other in decimal.
    ''' </summary>
    genmHllapiReturnCodeInvalidLink = 61445
    genmHllapiReturnCodeSessionLocked = 61446
    genmHllapiReturnCodeSystemBusy = 61447
    InvalidAnnounceMode = 61448
    ' Aliases of the members above.
    InputInhibited = WHLLINHIBITED
    ''' <summary>
    ''' gintRETURN_CODE_OIA_NOT_AVAILABLE is 8, the same value as WHLLNOTAVAILABLE, and
    ''' InputInhibited above is 5.
    ''' </summary>
    gintRETURN_CODE_OIA_NOT_AVAILABLE = WHLLNOTAVAILABLE
    genmHllapiReturnCodeSuccessful = WHLLOK
    ''' <summary>
    ''' Success carries four names for 0 (WHLLOK, genmHllapiReturnCodeSuccessful,
    ''' gintRETURN_CODE_SUCCESS, ReturnCode_STATUS_SUCCESSFUL); a test against any of them is the
    ''' same test.
    ''' </summary>
    gintRETURN_CODE_SUCCESS = WHLLOK
    ReturnCode_STATUS_SUCCESSFUL = WHLLOK
    genmHllapiReturnCodeSessionBusy = WHLLPSBUSY
    genmHllapiReturnCodeSystemError = WHLLSYSERROR
End Enum

''' <summary>
''' Unknown to Unix take 0 to 6 by position; from genmHostD200 on, each value is pinned, running 7
''' to 14 without a gap.
''' </summary>
Public Enum genmHostType
    Unknown
    IBM3270
    IBM5250
    Tandem
    UnisysA
    Unisys1100
    Unix
    ''' <summary>
    ''' Pinning starts here, so an insertion among the unpinned members above would make its last
    ''' member collide with 7 rather than move these values.
    ''' </summary>
    genmHostD200 = 7
    genmHostDecVT = 8
    genmHostHP = 9
    genmHostVIP = 10
    Manual = 11
    Visionware = 12
    vt3270 = 13
    Zephyr = 14
    ' Aliases of the members above.
    genmHost3270 = IBM3270
    ''' <summary>
    ''' IBM3270 is 1 and has four names (with genmHost3270, gintHostTypeMainframe and tn3270);
    ''' IBM5250 is 2 and also has four (with genmHostOS400, gintHostTypeAS400 and tn5250).
    ''' </summary>
    gintHostTypeMainframe = IBM3270
    tn3270 = IBM3270
    genmHostOS400 = IBM5250
    gintHostTypeAS400 = IBM5250
    tn5250 = IBM5250
    gintHostTypeTandem = Tandem
    gintHostTypeUnix = Unix
    ''' <summary>
    ''' Unknown, genmHostUnknown, gintHostTypeNull and NONE are all 0, the value any unassigned host
    ''' type variable holds.
    ''' </summary>
    genmHostUnknown = Unknown
    gintHostTypeNull = Unknown
    NONE = Unknown
End Enum

''' <summary>
''' DocReady is first and therefore 0, so a field of this type that was never set reads as ready
''' rather than loading.
''' </summary>
Public Enum genmHTMLDocStatus
    DocReady
    DocLoading
End Enum

''' <summary>
''' These values differ from genmHTMLEventType: OnKeyDown is 1 here but 4 there, so moving a value
''' from one enum to the other by number gives the wrong event; converting by name keeps the
''' meaning.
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
    ''' <summary>
    ''' Pinned at 4, the value its position would give; NULL_TYPE below is a second name for
    ''' Unknown, 0.
    ''' </summary>
    gintHTMLDocumentClass_ScriptTargeting = 4
    ' Aliases of the members above.
    NULL_TYPE = Unknown
End Enum

''' <summary>
''' OnClick to OnMouseUp take 1 to 10 by position, and the last two members are pinned at 21 and 22,
''' so 11 to 20 have no name.
''' </summary>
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
    ''' <summary>
    ''' Pinning these two keeps 21 and 22 stable if events are inserted among the positional
    ''' members, as long as no positional value reaches 21.
    ''' </summary>
    htmlIHTMLEventObj = 21
    htmlOnreadystatechange = 22
    ' Aliases of the members above.
    hetClick = OnClick
    ''' <summary>
    ''' The het names map one to one onto the On names, so hetFocusIn is 2 and hetMouseUp is 10.
    ''' </summary>
    hetFocusIn = OnFocusIn
    hetFocusOut = OnFocusOut
    hetKeyDown = OnKeyDown
    hetKeyPress = OnKeyPress
    hetKeyUp = OnKeyUp
    hetMouseDown = OnMouseDown
    hetMouseMove = OnMouseMove
    hetMouseOver = OnMouseOver
    hetMouseUp = OnMouseUp
    ''' <summary>
    ''' Click = hetClick is an alias of an alias; the compiler resolves it to the constant 1, so
    ''' there is no chain to follow at run time.
    ''' </summary>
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
    ''' <summary>
    ''' Each of the ten events then gets five further prefixed names; all of them resolve to the
    ''' event's number from 1 to 10, so any spelling can be parsed or compared.
    ''' </summary>
    eHEClick = OnClick
    genmHTMLEventType_OnClick = OnClick
    gevntHTMLEventType_Click = OnClick
    gHTMLEventType_OnClick = OnClick
    heOnClick = OnClick
    htmlOnclick = OnClick
    eHEFocusIn = OnFocusIn
    genmHTMLEventType_OnFocusIn = OnFocusIn
    gevntHTMLEventType_FocusIn = OnFocusIn
    gHTMLEventType_OnFocusIn = OnFocusIn
    heOnFocusIn = OnFocusIn
    eHEFocusOut = OnFocusOut
    genmHTMLEventType_OnFocusOut = OnFocusOut
    gevntHTMLEventType_FocusOut = OnFocusOut
    gHTMLEventType_OnFocusOut = OnFocusOut
    heOnFocusOut = OnFocusOut
    eHEKeyDown = OnKeyDown
    genmHTMLEventType_OnKeyDown = OnKeyDown
    gevntHTMLEventType_KeyDown = OnKeyDown
    gHTMLEventType_OnKeyDown = OnKeyDown
    heOnKeyDown = OnKeyDown
    eHEKeyPress = OnKeyPress
    genmHTMLEventType_OnKeyPress = OnKeyPress
    gevntHTMLEventType_KeyPress = OnKeyPress
    gHTMLEventType_OnKeyPress = OnKeyPress
    heOnKeyPress = OnKeyPress
    eHEKeyUp = OnKeyUp
    genmHTMLEventType_OnKeyUp = OnKeyUp
    gevntHTMLEventType_KeyUp = OnKeyUp
    gHTMLEventType_OnKeyUp = OnKeyUp
    heOnKeyUp = OnKeyUp
    eHEMouseDown = OnMouseDown
    genmHTMLEventType_OnMouseDown = OnMouseDown
    gevntHTMLEventType_MouseDown = OnMouseDown
    gHTMLEventType_OnMouseDown = OnMouseDown
    heOnMouseDown = OnMouseDown
    eHEMouseMove = OnMouseMove
    genmHTMLEventType_OnMouseMove = OnMouseMove
    gevntHTMLEventType_MouseMove = OnMouseMove
    gHTMLEventType_OnMouseMove = OnMouseMove
    heOnMouseMove = OnMouseMove
    eHEMouseOver = OnMouseOver
    genmHTMLEventType_OnMouseOver = OnMouseOver
    gevntHTMLEventType_MouseOver = OnMouseOver
    gHTMLEventType_OnMouseOver = OnMouseOver
    heOnMouseOver = OnMouseOver
    eHEMouseUp = OnMouseUp
    genmHTMLEventType_OnMouseUp = OnMouseUp
    gevntHTMLEventType_MouseUp = OnMouseUp
    gHTMLEventType_OnMouseUp = OnMouseUp
    heOnMouseUp = OnMouseUp
End Enum

''' <summary>
''' Values are bits: FileName 1, FileExt 2, FilePath 4; a request for several parts is their sum,
''' and a part is present when (value And part) &lt;&gt; 0.
''' </summary>
Public Enum genmFileNameParts
    FileName = 1
    FileExt = 2
    ''' <summary>
    ''' Adding bits that do not overlap is the same as Or, so FileName + FileExt = 1 Or 2 = 3.
    ''' </summary>
    FileNameAndExt = FileName + FileExt
    FilePath = 4
    ''' <summary>
    ''' FileNameAndPath is 1 + 4 = 5; ext plus path (6) and all three parts (7) are valid
    ''' combinations that have no name here.
    ''' </summary>
    FileNameAndPath = FileName + FilePath
End Enum

''' <summary>
''' FilesOnly 1 and FoldersOnly 2 are bits, so FilesAndFolders is 3 and a test (value And
''' FoldersOnly) &lt;&gt; 0 is true for both 2 and 3.
''' </summary>
Public Enum genmFileFolderItemListType
    FilesOnly = 1
    FoldersOnly = 2
    FilesAndFolders = FilesOnly + FoldersOnly
    ' Aliases of the members above.
    eAllFilesAndFolders = FilesAndFolders
    eFilesOnly = FilesOnly
    genmFileFolderItemListType_Files = FilesOnly
    eFoldersOnly = FoldersOnly
    genmFileFolderItemListType_Folders = FoldersOnly
End Enum

''' <summary>
''' Custom is pinned at -1 so it lies below every listed type, and Unknown, which follows it, takes
''' -1 + 1 = 0.
''' </summary>
Public Enum genmFileType
    Custom = -1
    ''' <summary>
    ''' With Unknown at 0, the members that follow run AllFiles 1 to AccessFiles 15, and an
    ''' unassigned variable of this type reads as Unknown, also named genmNone.
    ''' </summary>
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
    ''' <summary>
    ''' These values are plain counters, not bits: AllPictureFiles is 11 by position, not a
    ''' combination of the picture types, and BitmapFiles Or JPEG = 6 Or 7 = 7, which is just JPEG.
    ''' </summary>
    AllPictureFiles
    PDF
    ZIP
    PowerpointPresentation
    AccessFiles
    ' Aliases of the members above.
    genmAccessFiles = AccessFiles
    ''' <summary>
    ''' Every genm name repeats a member above with the same number, for example
    ''' genmCommaDelimitedFiles = CSVFiles = 4 and genmCustom = Custom = -1.
    ''' </summary>
    genmAllFiles = AllFiles
    genmAllPictures = AllPictureFiles
    genmBMP = BitmapFiles
    genmCommaDelimitedFiles = CSVFiles
    genmCustom = Custom
    genmExcelFiles = ExcelFiles
    genmGIF = GIF
    genmJPEG = JPEG
    genmPDFFiles = PDF
    genmPNG = PNG
    genmPowerPointFiles = PowerpointPresentation
    genmTextFiles = TextFiles
    genmTIFF = TIFF
    genmNone = Unknown
    genmWordFiles = WordDocuments
    genmZipFiles = ZIP
End Enum

''' <summary>
''' Values are 0 to 2 by position; BasedOnActionVersion is first, so it is what an unset variable
''' holds.
''' </summary>
Public Enum genmFrameNameMethod
    BasedOnActionVersion
    DocsFirstChildFrameName
    DocsOwnerFrameName
    ' Aliases of the members above.
    FULL = BasedOnActionVersion
    ''' <summary>
    ''' FULL, gFNM_First and nmDefault are all 0, so three differently meant names select the same
    ''' method; the DocsFirstChildFrameName and DocsOwnerFrameName aliases are 1 and 2.
    ''' </summary>
    gFNM_First = BasedOnActionVersion
    nmDefault = BasedOnActionVersion
    gFNM_OnlyIfSingle = DocsFirstChildFrameName
    gFNM_Exact = DocsOwnerFrameName
End Enum

''' <summary>
''' Unknown to Configuration take 0 to 5 by position, and Legacy is pinned at 99, leaving room below
''' it for more types without moving it.
''' </summary>
Public Enum genmHistoryEventType
    Unknown
    Information
    Warning
    ''' <summary>
    ''' Brackets let a word that is also a keyword, such as Error, stand as a member name; they are
    ''' not part of the name, so genmHistoryEventType.Error needs none.
    ''' </summary>
    [Alert]
    [Error]
    Configuration
    ''' <summary>
    ''' genmHistoryEventCategory also has a Legacy member but it is 1 there, so a history type and a
    ''' history category cannot be converted into each other by number.
    ''' </summary>
    Legacy = 99
    ' Aliases of the members above.
    gintHET_None = Unknown
End Enum

''' <summary>
''' Members take 0 to 9 by position, so adding a category anywhere but the end renumbers the rest.
''' </summary>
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
    ' Aliases of the members above.
    gintHEC_None = Unknown
End Enum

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
    ''' <summary>
    ''' The preference changes use steps of 50 per settings page: Configure from 2001, DataSettings
    ''' from 2051, Notification from 2101, Debugging from 2151, Security from 2201.
    ''' </summary>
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
    ''' <summary>
    ''' Global settings sit in their own run from 2251 to 2260, separate from the per-user
    ''' notification and debugging IDs that carry the same setting names.
    ''' </summary>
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
    ''' <summary>
    ''' Each license kind takes four consecutive numbers in the same order (activated by user,
    ''' deactivated by user, activated by vendor, deactivated by vendor); the Botflow kind has only
    ''' the two by-user entries.
    ''' </summary>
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
    ''' <summary>
    ''' The OBSOLETE pair keeps 2801 and 2802, and the current entries start at 2811 and 2851, so
    ''' history written with the older IDs still converts to a named member.
    ''' </summary>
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
    ''' <summary>
    ''' Login outcomes run 4001 to 4013 with no gap, failures from 4004 on.
    ''' </summary>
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
    ''' <summary>
    ''' The Other block uses 9001, 9101 and 9201 as starts, and the last four IDs continue from
    ''' 9203, directly after AdminAccountAutoRecovered at 9202.
    ''' </summary>
    DefaultUserAccountCorrupt = 9101
    DefaultUserAccountAutoRecovered = 9102
    AdminAccountCorrupt = 9201
    AdminAccountAutoRecovered = 9202
    
    Error_Database_Failed_To_Open = 9203
    SecurityValidationPassed = 9204
    UserGroupCreated = 9205
    UserGroupDeleted = 9206
    ' Aliases of the members above.
    menmEndingSession_5003 = ApplicationClosed
    ''' <summary>
    ''' Some aliases carry their value in their name, such as menmEndingSession_5003 =
    ''' ApplicationClosed = 5003, menmTerminatingnSession_3002 = LicenseReleased = 3002 and
    ''' menmSetUserFalse_4002 = LoggedOut = 4002.
    ''' </summary>
    System_App_Start = ApplicationStarted
    System_CommandLine = ApplicationStartedWithParams
    eCloseDB = DataClosed
    DatabaseAdd = DataOpened
    menmTerminatingnSession_3002 = LicenseReleased
    LogOutManually = LoggedOut
    menmSetUserFalse_4002 = LoggedOut
    Security_Log_On_Failure_Threshold_Exceeded = LoginAttemptsExceededClosingApp
    Security_Log_On_Failure_Account_Disabled = LoginFailed_AccountDisabled
    Security_Log_On_Failure_AD_Account_Disabled = LoginFailed_AccountDisabledOnADServer
    Security_Log_On_Failure_Account_Locked = LoginFailed_AccountLocked
    Security_Log_On_Failure_AD_Account_Locked = LoginFailed_AccountLockedOnADServer
    Security_Log_On_Failure_Password_Expired = LoginFailed_ActiveDirectoryPasswordExpired
    Security_Log_On_Failure_Insufficient_Privileges = LoginFailed_InsufficientPrivileges
    Security_Log_On_Failure_Incorrect_Password = LoginFailed_InvalidPassword
    Security_Log_On_Failure_Invalid_Username = LoginFailed_InvalidUsername
    Security_Log_On_Failure_Unexpected_Error = LoginFailed_UnexpectedActiveDirectoryError
    Security_Log_On_Failure_Account_Corrupt = LoginFailed_UserProfileCorrupt
    LogIn = LoginSuccessful
    Security_Log_On = LoginSuccessful
    genmHistoryEventCloseScriptProject = ProjectClosed
    hstOpenProject = ProjectOpened
    hievScriptProjectSave = ProjectSaved
    gintHID_HistoryItemsPurged = PurgedAllHistory
    gintHID_HistoryItemsPurgedOlderThan = PurgedExpiredHistory
    ''' <summary>
    ''' UserAccountCreated and UserAccountDeleted resolve to 2811 and 2812, the standard user
    ''' entries, not the OBSOLETE 2801 and 2802.
    ''' </summary>
    UserAccountCreated = Security_AddedStandardUser
    UserAccountDeleted = Security_DeletedStandardUser
    gintHID_None = Unknown
End Enum


''' <summary>
''' Unknown to Script_Project_Update_Path take 0 to 3 by position, so every alias below is one of
''' these four values.
''' </summary>
Public Enum genmFTX
    Unknown
    Start_With_Windows
    Script_Project_Path
    Script_Project_Update_Path
    ' Aliases of the members above.
    ' (JalriRel's SetupFTXPrefs registers the three FTX prefs as Boolean, String, String under the
    ' fdcfg names; FoxtrotExtender sets them under the enmFTX_ names and frmOptions reads them under the FTX names.)
    fdcfgNotifyUpdates = Start_With_Windows
    fdcfgCoreMacroPath = Script_Project_Path
    fdcfgControlsPath = Script_Project_Update_Path
    ''' <summary>
    ''' FTXPreferences is 1 (Start_With_Windows) and FTXIntegrationPackage is 2
    ''' (Script_Project_Path), so these names select the same keys as the enmFTX_ and fdcfg names
    ''' for those values.
    ''' </summary>
    FTXPreferences = Start_With_Windows
    FTXIntegrationPackage = Script_Project_Path
    enmFTX_ScriptProjectPath = Script_Project_Path
    enmFTX_ScriptProjectUpdatePath = Script_Project_Update_Path
    FTXScriptProjectUpdatePath = Script_Project_Update_Path
    enmFTX_StartWithWindows = Start_With_Windows
End Enum

''' <summary>
''' AddMode is first, so a form mode that was never set reads as AddMode (also genmFormMode_AddNew);
''' ManageWebsites is pinned at 4, equal to its position.
''' </summary>
Public Enum genmFormMode
    AddMode
    EditMode
    DuplicateMode
    ReadOnlyMode
    ManageWebsites = 4
    ' Aliases of the members above.
    genmFormMode_AddNew = AddMode
End Enum


''' <summary>
''' Categories 0 to 11 are contiguous; All = 999 is a single value of its own, not a mask over the
''' others, and the three pfcFTO entries take 1000 to 1002.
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
    pfcFTOLogging = 1000
    pfcFTOSupport = 1001
    pfcFTOView = 1002
    ' Aliases of the members above.
    pfcActionDefaults = Actions
    ''' <summary>
    ''' Each pfc alias names one of the categories above, for example pfcFTOPaths = Folders = 5 and
    ''' pfcFTOSelector = Targeting = 9; pfcFTOLogging, pfcFTOSupport and pfcFTOView keep their own
    ''' values.
    ''' </summary>
    pfcAll = All
    pfcEmail = EmailSettings
    pfcError = ErrorHandling
    pfcFTOPaths = Folders
    pfcGeneral = General
    pfcFTOOperational = RunSettings
    pfcFTOSelector = Targeting
    pfcFTOTiming = Timing
End Enum

Public Enum genmFTO
    Unknown = 0
    
    'GENERAL
    DefaultShowMoreInfo = 1501
    DefaultShowDescription = 1502
    DefaultGroupActions = 1503
    PreferenceStructureVersion = 1504
    
    'DATA
    DefaultDataFileType = 2001
    ''' <summary>
    ''' The data section runs 2001 to 2006, the same numbers as the ConfigChanged history IDs, but
    ''' they belong to different enums and do not refer to each other.
    ''' </summary>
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
    ''' <summary>
    ''' A second GENERAL block starts at 4001, apart from the one at 1501, so the section a key
    ''' belongs to cannot be read from its number alone.
    ''' </summary>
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
    ''' <summary>
    ''' Action defaults from here on get a block of 50 numbers per action, for example 6501 for
    ''' change speed, 6551 for mouse options and 6601 for close data.
    ''' </summary>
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
    ''' The copy, delete, move and rename blocks all use one layout: the attribute flags, one
    ''' operator for each attribute, then the date and size filters, each with its own operator and
    ''' value.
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
    ''' The folder block has no Subfolders member, so its offsets differ from the file block:
    ''' CopyFileCreateDate is 6751 + 13 = 6764 while CopyFolderCreateDate is 6801 + 12 = 6813, and
    ''' one key cannot be derived from the other by a fixed offset.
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
            
    ''' <summary>
    ''' The delay keys hold seconds, milliseconds and minutes as separate values, plus
    ''' DefaultDelayUnit at 6904.
    ''' </summary>
    DefaultDelaySeconds = 6901
    DefaultDelayMilliseconds = 6902
    DefaultDelayMinutes = 6903
    DefaultDelayUnit = 6904
    
    ''' <summary>
    ''' Delete blocks put RecycleBin where the copy and move blocks have Overwrite, so
    ''' DeleteFileSubfolders is 6952 rather than the first key of the block.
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
    
    ''' <summary>
    ''' The email keys start at 7102, not at the block start 7101.
    ''' </summary>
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
    ''' <summary>
    ''' LoopStartAt and LoopEndAt are 8002 and 8003; the fdcfgDefaultLoop aliases at the end of this
    ''' enum resolve to these same keys.
    ''' </summary>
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
    ''' <summary>
    ''' Mark and unmark record defaults use parallel layouts 50 apart, so
    ''' DefaultUnmarkRecordStartRecord (8602) is DefaultMarkRecordStartRecord (8552) + 50.
    ''' </summary>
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

    ''' <summary>
    ''' From here to 9559 the keys are numbered one after another in roughly alphabetical order of
    ''' name rather than by section, so neighbouring numbers can belong to unrelated preferences.
    ''' </summary>
    DiagnosticsShowFutureFeatures = 9252
    DiagnosticsTestLanguageInline = 9253
    DiagnosticsTestLanguageNumbered = 9254
    enmFTO_WaitForWebLinkCols = 9255
    enmFTO_WaitForWebLinkNot = 9256
    enmFTO_WebLinkWindowState = 9257
    ExperienceLevel = 9258
    ''' <summary>
    ''' The fdcfg keys fill 9259 to 9553 in a single unbroken run; a new key added inside it would
    ''' renumber everything after it unless it takes a value beyond the run.
    ''' </summary>
    fdcfgAHKScriptPath = 9259
    fdcfgAnnounceEmailAddress = 9260
    fdcfgAnnouncePort = 9261
    fdcfgAnnounceSMTPPassword = 9262
    fdcfgAnnounceSMTPServer = 9263
    fdcfgAnnounceSMTPUsername = 9264
    fdcfgAnnounceUseSMTP = 9265
    fdcfgAnnounceUseSSL = 9266
    fdcfgCloseAppSaveChangesOnClose = 9267
    fdcfgConfirmOnApp = 9268
    fdcfgConfirmOnDate = 9269
    fdcfgConfirmOnDelete = 9270
    fdcfgConfirmOnExit = 9271
    fdcfgCustomEmailAddress = 9272
    fdcfgDBFScriptPath = 9273
    fdcfgDefaultAppActionType = 9274
    fdcfgDefaultBeginDateValueCopyFiles = 9275
    fdcfgDefaultBeginDateValueDeleteFiles = 9276
    fdcfgDefaultBeginDateValueFileExists = 9277
    fdcfgDefaultBeginDateValueListFiles = 9278
    fdcfgDefaultBeginDateValueMoveFiles = 9279
    fdcfgDefaultBeginDateValueReadFiles = 9280
    fdcfgDefaultBeginDateValueRenameFiles = 9281
    fdcfgDefaultBeginDateValueZipFiles = 9282
    fdcfgDefaultClickHoldButton = 9283
    fdcfgDefaultClickType = 9284
    fdcfgDefaultClipboardAppend = 9285
    fdcfgDefaultClipboardIncludeText = 9286
    fdcfgDefaultCloseAppCloseAllInstances = 9287
    fdcfgDefaultCloseAppWaitForExit = 9288
    fdcfgDefaultCompanionScriptImageType = 9289
    fdcfgDefaultCompanionScriptMaximized = 9290
    fdcfgDefaultCompareCaseAdjustment = 9291
    fdcfgDefaultCompareMatchCase = 9292
    fdcfgDefaultCompareTrim = 9293
    fdcfgDefaultCompareWholeWord = 9294
    fdcfgDefaultCountStartNumber = 9295
    fdcfgDefaultDateOperatorCopyFiles = 9296
    fdcfgDefaultDateOperatorDeleteFiles = 9297
    fdcfgDefaultDateOperatorFileExists = 9298
    fdcfgDefaultDateOperatorListFiles = 9299
    fdcfgDefaultDateOperatorMoveFiles = 9300
    fdcfgDefaultDateOperatorReadFiles = 9301
    fdcfgDefaultDateOperatorRenameFiles = 9302
    fdcfgDefaultDateOperatorZipFiles = 9303
    fdcfgDefaultDelayRandomLength = 9304
    fdcfgDefaultDelayRandomPercent = 9305
    fdcfgDefaultEndDateValueCopyFiles = 9306
    fdcfgDefaultEndDateValueDeleteFiles = 9307
    fdcfgDefaultEndDateValueFileExists = 9308
    fdcfgDefaultEndDateValueListFiles = 9309
    fdcfgDefaultEndDateValueMoveFiles = 9310
    fdcfgDefaultEndDateValueReadFiles = 9311
    fdcfgDefaultEndDateValueRenameFiles = 9312
    fdcfgDefaultEndDateValueZipFiles = 9313
    fdcfgDefaultFileAgeOperatorCopyFiles = 9314
    fdcfgDefaultFileAgeOperatorDeleteFiles = 9315
    fdcfgDefaultFileAgeOperatorFileExists = 9316
    fdcfgDefaultFileAgeOperatorListFiles = 9317
    fdcfgDefaultFileAgeOperatorMoveFiles = 9318
    fdcfgDefaultFileAgeOperatorReadFiles = 9319
    fdcfgDefaultFileAgeOperatorRenameFiles = 9320
    fdcfgDefaultFileAgeOperatorZipFiles = 9321
    fdcfgDefaultFileSizeOperatorCopyFiles = 9322
    fdcfgDefaultFileSizeOperatorDeleteFiles = 9323
    fdcfgDefaultFileSizeOperatorFileExists = 9324
    fdcfgDefaultFileSizeOperatorListFiles = 9325
    fdcfgDefaultFileSizeOperatorMoveFiles = 9326
    fdcfgDefaultFileSizeOperatorReadFiles = 9327
    fdcfgDefaultFileSizeOperatorRenameFiles = 9328
    fdcfgDefaultFileSizeOperatorZipFiles = 9329
    fdcfgDefaultFlipImageAfterTargeting = 9330
    fdcfgDefaultFlipImageType = 9331
    fdcfgDefaultFormatImages = 9332
    fdcfgDefaultFormatText = 9333
    fdcfgDefaultFormatTextFiles = 9334
    fdcfgDefaultGoToBrowserZoom = 9335
    fdcfgDefaultGoToBrowserZoomPercentage = 9336
    fdcfgDefaultGoToRecLastPosition = 9337
    fdcfgDefaultGoToRecRecPosition = 9338
    fdcfgDefaultGoToRecSpecificRecord = 9339
    fdcfgDefaultJoinImagesBehaviorType = 9340
    fdcfgDefaultJoinImagesIsSpecifiedLine = 9341
    fdcfgDefaultJoinImagesNumLines = 9342
    fdcfgDefaultJoinImagesSpecifiedLine = 9343
    fdcfgDefaultJoinImagesToClipboard = 9344
    fdcfgDefaultJoinImagesToSeparateImages = 9345
    fdcfgDefaultLaunchMaximized = 9346
    fdcfgDefaultMoveHighlightHorizontal = 9347
    fdcfgDefaultMoveHighlightVertical = 9348
    fdcfgDefaultMoveToWindowHorizontalLocation = 9349
    fdcfgDefaultMoveToWindowIncludeTitleBar = 9350
    fdcfgDefaultMoveToWindowMovePartialOffscreen = 9351
    fdcfgDefaultMoveToWindowRestoreSize = 9352
    fdcfgDefaultMuteUnmuteSoundType = 9353
    fdcfgDefaultNumberOfDaysValueCopyFiles = 9354
    fdcfgDefaultNumberOfDaysValueDeleteFiles = 9355
    fdcfgDefaultNumberOfDaysValueFileExists = 9356
    fdcfgDefaultNumberOfDaysValueListFiles = 9357
    fdcfgDefaultNumberOfDaysValueMoveFiles = 9358
    fdcfgDefaultNumberOfDaysValueReadFiles = 9359
    fdcfgDefaultNumberOfDaysValueRenameFiles = 9360
    fdcfgDefaultNumberOfDaysValueZipFiles = 9361
    fdcfgDefaultPadImageColor = 9362
    fdcfgDefaultPadImageCustomColorAlpha = 9363
    fdcfgDefaultPadImageCustomColorBlue = 9364
    fdcfgDefaultPadImageCustomColorGreen = 9365
    fdcfgDefaultPadImageCustomColorRed = 9366
    fdcfgDefaultPadImagePixels = 9367
    fdcfgDefaultPadImageType = 9368
    fdcfgDefaultPhoneAreaCode = 9369
    fdcfgDefaultPhoneCarrier = 9370
    fdcfgDefaultPhoneExchange = 9371
    fdcfgDefaultPixelExistsColorPercentageSimilar = 9372
    fdcfgDefaultPixelExistsRectangle = 9373
    fdcfgDefaultReportTypeBehavior = 9374
    fdcfgDefaultResizeImageBackgroundColor = 9375
    fdcfgDefaultResizeImageHeightPercentage = 9376
    fdcfgDefaultResizeImageType = 9377
    fdcfgDefaultResizeImageWidthPercentage = 9378
    fdcfgDefaultRotateImageDegrees = 9379
    fdcfgDefaultRotateImageType = 9380
    fdcfgDefaultSaveImageOverwrite = 9381
    fdcfgDefaultSaveImageType = 9382
    fdcfgDefaultSendKeysBehavior = 9383
    fdcfgDefaultSendKeysFormatKeyboard = 9384
    fdcfgDefaultSendKeysFormatText = 9385
    fdcfgDefaultSendKeysKeepClipboard = 9386
    fdcfgDefaultSendKeysKeyboard = 9387
    fdcfgDefaultSendKeysTrim = 9388
    fdcfgDefaultSendResponseSound = 9389
    fdcfgDefaultSetVariableClearFirst = 9390
    fdcfgDefaultSoundLoop = 9391
    fdcfgDefaultSpeakText = 9392
    fdcfgDefaultSplitImageColumns = 9393
    fdcfgDefaultSplitImageRows = 9394
    fdcfgDefaultSplitImageToClipboard = 9395
    fdcfgDefaultTargetHoursMinutes = 9396
    fdcfgDefaultTargetHoursTotal = 9397
    fdcfgDefaultTargetMouseButton = 9398
    fdcfgDefaultTargetMouseClickType = 9399
    fdcfgDefaultTargetMouseHoldTime = 9400
    fdcfgDefaultTargetMouseSpeed = 9401
    fdcfgDefaultTargetNumberRepetitions = 9402
    fdcfgDefaultTargetStartNumber = 9403
    fdcfgDefaultTaskVersion = 9404
    fdcfgDefaultTrimImageBasedOn = 9405
    fdcfgDefaultTrimImageBottom = 9406
    fdcfgDefaultTrimImageLeft = 9407
    fdcfgDefaultTrimImageRight = 9408
    fdcfgDefaultTrimImageTop = 9409
    fdcfgDefaultUpdateEndNumber = 9410
    fdcfgDefaultUpdateIncrement = 9411
    fdcfgDefaultUpdateStartNumber = 9412
    fdcfgDefaultUpdateTargetRecord = 9413
    fdcfgDelayWaitTime = 9414
    fdcfgEmailAddress = 9415
    fdcfgEnableSessionLogging = 9416
    fdcfgFTOClickFlipDegrees = 9417
    fdcfgFTOClickFlipDirection = 9418
    fdcfgFTOClickNeedsFlip = 9419
    fdcfgImageFilesPath = 9420
    fdcfgIncludeCopyFilesCreated = 9421
    fdcfgIncludeCopyFilesDestinationPath = 9422
    fdcfgIncludeCopyFilesExtension = 9423
    fdcfgIncludeCopyFilesFilename = 9424
    fdcfgIncludeCopyFilesFilterAge = 9425
    fdcfgIncludeCopyFilesFilterCreated = 9426
    fdcfgIncludeCopyFilesFilterLastModified = 9427
    fdcfgIncludeCopyFilesFilterName = 9428
    fdcfgIncludeCopyFilesFilterSize = 9429
    fdcfgIncludeCopyFilesHiddenFiles = 9430
    fdcfgIncludeCopyFilesLastModified = 9431
    fdcfgIncludeCopyFilesSize = 9432
    fdcfgIncludeCopyFilesSourcePath = 9433
    fdcfgIncludeCopyFilesSystemFiles = 9434
    fdcfgIncludeDeleteFilesCreated = 9435
    fdcfgIncludeDeleteFilesExtension = 9436
    fdcfgIncludeDeleteFilesFilename = 9437
    fdcfgIncludeDeleteFilesFilterAge = 9438
    fdcfgIncludeDeleteFilesFilterCreated = 9439
    fdcfgIncludeDeleteFilesFilterLastModified = 9440
    fdcfgIncludeDeleteFilesFilterName = 9441
    fdcfgIncludeDeleteFilesFilterSize = 9442
    fdcfgIncludeDeleteFilesHiddenFiles = 9443
    fdcfgIncludeDeleteFilesLastModified = 9444
    fdcfgIncludeDeleteFilesSize = 9445
    fdcfgIncludeDeleteFilesSourcePath = 9446
    fdcfgIncludeDeleteFilesSystemFiles = 9447
    fdcfgIncludeFileExistsAttributes = 9448
    fdcfgIncludeFileExistsCreated = 9449
    fdcfgIncludeFileExistsExtension = 9450
    fdcfgIncludeFileExistsFilename = 9451
    fdcfgIncludeFileExistsFilterAge = 9452
    fdcfgIncludeFileExistsFilterCreated = 9453
    fdcfgIncludeFileExistsFilterLastModified = 9454
    fdcfgIncludeFileExistsFilterName = 9455
    fdcfgIncludeFileExistsFilterSize = 9456
    fdcfgIncludeFileExistsHiddenFiles = 9457
    fdcfgIncludeFileExistsLastModified = 9458
    fdcfgIncludeFileExistsSize = 9459
    fdcfgIncludeFileExistsSourcePath = 9460
    fdcfgIncludeFileExistsSubfolders = 9461
    fdcfgIncludeFileExistsSystemFiles = 9462
    fdcfgIncludeKeyboardInputSendKeysKeepKeyboard = 9463
    fdcfgIncludeKeyboardInputSendKeysKeepText = 9464
    fdcfgIncludeListFilesAttributes = 9465
    fdcfgIncludeListFilesCreated = 9466
    fdcfgIncludeListFilesExtension = 9467
    fdcfgIncludeListFilesFilename = 9468
    fdcfgIncludeListFilesFilterAge = 9469
    fdcfgIncludeListFilesFilterCreated = 9470
    fdcfgIncludeListFilesFilterLastModified = 9471
    fdcfgIncludeListFilesFilterName = 9472
    fdcfgIncludeListFilesFilterSize = 9473
    fdcfgIncludeListFilesHiddenFiles = 9474
    fdcfgIncludeListFilesLastModified = 9475
    fdcfgIncludeListFilesSize = 9476
    fdcfgIncludeListFilesSourcePath = 9477
    fdcfgIncludeListFilesSubfolders = 9478
    fdcfgIncludeListFilesSystemFiles = 9479
    fdcfgIncludeMoveFilesCreated = 9480
    fdcfgIncludeMoveFilesDestinationPath = 9481
    fdcfgIncludeMoveFilesExtension = 9482
    fdcfgIncludeMoveFilesFilename = 9483
    fdcfgIncludeMoveFilesFilterAge = 9484
    fdcfgIncludeMoveFilesFilterCreated = 9485
    fdcfgIncludeMoveFilesFilterLastModified = 9486
    fdcfgIncludeMoveFilesFilterName = 9487
    fdcfgIncludeMoveFilesFilterSize = 9488
    fdcfgIncludeMoveFilesHiddenFiles = 9489
    fdcfgIncludeMoveFilesLastModified = 9490
    fdcfgIncludeMoveFilesSize = 9491
    fdcfgIncludeMoveFilesSourcePath = 9492
    fdcfgIncludeMoveFilesSystemFiles = 9493
    fdcfgIncludeReadFilesAttributes = 9494
    fdcfgIncludeReadFilesCreated = 9495
    fdcfgIncludeReadFilesExtension = 9496
    fdcfgIncludeReadFilesFilename = 9497
    fdcfgIncludeReadFilesFilterAge = 9498
    fdcfgIncludeReadFilesFilterCreated = 9499
    fdcfgIncludeReadFilesFilterLastModified = 9500
    fdcfgIncludeReadFilesFilterName = 9501
    fdcfgIncludeReadFilesFilterSize = 9502
    fdcfgIncludeReadFilesHiddenFiles = 9503
    fdcfgIncludeReadFilesLastModified = 9504
    fdcfgIncludeReadFilesSize = 9505
    fdcfgIncludeReadFilesSourcePath = 9506
    fdcfgIncludeReadFilesSubfolders = 9507
    fdcfgIncludeReadFilesSystemFiles = 9508
    fdcfgIncludeRenameFilesCreated = 9509
    fdcfgIncludeRenameFilesDestinationPath = 9510
    fdcfgIncludeRenameFilesExtension = 9511
    fdcfgIncludeRenameFilesFilename = 9512
    fdcfgIncludeRenameFilesFilterAge = 9513
    fdcfgIncludeRenameFilesFilterCreated = 9514
    fdcfgIncludeRenameFilesFilterLastModified = 9515
    fdcfgIncludeRenameFilesFilterName = 9516
    fdcfgIncludeRenameFilesFilterSize = 9517
    fdcfgIncludeRenameFilesHiddenFiles = 9518
    fdcfgIncludeRenameFilesLastModified = 9519
    fdcfgIncludeRenameFilesSize = 9520
    fdcfgIncludeRenameFilesSourcePath = 9521
    fdcfgIncludeRenameFilesSystemFiles = 9522
    fdcfgIncludeScreenshotCursorVisible = 9523
    fdcfgIncludeZipFilesAttributes = 9524
    fdcfgIncludeZipFilesCreated = 9525
    fdcfgIncludeZipFilesDestinationPath = 9526
    fdcfgIncludeZipFilesExtension = 9527
    fdcfgIncludeZipFilesFilename = 9528
    fdcfgIncludeZipFilesFilterAge = 9529
    fdcfgIncludeZipFilesFilterCreated = 9530
    fdcfgIncludeZipFilesFilterLastModified = 9531
    fdcfgIncludeZipFilesFilterName = 9532
    fdcfgIncludeZipFilesFilterSize = 9533
    fdcfgIncludeZipFilesHiddenFiles = 9534
    fdcfgIncludeZipFilesLastModified = 9535
    fdcfgIncludeZipFilesSize = 9536
    fdcfgIncludeZipFilesSourcePath = 9537
    fdcfgIncludeZipFilesSubfolders = 9538
    fdcfgIncludeZipFilesSystemFiles = 9539
    fdcfgLastSuccessfulExecutionVersion = 9540
    fdcfgLogDocActions = 9541
    fdcfgLogESPostTransCheck = 9542
    fdcfgLogExecutionScan = 9543
    fdcfgLogMasterActions = 9544
    fdcfgReportFilesPath = 9545
    fdcfgSelectorDelay = 9546
    fdcfgShowGridLines = 9547
    fdcfgShowSelector = 9548
    fdcfgShowStatusBar = 9549
    fdcfgSoundFilesPath = 9550
    fdcfgTextFilesPath = 9551
    fdcfgTimingMultiplier = 9552
    fdcfgUseSMTP = 9553
    ''' <summary>
    ''' The FTO_ and ftoGEN_ keys continue the same run up to 9559.
    ''' </summary>
    FTO_DESKTOPPATH = 9554
    FTO_FOXTROTPATH = 9555
    FTO_USERACCESSFILEPATH = 9556
    FTO_USEROVERRIDEPATH = 9557
    FTO_USERPREFERENCESPATH = 9558
    ftoGEN_ENCRYPTION_FOLDER = 9559
    ''' <summary>
    ''' Numbering resumes at 9561 for the display mode and main form keys, and continues to
    ''' UserExperienceLevelIDE at 9587.
    ''' </summary>
    genmFTO_DisplayMode = 9561
    MainFormDividerLoc = 9562
    MainFormHeightDuringLastSave = 9563
    MainFormIsMaximized = 9564
    MainFormLocX = 9565
    MainFormLocY = 9566
    MainFormWidthDuringLastSave = 9567
    ''' <summary>
    ''' The two percentage-of-screen keys and the pixel size keys are separate preferences, so
    ''' changing one does not change the value stored under the other.
    ''' </summary>
    MainFormWindowHeightAsPercentageOfScreen = 9568
    MainFormWindowWidthAsPercentageOfScreen = 9569
    MainFormWorkingScreenLocX = 9570
    MainFormWorkingScreenLocY = 9571
    PowerTargetingMode = 9572
    Preference_Bot_Primary_Height = 9573
    Preference_Bot_Primary_Width = 9574
    Preference_Bot_Primary_X_Coordinate = 9575
    Preference_Bot_Primary_Y_Coordinate = 9576
    Preference_Min_Application_Height_Percent = 9577
    Preference_Min_Application_Width_Percent = 9578
    Preference_Override_Height = 9579
    Preference_Override_Maximize_On_Start = 9580
    Preference_Override_Width = 9581
    ShowSideBars = 9583
    StartupView = 9584
    TestLanguageSetup = 9585
    Theme = 9586
    UserExperienceLevelIDE = 9587
    ' Aliases of the members above.
    fdcfgDefaultClearVariableClearType = ClearVariableClearType
    ''' <summary>
    ''' These fdcfgInclude attribute and subfolder names point at the older action keys, for example
    ''' fdcfgIncludeCopyFilesAttributes = CopyFileAttributes = 6753, while
    ''' fdcfgIncludeListFilesAttributes has its own key, 9465; reading through either name of a pair
    ''' reads the same preference.
    ''' </summary>
    fdcfgIncludeCopyFilesAttributes = CopyFileAttributes
    fdcfgIncludeCopyFilesSubfolders = CopyFileSubfolders
    fdcfgDefaultBoxColor = DefaultBoxColor
    fdcfgDefaultBoxDisplayTime = DefaultBoxDisplayTime
    fdcfgDefaultBoxDisplayTimeType = DefaultBoxDisplayTimeType
    fdcfgDefaultBoxThickness = DefaultBoxThickness
    fdcfgDefaultBoxTransparency = DefaultBoxTransparency
    fdcfgDefaultClearFieldClearType = DefaultClearFieldClearType
    fdcfgDefaultClearFieldEndNumber = DefaultClearFieldEndRecord
    fdcfgDefaultClearFieldStartNumber = DefaultClearFieldStartRecord
    fdcfgDefaultClearFieldTargetRecord = DefaultClearFieldTargetRecord
    ''' <summary>
    ''' fdcfgDefaultDelayLength is the seconds key, 6901, and fdcfgDefaultDelayUnitsOfTime is 6904.
    ''' </summary>
    fdcfgDefaultDelayLength = DefaultDelaySeconds
    fdcfgDefaultDelayUnitsOfTime = DefaultDelayUnit
    fdcfgDefaultGeneralBCC = DefaultEmailBcc
    fdcfgDefaultGeneralCC = DefaultEmailCc
    fdcfgDefaultGeneralFormat = DefaultEmailFormat
    fdcfgDefaultGeneralPriority = DefaultEmailPriority
    fdcfgDefaultGeneralSubject = DefaultEmailSubject
    fdcfgDefaultGeneralRecipient = DefaultEmailTo
    fdcfgErrorHandling = DefaultErrorHandling
    fdcfgDefaultGoToRecRecord = DefaultGoToRecNav
    fdcfgDefaultNavigateWebType = DefaultNavigateWeb
    fdcfgDefaultPixelExistsColorType = DefaultPixelExistsColorMode
    fdcfgDefaultSounds = DefaultPlaySoundSound
    ftoDefaultProjectFolder = DefaultProjectFolder
    ''' <summary>
    ''' ftoDefaultProjectFolder and ftoDoScriptProjectDir both resolve to 3501, so writing through
    ''' one name is seen through the other.
    ''' </summary>
    ftoDoScriptProjectDir = DefaultProjectFolder
    fdcfgDefaultResizeWindowPixelHeight = DefaultResizeWindowHeight
    fdcfgDefaultResizeWindowSize = DefaultResizeWindowSize
    fdcfgDefaultResizeWindowPixelWidth = DefaultResizeWindowWidth
    genmFTO_RunSpeed = DefaultRunSpeed
    ''' <summary>
    ''' DefaultRunSpeed (5003) also goes by genmFTO_RunSpeed and RunSpeed; converting 5003 back to
    ''' text may give any of the three names.
    ''' </summary>
    RunSpeed = DefaultRunSpeed
    genmFTO_Breakpoints = DefaultIgnoreBreakpoints
    fdcfgDefaultGoToRecSkipRec = DefaultSkipRec
    ftoEmailDisplayName = DefaultSMTPDisplayName
    ftoEmailEnableSsl = DefaultSMTPEnableSSL
    ftoEmailPassword = DefaultSMTPPassword
    fdcfgSMTPPort = DefaultSMTPPort
    ''' <summary>
    ''' The SMTP port has three names for 2502 (DefaultSMTPPort, fdcfgSMTPPort, ftoEmailPort), and
    ''' the server has four for 2501 (with fdcfgSMTPServer, fdcfgSMTPServerAddress,
    ''' ftoEmailSmtpServer).
    ''' </summary>
    ftoEmailPort = DefaultSMTPPort
    ftoEmailReqAuth = DefaultSMTPReqAuth
    fdcfgSMTPServer = DefaultSMTPServer
    fdcfgSMTPServerAddress = DefaultSMTPServer
    ftoEmailSmtpServer = DefaultSMTPServer
    ftoEmailUserName = DefaultSMTPUsername
    fdcfgDefaultStopTaskMsgType = DefaultStopTaskMsgType
    fdcfgTiming = DefaultTimingSetting
    fdcfgDefaultWaitForCursorWaitType = DefaultWaitForCursorWaitType
    fdcfgIncludeDeleteFilesAttributes = DeleteFileAttributes
    fdcfgIncludeDeleteFilesSubfolders = DeleteFileSubfolders
    ShowFutureFeaturesDiag = DiagnosticsShowFutureFeatures
    TestLanguageNumbered = DiagnosticsTestLanguageNumbered
    ''' <summary>
    ''' enumFTO_ExperienceLevel and Experience_Level resolve to ExperienceLevel, 9258;
    ''' UserExperienceLevelIDE at 9587 is a different key.
    ''' </summary>
    enumFTO_ExperienceLevel = ExperienceLevel
    Experience_Level = ExperienceLevel
    fdcfgDefaultLoopEndAt = LoopEndAt
    fdcfgDefaultLoopStartAt = LoopStartAt
    fdcfgDefaultLoopType = LoopTypeDefault
    Divider_Loc = MainFormDividerLoc
    fdcfgIncludeMoveFilesAttributes = MoveFileAttributes
    fdcfgIncludeMoveFilesSubfolders = MoveFileSubfolders
    Targeting_PTMode = PowerTargetingMode
    fdcfgRecentDocs = RecentDoc
    fdcfgMaximumRecentDocs = RecentDocCount
    fdcfgIncludeRenameFilesAttributes = RenameFileAttributes
    fdcfgIncludeRenameFilesSubfolders = RenameFileSubfolders
    fdcfgSelectorIcon = SelectorIcon
    genmFTOShowSidePanels = ShowSideBars
    enumFTO_StartupView = StartupView
    Startup_View_Mode = StartupView
    fdcfgStayOnTop = StayOnTop
    Stay_On_Top_Preference = StayOnTop
    ''' <summary>
    ''' Current_Theme, eFTO_Theme and genmFTO_FOXTROTAppearanceTheme all resolve to Theme, 9586.
    ''' </summary>
    Current_Theme = Theme
    eFTO_Theme = Theme
    genmFTO_FOXTROTAppearanceTheme = Theme
    genmFTO_FOXTROTSetExperienceLevel = UserExperienceLevelIDE
    fdcfgViewCenterView = ViewCenterStartupView
    fdcfgDefaultWaitForTargetWaitType = WaitForTargetWaitType
End Enum

''' <summary>
''' WM_GETTEXT is 0 and InternalGetWindowText is 1, so an unset value selects WM_GETTEXT.
''' </summary>
Public Enum genmGetWindowCaptionMethod
    WM_GETTEXT
    InternalGetWindowText
    ' Aliases of the members above.
    ' CWin32Helper.GetWndCaption reads the text with WM_GETTEXT under gWCap_InternalGetWindowText (its
    ' default) and with InternalGetWindowText only under gWCap_InternalGetWindowTextLength.
    gWCap_InternalGetWindowText = WM_GETTEXT
    gWCap_InternalGetWindowTextLength = InternalGetWindowText
    ''' <summary>
    ''' CaptionMethodDefault, ceWindowText and FromWindowText are also 0, the same method as
    ''' gWCap_InternalGetWindowText.
    ''' </summary>
    CaptionMethodDefault = WM_GETTEXT
    ceWindowText = WM_GETTEXT
    FromWindowText = WM_GETTEXT
End Enum

''' <summary>
''' No member is 0, so the default value of a variable of this type has no name and matches none of
''' the options until it is assigned.
''' </summary>
Public Enum genmGoToRecSkipRecOptions
    SkipRecMarked = 1
    SkipRecUnMarked = 2
    ''' <summary>
    ''' srtFirst is pinned at 3, directly after the two skip options.
    ''' </summary>
    srtFirst = 3
End Enum

''' <summary>
''' Records are numbered 1 to 5 with no 0, so an unset value matches no navigation choice.
''' </summary>
Public Enum genmGoToRecRecord
    FirstRec = 1
    PrevRec = 2
    NextRec = 3
    LastRec = 4
    SpecificRec = 5
    ' Aliases of the members above.
    genmGoToRec_FIRST_RECORD = FirstRec
    ''' <summary>
    ''' rrbToBeginning is another name for FirstRec, 1.
    ''' </summary>
    rrbToBeginning = FirstRec
    genmGoToRec_LAST_RECORD = LastRec
    genmGoToRec_NEXT_RECORD = NextRec
    genmGoToRec_PREVIOUS_RECORD = PrevRec
    genmGoToRec_SPECIFIC_RECORD = SpecificRec
End Enum

''' <summary>
''' StartupTask is 0, the value of an unset variable; genmGoToStart_CURRENT_START is 1.
''' </summary>
Public Enum genmGoToStart_StartLocation
    StartupTask
    CurrentTask
    ' Aliases of the members above.
    genmGoToStart_CURRENT_START = CurrentTask
End Enum

''' <summary>
''' Unknown is pinned at 0 so an unset login type reads as Unknown; the four real types run 1 to 4.
''' </summary>
Public Enum genmFtpLoginType
    Unknown = 0
    UsernameAndPassword = 1
    UsernameOnly = 2
    Anonymous = 3
    NoLogin = 4
End Enum

''' <summary>
''' Each navigation type has two alias spellings, for example genmGoTo_UpLevels and
''' genmFtpGoToFolderNavType_ParentByNumOfLevels are both ParentFolder, 3.
''' </summary>
Public Enum genmFtpGoToFolderNavType
    Unknown = 0
    SpecificFolder = 1
    SubFolder = 2
    ParentFolder = 3
    RootFolder = 4
    ' Aliases of the members above.
    genmFtpGoToFolderNavType_ParentByNumOfLevels = ParentFolder
    genmGoTo_UpLevels = ParentFolder
    genmFtpGoToFolderNavType_Root = RootFolder
    genmGoTo_AbsoluteRoot = RootFolder
    genmFtpGoToFolderNavType_FullPath = SpecificFolder
    genmGoTo_Absolute = SpecificFolder
    genmFtpGoToFolderNavType_SubFolder = SubFolder
    genmGoTo_Relative = SubFolder
End Enum

''' <summary>
''' Unknown 0 lets an item whose kind was never set be told apart from File 1 and Directory 2.
''' </summary>
Public Enum genmFTPItemType
    Unknown = 0
    File = 1
    Directory = 2
End Enum


''' <summary>
''' enmOff is 0 and enmOn is 1; CInt(True) in Visual Basic gives -1, which is not enmOn, so a
''' Boolean needs an explicit mapping to reach these values.
''' </summary>
Public Enum genmFileAttributeValue
    enmOff
    enmOn
End Enum

''' <summary>
''' The operators are plain values 0 to 4, not bits, and EqualTo comes last at 4, with fopEqualTo as
''' its second name.
''' </summary>
Public Enum genmFileSizeOperator
    SmallerThan = 0
    SmallerThanOrEqualTo = 1
    LargerThan = 2
    LargerThanOrEqualTo = 3
    EqualTo = 4
    ' Aliases of the members above.
    fopEqualTo = EqualTo
End Enum

''' <summary>
''' Each value is a single bit, so attributes combine with Or (Hidden Or [ReadOnly] = 3) and are
''' tested with (value And Hidden) &lt;&gt; 0; Normal is also a single bit (128), not 0.
''' </summary>
Public Enum genmFileAttributes
    [Archive] = 32
    [Compressed] = 2048
    Directory = 16
    Hidden = 2
    Normal = 128
    ''' <summary>
    ''' ReadOnly is a keyword, so the brackets let it serve as a member name.
    ''' </summary>
    [ReadOnly] = 1
    System = 4
    Temporary = 256
End Enum

''' <summary>
''' None is 0 and each option is its own bit, so all four options together are 1 + 2 + 4 + 8 = 15,
''' and None has no bits to test for.
''' </summary>
Public Enum genmFileOperationOptions
    None = 0
    Attributes = 1
    CreatedDate = 2
    ModifiedDate = 4
    FileSize = 8
End Enum

''' <summary>
''' Text is 0, so an unset column format reads as Text; Long and Double are bracketed because they
''' are type keywords.
''' </summary>
Public Enum genmGridColumnFormat
    Text
    QuoteWrappedText
    [Long]
    [Double]
    List
End Enum

''' <summary>
''' None is 0, the value of an unset variable, followed by RestoreOriginalHighlight 1 and
''' HighlightObjectRow 2.
''' </summary>
Public Enum genmHighlightGridRow
    None
    RestoreOriginalHighlight
    HighlightObjectRow
End Enum

Public Enum genmHllapiFunct
    ''' <summary>
    ''' Function numbers are pinned and have gaps (16, 17, 19, 26 to 29 and others are unnamed), and
    ''' no member is 0, so an unset value matches no function.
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

''' <summary>
''' Unknown to Tandem take 0 to 4 by position, then each value is pinned from 5 to 13; Tandem is 4
''' here but 3 in genmHostType, and Zephyr 13 here but 14 there, so convert between the two enums by
''' name, not by number.
''' </summary>
Public Enum genmHllapiType
    Unknown
    WinHLLAPI
    EHLLAPI
    IBMHLLAPI
    Tandem
    genmHllapiType_BlueZone = 5
    genmHllapiType_HostData = 6
    genmHllapiType_PComm4 = 7
    genmHllapiType_Reflection = 8
    genmHllapiType_ReflectionNT = 9
    genmHllapiType_Rumba = 10
    genmHllapiType_Tandem6530 = 11
    ''' <summary>
    ''' Tandem_IBM2 is pinned at 12 and is not an alias of Tandem, 4.
    ''' </summary>
    Tandem_IBM2 = 12
    Zephyr = 13
    ' Aliases of the members above.
    genmRUMBA = genmHllapiType_Rumba
    gintFTHLLAPI_TANDEM = Tandem
    genmHllapiType_Null = Unknown
    NoType = Unknown
End Enum
