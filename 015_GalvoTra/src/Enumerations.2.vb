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
  ' Meanings the parts name that the members above did not hold.
  Button = 111
  ELEMTYPE_ANCHOR_BUTTON_EllipsisDlg = 112
  ELEMTYPE_ITIDynamicCombobox_ButtonEllipsis = 113
  ELEMTYPE_ITIDynamicCombobox_ComboBoxSelectFld = 114
  ELEMTYPE_ITIDynamicCombobox_ComboBoxSelectFldHidden = 115
  ELEMTYPE_ITIDynamicCombobox_TextAreaNonEditable = 116
  ELEMTYPE_TEXTNODE = 117
  enmHTMLCheckBoxElem = 118
  FormatElem_DivElem = 119
  genmHTMLE_A = 120
  genmHTMLE_ACRONYM = 121
  genmHTMLE_ADDRESS = 122
  genmHTMLE_APPLET = 123
  genmHTMLE_AREA = 124
  genmHTMLE_B = 125
  genmHTMLE_BASE = 126
  genmHTMLE_BASEFONT = 127
  genmHTMLE_BDO = 128
  genmHTMLE_BGSOUND = 129
  genmHTMLE_BIG = 130
  genmHTMLE_BLOCKQUOTE = 131
  genmHTMLE_BODY = 132
  genmHTMLE_BR = 133
  genmHTMLE_ButtonButton = 134
  genmHTMLE_ButtonReset = 135
  genmHTMLE_ButtonSubmit = 136
  genmHTMLE_CAPTION = 137
  genmHTMLE_CENTER = 138
  genmHTMLE_CITE = 139
  genmHTMLE_CODE = 140
  genmHTMLE_COL = 141
  genmHTMLE_COLGROUP = 142
  genmHTMLE_COMMENT = 143
  genmHTMLE_CUSTOM = 144
  genmHTMLE_DD = 145
  genmHTMLE_DEL = 146
  genmHTMLE_DFN = 147
  genmHTMLE_DIR = 148
  genmHTMLE_DIV = 149
  genmHTMLE_DL = 150
  genmHTMLE_DT = 151
  genmHTMLE_EM = 152
  genmHTMLE_EMBED = 153
  genmHTMLE_FIELDSET = 154
  genmHTMLE_FONT = 155
  genmHTMLE_FORM = 156
  genmHTMLE_FRAME = 157
  genmHTMLE_FRAMESET = 158
  genmHTMLE_HEAD = 159
  genmHTMLE_HEADING = 160
  genmHTMLE_HR = 161
  genmHTMLE_HTML = 162
  genmHTMLE_I = 163
  genmHTMLE_IFRAME = 164
  genmHTMLE_IMG = 165
  genmHTMLE_InputButton = 166
  genmHTMLE_InputCheckbox = 167
  genmHTMLE_InputFile = 168
  genmHTMLE_InputHidden = 169
  genmHTMLE_InputImage = 170
  genmHTMLE_InputPassword = 171
  genmHTMLE_InputRadio = 172
  genmHTMLE_InputReset = 173
  genmHTMLE_InputSubmit = 174
  genmHTMLE_InputText = 175
  genmHTMLE_INS = 176
  genmHTMLE_ISINDEX = 177
  genmHTMLE_KBD = 178
  genmHTMLE_LABEL = 179
  genmHTMLE_LEGEND = 180
  genmHTMLE_LI = 181
  genmHTMLE_LINK = 182
  genmHTMLE_LISTING = 183
  genmHTMLE_MAP = 184
  genmHTMLE_MARQUEE = 185
  genmHTMLE_MENU = 186
  genmHTMLE_META = 187
  genmHTMLE_NOBR = 188
  genmHTMLE_NOFRAMES = 189
  genmHTMLE_NOSCRIPT = 190
  genmHTMLE_OBJECT = 191
  genmHTMLE_OL = 192
  genmHTMLE_OPTGROUP = 193
  genmHTMLE_Option = 194
  genmHTMLE_P = 195
  genmHTMLE_PARAM = 196
  genmHTMLE_PLAINTEXT = 197
  genmHTMLE_PRE = 198
  genmHTMLE_Q = 199
  genmHTMLE_RT = 200
  genmHTMLE_RUBY = 201
  genmHTMLE_S = 202
  genmHTMLE_SAMP = 203
  genmHTMLE_SCRIPT = 204
  genmHTMLE_Select = 205
  genmHTMLE_SMALL = 206
  genmHTMLE_SPACER = 207
  genmHTMLE_SPAN = 208
  genmHTMLE_STRIKE = 209
  genmHTMLE_STRONG = 210
  genmHTMLE_STYLE = 211
  genmHTMLE_SUB = 212
  genmHTMLE_SUP = 213
  genmHTMLE_TABLE = 214
  genmHTMLE_TBODY = 215
  genmHTMLE_TD = 216
  genmHTMLE_TEXTAREA = 217
  genmHTMLE_TFOOT = 218
  genmHTMLE_TH = 219
  genmHTMLE_THEAD = 220
  genmHTMLE_TITLE = 221
  genmHTMLE_TR = 222
  genmHTMLE_TT = 223
  genmHTMLE_U = 224
  genmHTMLE_UL = 225
  genmHTMLE_VAR = 226
  genmHTMLE_WBR = 227
  genmHTMLE_XML = 228
  genmHTMLE_XMP = 229
  GridViewLinkCell = 230
  heBUTTON = 231
  heCOLUMN = 232
  heCOMBOBOX = 233
  heEXACTTEXT = 234
  heFONT = 235
  heNOTEBOOK = 236
  hetBLANKIMAGE = 237
  hetCHECKBOX = 238
  hetCOLORIZED = 239
  hetHEADING = 240
  hetHTMLDOCREF = 241
  hetNonBreakingSpace = 242
  hetPARMTEXT = 243
  hetRectangle = 244
  hetSAPTextImageBefore = 245
  hetSAPTextImageNext = 246
  hetSTRIKEOUT = 247
  hetTABLECELL = 248
  hobUNKNOWN = 249
  hplUNDERLINE = 250
  hplWORDHYPERLINK = 251
  htBUTTON = 252
  htFANCYTILE = 253
  HTMLDiv = 254
  HTMLInput = 255
  HTMLINPUTELEM_SUBMIT = 256
  HTMLOption = 257
  HTMLRadio = 258
  HTMLSelect = 259
  htMULTILINEEDIT = 260
  htSUBMITBUTTON = 261
  htTEXTFIELD = 262
  Image = 263
  ImageElement_IncludingClickHotSpots = 264
  InputElement_Image = 265
  LabelElement = 266
  LabelOnly = 267
  Link = 268
  netOPTIONBUTTON = 269
  None = 270
  NotSet = 271
  ParagraphElement = 272
  PDHTE_ANCHOR = 273
  PDHTE_TABLE = 274
  PDHTE_TEXT = 275
  RadioButton = 276
  SelectElement = 277
  SelectOption_OptionElem = 278
  SpanElement_As_TableCellInnerSection = 279
  SpanElement_IncludingSpanElem_AsInnerSection = 280
  TextBox_Email = 281
  TextBox_MultiLine = 282
  TextBox_Number = 283
  TextBox_Password = 284
  TextBox_Search = 285
  TextBox_SingleLine = 286
  TextList_ListItemsAndTermNameDesc = 287
  Unknown = 288
  ' Other names the parts use for the members above; each reads back as that member.
  HTMLAnchor = Anchor
  HTMLButton = Button
  HTMLCheckbox = hetCHECKBOX
  HTMLImage = Image
  HTMLLabel = Label
  HTMLSpan = Span
  hetSUBSCRIPT = Subscript
  HTMLTextarea = TextArea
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
  ' Meanings the parts name that the members above did not hold.
  ceIPv4 = 2
  gintIPAddressType_Local = 3
  gintIPAT_Private = 4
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
  ' Meanings the parts name that the members above did not hold.
  CMBXELEMTYPE_ButtonEllipsis = 5
  CMBXELEMTYPE_ComboBoxSelectFldHidden = 6
  CMBXELEMTYPE_NonEditableTextBox = 7
  CMBXELEMTYPE_UNDEFINED = 8
  gintITI_DYNAMIC_CB_ELEMTYPE_NONEDITABLE_TEXTBOX = 9
