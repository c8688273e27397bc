Public Enum genmShowPromptFormat
   ''' <summary>
   ''' Text is 0 and so the default when the field is unset.
   ''' </summary>
   Text
   Number
   ' Meanings the parts name that the members above did not hold.
   TextNumber = 2
   ' Other names the parts use for the members above; each reads back as that member.
   Numeric = Number
End Enum
