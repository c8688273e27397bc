''' <summary>
''' Unknown is zero, the value of any duplicates mode left unset.
''' </summary>
Public Enum genmZipDuplicatesMode
    Unknown = 0
    Replace = 1
    Skip = 2
    Fail = 3
End Enum
