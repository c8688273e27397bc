Public Enum genmStringAction
   ''' <summary>
   ''' NoAction is 0 and so the default when the field is unset.
   ''' </summary>
   NoAction
   AddQuote
   RemoveQuote
End Enum