End Enum

Public Enum genmITIDynamicTextboxElemType
  Unknown = 0
  NonEditableTextbox = 1
  EditableTextbox = 2
  EllipsisButton = 3
  SelectComboBox = 4
  ' Meanings the parts name that the members above did not hold.
  TXTBOXELEMTYPE_ButtonEllipsis = 5
  TXTBOXELEMTYPE_ComboBoxSelectFldHidden = 6
  TXTBOXELEMTYPE_EditableTextBox = 7
  TXTBOXELEMTYPE_NonEditableTextBox = 8
  TXTBOXELEMTYPE_UNDEFINED = 9
End Enum

Public Enum genmImagePreviewSpeed
  Unknown = 0
  NA = 1
  None = 2
  Fast = 3
  Medium = 4
  Slow = 5
  VerySlow = 6
  ' Meanings the parts name that the members above did not hold.
  enmImagePreviewSpeed_Fastest = 7
  enmImagePreviewSpeed_NoImagePreview = 8
  enmImagePreviewSpeed_Slower = 9
  enmImagePreviewSpeed_Slowest = 10
  enmImagePreviewSpeedNormal = 11
  img_ImagePreviewSpeedFast = 12
  Instant = 13
  ' Other names the parts use for the members above; each reads back as that member.
  genmImagePreviewSpeedFastest = enmImagePreviewSpeed_Fastest
  Normal = enmImagePreviewSpeedNormal
  enmImagePreviewSpeed_Fast = Fast
  enmImagePreviewSpeed_Slow = Slow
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
  ' Meanings the parts name that the members above did not hold.
  excel = 12
  FTP = 13
  genmItemsToSearch_Button = 14
  genmItemsToSearch_ControlProperties = 15
  genmItemsToSearch_ControlsMsgBoxesPromptsInputsOutputs = 16
  genmItemsToSearch_Function = 17
  genmItemsToSearch_FunctionsAndScripts = 18
  genmItemsToSearch_ItemDescriptions = 19
  genmItemsToSearch_ItemNames = 20
  genmItemsToSearch_Library = 21
  genmItemsToSearch_ObjectNames = 22
  genmItemsToSearch_Script = 23
  gintCURRENT_TASK = 24
  gintDATA_TABLE_FIELDS = 25
  gintEMAIL = 26
  gintFUNCTIONS_FOR_EMAILS = 27
  gintNONE = 28
  gintNUNIT_FUNCTIONS = 29
  gintOBJECTS_WINDOW_PAGES = 30
  gintPS_LIBRARY_FUNCTIONS = 31
  gintSAP_CONNECTIONS = 32
  gintUNITS = 33
  gintUNKNOWN_ITEM_TO_SEARCH = 34
  gintUSER_FUNCTIONS = 35
  Logs = 36
  menmAllItems = 37
  NWCs = 38
  Objects = 39
  Passwords = 40
  PDF = 41
  SearchHandler_ScopeProjectOnly = 42
  SearchHandler_ScopeTaskOnly = 43
  Slack = 44
  Sqls = 45
  ' Other names the parts use for the members above; each reads back as that member.
  Email = gintEMAIL
  gintTASKS = Tasks
  genmItemsToSearch_Variables = Variables
  gintVARIABLES = Variables
End Enum

