''' <summary>
''' [Default] is 7, the same as ExactValue_100, even though it is declared first. Unknown is 0 and
''' ZoomIn and ZoomOut are 1 and 2; the exact values step down from 400 at 3 to 50 at 9, followed by
''' Custom 10 and zbrtAuto 11. Each enm_ alias repeats one of these.
''' </summary>
Public Enum genmZoomBrowser
    [Default] = 7
    Unknown = 0
    ZoomIn = 1
    ZoomOut = 2
    ExactValue_400 = 3
    ExactValue_200 = 4
    ExactValue_150 = 5
    ExactValue_125 = 6
    ExactValue_100 = 7
    ExactValue_75 = 8
    ExactValue_50 = 9
    Custom = 10
    zbrtAuto = 11
    ' Aliases of the members above.
    enm_Custom = Custom
    enm_100percent = ExactValue_100
    enm_125percent = ExactValue_125
    enm_150percent = ExactValue_150
    enm_200percent = ExactValue_200
    enm_400percent = ExactValue_400
    enm_50percent = ExactValue_50
    enm_75percent = ExactValue_75
    enm_ZoomIn = ZoomIn
    enm_ZoomOut = ZoomOut
End Enum
