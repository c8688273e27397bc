''' <summary>
''' Defines the program's integer enumerations, from HTML element kinds and browser tabs through
''' loop, cursor, PDF and package settings to preference and property data types. Each enum lists
''' its distinct values first and then aliases that reuse them, so several names compile to one
''' number, and Enum.GetName or ToString on such a value may return any of those names. Several
''' enums number the same ideas differently (the data-type enums, the update-status enums), so
''' values must be carried between them by name, not by casting the number. Where an enum has no
''' zero member, an unset variable holds an unnamed 0.
''' </summary>
Public Enum genmHtmlElemType
  ''' <summary>
  ''' _minAccessType and UnknownElemType are both 0, so a freshly declared variable of this type
  ''' already reads as UnknownElemType, and a range test starting at _minAccessType includes it.
  ''' </summary>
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
  ''' <summary>
  ''' _maxAccessType equals Example (110), so a test between _minAccessType and _maxAccessType
  ''' passes only 0 through 110; Button (111) and every member after it lie above that bound.
  ''' </summary>
  _maxAccessType = 110
  Button = 111
  ELEMTYPE_ANCHOR_BUTTON_EllipsisDlg = 112
  ELEMTYPE_ITIDynamicCombobox_ButtonEllipsis = 113
  ELEMTYPE_ITIDynamicCombobox_ComboBoxSelectFld = 114
  ELEMTYPE_ITIDynamicCombobox_ComboBoxSelectFldHidden = 115
  ELEMTYPE_ITIDynamicCombobox_TextAreaNonEditable = 116
  GridViewLinkCell = 117
  heEXACTTEXT = 118
  heNOTEBOOK = 119
  hetBLANKIMAGE = 120
  hetCOLORIZED = 121
  hetHTMLDOCREF = 122
  hetNonBreakingSpace = 123
  hetPARMTEXT = 124
  ''' <summary>
  ''' 125 is skipped just above and 128 before htFANCYTILE, so an integer 125 or 128 converted to
  ''' this type has no name and its ToString gives back the digits.
  ''' </summary>
  hetSAPTextImageBefore = 126
  hetSAPTextImageNext = 127
  htFANCYTILE = 129
  HTMLInput = 130
  LabelOnly = 131
  SpanElement_As_TableCellInnerSection = 132
  SpanElement_IncludingSpanElem_AsInnerSection = 133
  TextBox_Email = 134
  TextBox_Number = 135
  TextBox_Search = 136
  TextList_ListItemsAndTermNameDesc = 137
  TextNode = 138
  ' Aliases of the members above.
  genmHTMLE_ACRONYM = Acronym
  ''' <summary>
  ''' Each alias evaluates to its target's number: genmHTMLE_A, hplWORDHYPERLINK, HTMLAnchor, Link
  ''' and PDHTE_ANCHOR all equal Anchor (1). A Select Case that lists two of them in separate Case
  ''' clauses reaches only the first, and GetName(1) may report any of the six names.
  ''' </summary>
  genmHTMLE_ADDRESS = Address
  genmHTMLE_A = Anchor
  hplWORDHYPERLINK = Anchor
  HTMLAnchor = Anchor
  Link = Anchor
  PDHTE_ANCHOR = Anchor
  genmHTMLE_APPLET = Applet
  genmHTMLE_AREA = Area
  genmHTMLE_BASEFONT = BaseFont
  genmHTMLE_BASE = BaseUrl
  genmHTMLE_BGSOUND = BgSound
  genmHTMLE_BDO = BidirAlgorithm
  genmHTMLE_BIG = BigFont
  genmHTMLE_BLOCKQUOTE = BlockQuote
  genmHTMLE_BODY = Body
  genmHTMLE_B = BoldFont
  genmHTMLE_UL = BulletList
  heBUTTON = Button
  htBUTTON = Button
  HTMLButton = Button
  genmHTMLE_ButtonButton = ButtonButton
  genmHTMLE_ButtonReset = ButtonReset
  genmHTMLE_ButtonSubmit = ButtonSubmit
  genmHTMLE_CENTER = Center
  genmHTMLE_CITE = Citation
  genmHTMLE_CODE = Code
  genmHTMLE_COMMENT = Comment
  genmHTMLE_CUSTOM = Custom
  genmHTMLE_DL = DefList
  genmHTMLE_DD = DefListDef
  genmHTMLE_DT = DefListDefTerm
  genmHTMLE_DEL = DeletedText
  genmHTMLE_DFN = Dfn
  genmHTMLE_DIR = DirList
  FormatElem_DivElem = DivContainer
  genmHTMLE_DIV = DivContainer
  ''' <summary>
  ''' hetRectangle, FormatElem_DivElem and HTMLDiv resolve to DivContainer (30) like genmHTMLE_DIV,
  ''' so the stored value does not show which of these names was used to set it.
  ''' </summary>
  hetRectangle = DivContainer
  HTMLDiv = DivContainer
  genmHTMLE_EMBED = Embed
  genmHTMLE_EM = Emphasize
  genmHTMLE_XMP = Example
  genmHTMLE_FIELDSET = FieldSet
  genmHTMLE_KBD = FixedWidth_Kbd
  genmHTMLE_LISTING = FixedWidth_Listing
  genmHTMLE_PRE = FixedWidth_Pre
  genmHTMLE_TT = FixedWidth_Tt
  genmHTMLE_FONT = Font
  heFONT = Font
  genmHTMLE_FORM = Form
  genmHTMLE_FRAME = Frame
  genmHTMLE_FRAMESET = FrameSet
  genmHTMLE_HEAD = Head
  genmHTMLE_HEADING = HeadingStyle
  hetHEADING = HeadingStyle
  genmHTMLE_HR = HorizRule
  genmHTMLE_HTML = HTML
  genmHTMLE_IMG = Img
  HTMLImage = Img
  Image = Img
  ''' <summary>
  ''' ImageElement_IncludingClickHotSpots is only another name for Img (45); it adds no separate
  ''' value for images with hot spots.
  ''' </summary>
  ImageElement_IncludingClickHotSpots = Img
  genmHTMLE_IFRAME = InlineFrame
  genmHTMLE_InputButton = InputButton
  enmHTMLCheckBoxElem = InputCheckbox
  genmHTMLE_InputCheckbox = InputCheckbox
  hetCHECKBOX = InputCheckbox
  HTMLCheckbox = InputCheckbox
  genmHTMLE_InputFile = InputFile
  genmHTMLE_InputHidden = InputHidden
  genmHTMLE_InputImage = InputImage
  InputElement_Image = InputImage
  genmHTMLE_InputPassword = InputPassword
  ''' <summary>
  ''' TextBox_Password, TextBox_SingleLine and TextBox_MultiLine alias input and text-area members,
  ''' while TextBox_Email, TextBox_Number and TextBox_Search above (134 to 136) are distinct values
  ''' of their own.
  ''' </summary>
  TextBox_Password = InputPassword
  genmHTMLE_ISINDEX = InputPrompt
  genmHTMLE_InputRadio = InputRadio
  HTMLRadio = InputRadio
  ''' <summary>
  ''' netOPTIONBUTTON, RadioButton and HTMLRadio all share InputRadio's 50.
  ''' </summary>
  netOPTIONBUTTON = InputRadio
  RadioButton = InputRadio
  genmHTMLE_InputReset = InputReset
  genmHTMLE_InputSubmit = InputSubmit
  HTMLINPUTELEM_SUBMIT = InputSubmit
  htSUBMITBUTTON = InputSubmit
  genmHTMLE_InputText = InputText
  htTEXTFIELD = InputText
  TextBox_SingleLine = InputText
  genmHTMLE_INS = InsertText
  genmHTMLE_I = Italic
  genmHTMLE_LABEL = Label
  HTMLLabel = Label
  LabelElement = Label
  genmHTMLE_LEGEND = Legend
  genmHTMLE_BR = LineBreak
  genmHTMLE_LINK = LinkToExtDoc
  genmHTMLE_LI = ListItem
  genmHTMLE_MAP = Map
  genmHTMLE_MARQUEE = Marquee
  genmHTMLE_MENU = Menu
  genmHTMLE_META = Meta
  genmHTMLE_NOFRAMES = NoFrames
  genmHTMLE_NOBR = NoLineBreak
  genmHTMLE_NOSCRIPT = NoScript
  genmHTMLE_OL = NumberedList
  genmHTMLE_OBJECT = ObjectElem
  genmHTMLE_OPTGROUP = OptGroup
  genmHTMLE_Option = OptionElem
  HTMLOption = OptionElem
  SelectOption_OptionElem = OptionElem
  genmHTMLE_P = Paragraph
  ParagraphElement = Paragraph
  genmHTMLE_PARAM = Param
  genmHTMLE_PLAINTEXT = PlainText
  genmHTMLE_Q = Quotation
  genmHTMLE_RUBY = Ruby
  genmHTMLE_RT = RubyText
  genmHTMLE_SAMP = SampleCode
  genmHTMLE_SCRIPT = Script
  genmHTMLE_Select = SelectElem
  ''' <summary>
  ''' heCOMBOBOX maps to SelectElem (85), not to the ELEMTYPE_ITIDynamicCombobox members (113 to
  ''' 116), which stay separate values.
  ''' </summary>
  heCOMBOBOX = SelectElem
  HTMLSelect = SelectElem
  SelectElement = SelectElem
  genmHTMLE_SMALL = SmallFont
  genmHTMLE_WBR = SoftLineBreak
  genmHTMLE_SPACER = Spacer
  genmHTMLE_SPAN = Span
  HTMLSpan = Span
  genmHTMLE_STRIKE = StrikeThrough
  hetSTRIKEOUT = StrikeThrough
  genmHTMLE_S = StrikeThrough_S
  genmHTMLE_STRONG = StrongFont
  genmHTMLE_STYLE = StyleSheet
  genmHTMLE_SUB = Subscript
  hetSUBSCRIPT = Subscript
  genmHTMLE_SUP = Superscript
  genmHTMLE_TABLE = Table
  PDHTE_TABLE = Table
  genmHTMLE_TBODY = TableBody
  genmHTMLE_CAPTION = TableCaption
  genmHTMLE_COL = TableColDefs
  heCOLUMN = TableColDefs
  genmHTMLE_COLGROUP = TableColGrpDefs
  genmHTMLE_TD = TableDataCell
  hetTABLECELL = TableDataCell
  genmHTMLE_TFOOT = TableFooter
  genmHTMLE_TH = TableHeaderCell
  genmHTMLE_THEAD = TableHeaderRow
  genmHTMLE_TR = TableRow
  genmHTMLE_TEXTAREA = TextArea
  HTMLTextarea = TextArea
  htMULTILINEEDIT = TextArea
  TextBox_MultiLine = TextArea
  ''' <summary>
  ''' ELEMTYPE_TEXTNODE and PDHTE_TEXT point at TextNode (138), the highest number here and well
  ''' above _maxAccessType.
  ''' </summary>
  ELEMTYPE_TEXTNODE = TextNode
  PDHTE_TEXT = TextNode
  genmHTMLE_TITLE = Title
  genmHTMLE_U = Underline
  hplUNDERLINE = Underline
  ''' <summary>
  ''' Together with UnknownElemType and _minAccessType, six names here evaluate to 0: hobUNKNOWN,
  ''' None, NotSet and Unknown are all the unset value.
  ''' </summary>
  hobUNKNOWN = UnknownElemType
  None = UnknownElemType
  NotSet = UnknownElemType
  Unknown = UnknownElemType
  genmHTMLE_VAR = Variable
  genmHTMLE_XML = XML
End Enum

''' <summary>
''' One through Eight equal their tab numbers, so an integer 1 to 8 converts straight to a member;
''' LastTab, NextTab, PreviousTab and IEServerHandle take 9 to 12 and are not tab positions in that
''' count.
''' </summary>
Public Enum genmIETab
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

''' <summary>
''' IPv4 is 0, so an unset variable of this type reads as IPv4; ceIPv4 is the same value.
''' </summary>
Public Enum genmIPAddressTypes
  IPv4 = 0
  IPv6 = 1
  gintIPAddressType_Local = 2
  gintIPAT_Private = 3
  ' Aliases of the members above.
  ceIPv4 = IPv4
End Enum

''' <summary>
''' AnchorLabel and EllipsisButton share 3, so ToString on 3 may give either name and a Select Case
''' cannot tell them apart; CMBXELEMTYPE_ButtonEllipsis also lands on that same 3.
''' </summary>
Public Enum genmITIDynamicComboBoxElemType
  Unknown = 0
  NonEditableTextbox = 1
  HiddenTextbox = 2
  AnchorLabel = 3
  EllipsisButton = 3   'MUST MATCH AnchorLabel
  SelectComboBox = 4
  ' Aliases of the members above.
  CMBXELEMTYPE_ButtonEllipsis = EllipsisButton
  CMBXELEMTYPE_NonEditableTextBox = NonEditableTextbox
  gintITI_DYNAMIC_CB_ELEMTYPE_NONEDITABLE_TEXTBOX = NonEditableTextbox
  ''' <summary>
  ''' CMBXELEMTYPE_ComboBoxSelectFldHidden resolves to SelectComboBox (4), not to HiddenTextbox (2).
  ''' </summary>
  CMBXELEMTYPE_ComboBoxSelectFldHidden = SelectComboBox
  CMBXELEMTYPE_UNDEFINED = Unknown
End Enum

''' <summary>
''' Shares 0, 1, 3 and 4 with the combo-box enum above, but 2 is EditableTextbox here and
''' HiddenTextbox there, so an integer cast of HiddenTextbox (2) into this type gives
''' EditableTextbox.
''' </summary>
Public Enum genmITIDynamicTextboxElemType
  Unknown = 0
  NonEditableTextbox = 1
  EditableTextbox = 2
  EllipsisButton = 3
  SelectComboBox = 4
  ' Aliases of the members above.
  TXTBOXELEMTYPE_EditableTextBox = EditableTextbox
  TXTBOXELEMTYPE_ButtonEllipsis = EllipsisButton
  TXTBOXELEMTYPE_NonEditableTextBox = NonEditableTextbox
  TXTBOXELEMTYPE_ComboBoxSelectFldHidden = SelectComboBox
  TXTBOXELEMTYPE_UNDEFINED = Unknown
End Enum

''' <summary>
''' A numeric comparison cannot rank these by their speed names: Fast 3 up to VerySlow 6 rise in
''' order, then enmImagePreviewSpeed_Slower is 7 and Instant is 8, so Instant sorts after VerySlow.
''' </summary>
Public Enum genmImagePreviewSpeed
  Unknown = 0
  NA = 1
  None = 2
  Fast = 3
  Medium = 4
  Slow = 5
  VerySlow = 6
  enmImagePreviewSpeed_Slower = 7
  Instant = 8
  ' Aliases of the members above.
  enmImagePreviewSpeed_Fast = Fast
  img_ImagePreviewSpeedFast = Fast
  ''' <summary>
  ''' The Fastest aliases resolve to Instant (8), and enmImagePreviewSpeed_NoImagePreview to None
  ''' (2), not to NA (1); Normal and enmImagePreviewSpeedNormal are Medium (4).
  ''' </summary>
  enmImagePreviewSpeed_Fastest = Instant
  genmImagePreviewSpeedFastest = Instant
  enmImagePreviewSpeedNormal = Medium
  Normal = Medium
  enmImagePreviewSpeed_NoImagePreview = None
  enmImagePreviewSpeed_Slow = Slow
  enmImagePreviewSpeed_Slowest = VerySlow
End Enum

''' <summary>
''' Only 0 and the four explicit numbers 12, 15, 16 and 17 are defined; any other integer converted
''' to this type has no name.
''' </summary>
Public Enum genmImportType
  Unknown = 0
  Excel8 = 12
  LotusWK4 = 15
  CSV = 16
  SDF = 17
End Enum

Public Enum genmInputFormDisplayType
  ''' <summary>
  ''' Each value is the character code Asc returns for one ASCII character, 77 here, then 80, 85, 90
  ''' and 95 for Confirm; Chr of a member's value gives the character back.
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
  ''' FileFree is 0 and both other results are negative, so the sign separates free from not free;
  ''' FileDoesNotExist (-999) still needs its own comparison to be told apart from FileInUse (-1).
  ''' </summary>
  FileInUse = -1
  FileFree = 0
  FileDoesNotExist = -999
End Enum

''' <summary>
''' Unknown is 0, so an unset result reads as neither Authorized nor Unauthorized until a check
''' assigns one.
''' </summary>
Public Enum genmIsSoftwareVersionAllowed_Result
  Unknown = 0
  Authorized = 1
  Unauthorized = 2
  Blacklisted = 3
End Enum

''' <summary>
''' AllItems is 0 and is what an unset variable holds; None, gintNONE and gintUNKNOWN_ITEM_TO_SEARCH
''' are 33, so searching nothing has to be assigned explicitly.
''' </summary>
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
  genmItemsToSearch_Button = 12
  genmItemsToSearch_ControlProperties = 13
  genmItemsToSearch_ControlsMsgBoxesPromptsInputsOutputs = 14
  genmItemsToSearch_Function = 15
  genmItemsToSearch_FunctionsAndScripts = 16
  genmItemsToSearch_ItemDescriptions = 17
  genmItemsToSearch_ItemNames = 18
  genmItemsToSearch_Library = 19
  genmItemsToSearch_ObjectNames = 20
  genmItemsToSearch_Script = 21
  gintCURRENT_TASK = 22
  gintDATA_TABLE_FIELDS = 23
  gintEMAIL = 24
  gintFUNCTIONS_FOR_EMAILS = 25
  gintNUNIT_FUNCTIONS = 26
  gintOBJECTS_WINDOW_PAGES = 27
  gintPS_LIBRARY_FUNCTIONS = 28
  gintSAP_CONNECTIONS = 29
  gintUNITS = 30
  gintUSER_FUNCTIONS = 31
  Logs = 32
  None = 33
  NWCs = 34
  Objects = 35
  Passwords = 36
  ''' <summary>
  ''' 37 and 38 have no member: Passwords is 36 and Slack jumps to 39.
  ''' </summary>
  Slack = 39
  Sqls = 40
  ' Aliases of the members above.
  menmAllItems = AllItems
  excel = ExcelWorkbooks
  FTP = FTPConnections
  Email = gintEMAIL
  gintNONE = None
  gintUNKNOWN_ITEM_TO_SEARCH = None
  PDF = PDFConnections
  gintTASKS = Tasks
  genmItemsToSearch_Variables = Variables
  gintVARIABLES = Variables
  ' The search bar's scopes: the current task's actions, the tasks of the whole botflow.
  SearchHandler_ScopeTaskOnly = gintCURRENT_TASK
  ''' <summary>
  ''' ScopeProjectOnly shares Tasks's 1 and ScopeTaskOnly shares gintCURRENT_TASK's 22, so a scope
  ''' stored under these names reads back as those members.
  ''' </summary>
  SearchHandler_ScopeProjectOnly = Tasks
End Enum

''' <summary>
''' JoinToBottom to JoinToTop are 1 to 4, btyCopy is 6, and 5 has no name; Unknown 0 is the unset
''' value.
''' </summary>
Public Enum genmJoinImagesType
  Unknown = 0
  JoinToBottom = 1
  JoinToLeftSide = 2
  JoinToRightSide = 3
  JoinToTop = 4
  btyCopy = 6
  ' Aliases of the members above.
  ' QuaneRio's JoinImages: Append puts the joined image below, PrependHorizontal on the left,
  ' PrependVertical on the right, Prepend on top.
  Append = JoinToBottom
  PrependHorizontal = JoinToLeftSide
  PrependVertical = JoinToRightSide
  Prepend = JoinToTop
  ''' <summary>
  ''' The genmJoinImagesType_ aliases repeat the same four values under side names, so
  ''' genmJoinImagesType_BELOW and Append are both 1.
  ''' </summary>
  genmJoinImagesType_BELOW = JoinToBottom
  genmJoinImagesType_LEFT_SIDE = JoinToLeftSide
  genmJoinImagesType_RIGHT_SIDE = JoinToRightSide
  genmJoinImagesType_TOP = JoinToTop
End Enum

''' <summary>
''' Unknown, 0, is what an unset key type reads as; the other kinds run 1 to 10 without gaps.
''' </summary>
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

''' <summary>
''' WaitingForFirstInputEvent is 0, so a fresh status variable starts in that state without any
''' assignment; the other states run 1 to 6.
''' </summary>
Public Enum genmKeyboardInputEventStatus
  WaitingForFirstInputEvent = 0
  GotKeyDownWaitForNextEvent = 1
  GotKeyPressWaitForNextEvent = 2
  GotKeyUpWaitForNextEvent = 3
  ReceivedLastInputEvent = 4
  InputEventDidNotMatch = 5
  CompletedSendOfAllKeystrokes = 6
End Enum

''' <summary>
''' Named folders start at 100, so 1 to 99 carry no member; 0 is Unknown.
''' </summary>
Public Enum genmKnownFolder
  Unknown = 0
  Contacts = 100
  Downloads = 101
  LocalAppData = 102
  Links = 103
  MyMusic = 104
  MyPictures = 105
  MyVideos = 106
  ''' <summary>
  ''' The genmKnownFolder_ members 107 to 109 are distinct values, while
  ''' genmKnownFolder_LocalAppData, _Music, _Pictures and _Videos below are aliases of 102, 104, 105
  ''' and 106.
  ''' </summary>
  genmKnownFolder_ApplicationData = 107
  genmKnownFolder_Documents = 108
  genmKnownFolder_Fonts = 109
  ' Aliases of the members above.
  genmKnownFolder_LocalAppData = LocalAppData
  genmKnownFolder_Music = MyMusic
  Music = MyMusic
  genmKnownFolder_Pictures = MyPictures
  Pictures = MyPictures
  genmKnownFolder_Videos = MyVideos
  Videos = MyVideos
End Enum

''' <summary>
''' Values sit in numeric blocks: paths from 1, data options from 51, report fonts from 101,
''' toolbars from 151, variables from 201, emulator keys from 251, and so on up to 9001. Only the
''' explicit numbers decide each value, not the position in the listing.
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

  ''' <summary>
  ''' Each report font takes four consecutive numbers in the order Name, Size, Bold, Italic, so a
  ''' font's Name value plus 0 to 3 picks the attribute: Print_Script_Font_Name 113 plus 3 is
  ''' Print_Script_Font_Italic 116.
  ''' </summary>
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
  ''' <summary>
  ''' Toolbar_Pos is listed last in this block but is 152, between Toolbar_Name (151) and
  ''' Toolbar_StartsNewRow (153).
  ''' </summary>
  Toolbar_Pos = 152

  ''' <summary>
  ''' Toolbar button values start at 162, so 156 to 161 have no name.
  ''' </summary>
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
  ''' <summary>
  ''' 2205 has no member: Pause_Len is 2204 and Use_Var_Nicks_For_Csv is 2206.
  ''' </summary>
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

  ''' <summary>
  ''' From here to pleWorkingPath the members are numbered one by one, 9008 to 9107, in listing
  ''' order. They are distinct values, not aliases: mePrnt_Screen_Font_Name (9012) is not
  ''' Print_Screen_Font_Name (117), meADD_NEXT_SCRIPT (9008) is not Rem_Add_Next_Scrpt (4001), and
  ''' meSAVEVARSWFOLDER (9017) is not SaveVarsWithFolder (203).
  ''' </summary>
  meADD_NEXT_SCRIPT = 9008
  meNone = 9009
  mePrnt_Screen_Font_Bold = 9010
  mePrnt_Screen_Font_Italic = 9011
  mePrnt_Screen_Font_Name = 9012
  mePrnt_Screen_Font_Size = 9013
  ''' <summary>
  ''' mERETRY_CHK_SCREEN_TIME (9014) and the two members after it are separate from
  ''' Retry_Chk_Screen_Max_Time, Retry_Chk_Screen_Time_Interval and Retry_Chk_Screen_Wait_For_Redraw
  ''' (2004 to 2006), which have no alias in this enum.
  ''' </summary>
  mERETRY_CHK_SCREEN_TIME = 9014
  mERETRY_CHK_SCREEN_TIME_INTERVAL = 9015
  mERETRY_CHK_SCREEN_WAIT_FOR_REDRAW = 9016
  meSAVEVARSWFOLDER = 9017
  pleAutoCloseEmulator = 9018
  pleAutoStartEmulator = 9019
  pleConnectOnStart = 9020
  pleDatabaseFilterFont = 9021
  pleDatabaseFilterTextBold = 9022
  pleDatabaseFilterTextItalic = 9023
  pleDatabaseFilterTextSize = 9024
  pleDatabaseNameFont = 9025
  pleDatabaseNameTextBold = 9026
  pleDatabaseNameTextItalic = 9027
  pleDatabaseNameTextSize = 9028
  pleDateFormatIndex = 9029
  pleDateSeparator = 9030
  pleDefaultDate = 9031
  pleDefaultStartsNewToolbarRow = 9032
  pleDefaultSystemToolbar = 9033
  pleDefaultToolbarPosition = 9034
  pleDesktopEnabled = 9035
  pleDesktopKeyDelay = 9036
  pleDesktopKeyInterval = 9037
  pleDesktopShowCursor = 9038
  pleDockOnClose = 9039
  pleEmulatorCount = 9040
  pleEmulatorCountTitle = 9041
  pleEmulatorEnabled = 9042
  pleEmulatorKeyDelay = 9043
  pleEmulatorName = 9044
  pleExportPath = 9045
  pleHandheldBeepOnScan = 9046
  pleHandheldEnabled = 9047
  pleHandheldKeyDelay = 9048
  pleHandheldKeyInterval = 9049
  pleHandheldShowCursor = 9050
  pleHandheldTimeout = 9051
  pleKeyMappingIndex = 9052
  pleMessageDisplaySeconds = 9053
  pleMessageFadeSeconds = 9054
  pleMessagePlaySound = 9055
  pleMessagePosition = 9056
  pleMessageRequireClick = 9057
  pleMessageShowIcon = 9058
  pleMessageShowTitle = 9059
  pleMessageStyle = 9060
  pleMessageTextBold = 9061
  pleMessageTextFont = 9062
  pleMessageTextItalic = 9063
  pleMessageTextSize = 9064
  pleMessageTopMost = 9065
  pleMouseWheelEnabled = 9066
  pleMouseWheelInterval = 9067
  pleMouseWheelInvert = 9068
  pleMouseWheelPickup = 9069
  pleMouseWheelPresent = 9070
  pleOpenPath = 9071
  plePrintPath = 9072
  pleSavePath = 9073
  pleShowMessageDatabaseAddNew = 9074
  pleShowMessageDatabaseFilter = 9075
  pleShowMessageDatabaseFindFirstRecord = 9076
  pleShowMessageDatabaseGotoNumber = 9077
  pleShowMessageDatabaseOpen = 9078
  pleShowMessageDatabaseSearch = 9079
  pleShowMessageDatabaseSearchInProgress = 9080
  pleShowMessageDatabaseSearchNextRecord = 9081
  pleShowMessageEmulatorAutoClose = 9082
  pleShowMessageEmulatorAutoStart = 9083
  pleShowMessageEmulatorConnected = 9084
  pleShowMessageSyncedSwitchBack = 9085
  pleShowMessageSyncedSwitchTo = 9086
  pleStartsNewToolbarRow = 9087
  pleSyncSwitchBack = 9088
  pleSyncSwitchTo = 9089
  pleSystemToolbar = 9090
  pleTextStringFont = 9091
  pleTextStringTextBold = 9092
  pleTextStringTextItalic = 9093
  pleTextStringTextSize = 9094
  pleToolbar = 9095
  pleToolbarBtn = 9096
  pleToolbarBtnPosition = 9097
  pleToolbarPosition = 9098
  pleToolbarTextBold = 9099
  pleToolbarTextFont = 9100
  pleToolbarTextItalic = 9101
  pleToolbarTextSize = 9102
  pleWindowHeight = 9103
  pleWindowLeft = 9104
  pleWindowTop = 9105
  pleWindowWidth = 9106
  pleWorkingPath = 9107
  ' Aliases of the members above.
  meADD_CHK_SCREEN = Add_Chk_Screen
  meADD_POS_CURSOR = Add_Pos_Cursor
  meAUTOLOAD_VARS = AutoLoad_Vars
  meBEEP_CTL_KEY_STOP = Beep_Ctl_Key_Stop
  meBEEP_SCRPT_FIN = Beep_Scrpt_Fin
  meBEEP_SCRPT_WAIT = Beep_Scrpt_Wait
  meCHK_SCREEN_LEN = Chk_Screen_Len
  meCLR_INP_INHIB = Clr_Inp_Inhib
  ''' <summary>
  ''' pleDatabaseFilter aliases DatabaseFilter (301), while pleDatabaseFilterFont, TextBold,
  ''' TextItalic and TextSize are values of their own, 9021 to 9024.
  ''' </summary>
  pleDatabaseFilter = DatabaseFilter
  meDb_Report_Font_Bold = Db_Report_Font_Bold
  meDb_Report_Font_Italic = Db_Report_Font_Italic
  meDb_Report_Font_Name = Db_Report_Font_Name
  meDb_Report_Font_Size = Db_Report_Font_Size
  meDbase_Path = Dbase_Path
  meDBase_Type = Dbase_Type
  meDEF_DATE_FORMAT = Def_Date_Format
  meDEF_DATE_SEP = Def_Date_Sep
  meDOUBLE_CLICK = Double_Click
  pleEmulatorKey = EmulatorKey
  meFIELD_EXIT = Field_Exit
  meFIELDNAMES_IN_FRST_REC = FieldNames_In_Frst_Rec
  meFields_Used_Font_Bold = Fields_Used_Font_Bold
  meFields_Used_Font_Italic = Fields_Used_Font_Italic
  meFields_Used_Font_Name = Fields_Used_Font_Name
  meFields_Used_Font_Size = Fields_Used_Font_Size
  meNEG_FORMAT = Neg_Format
  meNUM_VARS = Num_Vars
  mePAUSE_LEN = Pause_Len
  mePrint_Script_Font_Bold = Print_Script_Font_Bold
  mePrint_Script_Font_Italic = Print_Script_Font_Italic
  mePrint_Script_Font_Name = Print_Script_Font_Name
  mePrint_Script_Font_Size = Print_Script_Font_Size
  mePROJECT_PATH = Project_Path
  meREM_ADD_NEXT_SCRPT = Rem_Add_Next_Scrpt
  meREM_CALC = Rem_Calc
  meREM_CHK_SCRN = Rem_Chk_Scrn
  meREM_CLR_LOG_TXT = Rem_Clr_Log_Txt
  meREM_DEL_SCRPT = Rem_Del_Scrpt
  meREM_MARK_UNMARK = Rem_Mark_Unmark
  meREM_POS_CURSOR = Rem_Pos_Cursor
  meREM_POS_RELATIVE = Rem_Pos_Relative
  meREM_SAVE_BEF_CLOSE = Rem_Save_Bef_Close
  meREM_SEND_NOW = Rem_Send_Now
  meREM_SEND_WOUT_CLR = Rem_Send_Wout_Clr
  meREM_SET_MARK = Rem_Set_Mark
  meREM_STOP_RUN = Rem_Stop_Run
  meREPORT_PATH = Report_Path
  meRETRY_CHK_SCREEN = Retry_Chk_Screen
  meRETRY_SCRPT_SRCH = Retry_Scrpt_Srch
  meRETRY_SCRPT_SRCH_MAX_TIME = Retry_Scrpt_Srch_Max_Time
  meRETRY_SCRPT_SRCH_TIME_INTERVAL = Retry_Scrpt_Srch_Time_Interval
  meRETRY_SCRPT_SRCH_WAIT_FOR_REDRAW = Retry_Scrpt_Srch_Wait_For_Redraw
  meRPM_CALC_OPT = Rpm_Calc_Opt
  meRPM_RECS = Rpm_Recs
  meRUN_DELAY = Run_Delay
  meRUN_SPEED = Run_Speed
  meScript_Path = Script_Path
  meSHOW_ALL_KEYS = Show_All_Keys
  meSHOW_DAILY_TIP = Show_Daily_Tip
  meSHOW_FIELDNAME_TIPS = Show_FieldName_Tips
  meSHOW_GREEN_BAR = Show_Green_Bar
  meSHOW_ICONS_IN_LIST = Show_Icons_In_List
  meSHOW_SCRIPTITEM_TIPS = Show_ScriptItem_Tips
  meSLI_IMAGE = SLI_Image
  meSORT_ORDER = Sort_Order
  meSummary_Report_Font_Bold = Summary_Report_Font_Bold
  meSummary_Report_Font_Italic = Summary_Report_Font_Italic
  meSummary_Report_Font_Name = Summary_Report_Font_Name
  meSummary_Report_Font_Size = Summary_Report_Font_Size
  meTemplate_PATH = Template_Path
  pleTextString = TextString
  ''' <summary>
  ''' pleToolbarVisible reaches Toolbar_Visible (155), but pleToolbar (9095), pleSystemToolbar
  ''' (9090) and pleToolbarPosition (9098) are not aliases of Toolbar_Name, Toolbar_System or
  ''' Toolbar_Pos.
  ''' </summary>
  pleToolbarVisible = Toolbar_Visible
  meTRIM_EXCEL_TXT_FLDS = Trim_Excel_Txt_Flds
  meUNISYS_ENTER = Unisys_Enter
  meUNISYS_ENTER_MAX_TIME = Unisys_Enter_Max_Time
  meUSE_VAR_NICKS_FOR_CSV = Use_Var_Nicks_For_Csv
  meVIEW_DB_CENTER = View_Db_Center
  meVIEW_SCRIPT_CENTER = View_Script_Center
  meY2K_PIVOT_DATE = Y2k_Pivot_Date
End Enum

''' <summary>
''' Unknown 0 is the unset model; the three models run 1 to 3.
''' </summary>
Public Enum genmLicenseModel
  Unknown = 0
  ConcurrentLicenses = 1
  NamedUserLicenses = 2
  Botflow = 3
End Enum

''' <summary>
''' Undetermined is 0, so a fresh result reads as Undetermined until one of the four outcomes is
''' assigned; CompleteMatch is 4, the highest.
''' </summary>
Public Enum genmLicensePoolError
  Undetermined = 0
  InvalidDomainName = 1
  InvalidMachineName = 2
  InvalidLicensePath = 3
  CompleteMatch = 4
End Enum

''' <summary>
''' NoLicense is 0, the value an unset variable already holds; enmLicenseTypeNone is the same value.
''' </summary>
Public Enum genmLicenseType
  NoLicense = 0
  SuiteLicense = 1
  FTXLicense = 2
  FoxBotLicense = 3
  FoxBotSiteLicense = 4
  enmLicenseTypeEnterprise = 5
  enmLicenseTypeLoggedIn = 6
  enmLicenseTypeSingle = 7
  ' Aliases of the members above.
  enmLicenseTypeNone = NoLicense
End Enum

''' <summary>
''' Unknown is -1 and Custom is 0, so an unset list type reads as Custom, which gintLIST_STATIC also
''' names; Unknown has to be assigned explicitly.
''' </summary>
Public Enum genmListType
  Unknown = -1
  Custom = 0
  FilesFolders = 1
  CSVFile = 2
  FixedWidthFile = 3
  TextFile = 4
  genmListType_OrderList = 5
  ' Aliases of the members above.
  CSVFileList = CSVFile
  genmListType_CSV = CSVFile
  gintLIST_STATIC = Custom
  FFList = FilesFolders
  genmListType_FileFolder = FilesFolders
  FixedWidthFileList = FixedWidthFile
  genmListType_FixedWidth = FixedWidthFile
  genmListType_Text = TextFile
  TextFileList = TextFile
End Enum

''' <summary>
''' Uninitialized is 0, so a new status variable holds it until an event sets another state.
''' </summary>
Public Enum genmLocalBrowserStatus
  Uninitialized = 0
  DetectedOtherEvent = 1
  DocumentComplete = 2
  FinalProgressChange = 3
  Handled = 4
  Idle = 5
End Enum

''' <summary>
''' The _STOP_TASK and _CONTINUE_TASK aliases carry StopScript's 1 and ContinueRunningScript's 2
''' under task names; Unknown 0 is the unset value.
''' </summary>
Public Enum genmLockType
  Unknown = 0

  StopScript = 1
  ContinueRunningScript = 2
  genmLockTypeLock = 3
  ' Aliases of the members above.
  genmLockType_CONTINUE_TASK = ContinueRunningScript
  genmLockType_STOP_TASK = StopScript
End Enum

''' <summary>
''' No explicit values, so members count from 0 in listing order: Add 0, Edit 1, Delete 2, Duplicate
''' 3. An unset request reads as Add, and inserting a member renumbers every member after it.
''' </summary>
Public Enum genmLogTemplateRequest
  Add
  Edit
  Delete
  Duplicate
End Enum

''' <summary>
''' No zero member: an unset variable holds 0, which is neither Ending nor Specified and converts to
''' no name.
''' </summary>
Public Enum genmLoopEndAt
  Ending = 1
  Specified = 2
  ' Aliases of the members above.
  leaLastRecord = Ending
  genmLoopEndAtValue = Specified
End Enum

''' <summary>
''' [Next] is bracketed because Next is a Visual Basic keyword; after a qualifying dot the brackets
''' are not needed, but the standalone alias line below must keep them.
''' </summary>
Public Enum genmLoopGoToType
  Unknown = 0
  First = 1
  Last = 2
  Previous = 3
  [Next] = 4
  JumpForward = 5
  JumpBack = 6
  Specific = 7
  ' Aliases of the members above.
  genmLoopGoToType_GO_TO_FIRST_LOOP = First
  genmLoopGoToType_GO_BACK = JumpBack
  genmLoopGoToType_GO_AHEAD = JumpForward
  genmLoopGoToType_GO_TO_LAST_LOOP = Last
  genmLoopGoToType_GO_TO_NEXT_LOOP = [Next]
  genmLoopGoToType_GO_TO_PREVIOUS_LOOP = Previous
  genmLoopGoToType_GO_TO_LOOP = Specific
End Enum

''' <summary>
''' Same layout as genmLoopEndAt: no zero member, with Beginning 1 and Specified 2, so an unset
''' variable names nothing.
''' </summary>
Public Enum genmLoopStartAt
  Beginning = 1
  Specified = 2
  ' Aliases of the members above.
  lsaFirstRecord = Beginning
  genmLoopStartAtValue = Specified
End Enum

''' <summary>
''' Unknown 0 is also ftLoopNone; List (3) carries four aliases, Specified and Unlimited two each,
''' and lptRecords (4) none.
''' </summary>
Public Enum genmLoopType
  Unknown = 0

  Specified = 1
  Unlimited = 2
  List = 3
  lptRecords = 4
  ' Aliases of the members above.
  ftLoopList = List
  genmLoopType_FILEFOLDERLIST = List
  genmLoopTypeList = List
  gintLOOP_LIST = List
  genmLoopType_SPECIFICAMOUNT = Specified
  genmLoopTypeCounter = Specified
  ftLoopNone = Unknown
  genmLoopType_FOREVER = Unlimited
  genmLoopTypeAlways = Unlimited
End Enum

''' <summary>
''' Normal is 0 and so the unset state.
''' </summary>
Public Enum genmMainFormShowState
  Normal = 0
  Minimize = 1
  Maximize = 2
  Hide = 3
  Show = 4
  SetFocus = 5
End Enum

''' <summary>
''' Aliases group the comparison kinds: the LeadingChars and MatchingFrontChars names are 2, the
''' TrailingChars names 3, BestMatch_UseLevensteinAlgorithm and giMATCHCOMPARISON_BESTMATCH 1, and
''' gMCMDirectComparison is Exact's 5.
''' </summary>
Public Enum genmMatchComparisonMethod
  Unknown = 0
  BestStringMatch = 1
  BestMatchingFrontChars = 2
  BestMatchingTrailingChars = 3
  CONTAINS = 4
  Exact = 5
  gintMatchBestSubString = 6
  gMCMStartsWith = 7
  PartialMatch = 8
  ' Aliases of the members above.
  enmMatchComparisonMethod_LeadingChars = BestMatchingFrontChars
  MatchingFrontChars = BestMatchingFrontChars
  enmMatchComparisonMethod_TrailingChars = BestMatchingTrailingChars
  MatchingTrailingChars = BestMatchingTrailingChars
  BestMatch_UseLevensteinAlgorithm = BestStringMatch
  giMATCHCOMPARISON_BESTMATCH = BestStringMatch
  enmMatchComparisonMethod_Exact = Exact
  gMCMDirectComparison = Exact
End Enum

''' <summary>
''' genmMenuTypeDefault aliases FullMenu (1), so the default named here differs from Unknown (0),
''' which an unset variable holds.
''' </summary>
Public Enum genmMenuType
  Unknown = 0

  FullMenu = 1     '(CAPTION, TOP-LEVEL MENUITEMS, ALL SUBMENUITEMS FOR ANY EXPANDED MENUITEMS)
  SystemMenuBar = 2  '(ICON, CAPTION, MINIMIZE, MAXIMIZE, RESTORE, CLOSE))
  MenuBar = 3      '(TOP-LEVEL MENUITEMS, ALL SUBMENUITEMS FOR ANY EXPANDED MENUITEMS)
  PopupMenu = 4
  Paste_ = 5
  ' Aliases of the members above.
  genmMenuTypeDefault = FullMenu
  Popup = PopupMenu
End Enum

''' <summary>
''' The first twelve values form three blocks of four, current month 1 to 4, next 5 to 8, previous 9
''' to 12, each ordered Weeks, FullWeeks, WeekDays, WeekendDays. So (value - 1) \ 4 gives the month
''' and (value - 1) Mod 4 the kind: PreviousMonthWeekDays, 11, gives 2 and 2.
''' </summary>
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
  ''' <summary>
  ''' From 13 on, each weekday takes three consecutive values in the order current, next, previous
  ''' month: Mondays 13 to 15, Saturdays 16 to 18, Sundays 19 to 21, Thursdays 22 to 24.
  ''' </summary>
  genmMonthTotal_MondaysCurrentMonth = 13
  genmMonthTotal_MondaysNextMonth = 14
  genmMonthTotal_MondaysPreviousMonth = 15
  genmMonthTotal_SaturdaysCurrentMonth = 16
  genmMonthTotal_SaturdaysNextMonth = 17
  genmMonthTotal_SaturdaysPreviousMonth = 18
  genmMonthTotal_SundaysCurrentMonth = 19
  genmMonthTotal_SundaysNextMonth = 20
  genmMonthTotal_SundaysPreviousMonth = 21
  genmMonthTotal_ThursdaysCurrentMonth = 22
  genmMonthTotal_ThursdaysNextMonth = 23
  genmMonthTotal_ThursdaysPreviousMonth = 24
  ' Aliases of the members above.
  genmMonthTotalCurrentWholeWeeks = FullWeeks
  genmMonthTotalNextWholeWeeks = NextMonthFullWeeks
  genmMonthTotalNextWeekDays = NextMonthWeekDays
  genmMonthTotalNextWeekEndDays = NextMonthWeekendDays
  genmMonthTotalNextWeeks = NextMonthWeeks
  genmMonthTotalPreviousWholeWeeks = PreviousMonthFullWeeks
  genmMonthTotalPreviousWeekDays = PreviousMonthWeekDays
  genmMonthTotalPreviousWeekEndDays = PreviousMonthWeekendDays
  genmMonthTotalPreviousWeeks = PreviousMonthWeeks
  genmMonthTotalCurrentWeekDays = WeekDays
  genmMonthTotalCurrentWeekEndDays = WeekendDays
  genmMonthTotalCurrentWeeks = Weeks
End Enum

''' <summary>
''' Unknown 0 is the unset button; LeftButton carries three aliases and the middle and right buttons
''' one each.
''' </summary>
Public Enum genmMouseButton
  Unknown = 0
  LeftButton = 1
  RightButton = 2
  MiddleButton = 3
  ' Aliases of the members above.
  genmMouseButton_LEFT = LeftButton
  mbuLeft = LeftButton
  MouseButtonLeft = LeftButton
  genmMouseButton_MIDDLE = MiddleButton
  genmMouseButton_RIGHT = RightButton
End Enum

''' <summary>
''' [Default] and MoveRight share 1, but an unset variable holds 0, which is NoChange, not
''' [Default]. Increase also names 1 and Decrease names MoveLeft's 2; [Default] is bracketed because
''' Default is a keyword.
''' </summary>
Public Enum genmMoveCursorHorizontalChange
  [Default] = 1
  NoChange = 0
  MoveRight = 1
  MoveLeft = 2
  MoveToFirstCol = 3
  MoveToLastCol = 4
  ' Aliases of the members above.
  Decrease = MoveLeft
  genmMoveCursorHorizontalChange_LEFT = MoveLeft
  genmMoveCursorHorizontalChange_RIGHT = MoveRight
  Increase = MoveRight
  genmMoveCursorHorizontalChange_FIRST_COLUMN = MoveToFirstCol
  Home = MoveToFirstCol
  ''' <summary>
  ''' [End] is bracketed because End is a keyword; it gives MoveToLastCol (4), as Home gives
  ''' MoveToFirstCol (3).
  ''' </summary>
  [End] = MoveToLastCol
  genmMoveCursorHorizontalChange_LAST_COLUMN = MoveToLastCol
  genmMoveCursorHorizontalChange_NONE = NoChange
End Enum

''' <summary>
''' No zero member: an unset move type holds 0, matching neither MoveToTarget (1) nor
''' MoveRelativeToTarget (2).
''' </summary>
Public Enum genmMoveCursorMoveType
  MoveToTarget = 1
  MoveRelativeToTarget = 2
  ' Aliases of the members above.
  genmMoveCursorMoveType_RELATIVE_POS = MoveRelativeToTarget
  RelativePosition = MoveRelativeToTarget
  genmMoveCursorMoveType_EXACT_POS = MoveToTarget
End Enum

''' <summary>
''' SpecificTimes is 0 and so the unset option.
''' </summary>
Public Enum genmMoveCursorOption
  SpecificTimes = 0
  Far = 1
End Enum

''' <summary>
''' Same layout as the horizontal change: [Default] shares MoveDown's 1, NoChange is 0 and the unset
''' value, Increase means down (1) and Decrease up (2).
''' </summary>
Public Enum genmMoveCursorVerticalChange
  [Default] = 1
  NoChange = 0
  MoveDown = 1
  MoveUp = 2
  MoveToFirstRow = 3
  MoveToLastRow = 4
  ' Aliases of the members above.
  genmMoveCursorVerticalChange_DOWN = MoveDown
  Increase = MoveDown
  genmMoveCursorVerticalChange_FIRST_ROW = MoveToFirstRow
  Home = MoveToFirstRow
  [End] = MoveToLastRow
  genmMoveCursorVerticalChange_LAST_ROW = MoveToLastRow
  Decrease = MoveUp
  genmMoveCursorVerticalChange_UP = MoveUp
End Enum

''' <summary>
''' First and Last stand for both row and column: genmMoveHighlightFirstCol and
''' genmMoveHighlightFirstRow are both 1, so the stored value does not say which axis was meant.
''' </summary>
Public Enum genmMoveHighlight
  NoChange = 0
  First = 1
  Last = 2
  Up = 3
  Down = 4
  Left = 5
  Right = 6
  ' Aliases of the members above.
  genmMoveHighlightDown = Down
  gintMOVEHIGHLIGHT_DOWN = Down
  mhlDown = Down
  RowNum_MoveDown = Down
  genmMoveHighlightFirstCol = First
  genmMoveHighlightFirstRow = First
  gintMOVEHIGHLIGHT_FIRST = First
  genmMoveHighlightLastCol = Last
  genmMoveHighlightLastRow = Last
  gintMOVEHIGHLIGHT_LAST = Last
  ColNum_MoveLeft = Left
  genmMoveHighlightLeft = Left
  gintMOVEHIGHLIGHT_LEFT = Left
  genmMoveHighlightSame = NoChange
  gintMOVEHIGHLIGHT_NOCHANGE = NoChange
  ColNum_MoveRight = Right
  genmMoveHighlightRight = Right
  gintMOVEHIGHLIGHT_RIGHT = Right
  genmMoveHighlightUp = Up
  gintMOVEHIGHLIGHT_UP = Up
  RowNum_MoveUp = Up
End Enum

''' <summary>
''' Unknown is 0; the three move kinds are 1 to 3, each with one alias.
''' </summary>
Public Enum genmMoveMouseType
  Unknown = 0

  MoveToTarget = 1
  MoveToScreenPos = 2
  MoveRelativeToCurrentPos = 3
  ' Aliases of the members above.
  genmMoveMouseType_RELATIVE_POS = MoveRelativeToCurrentPos
  genmMoveMouseType_AT_POS = MoveToScreenPos
  genmMoveMouseType_AT_TARGET = MoveToTarget
End Enum

''' <summary>
''' TopLeft is 0 and so the unset location; mwlLeft (14) follows SpecificLocation (13) and has no
''' alias.
''' </summary>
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
  mwlLeft = 14
  ' Aliases of the members above.
  genmMoveWindowLocation_BOTTOMLEFTCORNER = BottomLeft
  genmMoveWindowLocation_BOTTOMMIDDLE = BottomMiddle
  genmMoveWindowLocation_BOTTOMRIGHTCORNER = BottomRight
  genmMoveWindowLocation_CENTER = Centered
  genmMoveWindowLocation_CENTER_BOTTOM = CenteredBottom
  genmMoveWindowLocation_CENTER_LEFT = CenteredLeft
  genmMoveWindowLocation_CENTER_RIGHT = CenteredRight
  genmMoveWindowLocation_CENTER_TOP = CenteredTop
  genmMoveWindowLocation_LEFTMIDDLE = LeftMiddle
  genmMoveWindowLocation_RIGHTMIDDLE = RightMiddle
  genmMoveWindowLocation_SPECIFIC_POS = SpecificLocation
  genmMoveWindowLocation_TOPLEFTCORNER = TopLeft
  genmMoveWindowLocation_TOPMIDDLE = TopMiddle
  genmMoveWindowLocation_TOPRIGHTCORNER = TopRight
End Enum

''' <summary>
''' Values 1 to 7 match Visual Basic's MsgBoxResult, Ok 1 through No 7, so an integer conversion
''' between the two keeps the meaning; with no zero member an unset result names nothing.
''' </summary>
Public Enum genmMsgBoxResult
  OK = 1
  Cancel = 2
  Abort = 3
  Retry = 4
  Ignore = 5
  Yes = 6
  No = 7
  ' Aliases of the members above.
  mmrCancel = Cancel
  mmrOK = OK
  genmMsgBoxResultYes = Yes
End Enum

''' <summary>
''' Unknown 0 is the unset action; the fifteen actions run 1 to 15 without gaps.
''' </summary>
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
  ' Aliases of the members above.
  genmMultiSelectActionSetEmulatorConnectionID = ApplyEmulatorConnection
  genmMultiSelectActionSetFtpConnectionID = ApplyFtpConnection
  genmMultiSelectActionSetPdfConnectionID = ApplyPdfConnection
  genmMultiSelectActionSetWorkbookID = ApplyWorkbookConnection
  genmMultiSelectAction_Breakpoint = Breakpoint
  genmMultiSelectActionBreakpoint = Breakpoint
  genmMultiSelectAction_Color = ChangeColor
  genmMultiSelectActionChangeColor = ChangeColor
  genmMultiSelectActionCopy = Copy
  genmMultiSelectActionCut = Cut
  genmMultiSelectActionDelete = Delete
  genmMultiSelectActionInsert = Insert
  genmMultiSelectAction_Locked = Lock
  genmMultiSelectActionLock = Lock
  genmMultiSelectActionMoveDown = MoveDown
  genmMultiSelectActionMoveUp = MoveUp
  genmMultiSelectActionPaste = Paste
  ''' <summary>
  ''' genmMultiSelectAction_Disabled and genmMultiSelectActionMakeInactive are both Skip (10), just
  ''' as _Locked and ActionLock are both Lock (9).
  ''' </summary>
  genmMultiSelectAction_Disabled = Skip
  genmMultiSelectActionMakeInactive = Skip
End Enum

''' <summary>
''' Values are grouped by thousands per target kind, so value \ 1000 picks the group:
''' ExcelRows_RowRange, 4003, divided by 1000 is 4, the row group; 4002 has no member.
''' </summary>
Public Enum genmMultiTargetFormView
  Unknown = 0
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
  ''' <summary>
  ''' These are not genmMultipleWebTargetView's numbers plus 5000: Table is 2 there but
  ''' WebTable_Table is 5000 here, and HighlightedTarget is 3 there but 5002 here.
  ''' </summary>
  WebTable_Table = 5000
  WebTable_ExactTarget = 5001
  WebTable_HighlightedTarget = 5002
  Image_OpenImage = 6000
  Image_ImageFile = 6001
End Enum

''' <summary>
''' No zero member, so an unset view holds 0 and names nothing.
''' </summary>
Public Enum genmMultipleWebTargetView
  ExactTarget = 1
  Table = 2
  HighlightedTarget = 3
End Enum

''' <summary>
''' Values run 7 to 13; 0 to 6 have no member, so an unset variable names nothing.
''' </summary>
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
  ''' _minValue and _maxValue bracket 0 to 2, so every real member passes a range test on them;
  ''' _minValue also shares Mute's 0, as MuteSound does.
  ''' </summary>
  _minValue = 0
  Mute = 0
  Unmute = 1
  ToggleMute = 2
  _maxValue = 2
  ' Aliases of the members above.
  genmMuteUnmuteType_MUTE = Mute
  MuteSound = Mute
  genmMuteUnmuteType_TOGGLE = ToggleMute
  genmMuteUnmuteType_UNMUTE = Unmute
End Enum

Public Enum genmNavigateWebType
  ''' <summary>
  ''' _maxValue is 4 (Refresh), so NavigateDocExisting (5) falls outside a _minValue to _maxValue
  ''' range test.
  ''' </summary>
  _minValue = 0
  SpecificURL = 0
  Home = 1
  Previous = 2
  [Next] = 3
  Refresh = 4
  _maxValue = 4
  NavigateDocExisting = 5
  ' Aliases of the members above.
  genmNavigateWebType_HOME = Home
  gintNAVIGATEWEB_HOMEPAGE = Home
  genmNavigateWebType_NEXT = [Next]
  gintNAVIGATEWEB_FWD = [Next]
  genmNavigateWebType_PREVIOUS = Previous
  gintNAVIGATEWEB_BACK = Previous
  genmNavigateWebType_REFRESH = Refresh
  gintNAVIGATEWEB_REFRESH = Refresh
  genmNavigateWebType_SPECIFIC = SpecificURL
  gintNAVIGATEWEB_ABSOLUTEURL = SpecificURL
End Enum

Public Enum genmNegFormat
  ''' <summary>
  ''' The bounds 0 to 3 cover all four formats; NegPrefix 0 is the unset value.
  ''' </summary>
  _minAccessType = 0
  NegPrefix = 0
  NegPostfix = 1
  NegParen = 2
  NegField = 3
  _maxAccessType = 3
End Enum

''' <summary>
''' Numbering matches genmPreviousDay value for value from 1 to 16, so an integer conversion between
''' the two maps each kind to its counterpart, Friday 10 to Friday 10.
''' </summary>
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
  ''' <summary>
  ''' Day-named members 10 to 16 follow alphabetical order of the day, not week order, with the
  ''' Sunday-from-tomorrow case at 12 between Monday and Sunday.
  ''' </summary>
  genmNextDay_Friday = 10
  genmNextDay_Monday = 11
  genmNextDay_NextSundayFromTomorrow = 12
  genmNextDay_Sunday = 13
  genmNextDay_Thursday = 14
  genmNextDay_Tuesday = 15
  genmNextDay_Wednesday = 16
  ' Aliases of the members above.
  NextDayAbbreviation = DayAbbreviation
  NextDayDate = DayDate
  NextDayName = DayName
  NextWeekDayAbbreviation = WeekDayAbbreviation
  NextWeekDayDate = WeekDayDate
  NextWeekDayName = WeekDayName
  NextWeekendDayAbbreviation = WeekendDayAbbreviation
  NextWeekendDayDate = WeekendDayDate
  NextWeekendDayName = WeekendDayName
End Enum

''' <summary>
''' genmProductVersionUpdate uses the same names three higher: MinorUpdateAvailable is 0 here but 3
''' there, MajorUpdateAvailable 1 against 4, UnsupportedVersion 2 against 5; an unset notification
''' reads as MinorUpdateAvailable.
''' </summary>
Public Enum genmNotificationType
  MinorUpdateAvailable = 0
  MajorUpdateAvailable = 1
  UnsupportedVersion = 2
End Enum

''' <summary>
''' Unknown 0 is the unset type; the Pkg_ members 2 to 5 follow IntegrationPackage 1.
''' </summary>
Public Enum genmObjectType
  Unknown = 0
  IntegrationPackage = 1
  Pkg_Button = 2
  Pkg_TargetAppInfo = 3
  Pkg_MenuItem = 4
  Pkg_Action = 5
  ' A credential the main window's project keeps (FOXProject.CProject.Credentials).
  Credential = 6
  ' Aliases of the members above.
  genmObjectTypeIntegrationPackage = IntegrationPackage
  IntegrationPkg = IntegrationPackage
  genmObjectTypePackageAction = Pkg_Action
  genmObjectTypePackageButton = Pkg_Button
  genmObjectTypeMenuItem = Pkg_MenuItem
  genmObjectTypeApp_Info = Pkg_TargetAppInfo
End Enum

''' <summary>
''' Numbering differs from both data-type enums below: Bln is 1 here, 6 in genmPrefDataType and 5 in
''' genmPropertyDataType, so a table kind must be matched to a data type by name; with no zero
''' member an unset table names nothing.
''' </summary>
Public Enum genmObject_Property_Table
  Bln = 1
  Dbl = 2
  Lng = 3
  Str = 4
  [Date] = 5
  Img = 6
  ' Aliases of the members above.
  ' (FTScriptProject reads with these the rows CScriptProject writes: captions and class names, button
  ' texts to Str; positions, sizes and types to Lng; anchors and visibility to Bln.)
  gco_Action = Str
  ''' <summary>
  ''' genmMeta_Property_Table, genmMain_Property_Table and genmCommon_Property_Table are not
  ''' separate tables: they evaluate to Str (4), Lng (3) and Bln (1).
  ''' </summary>
  genmMeta_Property_Table = Str
  gco_Task = Lng
  genmMain_Property_Table = Lng
  mObjectProperty = Lng
  genmCommon_Property_Table = Bln
  BOOLEAN_PROPERTY_TABLE = Bln
  genmObject_Property_Table_GenericBooleanProperty = Bln
  DATE_PROPERTY_TABLE = [Date]
  DOUBLE_PROPERTY_TABLE = Dbl
  IMAGE_PROPERTY_TABLE = Img
  genmObject_Property_Table_GenericLongProperty = Lng
  LONG_PROPERTY_TABLE = Lng
  genmObject_Property_Table_GenericStringProperty = Str
  STRING_PROPERTY_TABLE = Str
End Enum

''' <summary>
''' Interactive 0 is the unset mode and is also NORMAL, OpModeNormal and eOM_Default; None is 9, so
''' "no mode" must be assigned, and eOM_Background names Silent (2).
''' </summary>
Public Enum genmOpMode
  Interactive = 0
  DDE = 1
  Silent = 2
  AutomationStudio = 3
  ceExact = 4
  Edit = 5
  enm_Front_Office = 6
  gintOPMODE_WORKBENCH = 7
  menmUserMode = 8
  None = 9
  RunOnly = 10
  ' Aliases of the members above.
  eOM_DDE = DDE
  eOM_Default = Interactive
  NORMAL = Interactive
  OpModeNormal = Interactive
  enumNone = None
  genmOpMode_None = None
  eOM_Background = Silent
End Enum

''' <summary>
''' BegRow 0 is the unset start, as EndRow 0 is the unset stop below; SpecificRow is 1 in both.
''' </summary>
Public Enum genmOpenDataStartAt
  BegRow = 0
  SpecificRow = 1
End Enum

Public Enum genmOpenDataStopAt
  EndRow = 0
  SpecificRow = 1
End Enum

''' <summary>
''' Comma is 0 and so the unset delimiter; the six choices run 0 to 5.
''' </summary>
Public Enum genmOpenData_Delimiter
  Comma = 0
  Pipe = 1
  Semicolon = 2
  Space = 3
  Tab = 4
  Other = 5
End Enum

''' <summary>
''' Numbers do not follow release order: Win10 is 20, after WinCE (19), and Win8_1 is 22, above
''' Win10, so a test such as value &gt;= Win7 does not pick out only later systems.
''' </summary>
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
  UnknownVistaOrLater = 17  'Win32NT (Vista or Win7 or Win8...)
  UnknownWin32NT = 18      'Win32NT
  WinCE = 19
  Win10 = 20
  Win32S = 21
  Win8_1 = 22
  Win9x = 23
  WinNT = 24
  WINXP_or_LATER = 25
  ' Aliases of the members above.
  Mac = MacOSX
  UNDEFINED = Unknown
  ''' <summary>
  ''' gOS_VistaX64 and gOS_VistaX86 are both Vista (14), and gOS_Win7x64 is Win7 (15), so bitness is
  ''' lost here; genmOperatingSystemBitness keeps it as its own enum.
  ''' </summary>
  gOS_VistaX64 = Vista
  gOS_VistaX86 = Vista
  WinVista = Vista
  opsWindows10 = Win10
  Win2k = Win2000
  Win2k3 = Win2003
  gOS_Win7x64 = Win7
  opsWindows7 = Win7
  opsWindows8 = Win8
  WinNT4 = WinNT40
End Enum

''' <summary>
''' Unknown 0 is the unset bitness; Bit32 and Bit64 each carry four aliases.
''' </summary>
Public Enum genmOperatingSystemBitness
  Unknown = 0
  Bit32 = 1
  Bit64 = 2
  ' Aliases of the members above.
  enum32BIt = Bit32
  genmWindowsBitness_32 = Bit32
  giSYSBITNESS_32Bit = Bit32
  m32Bit = Bit32
  enum64BIt = Bit64
  genmWindowsBitness_64 = Bit64
  giSYSBITNESS_64Bit = Bit64
  m64Bit = Bit64
End Enum

''' <summary>
''' INVALID is -1 and Unknown names the same value, while DocState_OK is 0, so an unset state reads
''' as OK rather than Unknown.
''' </summary>
Public Enum genmPDFDocState
  INVALID = -1
  DocState_OK = 0
  DocState_Protected = 1
  DocState_Empty = 2
  DocState_Unavailable = 3
  ' Aliases of the members above.
  Unknown = INVALID
End Enum

''' <summary>
''' The CPDDomNode_ members run 1 to 22 and the genmPDFDomNodeType members continue 23 to 49; 0 has
''' no member, so an unset node type names nothing.
''' </summary>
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
  genmPDFDomNodeType_Button = 23
  genmPDFDomNodeType_Checkbox = 24
  genmPDFDomNodeType_ComboBox = 25
  genmPDFDomNodeType_Figure = 26
  genmPDFDomNodeType_ListBox = 27
  genmPDFDomNodeType_RadioButton = 28
  genmPDFDomNodeType_RadioGroup = 29
  genmPDFDomNodeType_Table = 30
  genmPDFDomNodeTypeActualText = 31
  genmPDFDomNodeTypeCheckboxField = 32
  genmPDFDomNodeTypeDateField = 33
  genmPDFDomNodeTypeEmailField = 34
  genmPDFDomNodeTypeForm = 35
  genmPDFDomNodeTypeHorizontalLayout = 36
  genmPDFDomNodeTypeImageField = 37
  genmPDFDomNodeTypeListField = 38
  genmPDFDomNodeTypeNumericField = 39
  genmPDFDomNodeTypeNumericTextBox = 40
  genmPDFDomNodeTypeParagraph = 41
  genmPDFDomNodeTypePath = 42
  genmPDFDomNodeTypePhoneNumberField = 43
  genmPDFDomNodeTypeRadioButtonField = 44
  genmPDFDomNodeTypeSignature = 45
  genmPDFDomNodeTypespan = 46
  genmPDFDomNodeTypeTextField = 47
  genmPDFDomNodeTypeTextMultiline = 48
  genmPDFDomNodeTypeTextRun = 49
  ' Aliases of the members above.
  genmPDFDomNodeTypeTable = genmPDFDomNodeType_Table
  genmPDFDomNodeType_Signature = genmPDFDomNodeTypeSignature
  genmPDFDomNodeType_TextField = genmPDFDomNodeTypeTextField
  genmPDFDomNodeType_Invalid = INVALID
End Enum

''' <summary>
''' FontInfo_ values start at 1, so 0 has no name and an unset state names nothing.
''' </summary>
Public Enum genmPDFFontInfoState
  INVALID = -1
  FontInfo_Unchecked = 1
  FontInfo_NoInfo = 2
  FontInfo_MixedInfo = 3
  FontInfo_Valid = 4
End Enum

''' <summary>
''' NodeRelationship_Descendant is 0, so an unset relationship reads as Descendant.
''' </summary>
Public Enum genmPDFNodeRelationship
  INVALID = -1
  NodeRelationship_Descendant = 0
  NodeRelationship_Ancestor = 1
  NodeRelationship_Before = 2
  NodeRelationship_After = 3
  NodeRelationship_Equal = 4
  NodeRelationship_None = 5
End Enum

''' <summary>
''' Members other than INVALID are single bits meant to combine with Or: Italic Or Bold is 17 (1 +
''' &amp;H10). Without a Flags attribute ToString of 17 gives "17". INVALID, -1, has every bit set,
''' so an And test on it finds every style; comparing to INVALID first keeps that apart.
''' </summary>
Public Enum genmPDFPDDomFontStyle
  INVALID = -1
  PDDOM_FONTATTR_ITALIC = 1
  PDDOM_FONTATTR_SMALLCAP = 2
  PDDOM_FONTATTR_ALLCAP = 4
  PDDOM_FONTATTR_SCRIPT = 8
  PDDOM_FONTATTR_BOLD = &H10
  PDDOM_FONTATTR_LIGHT = &H20
