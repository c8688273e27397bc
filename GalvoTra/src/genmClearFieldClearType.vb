''' <summary>
''' The clear field clear type values the parts use. Names that mean the same thing are aliases of
''' one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmClearFieldClearType
    AllFields = 1
    genmClearFieldClearType_THESE_FIELDS = 2
    genmClearFieldClearType_ALL_BUT_THESE_FIELDS = 3
    ' Other names the parts use for the members above; each reads back as that member.
    cfcClearAll = AllFields
    genmClearFieldClearType_ALL_FIELDS = AllFields
End Enum
