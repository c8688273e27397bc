Public Enum genmSortListComparisonType
   Auto
   Text
   Numeric
   ''' <summary>
   ''' Date is bracketed because it is a Visual Basic keyword; Auto, at 0, is the default.
   ''' </summary>
   [Date]
End Enum
