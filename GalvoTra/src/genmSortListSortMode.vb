Public Enum genmSortListSortMode
   ''' <summary>
   ''' Unknown is 0, so an unset mode is neither ascending nor descending.
   ''' </summary>
   Unknown
   Ascending
   Descending
   ' Aliases of the members above.
   genmSortListSortMode_Ascending = Ascending
   genmSortListSortMode_Descending = Descending
End Enum
