Public Enum genmShowPromptFormat
   ''' <summary>
   ''' Text is 0 and so the default when the field is unset.
   ''' </summary>
   Text
   Number
   ' Meanings the parts name that the members above did not hold.
   Numeric = 2
   TextNumber = 3
End Enum
