''' <summary>
''' Values of the clear field clear type setting, as the parts name them.
''' </summary>
Public Enum genmClearFieldClearType
    cfcClearAll = 1
    genmClearFieldClearType_ALL_BUT_THESE_FIELDS = 2
    genmClearFieldClearType_ALL_FIELDS = 3
    genmClearFieldClearType_THESE_FIELDS = 4
End Enum
