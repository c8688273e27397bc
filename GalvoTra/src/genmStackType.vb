''' <summary>
''' LiveStack 0 and TestStack 1 each carry two aliases, and the explicit members 2 to 5 follow.
''' </summary>
Public Enum genmStackType
   LiveStack
   TestStack
   genmNoStackBeingUsed = 2
   genmStackType_MouseSequence = 3
   StartupStack = 4
   stmEmpty = 5
   ' Aliases of the members above.
   genmStackType_Regular = LiveStack
   Run = LiveStack
   stmTestScript = TestStack
   Test = TestStack
End Enum
