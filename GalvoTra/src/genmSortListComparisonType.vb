Public Enum genmSortListComparisonType
   Auto
   Text
   Numeric
   ''' <summary>
   ''' Date is bracketed because it is a Visual Basic keyword; Auto, at 0, is the default.
   ''' </summary>
   [Date]
   ' Other names the parts use for the members above; each reads back as that member.
   genmSortListComparisonType_Auto = Auto
   genmSortListComparisonType_Date = [Date]
   genmSortListComparisonType_Numeric = Numeric
   genmSortListComparisonType_String = Text
End Enum
