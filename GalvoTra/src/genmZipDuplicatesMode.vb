''' <summary>
''' Unknown is zero, the value of any duplicates mode left unset.
''' </summary>
Public Enum genmZipDuplicatesMode
    Unknown = 0
    Replace = 1
    Skip = 2
    Fail = 3
    ' Meanings the parts name that the members above did not hold.
    All = 4
    ' Other names the parts use for the members above; each reads back as that member.
    genmReportDuplicateFileError = Fail
    ceOverwriteOlderZipItem = Replace
    genmDeleteDuplicates = Replace
    genmSkipDuplicateFile = Skip
    zIgnoreAllDuplicates = Skip
End Enum