End Enum

''' <summary>
''' Declared As Short, so every value and combination must fit 16 bits; the largest flag, &amp;H80
''' (128), does, and PDSaveFull Or PDSaveLinearized is 5. PDSaveIncremental is 0, so Or-ing it
''' changes nothing and (flags And PDSaveIncremental) is always 0; it shows only as the whole value
''' being 0.
''' </summary>
Public Enum genmPDFPDSaveFlag As Short
  INVALID = -1
  PDSaveIncremental = 0   '  Save incrementally
  PDSaveFull = 1   '  Save full version of the document
  PDSaveCopy = 2   '  Save copy of the original document
  PDSaveLinearized = 4   '  Linearize the saved file
  PDSaveWithPSHeader = 8   '  Add PDF Header to the saved file
  PDSaveBinaryOK = &H10   '  Binary encoding allowed - avoid ANSI conversion
  PDSaveCollectGarbage = &H20   ' remove unreferenced objects
  PDSaveForceIncremental = &H40  ' do not remove unreferenced objects
  PDSaveKeepModDate = &H80
End Enum

''' <summary>
''' Unknown 0 is also enmNone; each action kind carries three aliases, while
''' genmPackageActionType_Submodule (4) has none.
''' </summary>
Public Enum genmPackageActionTypes
  Unknown = 0
  RunTask = 1
  LaunchApplication = 2
  LaunchURL = 3
  genmPackageActionType_Submodule = 4
  ' Aliases of the members above.
  enmLaunchApplication = LaunchApplication
  PackageActType_RunApp = LaunchApplication
  paLaunchApp = LaunchApplication
  enmLaunchURL = LaunchURL
  PackageActType_LaunchURL = LaunchURL
  paLaunchURL = LaunchURL
  enmRunTask = RunTask
  PackageActType_RunTask = RunTask
  paRunTask = RunTask
  enmNone = Unknown
