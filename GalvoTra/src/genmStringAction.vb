''' <summary>
''' String actions run from NoAction 0 to RemoveQuote 2, then the explicit members 3 and 4.
''' </summary>
Public Enum genmStringAction
   NoAction
   AddQuote
   RemoveQuote
   cStringSplitExpressions = 3
   dStringConcatenateChars = 4
End Enum
