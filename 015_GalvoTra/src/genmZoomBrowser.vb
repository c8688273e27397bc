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
End Enum