Public Enum genmJoinImagesType
  Unknown = 0
  JoinToBottom = 1
  JoinToLeftSide = 2
  JoinToRightSide = 3
  JoinToTop = 4
  ' Meanings the parts name that the members above did not hold.
  Append = 5
  btyCopy = 6
  genmJoinImagesType_BELOW = 7
  genmJoinImagesType_LEFT_SIDE = 8
  genmJoinImagesType_RIGHT_SIDE = 9
  genmJoinImagesType_TOP = 10
  Prepend = 11
  PrependHorizontal = 12
  PrependVertical = 13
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
  ' Meanings the parts name that the members above did not hold.
  genmKnownFolder_ApplicationData = 107
  genmKnownFolder_Documents = 108
  genmKnownFolder_Fonts = 109
  Music = 110
  Pictures = 111
  Videos = 112
  ' Other names the parts use for the members above; each reads back as that member.
  genmKnownFolder_LocalAppData = LocalAppData
  genmKnownFolder_Music = Music
  genmKnownFolder_Pictures = Pictures
  genmKnownFolder_Videos = Videos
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

  ' Meanings the parts name that the members above did not hold.
  meADD_CHK_SCREEN = 9008
  meADD_NEXT_SCRIPT = 9009
  meADD_POS_CURSOR = 9010
  meAUTOLOAD_VARS = 9011
  meBEEP_CTL_KEY_STOP = 9012
  meBEEP_SCRPT_FIN = 9013
  meBEEP_SCRPT_WAIT = 9014
  meCHK_SCREEN_LEN = 9015
  meCLR_INP_INHIB = 9016
  meDb_Report_Font_Bold = 9017
  meDb_Report_Font_Italic = 9018
  meDb_Report_Font_Name = 9019
  meDb_Report_Font_Size = 9020
  meDbase_Path = 9021
  meDBase_Type = 9022
  meDEF_DATE_FORMAT = 9023
  meDEF_DATE_SEP = 9024
  meDOUBLE_CLICK = 9025
  meFIELD_EXIT = 9026
  meFIELDNAMES_IN_FRST_REC = 9027
  meFields_Used_Font_Bold = 9028
  meFields_Used_Font_Italic = 9029
  meFields_Used_Font_Name = 9030
  meFields_Used_Font_Size = 9031
  meNEG_FORMAT = 9032
  meNone = 9033
  meNUM_VARS = 9034
  mePAUSE_LEN = 9035
  mePrint_Script_Font_Bold = 9036
  mePrint_Script_Font_Italic = 9037
  mePrint_Script_Font_Name = 9038
  mePrint_Script_Font_Size = 9039
  mePrnt_Screen_Font_Bold = 9040
  mePrnt_Screen_Font_Italic = 9041
  mePrnt_Screen_Font_Name = 9042
  mePrnt_Screen_Font_Size = 9043
  mePROJECT_PATH = 9044
  meREM_ADD_NEXT_SCRPT = 9045
  meREM_CALC = 9046
  meREM_CHK_SCRN = 9047
  meREM_CLR_LOG_TXT = 9048
  meREM_DEL_SCRPT = 9049
  meREM_MARK_UNMARK = 9050
  meREM_POS_CURSOR = 9051
  meREM_POS_RELATIVE = 9052
  meREM_SAVE_BEF_CLOSE = 9053
  meREM_SEND_NOW = 9054
  meREM_SEND_WOUT_CLR = 9055
  meREM_SET_MARK = 9056
  meREM_STOP_RUN = 9057
  meREPORT_PATH = 9058
  meRETRY_CHK_SCREEN = 9059
  mERETRY_CHK_SCREEN_TIME = 9060
  mERETRY_CHK_SCREEN_TIME_INTERVAL = 9061
  mERETRY_CHK_SCREEN_WAIT_FOR_REDRAW = 9062
  meRETRY_SCRPT_SRCH = 9063
  meRETRY_SCRPT_SRCH_MAX_TIME = 9064
  meRETRY_SCRPT_SRCH_TIME_INTERVAL = 9065
  meRETRY_SCRPT_SRCH_WAIT_FOR_REDRAW = 9066
  meRPM_CALC_OPT = 9067
  meRPM_RECS = 9068
  meRUN_DELAY = 9069
  meRUN_SPEED = 9070
  meSAVEVARSWFOLDER = 9071
  meScript_Path = 9072
  meSHOW_ALL_KEYS = 9073
  meSHOW_DAILY_TIP = 9074
  meSHOW_FIELDNAME_TIPS = 9075
  meSHOW_GREEN_BAR = 9076
  meSHOW_ICONS_IN_LIST = 9077
  meSHOW_SCRIPTITEM_TIPS = 9078
  meSLI_IMAGE = 9079
  meSORT_ORDER = 9080
  meSummary_Report_Font_Bold = 9081
  meSummary_Report_Font_Italic = 9082
  meSummary_Report_Font_Name = 9083
  meSummary_Report_Font_Size = 9084
  meTemplate_PATH = 9085
  meTRIM_EXCEL_TXT_FLDS = 9086
  meUNISYS_ENTER = 9087
  meUNISYS_ENTER_MAX_TIME = 9088
  meUSE_VAR_NICKS_FOR_CSV = 9089
  meVIEW_DB_CENTER = 9090
  meVIEW_SCRIPT_CENTER = 9091
  meY2K_PIVOT_DATE = 9092
  pleAutoCloseEmulator = 9093
  pleAutoStartEmulator = 9094
  pleConnectOnStart = 9095
  pleDatabaseFilter = 9096
  pleDatabaseFilterFont = 9097
  pleDatabaseFilterTextBold = 9098
  pleDatabaseFilterTextItalic = 9099
  pleDatabaseFilterTextSize = 9100
  pleDatabaseNameFont = 9101
  pleDatabaseNameTextBold = 9102
  pleDatabaseNameTextItalic = 9103
  pleDatabaseNameTextSize = 9104
  pleDateFormatIndex = 9105
  pleDateSeparator = 9106
  pleDefaultDate = 9107
  pleDefaultStartsNewToolbarRow = 9108
  pleDefaultSystemToolbar = 9109
  pleDefaultToolbarPosition = 9110
  pleDesktopEnabled = 9111
  pleDesktopKeyDelay = 9112
  pleDesktopKeyInterval = 9113
  pleDesktopShowCursor = 9114
  pleDockOnClose = 9115
  pleEmulatorCount = 9116
  pleEmulatorCountTitle = 9117
  pleEmulatorEnabled = 9118
  pleEmulatorKey = 9119
  pleEmulatorKeyDelay = 9120
  pleEmulatorName = 9121
  pleExportPath = 9122
  pleHandheldBeepOnScan = 9123
  pleHandheldEnabled = 9124
  pleHandheldKeyDelay = 9125
  pleHandheldKeyInterval = 9126
  pleHandheldShowCursor = 9127
  pleHandheldTimeout = 9128
  pleKeyMappingIndex = 9129
  pleMessageDisplaySeconds = 9130
  pleMessageFadeSeconds = 9131
  pleMessagePlaySound = 9132
  pleMessagePosition = 9133
  pleMessageRequireClick = 9134
  pleMessageShowIcon = 9135
  pleMessageShowTitle = 9136
  pleMessageStyle = 9137
  pleMessageTextBold = 9138
  pleMessageTextFont = 9139
  pleMessageTextItalic = 9140
  pleMessageTextSize = 9141
  pleMessageTopMost = 9142
  pleMouseWheelEnabled = 9143
  pleMouseWheelInterval = 9144
  pleMouseWheelInvert = 9145
  pleMouseWheelPickup = 9146
  pleMouseWheelPresent = 9147
  pleOpenPath = 9148
  plePrintPath = 9149
  pleSavePath = 9150
  pleShowMessageDatabaseAddNew = 9151
  pleShowMessageDatabaseFilter = 9152
  pleShowMessageDatabaseFindFirstRecord = 9153
  pleShowMessageDatabaseGotoNumber = 9154
  pleShowMessageDatabaseOpen = 9155
  pleShowMessageDatabaseSearch = 9156
  pleShowMessageDatabaseSearchInProgress = 9157
  pleShowMessageDatabaseSearchNextRecord = 9158
  pleShowMessageEmulatorAutoClose = 9159
  pleShowMessageEmulatorAutoStart = 9160
  pleShowMessageEmulatorConnected = 9161
  pleShowMessageSyncedSwitchBack = 9162
  pleShowMessageSyncedSwitchTo = 9163
  pleStartsNewToolbarRow = 9164
  pleSyncSwitchBack = 9165
  pleSyncSwitchTo = 9166
  pleSystemToolbar = 9167
  pleTextString = 9168
  pleTextStringFont = 9169
  pleTextStringTextBold = 9170
  pleTextStringTextItalic = 9171
  pleTextStringTextSize = 9172
  pleToolbar = 9173
  pleToolbarBtn = 9174
  pleToolbarBtnPosition = 9175
  pleToolbarPosition = 9176
  pleToolbarTextBold = 9177
  pleToolbarTextFont = 9178
  pleToolbarTextItalic = 9179
  pleToolbarTextSize = 9180
  pleToolbarVisible = 9181
  pleWindowHeight = 9182
  pleWindowLeft = 9183
  pleWindowTop = 9184
  pleWindowWidth = 9185
  pleWorkingPath = 9186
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
  ' Meanings the parts name that the members above did not hold.
  enmLicenseTypeEnterprise = 5
  enmLicenseTypeLoggedIn = 6
  enmLicenseTypeNone = 7
  enmLicenseTypeSingle = 8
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
  ' Meanings the parts name that the members above did not hold.
  CSVFileList = 5
  FFList = 6
  FixedWidthFileList = 7
  genmListType_CSV = 8
  genmListType_FileFolder = 9
  genmListType_FixedWidth = 10
  genmListType_OrderList = 11
  genmListType_Text = 12
  gintLIST_STATIC = 13
  TextFileList = 14