End Enum

''' <summary>
''' Unknown 0 is the unset location and is what genmPackageButtonLocation_empty names.
''' </summary>
Public Enum genmPackageButtonLocation
  Unknown = 0

  Titlebar = 1
  ClientArea = 2
  MenuBar = 3
  StatusBar = 4
  ' Aliases of the members above.
  genmPackageButtonLocation_empty = Unknown
End Enum

Public Enum genmPackageButtonStyle
  Unknown = 0

  Standard = 1
  Custom = 2
  BtnStyle_IconAndText = 3
  ' Aliases of the members above.
  genmPackageButtonStyle_empty = Unknown
End Enum 'genmPackageButtonStyle

Public Enum genmPackageButtonType
  Unknown = 0

  HotButton = 1
  MenuButton = 2
  ' Aliases of the members above.
  btButtonAction = HotButton
  BtnType_HotButton = HotButton
  btMenu = MenuButton
  BtnType_MenuButton = MenuButton
  genmPackageButtonType_empty = Unknown
End Enum 'genmPackageButtonType

''' <summary>
''' Action, Divider and Parent are 1 to 3; RegularMenuItem and MenuItemType_MenuItem are both 1, and
''' Enum_Empty_Item and genmPackageMenuItemType_Empty are 0.
''' </summary>
Public Enum genmPackageMenuItemType
  Unknown = 0

  Action = 1
  Divider = 2
  Parent = 3
  ' Aliases of the members above.
  MenuItemType_MenuItem = Action
  RegularMenuItem = Action
  MenuItemType_Separator = Divider
  MenuItemType_SubMenuItem = Parent
  SubMenuItem = Parent
  Enum_Empty_Item = Unknown
  genmPackageMenuItemType_Empty = Unknown
End Enum 'genmPackageMenuItemType

''' <summary>
''' Icon numbers run 1 to 64 without gaps in listing order; [New], [Stop] and [Nothing] are
''' bracketed because they are keywords, and None, Icon_0 and [Nothing] all mean 0.
''' </summary>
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
  genmPackagePresetIcon_FTLogo = 64
  ' Aliases of the members above.
  genmPackagePresetIcons_Empty = Unknown
  Icon_0 = Unknown
  None = Unknown
  [Nothing] = Unknown
End Enum 'genmPackagePresetIcons

''' <summary>
''' Unknown 0 is the unset color; Custom 3 follows White 1 and Black 2.
''' </summary>
Public Enum genmPadImageColor
  Unknown = 0
  White = 1
  Black = 2
  Custom = 3
