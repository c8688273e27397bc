''' <summary>
''' Trim modes are NoChange 0, LeftTrim 1, RightTrim 2, TrimAll 3 and RemoveAllSpaces 4, and five
''' aliases equal NoChange.
''' </summary>
Public Enum genmTrim
   NoChange
   LeftTrim
   RightTrim
   TrimAll
   RemoveAllSpaces
   ' Aliases of the members above.
   giTRIM_LEFT = LeftTrim
   ceNone = NoChange
   CommonTrim_Inline_Off = NoChange
   None = NoChange
   TrimNone = NoChange
   trmNoTrim = NoChange
   giTRIM_INTERNAL = RemoveAllSpaces
   giTRIM_RIGHT = RightTrim
   giTRIM_BOTH_ENDS = TrimAll
   trmTrimBoth = TrimAll
End Enum