End Enum

Public Enum genmLocalBrowserStatus
  Uninitialized = 0
  DetectedOtherEvent = 1
  DocumentComplete = 2
  FinalProgressChange = 3
  Handled = 4
  ' Meanings the parts name that the members above did not hold.
  Idle = 5
End Enum

Public Enum genmLockType
  Unknown = 0

  StopScript = 1
  ContinueRunningScript = 2
  ' Meanings the parts name that the members above did not hold.
  genmLockType_CONTINUE_TASK = 3
  genmLockType_STOP_TASK = 4
  genmLockTypeLock = 5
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
  ' Meanings the parts name that the members above did not hold.
  genmLoopEndAtValue = 3
  leaLastRecord = 4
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
  ' Meanings the parts name that the members above did not hold.
  genmLoopGoToType_GO_AHEAD = 8
  genmLoopGoToType_GO_BACK = 9
  genmLoopGoToType_GO_TO_FIRST_LOOP = 10
  genmLoopGoToType_GO_TO_LAST_LOOP = 11
  genmLoopGoToType_GO_TO_LOOP = 12
  genmLoopGoToType_GO_TO_NEXT_LOOP = 13
  genmLoopGoToType_GO_TO_PREVIOUS_LOOP = 14
End Enum

Public Enum genmLoopStartAt
  Beginning = 1
  Specified = 2
  ' Meanings the parts name that the members above did not hold.
  genmLoopStartAtValue = 3
  lsaFirstRecord = 4
End Enum

Public Enum genmLoopType
  Unknown = 0

  Specified = 1
  Unlimited = 2
  List = 3
  ' Meanings the parts name that the members above did not hold.
  ftLoopNone = 4
  genmLoopType_FILEFOLDERLIST = 5
  genmLoopType_FOREVER = 6
  genmLoopType_SPECIFICAMOUNT = 7
  genmLoopTypeAlways = 8
  genmLoopTypeCounter = 9
  lptRecords = 10
  ' Other names the parts use for the members above; each reads back as that member.
  ftLoopList = List
  genmLoopTypeList = List
  gintLOOP_LIST = List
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
  ' Meanings the parts name that the members above did not hold.
  BestMatch_UseLevensteinAlgorithm = 4
  CONTAINS = 5
  enmMatchComparisonMethod_Exact = 6
  enmMatchComparisonMethod_LeadingChars = 7
  enmMatchComparisonMethod_TrailingChars = 8
  giMATCHCOMPARISON_BESTMATCH = 9
  gintMatchBestSubString = 10
  gMCMDirectComparison = 11
  gMCMStartsWith = 12
  MatchingFrontChars = 13
  MatchingTrailingChars = 14
  PartialMatch = 15
