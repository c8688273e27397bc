Public Enum genmTokenType
   Unknown = -1
   ''' <summary>
   ''' Unknown (-1) lies below the bounds, which alias String (0) and TandemKeys (8).
   ''' </summary>
   [_minAccessType] = 0
   [String] = 0
   Field = 1
   Variable = 2
   LookupList = 3
   Special = 4
   VirtualKey = 5
   ImagePath = 6
   EmulatorKeys = 7
   TandemKeys = 8
   [_maxAccessType] = 8
   ' Meanings the parts name that the members above did not hold.
   DBFieldName = 9
   gintTOKEN_CONTROLKEY = 10
   gintTOKEN_TANDEM_CONTROLKEY = 11
   gintTOKEN_TYPE_DATABASE = 12
   gintTOKEN_TYPE_EMULATOR_KEY = 13
   gintTOKEN_TYPE_LOOPTRACER = 14
   gintTOKEN_TYPE_NONE = 15
   gintTOKEN_TYPE_SPECIAL_ITEM = 16
   gintTOKEN_TYPE_TIME_VARIABLE = 17
   gintTokenFieldLookup = 18
   gintTokenLoop = 19
   VariableName = 20
   ' Other names the parts use for the members above; each reads back as that member.
   gintTOKEN_FIELD = Field
   gintTokenField = Field
   genmTokenTypeNone = gintTOKEN_TYPE_NONE
   gintTokenNone = gintTOKEN_TYPE_NONE
   gintTOKEN_SPECIALITEM = gintTOKEN_TYPE_SPECIAL_ITEM
   gintTOKEN_TYPE_VARIABLE = Variable
   gintTOKEN_VARIABLE = Variable
   gintTokenVariable = Variable
   gintTOKEN_TYPE_VIRTUAL_KEY = VirtualKey
End Enum
