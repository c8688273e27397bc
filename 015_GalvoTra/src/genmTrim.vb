Public Enum genmTrim
   ''' <summary>
   ''' NoChange is 0 and so the default; RemoveAllSpaces is 4.
   ''' </summary>
   NoChange
   LeftTrim
   RightTrim
   TrimAll
   RemoveAllSpaces
   ' Meanings the parts name that the members above did not hold.
   ceNone = 5
   CommonTrim_Inline_Off = 6
   giTRIM_BOTH_ENDS = 7
   giTRIM_INTERNAL = 8
   giTRIM_LEFT = 9
   giTRIM_RIGHT = 10
   None = 11
   trmNoTrim = 12
   trmTrimBoth = 13
   ' Other names the parts use for the members above; each reads back as that member.
   TrimNone = None
End Enum
