''' <summary>
''' Gives each control-key combination a fixed number, in a 4000s range and a 6000s range. In the
''' 4000s, only a few lines set values and the rest count up from them, so line order there is part
''' of each key's value. In the 6000s, every value is written out. After the primary members,
''' aliases give many keys one or two further names that read as the same number.
''' </summary>
Public Enum genmTandemCtrlKeyType
   ''' <summary>
   ''' UNKNOWN is 0, well below every key code in this enum.
   ''' </summary>
   UNKNOWN
   'The following Enum members are saved in the script and have numeric values - Do not change the values.
   Alt1 = 4001
   ''' <summary>
   ''' Counts up from Alt1 at 4001: Alt2 is 4002, Alt2Keypad 4003 and Alt7 4008. A line added here
   ''' would shift everything through Alt7, but not Alt8, whose value is written out.
   ''' </summary>
   Alt2
   Alt2Keypad
   Alt3
   Alt4
   Alt5
   Alt6
   Alt7
   ''' <summary>
   ''' This explicit value skips 4009; the members after it count up from 4010.
   ''' </summary>
   Alt8 = 4010
   ''' <summary>
   ''' Alt8KeyPad is 4011, Alt9 4012 and Alt0 4013, so Alt0 follows Alt9 rather than coming first.
   ''' </summary>
   Alt8KeyPad
   Alt9
   Alt0
   AltA
   AltB
   AltBackQuote
   AltBackSlash
   ''' <summary>
   ''' AltBackSpace, at 4018, is the last member that counts on from Alt8; the next line sets its
   ''' own value.
   ''' </summary>
   AltBackSpace
   AltC = 419
   ''' <summary>
   ''' This value re-anchors the count, so the members below run up to ShiftCtrlEnd at 4142, and
   ''' inserting a member anywhere before it shifts every stored value that follows.
   ''' </summary>
   AltCloseBracket = 4020
   ''' <summary>
   ''' AltComma is 4021 and AltD is 4022. In this run, a member's value is 4020 plus its place after
   ''' AltCloseBracket.
   ''' </summary>
   AltComma
   AltD
   AltDelete
   AltDownArrow
   AltE
   AltEnd
   AltEqual
   AltEnter
   AltEnterKeypad
   AltEsc
   ''' <summary>
   ''' AltF1 to AltF12 take 4031 to 4042 in numeric order, so AltFn is 4030 plus n. AltF on its own
   ''' is not in this run; it is at 6095.
   ''' </summary>
   AltF1
   AltF2
   AltF3
   AltF4
   AltF5
   AltF6
   AltF7
   AltF8
   AltF9
   AltF10
   AltF11
   AltF12
   AltG
   AltH
   AltHome
   AltI
   AltIns
   AltJ
   AltK
   AltL
   AltLeftArrow
   AltM
   AltMinus
   AltMinusGrey
   AltN
   AltO
   AltOpenBracket
   AltP
   AltPeriod
   AltPgDn
   AltPgUp
   AltPlus
   AltQ
   AltQuote
   AltR
   AltRightArrow
   AltS
   AltScrollLock
   AltSemicolon
   AltSlash
   AltSlashKeypad
   AltStar
   ''' <summary>
   ''' AltStar (4072) comes before AltShift1 (4073), so this run is not alphabetical. AltShift1,
   ''' AltShift2 and AltShiftF1 to AltShiftF6 take 4073 to 4080; the Alt-Shift keys from F7 up exist
   ''' only as tck members in the 6000s.
   ''' </summary>
   AltShift1
   AltShift2
   AltShiftF1
   AltShiftF2
   AltShiftF3
   AltShiftF4
   AltShiftF5
   AltShiftF6
   AltT
   AltTab
   AltU
   AltUpArrow
   AltV
   AltW
   AltX
   AltY
   AltZ
   Copy
   CtrlDownArrow
   CtrlEnd
   CtrlEnter
   ''' <summary>
   ''' CtrlF1 to CtrlF12 are 4094 to 4105, so CtrlFn is 4093 plus n. CtrlF13 to CtrlF16 are tck
   ''' members at 6129 to 6132.
   ''' </summary>
   CtrlF1
   CtrlF2
   CtrlF3
   CtrlF4
   CtrlF5
   CtrlF6
   CtrlF7
   CtrlF8
   CtrlF9
   CtrlF10
   CtrlF11
   CtrlF12
   CtrlHome
   CtrlIns
   CtrlLeftArrow
   CtrlMinus
   CtrlPrtScr
   CtrlPgDn
   CtrlPgUp
   CtrlPlus
   CtrlRightArrow
   CtrlScrollLock
   CtrlSlash
   CtrlStar
   CtrlTab
   CtrlUpArrow
   ''' <summary>
   ''' Del is 4120, and its only alias is genmTandemHllapiCtrlKeyTypeDelete. CtrlDelete is not in
   ''' this run; it is at 6026.
   ''' </summary>
   Del
   EnterKeypad
   Paste
   Pause
   ShiftTab
   ''' <summary>
   ''' ShiftF1 to ShiftF12 are 4125 to 4136. ShiftEnter then takes 4137, so ShiftF13 to ShiftF16 are
   ''' 4138 to 4141, not 4137 to 4140.
   ''' </summary>
   ShiftF1
   ShiftF2
   ShiftF3
   ShiftF4
   ShiftF5
   ShiftF6
   ShiftF7
   ShiftF8
   ShiftF9
   ShiftF10
   ShiftF11
   ShiftF12
   ShiftEnter
   ShiftF13
   ShiftF14
   ShiftF15
   ShiftF16
   ShiftCtrlEnd
   '----- 7.6 -----
   'The following Enum members are saved in the script and have numeric values - Do not change the values.
   'The following used to be vksoft.vk....
   CtrlDelete = 6026
   DownArrow = 6013
   [End] = 6030
   Enter = 6032
   ''' <summary>
   ''' F1 to F16 are 6036 to 6051, so Fn is 6035 plus n. These unmodified keys are separate from
   ''' ShiftF1 and the other modified keys in the 4000s.
   ''' </summary>
   F1 = 6036
   F2 = 6037
   F3 = 6038
   F4 = 6039
   F5 = 6040
   F6 = 6041
   F7 = 6042
   F8 = 6043
   F9 = 6044
   F10 = 6045
   F11 = 6046
   F12 = 6047
   F13 = 6048
   F14 = 6049
   F15 = 6050
   F16 = 6051
   ''' <summary>
   ''' Home (6071), InsertLine (6073), PageDown (6090), PageUp (6091) and PrintScreen (6094) leave
   ''' gaps that no member of this enum fills.
   ''' </summary>
   Home = 6071
   InsertLine = 6073
   LeftArrow = 6017
   PageDown = 6090
   PageUp = 6091
   PrintScreen = 6094
   RightArrow = 6019
   UpArrow = 6023
   ''' <summary>
   ''' AltF is 6095. The members after it run consecutively from 6096 to 6135.
   ''' </summary>
   AltF = 6095
   genmNonFTClearField = 6096
   ''' <summary>
   ''' The Alt-Ctrl function keys are numbered in the text order of their names: F1 is 6097, F10 to
   ''' F16 are 6098 to 6104, F2 to F8 are 6105 to 6111, and F9 comes last at 6136. No offset maps a
   ''' key number to its value.
   ''' </summary>
   tckAltCtrlF1 = 6097
   tckAltCtrlF10 = 6098
   tckAltCtrlF11 = 6099
   tckAltCtrlF12 = 6100
   tckAltCtrlF13 = 6101
   tckAltCtrlF14 = 6102
   tckAltCtrlF15 = 6103
   tckAltCtrlF16 = 6104
   tckAltCtrlF2 = 6105
   tckAltCtrlF3 = 6106
   tckAltCtrlF4 = 6107
   tckAltCtrlF5 = 6108
   tckAltCtrlF6 = 6109
   tckAltCtrlF7 = 6110
   tckAltCtrlF8 = 6111
   tckAltF13 = 6112
   tckAltF14 = 6113
   tckAltF15 = 6114
   tckAltF16 = 6115
   ''' <summary>
   ''' Alt-Shift F10 to F16 take 6116 to 6122, and F7 to F9 take 6123 to 6125. Together with
   ''' AltShiftF1 to AltShiftF6 in the 4000s, they complete the set.
   ''' </summary>
   tckAltShiftF10 = 6116
   tckAltShiftF11 = 6117
   tckAltShiftF12 = 6118
   tckAltShiftF13 = 6119
   tckAltShiftF14 = 6120
   tckAltShiftF15 = 6121
   tckAltShiftF16 = 6122
   tckAltShiftF7 = 6123
   tckAltShiftF8 = 6124
   tckAltShiftF9 = 6125
   tckContinue = 6126
   tckCtrlBreak = 6127
   tckCtrlClear = 6128
   tckCtrlF13 = 6129
   tckCtrlF14 = 6130
   tckCtrlF15 = 6131
   tckCtrlF16 = 6132
   tckEscape = 6133
   tckShiftEnd = 6134
   tckShiftHome = 6135
   ''' <summary>
   ''' The highest value in the enum. A member written right after this line without a value would
   ''' take 6137.
   ''' </summary>
   tckAltCtrlF9 = 6136
   ' Aliases of the members above.
   genmTandemHllapiCtrlKeyTypeAlt0 = Alt0
   ''' <summary>
   ''' Many keys have two aliases, a genmTandemHllapiCtrlKeyType name and a tck name, both equal to
   ''' the primary member. Keys such as Alt2Keypad have only the first kind.
   ''' </summary>
   tckAlt0 = Alt0
   genmTandemHllapiCtrlKeyTypeAlt1 = Alt1
   tckAlt1 = Alt1
   genmTandemHllapiCtrlKeyTypeAlt2 = Alt2
   tckAlt2 = Alt2
   genmTandemHllapiCtrlKeyTypeAlt2Keypad = Alt2Keypad
   genmTandemHllapiCtrlKeyTypeAlt3 = Alt3
   tckAlt3 = Alt3
   genmTandemHllapiCtrlKeyTypeAlt4 = Alt4
   tckAlt4 = Alt4
   genmTandemHllapiCtrlKeyTypeAlt5 = Alt5
   tckAlt5 = Alt5
   genmTandemHllapiCtrlKeyTypeAlt6 = Alt6
   tckAlt6 = Alt6
   genmTandemHllapiCtrlKeyTypeAlt7 = Alt7
   tckAlt7 = Alt7
   genmTandemHllapiCtrlKeyTypeAlt8 = Alt8
   tckAlt8 = Alt8
   genmTandemHllapiCtrlKeyTypeAlt8Keypad = Alt8KeyPad
   genmTandemHllapiCtrlKeyTypeAlt9 = Alt9
   tckAlt9 = Alt9
   genmTandemHllapiCtrlKeyTypeAltA = AltA
   tckAltA = AltA
   genmTandemHllapiCtrlKeyTypeAltB = AltB
   tckAltB = AltB
   genmTandemHllapiCtrlKeyTypeAltBackQuote = AltBackQuote
   genmTandemHllapiCtrlKeyTypeAltBackSlash = AltBackSlash
   genmTandemHllapiCtrlKeyTypeAltBackspace = AltBackSpace
   genmTandemHllapiCtrlKeyTypeAltC = AltC
   tckAltC = AltC
   genmTandemHllapiCtrlKeyTypeAltCloseBracket = AltCloseBracket
   genmTandemHllapiCtrlKeyTypeAltComma = AltComma
   genmTandemHllapiCtrlKeyTypeAltD = AltD
   tckAltD = AltD
   genmTandemHllapiCtrlKeyTypeAltDelete = AltDelete
   tckAltDelete = AltDelete
   genmTandemHllapiCtrlKeyTypeAltDownArrow = AltDownArrow
   genmTandemHllapiCtrlKeyTypeAltE = AltE
   tckAltE = AltE
   genmTandemHllapiCtrlKeyTypeAltEnd = AltEnd
   tckAltEnd = AltEnd
   genmTandemHllapiCtrlKeyTypeAltEnter = AltEnter
   genmTandemHllapiCtrlKeyTypeAltEnterKeypad = AltEnterKeypad
   genmTandemHllapiCtrlKeyTypeAltEqual = AltEqual
   genmTandemHllapiCtrlKeyTypeAltEsc = AltEsc
   ''' <summary>
   ''' tckAltF is AltF's only alias and reads as 6095, while tckAltF1 reads as 4031; names that
   ''' differ by one digit fall in different ranges.
   ''' </summary>
   tckAltF = AltF
   genmTandemHllapiCtrlKeyTypeAltF1 = AltF1
   tckAltF1 = AltF1
   genmTandemHllapiCtrlKeyTypeAltF10 = AltF10
   tckAltF10 = AltF10
   genmTandemHllapiCtrlKeyTypeAltF11 = AltF11
   tckAltF11 = AltF11
   genmTandemHllapiCtrlKeyTypeAltF12 = AltF12
   tckAltF12 = AltF12
   genmTandemHllapiCtrlKeyTypeAltF2 = AltF2
   tckAltF2 = AltF2
   genmTandemHllapiCtrlKeyTypeAltF3 = AltF3
   tckAltF3 = AltF3
   genmTandemHllapiCtrlKeyTypeAltF4 = AltF4
   tckAltF4 = AltF4
   genmTandemHllapiCtrlKeyTypeAltF5 = AltF5
   tckAltF5 = AltF5
   genmTandemHllapiCtrlKeyTypeAltF6 = AltF6
   tckAltF6 = AltF6
   genmTandemHllapiCtrlKeyTypeAltF7 = AltF7
   tckAltF7 = AltF7
   genmTandemHllapiCtrlKeyTypeAltF8 = AltF8
   tckAltF8 = AltF8
   genmTandemHllapiCtrlKeyTypeAltF9 = AltF9
   tckAltF9 = AltF9
   genmTandemHllapiCtrlKeyTypeAltG = AltG
   tckAltG = AltG
   genmTandemHllapiCtrlKeyTypeAltH = AltH
   tckAltH = AltH
   genmTandemHllapiCtrlKeyTypeAltHome = AltHome
   tckAltHome = AltHome
   genmTandemHllapiCtrlKeyTypeAltI = AltI
   genmTandemHllapiCtrlKeyTypeAltIns = AltIns
   ''' <summary>
   ''' tck names do not always match the primary's spelling. tckAltInsert reads as AltIns (4047),
   ''' and tckCtrlInsert as CtrlIns (4107).
   ''' </summary>
   tckAltInsert = AltIns
   genmTandemHllapiCtrlKeyTypeAltJ = AltJ
   tckAltJ = AltJ
   genmTandemHllapiCtrlKeyTypeAltK = AltK
   tckAltK = AltK
   genmTandemHllapiCtrlKeyTypeAltL = AltL
   tckAltL = AltL
   genmTandemHllapiCtrlKeyTypeAltLeftArrow = AltLeftArrow
   genmTandemHllapiCtrlKeyTypeAltM = AltM
   tckAltM = AltM
   genmTandemHllapiCtrlKeyTypeAltMinus = AltMinus
   genmTandemHllapiCtrlKeyTypeAltMinusGrey = AltMinusGrey
   genmTandemHllapiCtrlKeyTypeAltN = AltN
   tckAltN = AltN
   genmTandemHllapiCtrlKeyTypeAltO = AltO
   tckAltO = AltO
   genmTandemHllapiCtrlKeyTypeAltOpenBracket = AltOpenBracket
   genmTandemHllapiCtrlKeyTypeAltP = AltP
   tckAltP = AltP
   genmTandemHllapiCtrlKeyTypeAltPeriod = AltPeriod
   genmTandemHllapiCtrlKeyTypeAltPagedown = AltPgDn
   genmTandemHllapiCtrlKeyTypeAltPageUp = AltPgUp
   genmTandemHllapiCtrlKeyTypeAltPlus = AltPlus
   genmTandemHllapiCtrlKeyTypeAltQ = AltQ
   tckAltQ = AltQ
   genmTandemHllapiCtrlKeyTypeAltQuote = AltQuote
   genmTandemHllapiCtrlKeyTypeAltR = AltR
   tckAltR = AltR
   genmTandemHllapiCtrlKeyTypeAltRightArrow = AltRightArrow
   genmTandemHllapiCtrlKeyTypeAltS = AltS
   tckAltS = AltS
   genmTandemHllapiCtrlKeyTypeAltScrollock = AltScrollLock
   genmTandemHllapiCtrlKeyTypeAltSemiColon = AltSemicolon
   genmTandemHllapiCtrlKeyTypeAltShift1 = AltShift1
   genmTandemHllapiCtrlKeyTypeAltShift2 = AltShift2
   genmTandemHllapiCtrlKeyTypeAltShiftF1 = AltShiftF1
   tckAltShiftF1 = AltShiftF1
   genmTandemHllapiCtrlKeyTypeAltShiftF2 = AltShiftF2
   tckAltShiftF2 = AltShiftF2
   genmTandemHllapiCtrlKeyTypeAltShiftF3 = AltShiftF3
   tckAltShiftF3 = AltShiftF3
   genmTandemHllapiCtrlKeyTypeAltShiftF4 = AltShiftF4
   tckAltShiftF4 = AltShiftF4
   genmTandemHllapiCtrlKeyTypeAltShiftF5 = AltShiftF5
   tckAltShiftF5 = AltShiftF5
   genmTandemHllapiCtrlKeyTypeAltShiftF6 = AltShiftF6
   tckAltShiftF6 = AltShiftF6
   genmTandemHllapiCtrlKeyTypeAltSlash = AltSlash
   genmTandemHllapiCtrlKeyTypeAltSlashKeypad = AltSlashKeypad
   genmTandemHllapiCtrlKeyTypeAltStar = AltStar
   genmTandemHllapiCtrlKeyTypeAltT = AltT
   tckAltT = AltT
   genmTandemHllapiCtrlKeyTypeAltTab = AltTab
   tckAltTab = AltTab
   genmTandemHllapiCtrlKeyTypeAltU = AltU
   tckAltU = AltU
   genmTandemHllapiCtrlKeyTypeAltUpArrow = AltUpArrow
   genmTandemHllapiCtrlKeyTypeAltV = AltV
   tckAltV = AltV
   genmTandemHllapiCtrlKeyTypeAltW = AltW
   tckAltW = AltW
   genmTandemHllapiCtrlKeyTypeAltX = AltX
   tckAltX = AltX
   genmTandemHllapiCtrlKeyTypeAltY = AltY
   tckAltY = AltY
   genmTandemHllapiCtrlKeyTypeAltZ = AltZ
   tckAltZ = AltZ
   genmTandemHllapiCtrlKeyTypeCopy = Copy
   genmTandemHllapiCtrlKeyTypeCrtlDelete = CtrlDelete
   ''' <summary>
   ''' Both names on these two lines read as CtrlDelete (6026) in the 6000s. CtrlEnd (4092),
   ''' CtrlHome (4106) and the other Ctrl keys read as numbers in the 4000s.
   ''' </summary>
   tckCtrlDelete = CtrlDelete
   genmTandemHllapiCtrlKeyTypeCtrlDownArrow = CtrlDownArrow
   tckCtrlDown = CtrlDownArrow
   genmTandemHllapiCtrlKeyTypeCtrlEnd = CtrlEnd
   tckCtrlEnd = CtrlEnd
   genmTandemHllapiCtrlKeyTypeCtrlEnter = CtrlEnter
   tckCtrlEnter = CtrlEnter
   genmTandemHllapiCtrlKeyTypeCtrlF1 = CtrlF1
   tckCtrlF1 = CtrlF1
   genmTandemHllapiCtrlKeyTypeCtrlF10 = CtrlF10
   tckCtrlF10 = CtrlF10
   genmTandemHllapiCtrlKeyTypeCtrlF11 = CtrlF11
   tckCtrlF11 = CtrlF11
   genmTandemHllapiCtrlKeyTypeCtrlF12 = CtrlF12
   tckCtrlF12 = CtrlF12
   genmTandemHllapiCtrlKeyTypeCtrlF2 = CtrlF2
   tckCtrlF2 = CtrlF2
   genmTandemHllapiCtrlKeyTypeCtrlF3 = CtrlF3
   tckCtrlF3 = CtrlF3
   genmTandemHllapiCtrlKeyTypeCtrlF4 = CtrlF4
   tckCtrlF4 = CtrlF4
   genmTandemHllapiCtrlKeyTypeCtrlF5 = CtrlF5
   tckCtrlF5 = CtrlF5
   genmTandemHllapiCtrlKeyTypeCtrlF6 = CtrlF6
   tckCtrlF6 = CtrlF6
   genmTandemHllapiCtrlKeyTypeCtrlF7 = CtrlF7
   tckCtrlF7 = CtrlF7
   genmTandemHllapiCtrlKeyTypeCtrlF8 = CtrlF8
   tckCtrlF8 = CtrlF8
   genmTandemHllapiCtrlKeyTypeCtrlF9 = CtrlF9
   tckCtrlF9 = CtrlF9
   genmTandemHllapiCtrlKeyTypeCtrlHome = CtrlHome
   tckCtrlHome = CtrlHome
   genmTandemHllapiCtrlKeyTypeCtrlIns = CtrlIns
   tckCtrlInsert = CtrlIns
   genmTandemHllapiCtrlKeyTypeCtrlLeftArrow = CtrlLeftArrow
   tckCtrlLeft = CtrlLeftArrow
   genmTandemHllapiCtrlKeyTypeCtrlMinus = CtrlMinus
   genmTandemHllapiCtrlKeyTypeCtrlPageDown = CtrlPgDn
   tckCtrlPageDown = CtrlPgDn
   genmTandemHllapiCtrlKeyTypeCtrlPageUp = CtrlPgUp
   tckCtrlPageUp = CtrlPgUp
   genmTandemHllapiCtrlKeyTypeCtrlPlus = CtrlPlus
   genmTandemHllapiCtrlKeyTypeCtrlPrintScreen = CtrlPrtScr
   genmTandemHllapiCtrlKeyTypeCtrlRightArrow = CtrlRightArrow
   tckCtrlRight = CtrlRightArrow
   genmTandemHllapiCtrlKeyTypeCtrlScrollLock = CtrlScrollLock
   genmTandemHllapiCtrlKeyTypeCtrlSlash = CtrlSlash
   genmTandemHllapiCtrlKeyTypeCtrlStar = CtrlStar
   genmTandemHllapiCtrlKeyTypeCtrlTab = CtrlTab
   tckCtrlTab = CtrlTab
   genmTandemHllapiCtrlKeyTypeCtrlUpArrow = CtrlUpArrow
   tckCtrlUp = CtrlUpArrow
   genmTandemHllapiCtrlKeyTypeDelete = Del
   genmTandemHllapiCtrlKeyTypeDownArrow = DownArrow
   tckDownArrow = DownArrow
   ''' <summary>
   ''' The brackets around End are needed because End is a Visual Basic keyword; this alias reads as
   ''' 6030.
   ''' </summary>
   genmTandemHllapiCtrlKeyTypeEnd = [End]
   genmTandemHllapiCtrlKeyTypeEnter = Enter
   genmTandemHllapiCtrlKeyTypeEnterKeypad = EnterKeypad
   genmTandemHllapiCtrlKeyTypeF1 = F1
   genmTandemHllapiCtrlKeyTypeF10 = F10
   genmTandemHllapiCtrlKeyTypeF11 = F11
   genmTandemHllapiCtrlKeyTypeF12 = F12
   genmTandemHllapiCtrlKeyTypeF13 = F13
   genmTandemHllapiCtrlKeyTypeF14 = F14
   genmTandemHllapiCtrlKeyTypeF15 = F15
   genmTandemHllapiCtrlKeyTypeF16 = F16
   genmTandemHllapiCtrlKeyTypeF2 = F2
   genmTandemHllapiCtrlKeyTypeF3 = F3
   genmTandemHllapiCtrlKeyTypeF4 = F4
   genmTandemHllapiCtrlKeyTypeF5 = F5
   genmTandemHllapiCtrlKeyTypeF6 = F6
   genmTandemHllapiCtrlKeyTypeF7 = F7
   genmTandemHllapiCtrlKeyTypeF8 = F8
   genmTandemHllapiCtrlKeyTypeF9 = F9
   genmTandemHllapiCtrlKeyTypeHome = Home
   ''' <summary>
   ''' This Ins alias reads as InsertLine (6073); no primary member is named Ins on its own.
   ''' </summary>
   genmTandemHllapiCtrlKeyTypeIns = InsertLine
   genmTandemHllapiCtrlKeyTypeLeftArrow = LeftArrow
   tckLeftArrow = LeftArrow
   genmTandemHllapiCtrlKeyTypePageDown = PageDown
   ''' <summary>
   ''' tckPageNext reads as PageDown (6090), and tckPagePrevious below reads as PageUp (6091).
   ''' </summary>
   tckPageNext = PageDown
   genmTandemHllapiCtrlKeyTypePageUp = PageUp
   tckPagePrevious = PageUp
   genmTandemHllapiCtrlKeyTypePaste = Paste
   genmTandemHllapiCtrlKeyTypePause = Pause
   genmTandemHllapiCtrlKeyTypePrintScreen = PrintScreen
   genmTandemHllapiCtrlKeyTypeRightArrow = RightArrow
   tckRightArrow = RightArrow
   genmTandemHllapiCtrlKeyTypeShiftCtrlEnd = ShiftCtrlEnd
   genmTandemHllapiCtrlKeyTypeShiftEnter = ShiftEnter
   genmTandemHllapiCtrlKeyTypeShiftF1 = ShiftF1
   tckShiftF1 = ShiftF1
   genmTandemHllapiCtrlKeyTypeShiftF10 = ShiftF10
   tckShiftF10 = ShiftF10
   genmTandemHllapiCtrlKeyTypeShiftF11 = ShiftF11
   tckShiftF11 = ShiftF11
   genmTandemHllapiCtrlKeyTypeShiftF12 = ShiftF12
   tckShiftF12 = ShiftF12
   genmTandemHllapiCtrlKeyTypeShiftF13 = ShiftF13
   tckShiftF13 = ShiftF13
   genmTandemHllapiCtrlKeyTypeShiftF14 = ShiftF14
   tckShiftF14 = ShiftF14
   genmTandemHllapiCtrlKeyTypeShiftF15 = ShiftF15
   tckShiftF15 = ShiftF15
   genmTandemHllapiCtrlKeyTypeShiftF16 = ShiftF16
   tckShiftF16 = ShiftF16
   genmTandemHllapiCtrlKeyTypeShiftF2 = ShiftF2
   tckShiftF2 = ShiftF2
   genmTandemHllapiCtrlKeyTypeShiftF3 = ShiftF3
   tckShiftF3 = ShiftF3
   genmTandemHllapiCtrlKeyTypeShiftF4 = ShiftF4
   tckShiftF4 = ShiftF4
   genmTandemHllapiCtrlKeyTypeShiftF5 = ShiftF5
   tckShiftF5 = ShiftF5
   genmTandemHllapiCtrlKeyTypeShiftF6 = ShiftF6
   tckShiftF6 = ShiftF6
   genmTandemHllapiCtrlKeyTypeShiftF7 = ShiftF7
   tckShiftF7 = ShiftF7
   genmTandemHllapiCtrlKeyTypeShiftF8 = ShiftF8
   tckShiftF8 = ShiftF8
   genmTandemHllapiCtrlKeyTypeShiftF9 = ShiftF9
   tckShiftF9 = ShiftF9
   genmTandemHllapiCtrlKeyTypeShiftTab = ShiftTab
   tckShiftTab = ShiftTab
   genmTandemHllapiCtrlKeyTypeUpArrow = UpArrow
   ''' <summary>
   ''' The last line. A member appended after it without a value would take 6024, one above UpArrow,
   ''' landing among the arrow keys rather than after 6136.
   ''' </summary>
   tckUpArrow = UpArrow
End Enum
