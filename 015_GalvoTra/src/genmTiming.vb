Public Enum genmTiming
   ''' <summary>
   ''' NoWait is 0 and so the default when the field is unset.
   ''' </summary>
   NoWait
   StandardWait
   CustomWait
   WaitIndefinitely
End Enum
