Public Enum genmTipType
   ''' <summary>
   ''' Beginner is 0, and levels rise in declared order to Advanced at 2.
   ''' </summary>
   Beginner
   Intermediate
   Advanced
   ' Meanings the parts name that the members above did not hold.
   enm_GeneraImportant = 3
   enm_GeneraImportant2 = 4
   ' Other names the parts use for the members above; each reads back as that member.
   enm_General = Beginner
End Enum
