Public Enum genmSortListSortMode
   ''' <summary>
   ''' Unknown is 0, so an unset mode is neither ascending nor descending.
   ''' </summary>
   Unknown
   Ascending
   Descending
   ' Other names the parts use for the members above; each reads back as that member.
   genmSortListSortMode_Ascending = Ascending
   genmSortListSortMode_Descending = Descending
End Enum
