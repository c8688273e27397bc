''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmNavPanelFilter
    All = 1
    Pending = 2
    Done = 3
    Find = 4
    ' Aliases of the members above.
    constFLTR_ALL = All
    genmNavPanelFilterAll = All
    constFLTR_DONE = Done
    genmNavPanelFilterDone = Done
    constFLTR_FIND = Find
    genmNavPanelFilterFind = Find
    constFLTR_PENDING = Pending
    genmNavPanelFilterPending = Pending
End Enum
