''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmClearFieldTargetRecord
    cfrCurrentRecord = 1
    genmClearFieldTargetRecord_ALL = 2
    genmClearFieldTargetRecord_SPECIFIC_RECORDS = 3
    ' Aliases of the members above.
    genmClearFieldTargetRecord_CURRENT_RECORD = cfrCurrentRecord
End Enum