End Enum

Public Enum genmMenuType
  Unknown = 0

  FullMenu = 1     '(CAPTION, TOP-LEVEL MENUITEMS, ALL SUBMENUITEMS FOR ANY EXPANDED MENUITEMS)
  SystemMenuBar = 2  '(ICON, CAPTION, MINIMIZE, MAXIMIZE, RESTORE, CLOSE))
  MenuBar = 3      '(TOP-LEVEL MENUITEMS, ALL SUBMENUITEMS FOR ANY EXPANDED MENUITEMS)
  PopupMenu = 4
  ' Meanings the parts name that the members above did not hold.
  genmMenuTypeDefault = 5
  Paste_ = 6
  Popup = 7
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
  ' Meanings the parts name that the members above did not hold.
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
  genmMonthTotalCurrentWeekDays = 25
  genmMonthTotalCurrentWeekEndDays = 26
  genmMonthTotalCurrentWeeks = 27
  genmMonthTotalCurrentWholeWeeks = 28
  genmMonthTotalNextWeekDays = 29
  genmMonthTotalNextWeekEndDays = 30
  genmMonthTotalNextWeeks = 31
  genmMonthTotalNextWholeWeeks = 32
  genmMonthTotalPreviousWeekDays = 33
  genmMonthTotalPreviousWeekEndDays = 34
  genmMonthTotalPreviousWeeks = 35
  genmMonthTotalPreviousWholeWeeks = 36
End Enum

Public Enum genmMouseButton
  Unknown = 0
  LeftButton = 1
  RightButton = 2
  MiddleButton = 3
  ' Meanings the parts name that the members above did not hold.
  genmMouseButton_LEFT = 4
  genmMouseButton_MIDDLE = 5
  genmMouseButton_RIGHT = 6
  mbuLeft = 7
  ' Other names the parts use for the members above; each reads back as that member.
  MouseButtonLeft = genmMouseButton_LEFT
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
  ' Meanings the parts name that the members above did not hold.
  Decrease = 5
  [End] = 6
  genmMoveCursorHorizontalChange_FIRST_COLUMN = 7
  genmMoveCursorHorizontalChange_LAST_COLUMN = 8
  genmMoveCursorHorizontalChange_NONE = 9
  Home = 10
  Increase = 11
  ' Other names the parts use for the members above; each reads back as that member.
  genmMoveCursorHorizontalChange_LEFT = MoveLeft
  genmMoveCursorHorizontalChange_RIGHT = MoveRight
End Enum

Public Enum genmMoveCursorMoveType
  MoveToTarget = 1
  MoveRelativeToTarget = 2
  ' Meanings the parts name that the members above did not hold.
  genmMoveCursorMoveType_EXACT_POS = 3
  genmMoveCursorMoveType_RELATIVE_POS = 4
  RelativePosition = 5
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
  ' Meanings the parts name that the members above did not hold.
  Decrease = 5
  [End] = 6
  genmMoveCursorVerticalChange_FIRST_ROW = 7
  genmMoveCursorVerticalChange_LAST_ROW = 8
  Home = 9
  Increase = 10
  ' Other names the parts use for the members above; each reads back as that member.
  genmMoveCursorVerticalChange_DOWN = MoveDown
  genmMoveCursorVerticalChange_UP = MoveUp
End Enum

Public Enum genmMoveHighlight
  NoChange = 0
  First = 1
  Last = 2
  Up = 3
  Down = 4
  Left = 5
  Right = 6
  ' Meanings the parts name that the members above did not hold.
  ColNum_MoveLeft = 7
  ColNum_MoveRight = 8
  genmMoveHighlightFirstCol = 9
  genmMoveHighlightFirstRow = 10
  genmMoveHighlightLastCol = 11
  genmMoveHighlightLastRow = 12
  genmMoveHighlightSame = 13
  mhlDown = 14
  RowNum_MoveDown = 15
  RowNum_MoveUp = 16
  ' Other names the parts use for the members above; each reads back as that member.
  genmMoveHighlightDown = Down
  gintMOVEHIGHLIGHT_DOWN = Down
  gintMOVEHIGHLIGHT_FIRST = First
  gintMOVEHIGHLIGHT_LAST = Last
  genmMoveHighlightLeft = Left
  gintMOVEHIGHLIGHT_LEFT = Left
  gintMOVEHIGHLIGHT_NOCHANGE = NoChange
  genmMoveHighlightRight = Right
  gintMOVEHIGHLIGHT_RIGHT = Right
  genmMoveHighlightUp = Up
  gintMOVEHIGHLIGHT_UP = Up
End Enum

