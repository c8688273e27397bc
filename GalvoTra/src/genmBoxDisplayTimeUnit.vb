''' <summary>
''' The box display time unit values the parts use. Names that mean the same thing are aliases of
''' one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmBoxDisplayTimeUnit
    genmBoxDisplayTimeUnit_SECONDS = 1
End Enum
