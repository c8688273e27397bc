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
End Enum
