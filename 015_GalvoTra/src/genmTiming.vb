Public Enum genmTiming
   ''' <summary>
   ''' NoWait is 0 and so the default when the field is unset.
   ''' </summary>
   NoWait
   StandardWait
   CustomWait
   WaitIndefinitely
   ' Meanings the parts name that the members above did not hold.
   genmTiming_0_sec = 4
   genmTiming_3_sec = 5
   genmTiming_Custom = 6
   genmTiming_Indefinitely = 7
   genmTimingDefaultWait = 8
   genmTimingImmediately = 9
   genmTimingIndefinitelyDefaultLoop = 10
   genmTimingSpecifiedWait = 11
   menmMSECS = 12
   tmgCustomWait = 13
   tmgDefaultWait = 14
   tmgIndefinite = 15
   tmgNormal = 16
   tmgNoWait = 17
End Enum
