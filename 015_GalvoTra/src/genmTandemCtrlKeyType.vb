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
   ' Meanings the parts name that the members above did not hold.
   genmNonFTClearField = 6095
   genmTandemHllapiCtrlKeyTypeAlt0 = 6096
   genmTandemHllapiCtrlKeyTypeAlt1 = 6097
   genmTandemHllapiCtrlKeyTypeAlt2 = 6098
   genmTandemHllapiCtrlKeyTypeAlt2Keypad = 6099
   genmTandemHllapiCtrlKeyTypeAlt3 = 6100
   genmTandemHllapiCtrlKeyTypeAlt4 = 6101
   genmTandemHllapiCtrlKeyTypeAlt5 = 6102
   genmTandemHllapiCtrlKeyTypeAlt6 = 6103
   genmTandemHllapiCtrlKeyTypeAlt7 = 6104
   genmTandemHllapiCtrlKeyTypeAlt8 = 6105
   genmTandemHllapiCtrlKeyTypeAlt8Keypad = 6106
   genmTandemHllapiCtrlKeyTypeAlt9 = 6107
   genmTandemHllapiCtrlKeyTypeAltA = 6108
   genmTandemHllapiCtrlKeyTypeAltB = 6109
   genmTandemHllapiCtrlKeyTypeAltBackQuote = 6110
   genmTandemHllapiCtrlKeyTypeAltBackSlash = 6111
   genmTandemHllapiCtrlKeyTypeAltBackspace = 6112
   genmTandemHllapiCtrlKeyTypeAltC = 6113
   genmTandemHllapiCtrlKeyTypeAltCloseBracket = 6114
   genmTandemHllapiCtrlKeyTypeAltComma = 6115
   genmTandemHllapiCtrlKeyTypeAltD = 6116
   genmTandemHllapiCtrlKeyTypeAltDelete = 6117
   genmTandemHllapiCtrlKeyTypeAltDownArrow = 6118
   genmTandemHllapiCtrlKeyTypeAltE = 6119
   genmTandemHllapiCtrlKeyTypeAltEnd = 6120
   genmTandemHllapiCtrlKeyTypeAltEnter = 6121
   genmTandemHllapiCtrlKeyTypeAltEnterKeypad = 6122
   genmTandemHllapiCtrlKeyTypeAltEqual = 6123
   genmTandemHllapiCtrlKeyTypeAltEsc = 6124
   genmTandemHllapiCtrlKeyTypeAltF1 = 6125
   genmTandemHllapiCtrlKeyTypeAltF10 = 6126
   genmTandemHllapiCtrlKeyTypeAltF11 = 6127
   genmTandemHllapiCtrlKeyTypeAltF12 = 6128
   genmTandemHllapiCtrlKeyTypeAltF2 = 6129
   genmTandemHllapiCtrlKeyTypeAltF3 = 6130
   genmTandemHllapiCtrlKeyTypeAltF4 = 6131
   genmTandemHllapiCtrlKeyTypeAltF5 = 6132
   genmTandemHllapiCtrlKeyTypeAltF6 = 6133
   genmTandemHllapiCtrlKeyTypeAltF7 = 6134
   genmTandemHllapiCtrlKeyTypeAltF8 = 6135
   genmTandemHllapiCtrlKeyTypeAltF9 = 6136
   genmTandemHllapiCtrlKeyTypeAltG = 6137
   genmTandemHllapiCtrlKeyTypeAltH = 6138
   genmTandemHllapiCtrlKeyTypeAltHome = 6139
   genmTandemHllapiCtrlKeyTypeAltI = 6140
   genmTandemHllapiCtrlKeyTypeAltIns = 6141
   genmTandemHllapiCtrlKeyTypeAltJ = 6142
   genmTandemHllapiCtrlKeyTypeAltK = 6143
   genmTandemHllapiCtrlKeyTypeAltL = 6144
   genmTandemHllapiCtrlKeyTypeAltLeftArrow = 6145
   genmTandemHllapiCtrlKeyTypeAltM = 6146
   genmTandemHllapiCtrlKeyTypeAltMinus = 6147
   genmTandemHllapiCtrlKeyTypeAltMinusGrey = 6148
   genmTandemHllapiCtrlKeyTypeAltN = 6149
   genmTandemHllapiCtrlKeyTypeAltO = 6150
   genmTandemHllapiCtrlKeyTypeAltOpenBracket = 6151
   genmTandemHllapiCtrlKeyTypeAltP = 6152
   genmTandemHllapiCtrlKeyTypeAltPagedown = 6153
   genmTandemHllapiCtrlKeyTypeAltPageUp = 6154
   genmTandemHllapiCtrlKeyTypeAltPeriod = 6155
   genmTandemHllapiCtrlKeyTypeAltPlus = 6156
   genmTandemHllapiCtrlKeyTypeAltQ = 6157
   genmTandemHllapiCtrlKeyTypeAltQuote = 6158
   genmTandemHllapiCtrlKeyTypeAltR = 6159
   genmTandemHllapiCtrlKeyTypeAltRightArrow = 6160
   genmTandemHllapiCtrlKeyTypeAltS = 6161
   genmTandemHllapiCtrlKeyTypeAltScrollock = 6162
   genmTandemHllapiCtrlKeyTypeAltSemiColon = 6163
   genmTandemHllapiCtrlKeyTypeAltShift1 = 6164
   genmTandemHllapiCtrlKeyTypeAltShift2 = 6165
   genmTandemHllapiCtrlKeyTypeAltShiftF1 = 6166
   genmTandemHllapiCtrlKeyTypeAltShiftF2 = 6167
   genmTandemHllapiCtrlKeyTypeAltShiftF3 = 6168
   genmTandemHllapiCtrlKeyTypeAltShiftF4 = 6169
   genmTandemHllapiCtrlKeyTypeAltShiftF5 = 6170
   genmTandemHllapiCtrlKeyTypeAltShiftF6 = 6171
   genmTandemHllapiCtrlKeyTypeAltSlash = 6172
   genmTandemHllapiCtrlKeyTypeAltSlashKeypad = 6173
   genmTandemHllapiCtrlKeyTypeAltStar = 6174
   genmTandemHllapiCtrlKeyTypeAltT = 6175
   genmTandemHllapiCtrlKeyTypeAltTab = 6176
   genmTandemHllapiCtrlKeyTypeAltU = 6177
   genmTandemHllapiCtrlKeyTypeAltUpArrow = 6178
   genmTandemHllapiCtrlKeyTypeAltV = 6179
   genmTandemHllapiCtrlKeyTypeAltW = 6180
   genmTandemHllapiCtrlKeyTypeAltX = 6181
   genmTandemHllapiCtrlKeyTypeAltY = 6182
   genmTandemHllapiCtrlKeyTypeAltZ = 6183
   genmTandemHllapiCtrlKeyTypeCopy = 6184
   genmTandemHllapiCtrlKeyTypeCrtlDelete = 6185
   genmTandemHllapiCtrlKeyTypeCtrlDownArrow = 6186
   genmTandemHllapiCtrlKeyTypeCtrlEnd = 6187
   genmTandemHllapiCtrlKeyTypeCtrlEnter = 6188
   genmTandemHllapiCtrlKeyTypeCtrlF1 = 6189
   genmTandemHllapiCtrlKeyTypeCtrlF10 = 6190
   genmTandemHllapiCtrlKeyTypeCtrlF11 = 6191
   genmTandemHllapiCtrlKeyTypeCtrlF12 = 6192
   genmTandemHllapiCtrlKeyTypeCtrlF2 = 6193
   genmTandemHllapiCtrlKeyTypeCtrlF3 = 6194
   genmTandemHllapiCtrlKeyTypeCtrlF4 = 6195
   genmTandemHllapiCtrlKeyTypeCtrlF5 = 6196
   genmTandemHllapiCtrlKeyTypeCtrlF6 = 6197
   genmTandemHllapiCtrlKeyTypeCtrlF7 = 6198
   genmTandemHllapiCtrlKeyTypeCtrlF8 = 6199
   genmTandemHllapiCtrlKeyTypeCtrlF9 = 6200
   genmTandemHllapiCtrlKeyTypeCtrlHome = 6201
   genmTandemHllapiCtrlKeyTypeCtrlIns = 6202
   genmTandemHllapiCtrlKeyTypeCtrlLeftArrow = 6203
   genmTandemHllapiCtrlKeyTypeCtrlMinus = 6204
   genmTandemHllapiCtrlKeyTypeCtrlPageDown = 6205
   genmTandemHllapiCtrlKeyTypeCtrlPageUp = 6206
   genmTandemHllapiCtrlKeyTypeCtrlPlus = 6207
   genmTandemHllapiCtrlKeyTypeCtrlPrintScreen = 6208
   genmTandemHllapiCtrlKeyTypeCtrlRightArrow = 6209
   genmTandemHllapiCtrlKeyTypeCtrlScrollLock = 6210
   genmTandemHllapiCtrlKeyTypeCtrlSlash = 6211
   genmTandemHllapiCtrlKeyTypeCtrlStar = 6212
   genmTandemHllapiCtrlKeyTypeCtrlTab = 6213
   genmTandemHllapiCtrlKeyTypeCtrlUpArrow = 6214
   genmTandemHllapiCtrlKeyTypeDelete = 6215
   genmTandemHllapiCtrlKeyTypeDownArrow = 6216
   genmTandemHllapiCtrlKeyTypeEnd = 6217
   genmTandemHllapiCtrlKeyTypeEnter = 6218
   genmTandemHllapiCtrlKeyTypeEnterKeypad = 6219
   genmTandemHllapiCtrlKeyTypeF1 = 6220
   genmTandemHllapiCtrlKeyTypeF10 = 6221
   genmTandemHllapiCtrlKeyTypeF11 = 6222
   genmTandemHllapiCtrlKeyTypeF12 = 6223
   genmTandemHllapiCtrlKeyTypeF13 = 6224
   genmTandemHllapiCtrlKeyTypeF14 = 6225
   genmTandemHllapiCtrlKeyTypeF15 = 6226
   genmTandemHllapiCtrlKeyTypeF16 = 6227
   genmTandemHllapiCtrlKeyTypeF2 = 6228
   genmTandemHllapiCtrlKeyTypeF3 = 6229
   genmTandemHllapiCtrlKeyTypeF4 = 6230
   genmTandemHllapiCtrlKeyTypeF5 = 6231
   genmTandemHllapiCtrlKeyTypeF6 = 6232
   genmTandemHllapiCtrlKeyTypeF7 = 6233
   genmTandemHllapiCtrlKeyTypeF8 = 6234
   genmTandemHllapiCtrlKeyTypeF9 = 6235
   genmTandemHllapiCtrlKeyTypeHome = 6236
   genmTandemHllapiCtrlKeyTypeIns = 6237
   genmTandemHllapiCtrlKeyTypeLeftArrow = 6238
   genmTandemHllapiCtrlKeyTypePageDown = 6239
   genmTandemHllapiCtrlKeyTypePageUp = 6240
   genmTandemHllapiCtrlKeyTypePaste = 6241
   genmTandemHllapiCtrlKeyTypePause = 6242
   genmTandemHllapiCtrlKeyTypePrintScreen = 6243
   genmTandemHllapiCtrlKeyTypeRightArrow = 6244
   genmTandemHllapiCtrlKeyTypeShiftCtrlEnd = 6245
   genmTandemHllapiCtrlKeyTypeShiftEnter = 6246
   genmTandemHllapiCtrlKeyTypeShiftF1 = 6247
   genmTandemHllapiCtrlKeyTypeShiftF10 = 6248
   genmTandemHllapiCtrlKeyTypeShiftF11 = 6249
   genmTandemHllapiCtrlKeyTypeShiftF12 = 6250
   genmTandemHllapiCtrlKeyTypeShiftF13 = 6251
   genmTandemHllapiCtrlKeyTypeShiftF14 = 6252
   genmTandemHllapiCtrlKeyTypeShiftF15 = 6253
   genmTandemHllapiCtrlKeyTypeShiftF16 = 6254
   genmTandemHllapiCtrlKeyTypeShiftF2 = 6255
   genmTandemHllapiCtrlKeyTypeShiftF3 = 6256
   genmTandemHllapiCtrlKeyTypeShiftF4 = 6257
   genmTandemHllapiCtrlKeyTypeShiftF5 = 6258
   genmTandemHllapiCtrlKeyTypeShiftF6 = 6259
   genmTandemHllapiCtrlKeyTypeShiftF7 = 6260
   genmTandemHllapiCtrlKeyTypeShiftF8 = 6261
   genmTandemHllapiCtrlKeyTypeShiftF9 = 6262
   genmTandemHllapiCtrlKeyTypeShiftTab = 6263
   genmTandemHllapiCtrlKeyTypeUpArrow = 6264
   tckAlt0 = 6265
   tckAlt1 = 6266
   tckAlt2 = 6267
   tckAlt3 = 6268
   tckAlt4 = 6269
   tckAlt5 = 6270
   tckAlt6 = 6271
   tckAlt7 = 6272
   tckAlt8 = 6273
   tckAlt9 = 6274
   tckAltA = 6275
   tckAltB = 6276
   tckAltC = 6277
   tckAltCtrlF1 = 6278
   tckAltCtrlF10 = 6279
   tckAltCtrlF11 = 6280
   tckAltCtrlF12 = 6281
   tckAltCtrlF13 = 6282
   tckAltCtrlF14 = 6283
   tckAltCtrlF15 = 6284
   tckAltCtrlF16 = 6285
   tckAltCtrlF2 = 6286
   tckAltCtrlF3 = 6287
   tckAltCtrlF4 = 6288
   tckAltCtrlF5 = 6289
   tckAltCtrlF6 = 6290
   tckAltCtrlF7 = 6291
   tckAltCtrlF8 = 6292
   tckAltD = 6293
   tckAltDelete = 6294
   tckAltE = 6295
   tckAltEnd = 6296
   tckAltF = 6297
   tckAltF1 = 6298
   tckAltF10 = 6299
   tckAltF11 = 6300
   tckAltF12 = 6301
   tckAltF13 = 6302
   tckAltF14 = 6303
   tckAltF15 = 6304
   tckAltF16 = 6305
   tckAltF2 = 6306
   tckAltF3 = 6307
   tckAltF4 = 6308
   tckAltF5 = 6309
   tckAltF6 = 6310
   tckAltF7 = 6311
   tckAltF8 = 6312
   tckAltF9 = 6313
   tckAltG = 6314
   tckAltH = 6315
   tckAltHome = 6316
   tckAltInsert = 6317
   tckAltJ = 6318
   tckAltK = 6319
   tckAltL = 6320
   tckAltM = 6321
   tckAltN = 6322
   tckAltO = 6323
   tckAltP = 6324
   tckAltQ = 6325
   tckAltR = 6326
   tckAltS = 6327
   tckAltShiftF1 = 6328
   tckAltShiftF10 = 6329
   tckAltShiftF11 = 6330
   tckAltShiftF12 = 6331
   tckAltShiftF13 = 6332
   tckAltShiftF14 = 6333
   tckAltShiftF15 = 6334
   tckAltShiftF16 = 6335
   tckAltShiftF2 = 6336
   tckAltShiftF3 = 6337
   tckAltShiftF4 = 6338
   tckAltShiftF5 = 6339
   tckAltShiftF6 = 6340
   tckAltShiftF7 = 6341
   tckAltShiftF8 = 6342
   tckAltShiftF9 = 6343
   tckAltT = 6344
   tckAltTab = 6345
   tckAltU = 6346
   tckAltV = 6347
   tckAltW = 6348
   tckAltX = 6349
   tckAltY = 6350
   tckAltZ = 6351
   tckContinue = 6352
   tckCtrlBreak = 6353
   tckCtrlClear = 6354
   tckCtrlDelete = 6355
   tckCtrlDown = 6356
   tckCtrlEnd = 6357
   tckCtrlEnter = 6358
   tckCtrlF1 = 6359
   tckCtrlF10 = 6360
   tckCtrlF11 = 6361
   tckCtrlF12 = 6362
   tckCtrlF13 = 6363
   tckCtrlF14 = 6364
   tckCtrlF15 = 6365
   tckCtrlF16 = 6366
   tckCtrlF2 = 6367
   tckCtrlF3 = 6368
   tckCtrlF4 = 6369
   tckCtrlF5 = 6370
   tckCtrlF6 = 6371
   tckCtrlF7 = 6372
   tckCtrlF8 = 6373
   tckCtrlF9 = 6374
   tckCtrlHome = 6375
   tckCtrlInsert = 6376
   tckCtrlLeft = 6377
   tckCtrlPageDown = 6378
   tckCtrlPageUp = 6379
   tckCtrlRight = 6380
   tckCtrlTab = 6381
   tckCtrlUp = 6382
   tckDownArrow = 6383
   tckEscape = 6384
   tckLeftArrow = 6385
   tckPageNext = 6386
   tckPagePrevious = 6387
   tckRightArrow = 6388
   tckShiftEnd = 6389
   tckShiftF1 = 6390
   tckShiftF10 = 6391
   tckShiftF11 = 6392
   tckShiftF12 = 6393
   tckShiftF13 = 6394
   tckShiftF14 = 6395
   tckShiftF15 = 6396
   tckShiftF16 = 6397
   tckShiftF2 = 6398
   tckShiftF3 = 6399
   tckShiftF4 = 6400
   tckShiftF5 = 6401
   tckShiftF6 = 6402
   tckShiftF7 = 6403
   tckShiftF8 = 6404
   tckShiftF9 = 6405
   tckShiftHome = 6406
   tckShiftTab = 6407
   tckUpArrow = 6408
End Enum
