''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmClearFieldClearType
    AllFields = 1
    genmClearFieldClearType_THESE_FIELDS = 2
    genmClearFieldClearType_ALL_BUT_THESE_FIELDS = 3
    ' Aliases of the members above.
    cfcClearAll = AllFields
    genmClearFieldClearType_ALL_FIELDS = AllFields
End Enum