End Enum

''' <summary>
''' Padding kinds run 100 to 115 and NinetyDegrees is 121, leaving 1 to 99 and 116 to 120 unnamed.
''' </summary>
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
  NinetyDegrees = 121
  ' Aliases of the members above.
  ' QuaneRio's PadImage names its cases by what it pads: TopBottom pads bottom and left, TopRight
  ' bottom and right, TopTop top and right, Width left and right, Height top and bottom,
  ' WidthLeft top, bottom and left, WidthRight left, right and bottom, HeightLeft left, right and
  ' top, HeightTop top, bottom and right, HeightWidthAspect and HeightWidthAnamorphic every side.
  TopBottom = PadBottomAndLeft
  TopRight = PadBottomAndRight
  TopLeft = PadTopAndLeft
  TopTop = PadTopAndRight
  Width = PadLeftAndRight
  Height = PadTopAndBottom
  WidthLeft = PadTopBottomLeft
  WidthRight = PadLeftRightBottom
  HeightLeft = PadLeftRightTop
  HeightTop = PadTopBottomRight
  HeightWidthAspect = PadAllSides
  HeightWidthAnamorphic = PadTopBottomLeftRight
  genmImageType_ALL = PadAllSides
  ''' <summary>
  ''' Left, Right, Top and Bottom alias the single-side pads 101, 100, 102 and 103, and None below
  ''' shares Unknown's 0.
  ''' </summary>
  Bottom = PadBottom
  genmImageType_BOTTOM = PadBottom
  ''' <summary>
  ''' The genmImageType_ aliases follow the sides they name: genmImageType_LEFT_BOTTOM is
  ''' PadBottomAndLeft (108) and genmImageType_RIGHT_TOP is PadTopAndRight (107).
  ''' </summary>
  genmImageType_LEFT_BOTTOM = PadBottomAndLeft
  genmImageType_RIGHT_BOTTOM = PadBottomAndRight
  genmImageType_LEFT = PadLeft
  Left = PadLeft
  genmImageType_LEFT_RIGHT = PadLeftAndRight
  genmImageType_LEFT_RIGHT_BOTTOM = PadLeftRightBottom
  genmImageType_LEFT_RIGHT_TOP = PadLeftRightTop
  genmImageType_RIGHT = PadRight
  Right = PadRight
  genmImageType_TOP = PadTop
  Top = PadTop
  genmImageType_TOP_BOTTOM = PadTopAndBottom
  genmImageType_TOP_LEFT = PadTopAndLeft
  genmImageType_RIGHT_TOP = PadTopAndRight
  genmImageType_TOP_BOTTOM_LEFT = PadTopBottomLeft
  genmImageType_TOP_BOTTOM_LEFT_RIGHT = PadTopBottomLeftRight
  genmImageType_TOP_BOTTOM_RIGHT = PadTopBottomRight
  None = Unknown
End Enum

''' <summary>
''' Values 1, 2, 3 and 5 are used and 4 has no member; Variable (5) is also AnyParameter and
''' genmParameterTypeVariant.
''' </summary>
Public Enum genmParameterType
  Unknown = 0
  Text = 1
  Number = 2
  [Boolean] = 3
  Variable = 5
  ' Aliases of the members above.
  BooleanParameter = [Boolean]
  genmParameterTypeBool = [Boolean]
  intPARAM_BOOLEAN = [Boolean]
  genmParameterTypeNumeric = Number
  intPARAM_NUMERIC = Number
  NumericParameter = Number
  CharacterParameter = Text
  genmParameterTypeString = Text
  intPARAM_STRING = Text
  ptString = Text
  AnyParameter = Variable
  genmParameterTypeVariant = Variable
End Enum

Public Enum genmPdfApp
  Unknown = 0
  AdobeAcrobat = 1
  AdobeReader = 2
  ' Aliases of the members above.
  genmPdfApp_Acrobat = AdobeAcrobat
  genmPdfApp_AcroRead32 = AdobeReader
  genmPdfApp_Reader = AdobeReader
End Enum

''' <summary>
''' Other is -1, below Unknown 0, so an unset carrier reads as Unknown; the genmPhoneCarrier_
''' aliases repeat every carrier, Other included, with the same numbers.
''' </summary>
Public Enum genmPhoneCarrier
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
  ' Aliases of the members above.
  genmPhoneCarrier_Alltel = Alltel
  genmPhoneCarrier_ATT = ATT
  genmPhoneCarrier_BoostMobile = BoostMobile
  genmPhoneCarrier_Cingular = Cingular
  genmPhoneCarrier_Cricket = Cricket
  genmPhoneCarrier_MetroPCS = MetroPCS
  genmPhoneCarrier_Nextel = Nextel
  genmPhoneCarrier_Other = Other
  genmPhoneCarrier_Sprint = Sprint
  genmPhoneCarrier_TMobile = TMobile
  genmPhoneCarrier_TracFone = TracFone
  genmPhoneCarrier_USCellular = USCellular
  genmPhoneCarrier_Verizon = Verizon
  pcaVerizon = Verizon
  genmPhoneCarrier_VirginMobile = VirginMobile
End Enum

Public Enum genmPhoneCarrierRegion
  Unknown = 0
  USA = 1
  ' Aliases of the members above.
  genmPhoneCarrierRegion_Unknown = Unknown
  genmPhoneCarrierRegion_US = USA
End Enum

''' <summary>
''' Positions 1 to 9 form a 3 by 3 grid in reading order, so row = (value - 1) \ 3 and column =
''' (value - 1) Mod 3: Center 5 gives row 1, column 1, and BottomRight 9 gives 2, 2.
''' </summary>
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
  ' Aliases of the members above.
  canTopLeft = TopLeft
End Enum

''' <summary>
''' BW 2 is also BlackandWhite; Unknown 0 is the unset type and pctSimilar is 3.
''' </summary>
Public Enum genmPixelExistsColorType
  Unknown = 0

  Color = 1
  BW = 2
  pctSimilar = 3
  ' Aliases of the members above.
  BlackandWhite = BW
