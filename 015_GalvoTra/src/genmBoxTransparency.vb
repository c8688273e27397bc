''' <summary>
''' Values of the box transparency setting, as the parts name them.
''' </summary>
Public Enum genmBoxTransparency
    BOXTRANSPARENCY_NONE = 0
    BOXTRANSPARENCY_SOME = 1
    BOXTRANSPARENCY_VERY = 2
    btrNone = 3
End Enum
