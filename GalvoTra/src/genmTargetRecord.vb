''' <summary>
''' Names which record to act on, from Unknown 0 through RecordRange 6, and the alias First equals
''' CurrentRecord, value 1, not a separate first-record member.
''' </summary>
Public Enum genmTargetRecord
   Unknown
   CurrentRecord
   PreviousRecord
   NextRecord
   AllRecords
   SpecificRecord
   RecordRange
   ' Aliases of the members above.
   genmTargetRecord_ALL_RECORDS = AllRecords
   First = CurrentRecord
   genmTargetRecord_CURRENT_RECORD = CurrentRecord
   genmTargetRecord_NEXT_RECORD = NextRecord
   genmTargetRecord_PREVIOUS_RECORD = PreviousRecord
   genmTargetRecord_RECORD_RANGE = RecordRange
   genmTargetRecord_SPECIFIC_RECORD = SpecificRecord
End Enum
