''' <summary>
''' The box transparency values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmBoxTransparency
    None = 0
    BOXTRANSPARENCY_SOME = 1
    BOXTRANSPARENCY_VERY = 2
    ' Other names the parts use for the members above; each reads back as that member.
    BOXTRANSPARENCY_NONE = None
    btrNone = None
End Enum
