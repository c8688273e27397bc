Public Enum genmTrim
   ''' <summary>
   ''' NoChange is 0 and so the default; RemoveAllSpaces is 4.
   ''' </summary>
   NoChange
   LeftTrim
   RightTrim
   TrimAll
   RemoveAllSpaces
End Enum
