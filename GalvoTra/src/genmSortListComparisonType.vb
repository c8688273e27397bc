''' <summary>
''' Names how list items compare when sorted: Auto 0, Text 1, Numeric 2, Date 3.
''' </summary>
Public Enum genmSortListComparisonType
   Auto
   Text
   Numeric
   [Date]
   ' Aliases of the members above.
   genmSortListComparisonType_Auto = Auto
   genmSortListComparisonType_Date = [Date]
   genmSortListComparisonType_Numeric = Numeric
   genmSortListComparisonType_String = Text
End Enum