End Enum

''' <summary>
''' Numbering differs from genmPropertyDataType below: Lng is 3 here but 2 there, Int 2 here but 7
''' there, so casting genmPrefDataType.Lng gives genmPropertyDataType.Dbl; match the two by name.
''' </summary>
Public Enum genmPrefDataType
  Unknown = 0
  Str = 1
  Int = 2
  Lng = 3
  Dbl = 4
  Dat = 5
  Bln = 6
  Sng = 7
  Byt = 8


  Image = 9
  ' Aliases of the members above.
  [Boolean] = Bln
  genmPrefDataType_Bool = Bln
  pldtBoolean = Bln
  genmPrefDataType_Byte = Byt
  pldtByte = Byt
  genmPrefDataType_Date = Dat
  pldtDate = Dat
  genmPrefDataType_Double = Dbl
  pldtDouble = Dbl
  eIntegerPref = Int
  eptNumber = Int
  genmPrefDataType_Int = Int
  pldtInteger = Int
  ''' <summary>
  ''' genmPrefDataType_Short and pldtShort resolve to Lng (3), while the _Int and pldtInteger names
  ''' are Int (2).
  ''' </summary>
  genmPrefDataType_Short = Lng
  pldtShort = Lng
  genmPrefDataType_Single = Sng
  pldtSingle = Sng
  genmPrefDataType_String = Str
  pldtString = Str
  genmPrefDataType_Unknown = Unknown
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
  genmPreviousDay_Friday = 10
  genmPreviousDay_Monday = 11
  genmPreviousDay_PreviousSundayFromYesterday = 12
  genmPreviousDay_Sunday = 13
  genmPreviousDay_Thursday = 14
  genmPreviousDay_Tuesday = 15
  genmPreviousDay_Wednesday = 16
  ' Aliases of the members above.
  PreviousDayAbbreviation = DayAbbreviation
  PreviousDayDate = DayDate
  PreviousDayName = DayName
  PreviousWeekDayAbbreviation = WeekDayAbbreviation
  PreviousWeekDayDate = WeekDayDate
  PreviousWeekDayName = WeekDayName
  PreviousWeekendDayAbbreviation = WeekendDayAbbreviation
  PreviousWeekendDayDate = WeekendDayDate
  PreviousWeekendDayName = WeekendDayName
