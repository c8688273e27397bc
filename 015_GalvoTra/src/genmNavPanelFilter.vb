''' <summary>
''' Values of the nav panel filter setting, as the parts name them.
''' </summary>
Public Enum genmNavPanelFilter
    constFLTR_ALL = 1
    constFLTR_DONE = 2
    constFLTR_FIND = 3
    constFLTR_PENDING = 4
    genmNavPanelFilterAll = 5
    genmNavPanelFilterDone = 6
    genmNavPanelFilterFind = 7
    genmNavPanelFilterPending = 8
End Enum
