''' <summary>
''' The clear field target record values the parts use. Names that mean the same thing are aliases
''' of one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmClearFieldTargetRecord
    cfrCurrentRecord = 1
    genmClearFieldTargetRecord_ALL = 2
    genmClearFieldTargetRecord_SPECIFIC_RECORDS = 3
    ' Other names the parts use for the members above; each reads back as that member.
    genmClearFieldTargetRecord_CURRENT_RECORD = cfrCurrentRecord
End Enum
