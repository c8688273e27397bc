''' <summary>
''' Fixed zoom levels from 400 down to 50 percent (1 to 7), then increase, decrease and selection (8
''' to 10).
''' </summary>
Public Enum genmZoomAmount
    genmZoomAmount_400_percent = 1
    genmZoomAmount_200_percent = 2
    genmZoomAmount_150_percent = 3
    genmZoomAmount_125_percent = 4
    genmZoomAmount_100_percent = 5
    genmZoomAmount_75_percent = 6
    genmZoomAmount_50_percent = 7
    genmZoomAmount_IncreaseZoom = 8
    genmZoomAmount_DecreaseZoom = 9
    genmZoomAmount_Selection = 10
End Enum
