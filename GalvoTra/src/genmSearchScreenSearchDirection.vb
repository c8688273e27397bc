Public Enum genmSearchScreenSearchDirection 'Used in App.Search.
   ''' <summary>
   ''' Unknown is 0; only Forward (1) and Backward (2) name a direction.
   ''' </summary>
   Unknown
   Forward
   Backward
End Enum
