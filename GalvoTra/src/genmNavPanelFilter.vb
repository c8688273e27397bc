''' <summary>
''' The nav panel filter values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmNavPanelFilter
    All = 1
    Pending = 2
    Done = 3
    Find = 4
    ' Other names the parts use for the members above; each reads back as that member.
    constFLTR_ALL = All
    genmNavPanelFilterAll = All
    constFLTR_DONE = Done
    genmNavPanelFilterDone = Done
    constFLTR_FIND = Find
    genmNavPanelFilterFind = Find
    constFLTR_PENDING = Pending
    genmNavPanelFilterPending = Pending
End Enum