Public Enum genmMoveMouseType
  Unknown = 0

  MoveToTarget = 1
  MoveToScreenPos = 2
  MoveRelativeToCurrentPos = 3
  ' Meanings the parts name that the members above did not hold.
  genmMoveMouseType_AT_POS = 4
  genmMoveMouseType_AT_TARGET = 5
  genmMoveMouseType_RELATIVE_POS = 6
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
  ' Meanings the parts name that the members above did not hold.
  genmMoveWindowLocation_BOTTOMLEFTCORNER = 14
  genmMoveWindowLocation_BOTTOMRIGHTCORNER = 15
  genmMoveWindowLocation_CENTER = 16
  genmMoveWindowLocation_CENTER_BOTTOM = 17
  genmMoveWindowLocation_CENTER_LEFT = 18
  genmMoveWindowLocation_CENTER_RIGHT = 19
  genmMoveWindowLocation_CENTER_TOP = 20
  genmMoveWindowLocation_SPECIFIC_POS = 21
  genmMoveWindowLocation_TOPLEFTCORNER = 22
  genmMoveWindowLocation_TOPRIGHTCORNER = 23
  mwlLeft = 24
  ' Other names the parts use for the members above; each reads back as that member.
  genmMoveWindowLocation_BOTTOMMIDDLE = BottomMiddle
  genmMoveWindowLocation_LEFTMIDDLE = LeftMiddle
  genmMoveWindowLocation_RIGHTMIDDLE = RightMiddle
  genmMoveWindowLocation_TOPMIDDLE = TopMiddle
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
  ' Meanings the parts name that the members above did not hold.
  mmrCancel = 8
  mmrOK = 9
  ' Other names the parts use for the members above; each reads back as that member.
  genmMsgBoxResultYes = Yes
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
  ' Meanings the parts name that the members above did not hold.
  genmMultiSelectAction_Color = 16
  genmMultiSelectAction_Disabled = 17
  genmMultiSelectAction_Locked = 18
  genmMultiSelectActionMakeInactive = 19
  genmMultiSelectActionSetEmulatorConnectionID = 20
  genmMultiSelectActionSetFtpConnectionID = 21
  genmMultiSelectActionSetPdfConnectionID = 22
  genmMultiSelectActionSetWorkbookID = 23
  ' Other names the parts use for the members above; each reads back as that member.
  genmMultiSelectAction_Breakpoint = Breakpoint
  genmMultiSelectActionBreakpoint = Breakpoint
  genmMultiSelectActionChangeColor = ChangeColor
  genmMultiSelectActionCopy = Copy
  genmMultiSelectActionCut = Cut
  genmMultiSelectActionDelete = Delete
  genmMultiSelectActionInsert = Insert
  genmMultiSelectActionLock = Lock
  genmMultiSelectActionMoveDown = MoveDown
  genmMultiSelectActionMoveUp = MoveUp
  genmMultiSelectActionPaste = Paste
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
  ' Meanings the parts name that the members above did not hold.
  genmMuteUnmuteType_TOGGLE = 3
  MuteSound = 4
  ' Other names the parts use for the members above; each reads back as that member.
  genmMuteUnmuteType_MUTE = Mute
  genmMuteUnmuteType_UNMUTE = Unmute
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
  ' Meanings the parts name that the members above did not hold.
  genmNavigateWebType_SPECIFIC = 5
  gintNAVIGATEWEB_ABSOLUTEURL = 6
  gintNAVIGATEWEB_BACK = 7
  gintNAVIGATEWEB_FWD = 8
  gintNAVIGATEWEB_HOMEPAGE = 9
  NavigateDocExisting = 10
  ' Other names the parts use for the members above; each reads back as that member.
  genmNavigateWebType_HOME = Home
  genmNavigateWebType_NEXT = [Next]
  genmNavigateWebType_PREVIOUS = Previous
  genmNavigateWebType_REFRESH = Refresh
  gintNAVIGATEWEB_REFRESH = Refresh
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
  ' Meanings the parts name that the members above did not hold.
  genmNextDay_Friday = 10
  genmNextDay_Monday = 11
  genmNextDay_NextSundayFromTomorrow = 12
  genmNextDay_Sunday = 13
  genmNextDay_Thursday = 14
  genmNextDay_Tuesday = 15
  genmNextDay_Wednesday = 16
  NextDayAbbreviation = 17
  NextDayDate = 18
  NextDayName = 19
  ' Other names the parts use for the members above; each reads back as that member.
  NextWeekDayAbbreviation = WeekDayAbbreviation
  NextWeekDayDate = WeekDayDate
  NextWeekDayName = WeekDayName
  NextWeekendDayAbbreviation = WeekendDayAbbreviation
  NextWeekendDayDate = WeekendDayDate
  NextWeekendDayName = WeekendDayName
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
  ' Meanings the parts name that the members above did not hold.
  genmObjectTypeApp_Info = 6
  genmObjectTypeMenuItem = 7
  genmObjectTypePackageAction = 8
  genmObjectTypePackageButton = 9
  IntegrationPkg = 10
  ' Other names the parts use for the members above; each reads back as that member.
  genmObjectTypeIntegrationPackage = IntegrationPackage
End Enum

Public Enum genmObject_Property_Table
  Bln = 1
  Dbl = 2
  Lng = 3
  Str = 4
  [Date] = 5
  Img = 6
  ' Meanings the parts name that the members above did not hold.
  BOOLEAN_PROPERTY_TABLE = 7
  DATE_PROPERTY_TABLE = 8
  DOUBLE_PROPERTY_TABLE = 9
  gco_Action = 10
  gco_Task = 11
  genmCommon_Property_Table = 12
  genmMain_Property_Table = 13
  genmMeta_Property_Table = 14
  genmObject_Property_Table_GenericBooleanProperty = 15
  genmObject_Property_Table_GenericLongProperty = 16
  genmObject_Property_Table_GenericStringProperty = 17
  IMAGE_PROPERTY_TABLE = 18
  LONG_PROPERTY_TABLE = 19
  mObjectProperty = 20
  STRING_PROPERTY_TABLE = 21
End Enum

Public Enum genmOpMode
  Interactive = 0
  DDE = 1
  Silent = 2
  ' Meanings the parts name that the members above did not hold.
  AutomationStudio = 3
  ceExact = 4
  Edit = 5
  enm_Front_Office = 6
  eOM_Background = 7
  eOM_Default = 8
  gintOPMODE_WORKBENCH = 9
  menmUserMode = 10
  None = 11
  NORMAL = 12
  RunOnly = 13
  ' Other names the parts use for the members above; each reads back as that member.
  eOM_DDE = DDE
  enumNone = None
  genmOpMode_None = None
  OpModeNormal = NORMAL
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
  ' Meanings the parts name that the members above did not hold.
  gOS_VistaX64 = 20
  gOS_VistaX86 = 21
  gOS_Win7x64 = 22
  Mac = 23
  opsWindows10 = 24
  opsWindows7 = 25
  opsWindows8 = 26
  UNDEFINED = 27
  Win10 = 28
  Win2k = 29
  Win2k3 = 30
  Win32S = 31
  Win8_1 = 32
  Win9x = 33
  WinNT = 34
  WinNT4 = 35
  WinVista = 36
  WINXP_or_LATER = 37
