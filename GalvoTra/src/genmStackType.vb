Public Enum genmStackType
   ''' <summary>
   ''' LiveStack is 0 and so the default when the field is unset.
   ''' </summary>
   LiveStack
   TestStack
   ' Meanings the parts name that the members above did not hold.
   genmNoStackBeingUsed = 2
   genmStackType_MouseSequence = 3
   StartupStack = 4
   stmEmpty = 5
   ' Other names the parts use for the members above; each reads back as that member.
   genmStackType_Regular = LiveStack
   Run = LiveStack
   stmTestScript = TestStack
   Test = TestStack
End Enum