End Enum

''' <summary>
''' Products run 1 to 12 without gaps; FTX is defined through ProductFTX, itself an alias, so both
''' evaluate to 4.
''' </summary>
Public Enum genmProduct
  Unknown = 0
  FoxtrotAdministrator = 1
  FoxtrotLegacy = 2
  Foxtrot = 3
  FoxtrotExtender = 4
  FoxtrotAT = 5
  FoxBot = 6
  CRM = 7
  FOXTROTBOTV = 8
  FOXTROTX = 9
  Laser = 10
  ' The base of all products: CUser.InitializePrefs makes every product's preference set for it.
  FTBase = 11
  PTP1828 = 12
  ' Aliases of the members above.
  FTO = Foxtrot
  ProductFTO = Foxtrot
  FTAT = FoxtrotAT
  enmProduct_FoxtrotExtender = FoxtrotExtender
  FTLE = FoxtrotLegacy
  ProductLE = FoxtrotLegacy
  ProductFTX = FoxtrotExtender
  FTX = ProductFTX
End Enum

''' <summary>
''' Unknown 0 is also None; ServerUnreachable 1 and CurrentVersion 2 have no counterpart in
''' genmNotificationType, whose numbers for the three shared names are 3 lower.
''' </summary>
Public Enum genmProductVersionUpdate
  Unknown = 0
  ServerUnreachable = 1
  CurrentVersion = 2
  MinorUpdateAvailable = 3
  MajorUpdateAvailable = 4
  UnsupportedVersion = 5
  gintOpenNewerOfficialVersion = 6
  ' Aliases of the members above.
  None = Unknown
