''' <summary>
''' Numbers the kinds of token: Unknown at -1, String through TandemKeys at 0 to 8 between two bound
''' names, and two further kinds at 9 and 10, with many aliases sharing those numbers.
''' </summary>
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
   gintTOKEN_TYPE_LOOPTRACER = 9
   gintTokenLoop = 10
   ' Aliases of the members above.
   gintTOKEN_CONTROLKEY = EmulatorKeys
   gintTOKEN_TYPE_EMULATOR_KEY = EmulatorKeys
   DBFieldName = Field
   gintTOKEN_FIELD = Field
   gintTOKEN_TYPE_DATABASE = Field
   gintTokenField = Field
   gintTokenFieldLookup = Field
   gintTOKEN_SPECIALITEM = Special
   gintTOKEN_TYPE_SPECIAL_ITEM = Special
   genmTokenTypeNone = [String]
   gintTOKEN_TYPE_NONE = [String]
   gintTokenNone = [String]
   gintTOKEN_TANDEM_CONTROLKEY = TandemKeys
   gintTOKEN_TYPE_TIME_VARIABLE = Variable
   gintTOKEN_TYPE_VARIABLE = Variable
   gintTOKEN_VARIABLE = Variable
   gintTokenVariable = Variable
   VariableName = Variable
   gintTOKEN_TYPE_VIRTUAL_KEY = VirtualKey
   ftmUnknown = Unknown
   ftmDatabaseField = Field
   ''' <summary>
   ''' A member added after this line without a value would take 3 and read as LookupList.
   ''' </summary>
   ftmVariable = Variable
End Enum
