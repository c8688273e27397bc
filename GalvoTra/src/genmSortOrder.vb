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
   menmRowColSort = 3
   ' Other names the parts use for the members above; each reads back as that member.
   genmSortOrder_Ascending = AlphaAscending
   genmSortOrder_Descending = AlphaDescending
   genmSortOrder_None = Natural
End Enum
