''' <summary>
''' _minAccessType and _maxAccessType are range bounds that share values with real members (0 and
''' 110). A new element added after Example falls outside the range until _maxAccessType is raised
''' to match. Because names share values, ToString on 0 or 110 may return either name, so compare by
''' value, not by name.
''' </summary>
Public Enum genmHtmlElemType
  _minAccessType = 0
  UnknownElemType = 0
  Anchor = 1
  Acronym = 2
  Address = 3
  Applet = 4
  Area = 5
  BoldFont = 6
  BaseUrl = 7
  BaseFont = 8
  BidirAlgorithm = 9
  BgSound = 10
  BigFont = 11
  BlockQuote = 12
  Body = 13
  LineBreak = 14
  ButtonButton = 15
  ButtonReset = 16
  ButtonSubmit = 17
  TableCaption = 18
  Center = 19
  Citation = 20
  Code = 21
  TableColDefs = 22
  TableColGrpDefs = 23
  Comment = 24
  Custom = 25
  DefListDef = 26
  DeletedText = 27
  Dfn = 28
  DirList = 29
  DivContainer = 30
  DefList = 31
  DefListDefTerm = 32
  Emphasize = 33
  Embed = 34
  FieldSet = 35
  Font = 36
  Form = 37
  Frame = 38
  FrameSet = 39
  Head = 40
  HeadingStyle = 41
  HorizRule = 42
  HTML = 43
  Italic = 44
  Img = 45
  InlineFrame = 46
  InputText = 47
  InputPassword = 48
  InputCheckbox = 49
  InputRadio = 50
  InputImage = 51
  InputButton = 52
  InputReset = 53
  InputSubmit = 54
  InputFile = 55
  InputHidden = 56
  InsertText = 57
  InputPrompt = 58
  FixedWidth_Kbd = 59
  Label = 60
  Legend = 61
  ListItem = 62
  LinkToExtDoc = 63
  FixedWidth_Listing = 64
  Map = 65
  Marquee = 66
  Menu = 67
  Meta = 68
  NoLineBreak = 69
  NoFrames = 70
  NoScript = 71
  ObjectElem = 72
  NumberedList = 73
  OptGroup = 74
  Paragraph = 75
  Param = 76
  PlainText = 77
  FixedWidth_Pre = 78
  Quotation = 79
  RubyText = 80
  Ruby = 81
  StrikeThrough_S = 82
  SampleCode = 83
  Script = 84
  SelectElem = 85
  OptionElem = 86
  SmallFont = 87
  Spacer = 88
  Span = 89
  StrikeThrough = 90
  StrongFont = 91
  StyleSheet = 92
  Subscript = 93
  Superscript = 94
  Table = 95
  TableBody = 96
  TableDataCell = 97
  TextArea = 98
  TableFooter = 99
  TableHeaderCell = 100
  TableHeaderRow = 101
  Title = 102
  TableRow = 103
  FixedWidth_Tt = 104
  Underline = 105
  BulletList = 106
  Variable = 107
  SoftLineBreak = 108
  XML = 109
  Example = 110
  _maxAccessType = 110
End Enum

Public Enum genmIETab
  ''' <summary>
  ''' One to Eight have values equal to their tab positions. Values 9 and up are relative moves or a
  ''' handle request, not positions.
  ''' </summary>
  Unknown = 0
  One = 1
  Two = 2
  Three = 3
  Four = 4
  Five = 5
  Six = 6
  Seven = 7
  Eight = 8
  LastTab = 9
  NextTab = 10
  PreviousTab = 11
  IEServerHandle = 12
End Enum

Public Enum genmIPAddressTypes
  IPv4 = 0
  IPv6 = 1
End Enum

Public Enum genmITIDynamicComboBoxElemType
  Unknown = 0
  NonEditableTextbox = 1
  HiddenTextbox = 2
  AnchorLabel = 3
  ''' <summary>
  ''' This alias gives EllipsisButton the value 3, the same as
  ''' genmITIDynamicTextboxElemType.EllipsisButton. SelectComboBox is 4 in both enums. Value 2 is
  ''' not shared, so only 1, 3 and 4 keep their meaning in an integer cast between the two enums.
  ''' </summary>
  EllipsisButton = 3   'MUST MATCH AnchorLabel
  SelectComboBox = 4
End Enum

Public Enum genmITIDynamicTextboxElemType
  Unknown = 0
  NonEditableTextbox = 1
  EditableTextbox = 2
  EllipsisButton = 3
  SelectComboBox = 4
End Enum

Public Enum genmImagePreviewSpeed
  Unknown = 0
  NA = 1
  None = 2
  Fast = 3
  Medium = 4
  Slow = 5
  VerySlow = 6
End Enum

Public Enum genmImportType
  Unknown = 0
  ''' <summary>
  ''' The numbers are not contiguous, so don't loop over a numeric range or index an array with
  ''' them.
  ''' </summary>
  Excel8 = 12
  LotusWK4 = 15
  CSV = 16
  SDF = 17
End Enum

Public Enum genmInputFormDisplayType
  ''' <summary>
  ''' Each value is the character code of its letter. For example, Asc("M") gives 77, "P" gives 80
  ''' and "_" gives 95. Changing a letter changes the stored number.
  ''' </summary>
  HTMLDocumentTrace = Asc("M")
  Database = Asc("P")
  WaitProgress = Asc("U")
  WaitLabel = Asc("Z")
  Confirm = Asc("_")
End Enum

'CAUTION - VALUES MATCH THOSE IN THE PROPSHEET DLL
Public Enum genmIsFileResults
  ''' <summary>
  ''' Both failure results are negative and FileFree is 0, so a test for "not FileFree" catches both
  ''' an in-use file and a missing one.
  ''' </summary>
  FileInUse = -1
  FileFree = 0
  FileDoesNotExist = -999
End Enum

Public Enum genmIsSoftwareVersionAllowed_Result
  Unknown = 0
  Authorized = 1
  Unauthorized = 2
  Blacklisted = 3
End Enum

Public Enum genmItemsToSearch
  AllItems = 0
  Tasks = 1
  Actions = 2
  Variables = 3
  Data = 4
  FileTemplates = 5
  Lists = 6
  Deployment = 7
  ExcelWorkbooks = 8
  Emulators = 9
  FTPConnections = 10
  PDFConnections = 11
End Enum

Public Enum genmJoinImagesType
  Unknown = 0
  JoinToBottom = 1
  JoinToLeftSide = 2
  JoinToRightSide = 3
  JoinToTop = 4
End Enum

Public Enum genmKeyType
  Unknown = 0
  Uppercase = 1
  Lowercase = 2
  Number = 3
  Symbol = 4
  Modifier = 5
  Navigation = 6
  Lock = 7
  FunctionKey = 8
  Other = 9
  Extended = 10
End Enum

Public Enum genmKeyboardInputEventStatus
  ''' <summary>
  ''' The values follow the order in which keystroke events arrive, from waiting for the first event
  ''' through key down, press and up. Keep that order if any code compares states numerically.
  ''' </summary>
  WaitingForFirstInputEvent = 0
  GotKeyDownWaitForNextEvent = 1
  GotKeyPressWaitForNextEvent = 2
  GotKeyUpWaitForNextEvent = 3
  ReceivedLastInputEvent = 4
  InputEventDidNotMatch = 5
  CompletedSendOfAllKeystrokes = 6
End Enum

Public Enum genmKnownFolder
  Unknown = 0
  Contacts = 100
  Downloads = 101
  LocalAppData = 102
  Links = 103
  MyMusic = 104
  MyPictures = 105
  MyVideos = 106
End Enum

''' <summary>
''' Keys are grouped in numeric blocks with gaps: 1-5 paths, 101-120 fonts, 151-155 toolbar,
''' 2001-2206, 3001-3009 and so on. Every value is explicit, so the order of the lines is
''' irrelevant: Toolbar_Pos is written last but holds 152. Give a new key an unused number inside
''' its block.
''' </summary>
Public Enum genmLE
  Unknown = 0

  Dbase_Path = 1
  Report_Path = 2
  Template_Path = 3
  Project_Path = 4
  Script_Path = 5

  Dbase_Type = 51
  FieldNames_In_Frst_Rec = 52
  Trim_Excel_Txt_Flds = 53
  Show_Green_Bar = 54

  Db_Report_Font_Name = 101
  Db_Report_Font_Size = 102
  Db_Report_Font_Bold = 103
  Db_Report_Font_Italic = 104
  Fields_Used_Font_Name = 105
  Fields_Used_Font_Size = 106
  Fields_Used_Font_Bold = 107
  Fields_Used_Font_Italic = 108
  Summary_Report_Font_Name = 109
  Summary_Report_Font_Size = 110
  Summary_Report_Font_Bold = 111
  Summary_Report_Font_Italic = 112
  Print_Script_Font_Name = 113
  Print_Script_Font_Size = 114
  Print_Script_Font_Bold = 115
  Print_Script_Font_Italic = 116
  Print_Screen_Font_Name = 117
  Print_Screen_Font_Size = 118
  Print_Screen_Font_Bold = 119
  Print_Screen_Font_Italic = 120

  Toolbar_Name = 151
  Toolbar_StartsNewRow = 153
  Toolbar_System = 154
  Toolbar_Visible = 155
  Toolbar_Pos = 152

  ToolbarBtn_CtlKeyName = 162
  ToolbaBtn_ButtonPosition = 163

  Num_Vars = 201
  AutoLoad_Vars = 202
  SaveVarsWithFolder = 203

  EmulatorKey_MachineName = 251
  EmulatorKey = 252

  DatabaseFilter = 301

  TextString = 351

  Add_Chk_Screen = 2001
  Chk_Screen_Len = 2002
  Retry_Chk_Screen = 2003
  Retry_Chk_Screen_Max_Time = 2004
  Retry_Chk_Screen_Time_Interval = 2005
  Retry_Chk_Screen_Wait_For_Redraw = 2006
  Retry_Scrpt_Srch = 2051
  Retry_Scrpt_Srch_Max_Time = 2052
  Retry_Scrpt_Srch_Time_Interval = 2053
  Retry_Scrpt_Srch_Wait_For_Redraw = 2054
  Unisys_Enter = 2101
  Unisys_Enter_Max_Time = 2102
  Def_Date_Format = 2151
  Def_Date_Sep = 2152
  Y2k_Pivot_Date = 2153
  Add_Pos_Cursor = 2201
  Double_Click = 2202
  Neg_Format = 2203
  Pause_Len = 2204
  Use_Var_Nicks_For_Csv = 2206

  Show_All_Keys = 3001
  Show_Icons_In_List = 3002
  Show_Daily_Tip = 3003
  Show_FieldName_Tips = 3004
  Show_ScriptItem_Tips = 3005
  SLI_Image = 3006
  View_Db_Center = 3007
  View_Script_Center = 3008
  Sort_Order = 3009

  Rpm_Calc_Opt = 3501
  Rpm_Recs = 3502
  Run_Delay = 3503
  Run_Speed = 3504
  Beep_Ctl_Key_Stop = 3505
  Beep_Scrpt_Fin = 3506
  Beep_Scrpt_Wait = 3507
  Clr_Inp_Inhib = 3508
  Field_Exit = 3509

  Rem_Add_Next_Scrpt = 4001
  Rem_Calc = 4002
  Rem_Chk_Scrn = 4003
  Rem_Clr_Log_Txt = 4004
  Rem_Del_Scrpt = 4005
  Rem_Mark_Unmark = 4006
  Rem_Pos_Cursor = 4007
  Rem_Pos_Relative = 4008
  Rem_Save_Bef_Close = 4009
  Rem_Send_Now = 4010
  Rem_Send_Wout_Clr = 4011
  Rem_Set_Mark = 4012
  Rem_Stop_Run = 4013

  Sort_FieldNames = 9001
  Use_Homepage = 9002
  Command_Line = 9003
  Email_Notify = 9004
  Email_Address = 9005
  Send_One_Email = 9006
  Show_Msgs = 9007

End Enum

Public Enum genmLicenseModel
  Unknown = 0
  ConcurrentLicenses = 1
  NamedUserLicenses = 2
  Botflow = 3
End Enum

Public Enum genmLicensePoolError
  Undetermined = 0
  InvalidDomainName = 1
  InvalidMachineName = 2
  InvalidLicensePath = 3
  CompleteMatch = 4
End Enum

Public Enum genmLicenseType
  NoLicense = 0
  SuiteLicense = 1
  FTXLicense = 2
  FoxBotLicense = 3
  FoxBotSiteLicense = 4
End Enum

Public Enum genmListType
  ''' <summary>
  ''' Unknown is -1, so a field that is never set holds 0 and reads as Custom, not Unknown.
  ''' </summary>
  Unknown = -1
  Custom = 0
  FilesFolders = 1
  CSVFile = 2
  FixedWidthFile = 3
  TextFile = 4
End Enum

Public Enum genmLocalBrowserStatus
  Uninitialized = 0
  DetectedOtherEvent = 1
  DocumentComplete = 2
  FinalProgressChange = 3
  Handled = 4
End Enum

Public Enum genmLockType
  Unknown = 0

  StopScript = 1
  ContinueRunningScript = 2
End Enum

Public Enum genmLogTemplateRequest
  ''' <summary>
  ''' The values are implicit (Add = 0 through Duplicate = 3), so inserting a member renumbers every
  ''' member after it.
  ''' </summary>
  Add
  Edit
  Delete
  Duplicate
End Enum

Public Enum genmLoopEndAt
  ''' <summary>
  ''' No member is 0, so a field that is never assigned holds a value that matches no name.
  ''' </summary>
  Ending = 1
  Specified = 2
End Enum

Public Enum genmLoopGoToType
  Unknown = 0
  First = 1
  Last = 2
  Previous = 3
  [Next] = 4
  JumpForward = 5
  JumpBack = 6
  Specific = 7
End Enum

Public Enum genmLoopStartAt
  Beginning = 1
  Specified = 2
End Enum

Public Enum genmLoopType
  Unknown = 0

  Specified = 1
  Unlimited = 2
  List = 3
End Enum

Public Enum genmMainFormShowState
  Normal = 0
  Minimize = 1
  Maximize = 2
  Hide = 3
  Show = 4
  SetFocus = 5
End Enum

Public Enum genmMatchComparisonMethod
  Unknown = 0
  BestStringMatch = 1
  BestMatchingFrontChars = 2
  BestMatchingTrailingChars = 3
End Enum

Public Enum genmMenuType
  Unknown = 0

  FullMenu = 1     '(CAPTION, TOP-LEVEL MENUITEMS, ALL SUBMENUITEMS FOR ANY EXPANDED MENUITEMS)
  SystemMenuBar = 2  '(ICON, CAPTION, MINIMIZE, MAXIMIZE, RESTORE, CLOSE))
  MenuBar = 3      '(TOP-LEVEL MENUITEMS, ALL SUBMENUITEMS FOR ANY EXPANDED MENUITEMS)
  PopupMenu = 4
End Enum

Public Enum genmMonthTotal
  Unknown = 0
  Weeks = 1
  FullWeeks = 2
  WeekDays = 3
  WeekendDays = 4
  NextMonthWeeks = 5
  NextMonthFullWeeks = 6
  NextMonthWeekDays = 7
  NextMonthWeekendDays = 8
  PreviousMonthWeeks = 9
  PreviousMonthFullWeeks = 10
  PreviousMonthWeekDays = 11
  PreviousMonthWeekendDays = 12
End Enum

Public Enum genmMouseButton
  Unknown = 0
  LeftButton = 1
  RightButton = 2
  MiddleButton = 3
End Enum

Public Enum genmMoveCursorHorizontalChange
  ''' <summary>
  ''' [Default] is an alias of MoveRight (1). ToString on 1 may return either name.
  ''' </summary>
  [Default] = 1
  NoChange = 0
  MoveRight = 1
  MoveLeft = 2
  MoveToFirstCol = 3
  MoveToLastCol = 4
End Enum

Public Enum genmMoveCursorMoveType
  MoveToTarget = 1
  MoveRelativeToTarget = 2
End Enum

Public Enum genmMoveCursorOption
  SpecificTimes = 0
  Far = 1
End Enum

Public Enum genmMoveCursorVerticalChange
  ''' <summary>
  ''' [Default] is an alias of MoveDown (1), so the default move is down.
  ''' </summary>
  [Default] = 1
  NoChange = 0
  MoveDown = 1
  MoveUp = 2
  MoveToFirstRow = 3
  MoveToLastRow = 4
End Enum

Public Enum genmMoveHighlight
  NoChange = 0
  First = 1
  Last = 2
  Up = 3
  Down = 4
  Left = 5
  Right = 6
End Enum

Public Enum genmMoveMouseType
  Unknown = 0

  MoveToTarget = 1
  MoveToScreenPos = 2
  MoveRelativeToCurrentPos = 3
End Enum

Public Enum genmMoveWindowLocation
  TopLeft = 0
  TopRight = 1
  BottomLeft = 2
  BottomRight = 3
  TopMiddle = 4
  BottomMiddle = 5
  LeftMiddle = 6
  RightMiddle = 7
  Centered = 8
  CenteredLeft = 9
  CenteredRight = 10
  CenteredTop = 11
  CenteredBottom = 12
  SpecificLocation = 13
End Enum

Public Enum genmMsgBoxResult
  ''' <summary>
  ''' These values are the same as Microsoft.VisualBasic.MsgBoxResult (OK = 1 through No = 7), so a
  ''' direct cast between the two keeps its meaning.
  ''' </summary>
  OK = 1
  Cancel = 2
  Abort = 3
  Retry = 4
  Ignore = 5
  Yes = 6
  No = 7
End Enum

Public Enum genmMultiSelectAction
  Unknown = 0
  Cut = 1
  Copy = 2
  Paste = 3
  Insert = 4
  Delete = 5
  MoveUp = 6
  MoveDown = 7
  ChangeColor = 8
  Lock = 9
  Skip = 10
  Breakpoint = 11
  ApplyWorkbookConnection = 12
  ApplyEmulatorConnection = 13
  ApplyFtpConnection = 14
  ApplyPdfConnection = 15
End Enum

Public Enum genmMultiTargetFormView
  Unknown = 0
  ''' <summary>
  ''' The thousands digit marks the target family: 1000s are Hllapi, 2000s Excel cells, 3000s Excel
  ''' columns, 4000s Excel rows, 5000s web table and 6000s image. Keep new views within their
  ''' family's block.
  ''' </summary>
  Hllapi_Screen = 1000
  Hllapi_ExactPosition = 1001
  Hllapi_CursorPosition = 1002
  ExcelCells_ExactCell = 2000
  ExcelCells_CurrentCell = 2001
  ExcelCells_CellRange = 2002
  ExcelCells_NamedRange = 2003
  ExcelColumns_ExactColumn = 3000
  ExcelColumns_CurrentColumn = 3001
  ExcelColumns_ColumnRange = 3002
  ExcelRows_ExactRow = 4000
  ExcelRows_CurrentRow = 4001
  ExcelRows_RowRange = 4003
  WebTable_Table = 5000
  WebTable_ExactTarget = 5001
  WebTable_HighlightedTarget = 5002
  Image_OpenImage = 6000
  Image_ImageFile = 6001
End Enum

Public Enum genmMultipleWebTargetView
  ExactTarget = 1
  Table = 2
  HighlightedTarget = 3
End Enum

Public Enum genmMuteControl
  SpeakerMute = 7
  LineInMute = 8
  MicrophoneMute = 9
  SynthesizerMute = 10
  CompactDiscMute = 11
  WaveOutMute = 12
  AuxiliaryMute = 13
End Enum

Public Enum genmMuteUnmuteType
  ''' <summary>
  ''' _minValue and _maxValue share their values with Mute and ToggleMute. A range check between
  ''' them accepts exactly 0 to 2.
  ''' </summary>
  _minValue = 0
  Mute = 0
  Unmute = 1
  ToggleMute = 2
  _maxValue = 2
End Enum

Public Enum genmNavigateWebType
  ''' <summary>
  ''' _minValue and _maxValue share their values with SpecificURL and Refresh. Raise _maxValue when
  ''' adding a member after Refresh.
  ''' </summary>
  _minValue = 0
  SpecificURL = 0
  Home = 1
  Previous = 2
  [Next] = 3
  Refresh = 4
  _maxValue = 4
End Enum

Public Enum genmNegFormat
  _minAccessType = 0
  NegPrefix = 0
  NegPostfix = 1
  NegParen = 2
  NegField = 3
  _maxAccessType = 2
End Enum

Public Enum genmNextDay
  Unknown = 0
  WeekDayAbbreviation = 1
  WeekDayDate = 2
  WeekDayName = 3
  WeekendDayAbbreviation = 4
  WeekendDayName = 5
  WeekendDayDate = 6
  DayAbbreviation = 7
  DayName = 8
  DayDate = 9
End Enum

Public Enum genmNotificationType
  MinorUpdateAvailable = 0
  MajorUpdateAvailable = 1
  UnsupportedVersion = 2
End Enum

Public Enum genmObjectType
  Unknown = 0
  IntegrationPackage = 1
  Pkg_Button = 2
  Pkg_TargetAppInfo = 3
  Pkg_MenuItem = 4
  Pkg_Action = 5
End Enum

Public Enum genmObject_Property_Table
  Bln = 1
  Dbl = 2
  Lng = 3
  Str = 4
  [Date] = 5
  Img = 6
End Enum

Public Enum genmOpMode
  Interactive = 0
  DDE = 1
  Silent = 2
End Enum

Public Enum genmOpenDataStartAt
  BegRow = 0
  SpecificRow = 1
End Enum

Public Enum genmOpenDataStopAt
  EndRow = 0
  SpecificRow = 1
End Enum

Public Enum genmOpenData_Delimiter
  Comma = 0
  Pipe = 1
  Semicolon = 2
  Space = 3
  Tab = 4
  Other = 5
End Enum

Public Enum genmOperatingSystem
  Unknown = 0

  Unix = 1
  MacOSX = 2
  Win31 = 3
  Win95 = 4
  Win98 = 5
  Win98SE = 6
  WinME = 7
  UnknownWin32Windows = 8     'Win32Windows
  WinNT351 = 9
  WinNT40 = 10
  Win2000 = 11
  WinXP = 12
  Win2003 = 13
  Vista = 14
  Win7 = 15
  Win8 = 16
  ''' <summary>
  ''' The numeric order does not follow release order. The catch-alls sit at 8, 17 and 18, and WinCE
  ''' is 19, so a test such as "&gt;= Vista" also matches UnknownVistaOrLater, UnknownWin32NT and
  ''' WinCE.
  ''' </summary>
  UnknownVistaOrLater = 17  'Win32NT (Vista or Win7 or Win8...)
  UnknownWin32NT = 18      'Win32NT
  WinCE = 19
End Enum

Public Enum genmOperatingSystemBitness
  Unknown = 0
  Bit32 = 1
  Bit64 = 2
End Enum

Public Enum genmPDFDocState
  ''' <summary>
  ''' DocState_OK is 0, so a field that is never assigned reads as OK. Set INVALID explicitly when
  ''' the state is not known.
  ''' </summary>
  INVALID = -1
  DocState_OK = 0
  DocState_Protected = 1
  DocState_Empty = 2
  DocState_Unavailable = 3
End Enum

Public Enum genmPDFDomNodeType
  INVALID = -1
  CPDDomNode_Document = 1
  CPDDomNode_Page = 2
  CPDDomNode_StructElement = 3
  CPDDomNode_Text = 4
  CPDDomNode_Word = 5
  CPDDomNode_Char = 6
  CPDDomNode_Graphic = 7
  CPDDomNode_Link = 8
  CPDDomNode_PushButtonField = 9
  CPDDomNode_TextEditField = 10
  CPDDomNode_StaticTextField = 11
  CPDDomNode_ListboxField = 12
  CPDDomNode_ComboboxField = 13
  CPDDomNode_CheckboxField = 14
  CPDDomNode_RadioButtonField = 15
  CPDDomNode_SignatureField = 16
  CPDDomNode_OtherField = 17
  CPDDomNode_Comment = 18
  CPDDomNode_TextComment = 19
  CPDDomNode_Other = 20
  CPDDomNode_LineSeg = 21
  CPDDomNode_WordSeg = 22
End Enum

Public Enum genmPDFFontInfoState
  INVALID = -1
  FontInfo_Unchecked = 1
  FontInfo_NoInfo = 2
  FontInfo_MixedInfo = 3
  FontInfo_Valid = 4
End Enum

Public Enum genmPDFNodeRelationship
  ''' <summary>
  ''' Descendant is 0, so a field that is never assigned reads as Descendant, not INVALID.
  ''' </summary>
  INVALID = -1
  NodeRelationship_Descendant = 0
  NodeRelationship_Ancestor = 1
  NodeRelationship_Before = 2
  NodeRelationship_After = 3
  NodeRelationship_Equal = 4
  NodeRelationship_None = 5
End Enum

Public Enum genmPDFPDDomFontStyle
  INVALID = -1
  PDDOM_FONTATTR_ITALIC = 1
  PDDOM_FONTATTR_SMALLCAP = 2
  PDDOM_FONTATTR_ALLCAP = 4
  PDDOM_FONTATTR_SCRIPT = 8
  PDDOM_FONTATTR_BOLD = 10
  PDDOM_FONTATTR_LIGHT = 20
End Enum

''' <summary>
''' The underlying type is Short, so values must fit in -32768 to 32767, and an Integer has to be
''' narrowed before it is cast to this enum.
''' </summary>
Public Enum genmPDFPDSaveFlag As Short
  INVALID = -1
  PDSaveIncremental = 0   '  Save incrementally
  PDSaveFull = 1   '  Save full version of the document
  PDSaveCopy = 2   '  Save copy of the original document
  PDSaveLinearized = 4   '  Linearize the saved file
  PDSaveWithPSHeader = 8   '  Add PDF Header to the saved file
  PDSaveBinaryOK = 10   '  Binary encoding allowed - avoid ANSI conversion
  PDSaveCollectGarbage = 20   ' remove unreferenced objects
  PDSaveForceIncremental = 40  ' do not remove unreferenced objects
  PDSaveKeepModDate = 80
End Enum

Public Enum genmPackageActionTypes
  Unknown = 0
  RunTask = 1
  LaunchApplication = 2
  LaunchURL = 3
End Enum

Public Enum genmPackageButtonLocation
  Unknown = 0

  Titlebar = 1
  ClientArea = 2
  MenuBar = 3
  StatusBar = 4
End Enum

Public Enum genmPackageButtonStyle
  Unknown = 0

  Standard = 1
  Custom = 2
End Enum 'genmPackageButtonStyle

Public Enum genmPackageButtonType
  Unknown = 0

  HotButton = 1
  MenuButton = 2
End Enum 'genmPackageButtonType

Public Enum genmPackageMenuItemType
  Unknown = 0

  Action = 1
  Divider = 2
  Parent = 3
End Enum 'genmPackageMenuItemType

Public Enum genmPackagePresetIcons
  Unknown = 0

  Add = 1
  Back = 2
  Down = 3
  First = 4
  Forward = 5
  Last = 6
  Left = 7
  Right = 8
  Up = 9
  Book = 10
  BookOpen = 11
  Books = 12
  Calc = 13
  Calendar = 14
  Chart = 15
  Colors = 16
  Copy = 17
  Cut = 18
  Delete = 19
  Edit = 20
  Email = 21
  Filter = 22
  BlueFlag = 23
  GreenFlag = 24
  OrangeFlag = 25
  Fly = 26
  Folder = 27
  Globe = 28
  Graph = 29
  Help = 30
  Home = 31
  Key = 32
  TwoLeft = 33
  Link = 34
  Lock = 35
  Mail = 36
  Mic = 37
  Mouse = 38
  [New] = 39
  Note = 40
  Open = 41
  Options = 42
  Paint = 43
  Paper = 44
  Phone = 45
  Picture = 46
  Pie = 47
  Repeat = 48
  Report = 49
  TwoRight = 50
  Save = 51
  SaveAll = 52
  Screen = 53
  Search = 54
  Find = 55
  Sign = 56
  [Stop] = 57
  Tab = 58
  Task = 59
  Thumbs = 60
  Tile = 61
  Warning = 62
  Windows = 63
End Enum 'genmPackagePresetIcons

Public Enum genmPadImageColor
  Unknown = 0
  White = 1
  Black = 2
  Custom = 3
End Enum

Public Enum genmPadImageType
  Unknown = 0
  PadRight = 100
  PadLeft = 101
  PadTop = 102
  PadBottom = 103
  PadLeftAndRight = 104
  PadTopAndBottom = 105
  PadTopAndLeft = 106
  PadTopAndRight = 107
  PadBottomAndLeft = 108
  PadBottomAndRight = 109
  PadLeftRightTop = 110
  PadLeftRightBottom = 111
  PadTopBottomLeft = 112
  PadTopBottomRight = 113
  PadAllSides = 114
  PadTopBottomLeftRight = 115
End Enum

Public Enum genmParameterType
  Unknown = 0
  Text = 1
  Number = 2
  [Boolean] = 3
  ''' <summary>
  ''' Value 4 is unused, so a stored 4 converts to no named member.
  ''' </summary>
  Variable = 5
End Enum

Public Enum genmPdfApp
  Unknown = 0
  AdobeAcrobat = 1
  AdobeReader = 2
End Enum

Public Enum genmPhoneCarrier
  ''' <summary>
  ''' Other (-1) is kept apart from Unknown (0), so a carrier that has been chosen but is not listed
  ''' can be told from one that was never set.
  ''' </summary>
  Other = -1

  Unknown = 0
  Alltel = 1
  ATT = 2
  BoostMobile = 3
  Cingular = 4
  Cricket = 5
  MetroPCS = 6
  Nextel = 7
  Sprint = 8
  TracFone = 9
  TMobile = 10
  USCellular = 11
  Verizon = 12
  VirginMobile = 13
End Enum

Public Enum genmPhoneCarrierRegion
  Unknown = 0
  USA = 1
End Enum

Public Enum genmPixelExistsAnchor
  Unknown = 0

  TopLeft = 1
  Top = 2
  TopRight = 3
  Left = 4
  Center = 5
  Right = 6
  BottomLeft = 7
  Bottom = 8
  BottomRight = 9
End Enum

Public Enum genmPixelExistsColorType
  Unknown = 0

  Color = 1
  BW = 2
End Enum

Public Enum genmPrefDataType
  Unknown = 0
  ''' <summary>
  ''' The names match those in genmPropertyDataType and genmObject_Property_Table, but the numbers
  ''' differ: Lng is 3 here, 2 in genmPropertyDataType and 3 in genmObject_Property_Table. Convert
  ''' between these enums by name, never by an integer cast.
  ''' </summary>
  Str = 1
  Int = 2
  Lng = 3
  Dbl = 4
  Dat = 5
  Bln = 6
  Sng = 7
  Byt = 8


  Image = 9
End Enum

Public Enum genmPreviousDay
  Unknown = 0
  WeekDayAbbreviation = 1
  WeekDayDate = 2
  WeekDayName = 3
  WeekendDayAbbreviation = 4
  WeekendDayName = 5
  WeekendDayDate = 6
  DayAbbreviation = 7
  DayName = 8
  DayDate = 9
End Enum

Public Enum genmProduct
  Unknown = 0
  FoxtrotAdministrator = 1
  FoxtrotLegacy = 2
  Foxtrot = 3
  FoxtrotExtender = 4
  FoxtrotAT = 5
  FoxBot = 6
End Enum

Public Enum genmProductVersionUpdate
  Unknown = 0
  ServerUnreachable = 1
  CurrentVersion = 2
  MinorUpdateAvailable = 3
  MajorUpdateAvailable = 4
  UnsupportedVersion = 5
End Enum

Public Enum genmProfileType
  ''' <summary>
  ''' Unknown is -1, so a field that is never set reads as SystemAccount (0).
  ''' </summary>
  Unknown = -1
  SystemAccount = 0
  StandardProfile = 1
  ActiveDirectoryProfile = 2
End Enum

Public Enum genmProjectPropertiesView
  ''' <summary>
  ''' The values are implicit (General = 0, EmailSettings = 1, Privacy = 2), so any insertion
  ''' renumbers the members that follow.
  ''' </summary>
  General
  EmailSettings
  Privacy
End Enum

Public Enum genmPropertyDataType
  Unknown = 0
  Str = 1
  Lng = 2
  Dbl = 3
  Dat = 4
  Bln = 5
  Img = 6
  Int = 7
  Sng = 8
  Byt = 9
End Enum