End Enum

Public Enum genmOperatingSystemBitness
  Unknown = 0
  Bit32 = 1
  Bit64 = 2
  ' Meanings the parts name that the members above did not hold.
  enum32BIt = 3
  enum64BIt = 4
  genmWindowsBitness_32 = 5
  genmWindowsBitness_64 = 6
  giSYSBITNESS_32Bit = 7
  giSYSBITNESS_64Bit = 8
  m32Bit = 9
  m64Bit = 10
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
  ' Meanings the parts name that the members above did not hold.
  Unknown = 4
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
  ' Meanings the parts name that the members above did not hold.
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
  ' Other names the parts use for the members above; each reads back as that member.
  genmPDFDomNodeTypeTable = genmPDFDomNodeType_Table
  genmPDFDomNodeType_Signature = genmPDFDomNodeTypeSignature
  genmPDFDomNodeType_TextField = genmPDFDomNodeTypeTextField
  genmPDFDomNodeType_Invalid = INVALID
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
  ' Meanings the parts name that the members above did not hold.
  enmNone = 4
  genmPackageActionType_Submodule = 5
  PackageActType_LaunchURL = 6
  PackageActType_RunApp = 7
  PackageActType_RunTask = 8
  paLaunchApp = 9
  paLaunchURL = 10
  paRunTask = 11
  ' Other names the parts use for the members above; each reads back as that member.
  enmLaunchApplication = LaunchApplication
  enmLaunchURL = LaunchURL
  enmRunTask = RunTask
End Enum

Public Enum genmPackageButtonLocation
  Unknown = 0

  Titlebar = 1
  ClientArea = 2
  MenuBar = 3
  StatusBar = 4
  ' Meanings the parts name that the members above did not hold.
  genmPackageButtonLocation_empty = 5
End Enum

Public Enum genmPackageButtonStyle
  Unknown = 0

  Standard = 1
  Custom = 2
  ' Meanings the parts name that the members above did not hold.
  BtnStyle_IconAndText = 3
  genmPackageButtonStyle_empty = 4
End Enum 'genmPackageButtonStyle

Public Enum genmPackageButtonType
  Unknown = 0

  HotButton = 1
  MenuButton = 2
  ' Meanings the parts name that the members above did not hold.
  btButtonAction = 3
  btMenu = 4
  BtnType_HotButton = 5
  BtnType_MenuButton = 6
  genmPackageButtonType_empty = 7
End Enum 'genmPackageButtonType

Public Enum genmPackageMenuItemType
  Unknown = 0

  Action = 1
  Divider = 2
  Parent = 3
  ' Meanings the parts name that the members above did not hold.
  Enum_Empty_Item = 4
  genmPackageMenuItemType_Empty = 5
  MenuItemType_MenuItem = 6
  MenuItemType_Separator = 7
  MenuItemType_SubMenuItem = 8
  RegularMenuItem = 9
  SubMenuItem = 10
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
  ' Meanings the parts name that the members above did not hold.
  genmPackagePresetIcon_FTLogo = 64
  genmPackagePresetIcons_Empty = 65
  Icon_0 = 66
  None = 67
  [Nothing] = 68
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
  ' Meanings the parts name that the members above did not hold.
  genmImageType_ALL = 116
  genmImageType_BOTTOM = 117
  genmImageType_LEFT = 118
  genmImageType_LEFT_BOTTOM = 119
  genmImageType_LEFT_RIGHT = 120
  genmImageType_LEFT_RIGHT_BOTTOM = 121
  genmImageType_LEFT_RIGHT_TOP = 122
  genmImageType_RIGHT = 123
  genmImageType_RIGHT_BOTTOM = 124
  genmImageType_RIGHT_TOP = 125
  genmImageType_TOP = 126
  genmImageType_TOP_BOTTOM = 127
  genmImageType_TOP_BOTTOM_LEFT = 128
  genmImageType_TOP_BOTTOM_LEFT_RIGHT = 129
  genmImageType_TOP_BOTTOM_RIGHT = 130
  genmImageType_TOP_LEFT = 131
  Height = 132
  HeightLeft = 133
  HeightTop = 134
  HeightWidthAnamorphic = 135
  HeightWidthAspect = 136
  NinetyDegrees = 137
  None = 138
  TopBottom = 139
  TopLeft = 140
  TopRight = 141
  TopTop = 142
  Width = 143
  WidthLeft = 144
  WidthRight = 145
  ' Other names the parts use for the members above; each reads back as that member.
  Bottom = PadBottom
  Left = PadLeft
  Right = PadRight
  Top = PadTop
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
  ' Meanings the parts name that the members above did not hold.
  AnyParameter = 6
  BooleanParameter = 7
  CharacterParameter = 8
  genmParameterTypeBool = 9
  genmParameterTypeNumeric = 10
  genmParameterTypeVariant = 11
  intPARAM_BOOLEAN = 12
  intPARAM_NUMERIC = 13
  intPARAM_STRING = 14
  NumericParameter = 15
  ptString = 16
  ' Other names the parts use for the members above; each reads back as that member.
  genmParameterTypeString = ptString
End Enum

