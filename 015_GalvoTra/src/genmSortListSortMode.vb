Public Enum genmSortListSortMode
   ''' <summary>
   ''' Unknown is 0, so an unset mode is neither ascending nor descending.
   ''' </summary>
   Unknown
   Ascending
   Descending
End Enum
