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
    ceOverwriteOlderZipItem = 5
    genmDeleteDuplicates = 6
    genmReportDuplicateFileError = 7
    genmSkipDuplicateFile = 8
    zIgnoreAllDuplicates = 9
End Enum
