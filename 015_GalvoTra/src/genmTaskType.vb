Public Enum genmTaskType
   Invalid = -1
   ''' <summary>
   ''' Invalid (-1) lies outside the bounds, which alias Startup (0) and MouseSequence (2).
   ''' </summary>
   [MIN_VALID] = 0
   Startup = 0
   Secondary = 1
   MouseSequence = 2
   [MAX_VALID] = 2
End Enum