Public Enum genmPdfApp
  Unknown = 0
  AdobeAcrobat = 1
  AdobeReader = 2
  ' Meanings the parts name that the members above did not hold.
  genmPdfApp_Acrobat = 3
  genmPdfApp_AcroRead32 = 4
  genmPdfApp_Reader = 5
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
  ' Meanings the parts name that the members above did not hold.
  pcaVerizon = 14
  ' Other names the parts use for the members above; each reads back as that member.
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
  genmPhoneCarrier_VirginMobile = VirginMobile
End Enum

Public Enum genmPhoneCarrierRegion
  Unknown = 0
  USA = 1
  ' Meanings the parts name that the members above did not hold.
  genmPhoneCarrierRegion_US = 2
  ' Other names the parts use for the members above; each reads back as that member.
  genmPhoneCarrierRegion_Unknown = Unknown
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
  ' Meanings the parts name that the members above did not hold.
  canTopLeft = 10
End Enum

Public Enum genmPixelExistsColorType
  Unknown = 0

  Color = 1
  BW = 2
  ' Meanings the parts name that the members above did not hold.
  BlackandWhite = 3
  pctSimilar = 4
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
  ' Meanings the parts name that the members above did not hold.
  [Boolean] = 10
  eIntegerPref = 11
  eptNumber = 12
  genmPrefDataType_Bool = 13
  genmPrefDataType_Byte = 14
  genmPrefDataType_Date = 15
  genmPrefDataType_Double = 16
  genmPrefDataType_Short = 17
  genmPrefDataType_Single = 18
  genmPrefDataType_String = 19
  pldtBoolean = 20
  pldtByte = 21
  pldtDate = 22
  pldtDouble = 23
  pldtInteger = 24
  pldtShort = 25
  pldtSingle = 26
  pldtString = 27
  ' Other names the parts use for the members above; each reads back as that member.
  genmPrefDataType_Int = Int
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
  ' Meanings the parts name that the members above did not hold.
  genmPreviousDay_Friday = 10
  genmPreviousDay_Monday = 11
  genmPreviousDay_PreviousSundayFromYesterday = 12
  genmPreviousDay_Sunday = 13
  genmPreviousDay_Thursday = 14
  genmPreviousDay_Tuesday = 15
  genmPreviousDay_Wednesday = 16
  PreviousDayAbbreviation = 17
  PreviousDayDate = 18
  PreviousDayName = 19
  ' Other names the parts use for the members above; each reads back as that member.
  PreviousWeekDayAbbreviation = WeekDayAbbreviation
  PreviousWeekDayDate = WeekDayDate
  PreviousWeekDayName = WeekDayName
  PreviousWeekendDayAbbreviation = WeekendDayAbbreviation
  PreviousWeekendDayDate = WeekendDayDate
  PreviousWeekendDayName = WeekendDayName
End Enum

Public Enum genmProduct
  Unknown = 0
  FoxtrotAdministrator = 1
  FoxtrotLegacy = 2
  Foxtrot = 3
  FoxtrotExtender = 4
  FoxtrotAT = 5
  FoxBot = 6
  ' Meanings the parts name that the members above did not hold.
  CRM = 7
  FOXTROTBOTV = 8
  FOXTROTX = 9
  FTAT = 10
  FTBase = 11
  FTLE = 12
  Laser = 13
  ProductFTO = 14
  ProductFTX = 15
  ProductLE = 16
  PTP1828 = 17
  ' Other names the parts use for the members above; each reads back as that member.
  enmProduct_FoxtrotExtender = FoxtrotExtender
  FTO = ProductFTO
  FTX = ProductFTX
End Enum

Public Enum genmProductVersionUpdate
  Unknown = 0
  ServerUnreachable = 1
  CurrentVersion = 2
  MinorUpdateAvailable = 3
  MajorUpdateAvailable = 4
  UnsupportedVersion = 5
  ' Meanings the parts name that the members above did not hold.
  gintOpenNewerOfficialVersion = 6
  None = 7
End Enum

Public Enum genmProfileType
  ''' <summary>
  ''' Unknown is -1, so a field that is never set reads as SystemAccount (0).
  ''' </summary>
  Unknown = -1
  SystemAccount = 0
  StandardProfile = 1
  ActiveDirectoryProfile = 2
  ' Meanings the parts name that the members above did not hold.
  App_User = 3
  App_User_AD = 4
  enmProfileType_Standard = 5
  GroupProfileType = 6
  ptSystem = 7
  ptUser = 8
  ' Other names the parts use for the members above; each reads back as that member.
  System = ptSystem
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
  ' Meanings the parts name that the members above did not hold.
  BOOLEAN_DATA = 10
  DATE_DATA = 11
  DOUBLE_DATA = 12
  dtypBool = 13
  dtypByte = 14
  dtypDate = 15
  dtypDouble = 16
  dtypInt16 = 17
  dtypInt32 = 18
  dtypObject = 19
  dtypSingle = 20
  dtypString = 21
  enmPropertyDataType_IsBoolean = 22
  enmPropertyDataType_IsDouble = 23
  enmPropertyDataType_IsImage = 24
  enmPropertyDataType_IsLong = 25
  enmPropertyDataType_IsString = 26
  gencPropIntegerNumber = 27
  GENM_DATA_TYPE_BOOLEAN = 28
  GENM_DATA_TYPE_FLOAT = 29
  GENM_DATA_TYPE_INTEGER = 30
  GENM_DATA_TYPE_PICTURE = 31
  genmBoolType = 32
  genmEnmType = 33
  genmStrType = 34
  giDataType_Int = 35
  LONG_DATA = 36
  PropDataTypeLong = 37
  PropDataTypeString = 38
  ptyDTBoolean = 39
  ptyDTString = 40
  STRING_DATA = 41
  VTYPE_Boolean = 42
  VTYPE_Byte = 43
  VTYPE_CHAR = 44
  VTYPE_Date = 45
  VTYPE_Integer = 46
  VTYPE_Long = 47
  VTYPE_Numeric = 48
  VTYPE_Single = 49
  ' Other names the parts use for the members above; each reads back as that member.
  GENM_DATA_TYPE_STRING = PropDataTypeString
End Enum
