''' <summary>
''' Values of the box display time type setting, as the parts name them.
''' </summary>
Public Enum genmBoxDisplayTimeType
    bdtSeconds = 1
    BOXDISPLAYTIMETYPE_MILLISECONDS = 2
    BOXDISPLAYTIMETYPE_SECONDS = 3
End Enum
