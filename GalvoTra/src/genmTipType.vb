Public Enum genmTipType
   ''' <summary>
   ''' Beginner is 0, and levels rise in declared order to Advanced at 2.
   ''' </summary>
   Beginner
   Intermediate
   Advanced
   enm_GeneraImportant = 3
   enm_GeneraImportant2 = 4
   ' Aliases of the members above.
   enm_General = Beginner
End Enum
