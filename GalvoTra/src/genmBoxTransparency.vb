''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmBoxTransparency
    None = 0
    BOXTRANSPARENCY_SOME = 1
    BOXTRANSPARENCY_VERY = 2
    ' Aliases of the members above.
    BOXTRANSPARENCY_NONE = None
    btrNone = None
End Enum
