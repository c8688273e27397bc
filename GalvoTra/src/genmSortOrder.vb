''' <summary>
''' Natural 0 to AlphaDescending 2 lie within the [_minAccessType]..[_maxAccessType] bounds, and
''' menmRowColSort at 3 falls outside them.
''' </summary>
Public Enum genmSortOrder
   [_minAccessType] = 0
   Natural = 0
   AlphaAscending
   AlphaDescending
   [_maxAccessType] = 2
   menmRowColSort = 3
   ' Aliases of the members above.
   genmSortOrder_Ascending = AlphaAscending
   genmSortOrder_Descending = AlphaDescending
   genmSortOrder_None = Natural
End Enum
