Public Enum genmShowPromptFormat
   ''' <summary>
   ''' Text is 0 and so the default when the field is unset.
   ''' </summary>
   Text
   Number
   TextNumber = 2
   ' Aliases of the members above.
   Numeric = Number
End Enum
