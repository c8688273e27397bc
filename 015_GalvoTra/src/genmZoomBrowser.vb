Public Enum genmZoomBrowser
    ''' <summary>
    ''' Default and ExactValue_100 are both 7. Unknown, not Default, is the zero value.
    ''' </summary>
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
    ' Meanings the parts name that the members above did not hold.
    enm_100percent = 11
    enm_125percent = 12
    enm_150percent = 13
    enm_200percent = 14
    enm_400percent = 15
    enm_50percent = 16
    enm_75percent = 17
    zbrtAuto = 18
    ' Other names the parts use for the members above; each reads back as that member.
    enm_Custom = Custom
    enm_ZoomIn = ZoomIn
    enm_ZoomOut = ZoomOut
End Enum
