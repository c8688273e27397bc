''' <summary>
''' Values of the clear field target record setting, as the parts name them.
''' </summary>
Public Enum genmClearFieldTargetRecord
    cfrCurrentRecord = 1
    genmClearFieldTargetRecord_ALL = 2
    genmClearFieldTargetRecord_CURRENT_RECORD = 3
    genmClearFieldTargetRecord_SPECIFIC_RECORDS = 4
End Enum
