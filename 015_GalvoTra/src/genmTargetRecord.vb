Public Enum genmTargetRecord
   ''' <summary>
   ''' Unknown is 0 and so the default; RecordRange is last at 6.
   ''' </summary>
   Unknown
   CurrentRecord
   PreviousRecord
   NextRecord
   AllRecords
   SpecificRecord
   RecordRange
End Enum
