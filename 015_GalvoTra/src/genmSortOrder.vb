Public Enum genmSortOrder
   ''' <summary>
   ''' The bounds alias Natural (0) and AlphaDescending (2); a new member needs the maximum raised.
   ''' </summary>
   [_minAccessType] = 0
   Natural = 0
   AlphaAscending
   AlphaDescending
   [_maxAccessType] = 2
   ' Meanings the parts name that the members above did not hold.
   genmSortOrder_Ascending = 3
   genmSortOrder_Descending = 4
   genmSortOrder_None = 5
   menmRowColSort = 6
End Enum
