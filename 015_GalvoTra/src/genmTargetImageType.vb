Public Enum genmTargetImageType
   ''' <summary>
   ''' Unknown is 0, so an unset target names neither an open image nor a file.
   ''' </summary>
   Unknown
   OpenImage
   ImageFile
End Enum
