Public Enum genmTandemCtrlKeyType
   ''' <summary>
   ''' UNKNOWN is 0, well below every key code in this enum.
   ''' </summary>
   UNKNOWN
   'The following Enum members are saved in the script and have numeric values - Do not change the values.
   Alt1 = 4001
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
   Alt8KeyPad
   Alt9
   Alt0
   AltA
   AltB
   AltBackQuote
   AltBackSlash
   AltBackSpace
   AltC = 419
   ''' <summary>
   ''' This value re-anchors the count, so the members below run up to ShiftCtrlEnd at 4142, and
   ''' inserting a member anywhere before it shifts every stored value that follows.
   ''' </summary>
   AltCloseBracket = 4020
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
   Del
   EnterKeypad
   Paste
   Pause
   ShiftTab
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
   Home = 6071
   InsertLine = 6073
   LeftArrow = 6017
   PageDown = 6090
   PageUp = 6091
   PrintScreen = 6094
   RightArrow = 6019
   UpArrow = 6023
End Enum
