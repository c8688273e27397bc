Public Enum genmTiming
   ''' <summary>
   ''' NoWait is 0 and so the default when the field is unset.
   ''' </summary>
   NoWait
   StandardWait
   CustomWait
   WaitIndefinitely
   ' Meanings the parts name that the members above did not hold.
   menmMSECS = 4
   ' Other names the parts use for the members above; each reads back as that member.
   genmTiming_Custom = CustomWait
   genmTimingSpecifiedWait = CustomWait
   tmgCustomWait = CustomWait
   genmTiming_0_sec = NoWait
   genmTimingImmediately = NoWait
   tmgNoWait = NoWait
   genmTiming_3_sec = StandardWait
   genmTimingDefaultWait = StandardWait
   tmgDefaultWait = StandardWait
   tmgNormal = StandardWait
   genmTiming_Indefinitely = WaitIndefinitely
   genmTimingIndefinitelyDefaultLoop = WaitIndefinitely
   tmgIndefinite = WaitIndefinitely
End Enum
