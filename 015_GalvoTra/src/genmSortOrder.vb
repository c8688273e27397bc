Public Enum genmSortOrder
   ''' <summary>
   ''' The bounds alias Natural (0) and AlphaDescending (2); a new member needs the maximum raised.
   ''' </summary>
   [_minAccessType] = 0
   Natural = 0
   AlphaAscending
   AlphaDescending
   [_maxAccessType] = 2
End Enum
