''' <summary>
''' NoWait is 0, StandardWait 1, CustomWait 2 and WaitIndefinitely 3, then menmMSECS 4. The aliases
''' genmTiming_0_sec and genmTiming_3_sec stand for NoWait and StandardWait, so those names equal 0
''' and 1, not seconds.
''' </summary>
Public Enum genmTiming
   NoWait
   StandardWait
   CustomWait
   WaitIndefinitely
   menmMSECS = 4
   ' Aliases of the members above.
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
