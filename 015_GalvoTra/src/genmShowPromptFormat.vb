Public Enum genmShowPromptFormat
   ''' <summary>
   ''' Text is 0 and so the default when the field is unset.
   ''' </summary>
   Text
   Number
End Enum
