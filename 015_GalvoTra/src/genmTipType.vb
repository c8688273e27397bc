Public Enum genmTipType
   ''' <summary>
   ''' Beginner is 0, and levels rise in declared order to Advanced at 2.
   ''' </summary>
   Beginner
   Intermediate
   Advanced
End Enum
