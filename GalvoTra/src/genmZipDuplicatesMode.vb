''' <summary>
''' Values run from Unknown 0 to All 4; genmDeleteDuplicates and ceOverwriteOlderZipItem both equal
''' Replace, and zIgnoreAllDuplicates equals Skip (2), not All (4).
''' </summary>
Public Enum genmZipDuplicatesMode
    Unknown = 0
    Replace = 1
    Skip = 2
    Fail = 3
    All = 4
    ' Aliases of the members above.
    genmReportDuplicateFileError = Fail
    ceOverwriteOlderZipItem = Replace
    genmDeleteDuplicates = Replace
    genmSkipDuplicateFile = Skip
    zIgnoreAllDuplicates = Skip
End Enum
