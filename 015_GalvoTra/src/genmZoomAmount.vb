''' <summary>
''' Values of the zoom amount setting, as the parts name them.
''' </summary>
Public Enum genmZoomAmount
    genmZoomAmount_100_percent = 1
    genmZoomAmount_125_percent = 2
    genmZoomAmount_150_percent = 3
    genmZoomAmount_200_percent = 4
    genmZoomAmount_400_percent = 5
    genmZoomAmount_50_percent = 6
    genmZoomAmount_75_percent = 7
    genmZoomAmount_DecreaseZoom = 8
    genmZoomAmount_IncreaseZoom = 9
    genmZoomAmount_Selection = 10
End Enum