End Enum

''' <summary>
''' Unknown is -1 and SystemAccount 0, so an unset profile type reads as SystemAccount, also named
''' System and ptSystem, not as Unknown.
''' </summary>
Public Enum genmProfileType
  Unknown = -1
  SystemAccount = 0
  StandardProfile = 1
  ActiveDirectoryProfile = 2
  GroupProfileType = 3
  ' Aliases of the members above.
  App_User_AD = ActiveDirectoryProfile
  App_User = StandardProfile
  enmProfileType_Standard = StandardProfile
  ptUser = StandardProfile
  ptSystem = SystemAccount
  System = SystemAccount
End Enum

''' <summary>
''' No explicit values, so General 0, EmailSettings 1 and Privacy 2; an unset view is General.
''' </summary>
Public Enum genmProjectPropertiesView
  General
  EmailSettings
  Privacy
End Enum

''' <summary>
''' Str to Byt are numbered 1 to 9 and dtypObject 10; the many aliases below resolve to these
''' numbers, which are not genmPrefDataType's (there Lng is 3 and Dbl 4).
''' </summary>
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
  dtypObject = 10
  ' Aliases of the members above.
  BOOLEAN_DATA = Bln
  dtypBool = Bln
  enmPropertyDataType_IsBoolean = Bln
  GENM_DATA_TYPE_BOOLEAN = Bln
  genmBoolType = Bln
  ptyDTBoolean = Bln
  VTYPE_Boolean = Bln
  dtypByte = Byt
  VTYPE_Byte = Byt
  DATE_DATA = Dat
  dtypDate = Dat
  VTYPE_Date = Dat
  DOUBLE_DATA = Dbl
  dtypDouble = Dbl
  enmPropertyDataType_IsDouble = Dbl
  GENM_DATA_TYPE_FLOAT = Dbl
  ''' <summary>
  ''' VTYPE_Numeric is Dbl (3), not Int or Lng.
  ''' </summary>
  VTYPE_Numeric = Dbl
  enmPropertyDataType_IsImage = Img
  GENM_DATA_TYPE_PICTURE = Img
  dtypInt16 = Int
  gencPropIntegerNumber = Int
  giDataType_Int = Int
  VTYPE_Integer = Int
  dtypInt32 = Lng
  enmPropertyDataType_IsLong = Lng
  GENM_DATA_TYPE_INTEGER = Lng
  ''' <summary>
  ''' genmEnmType shares Lng's 2, so a value stored under it cannot be told from a Long one;
  ''' dtypInt32 is also Lng, while dtypInt16 is Int (7).
  ''' </summary>
  genmEnmType = Lng
  LONG_DATA = Lng
  PropDataTypeLong = Lng
  VTYPE_Long = Lng
  dtypSingle = Sng
  VTYPE_Single = Sng
  dtypString = Str
  enmPropertyDataType_IsString = Str
  GENM_DATA_TYPE_STRING = Str
  genmStrType = Str
  PropDataTypeString = Str
  ptyDTString = Str
  STRING_DATA = Str
  ''' <summary>
  ''' VTYPE_CHAR resolves to Str (1); no member of its own stands for single characters.
  ''' </summary>
  VTYPE_CHAR = Str
End Enum
