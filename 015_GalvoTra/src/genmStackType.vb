Public Enum genmStackType
   ''' <summary>
   ''' LiveStack is 0 and so the default when the field is unset.
   ''' </summary>
   LiveStack
   TestStack
   ' Meanings the parts name that the members above did not hold.
   genmNoStackBeingUsed = 2
   genmStackType_MouseSequence = 3
   genmStackType_Regular = 4
   Run = 5
   StartupStack = 6
   stmEmpty = 7
   stmTestScript = 8
   Test = 9
End Enum
