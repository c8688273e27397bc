''' <summary>
''' The box display time type values the parts use. Names that mean the same thing are aliases of
''' one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmBoxDisplayTimeType
    BOXDISPLAYTIMETYPE_MILLISECONDS = 1
    bdtSeconds = 2
    ' Other names the parts use for the members above; each reads back as that member.
    BOXDISPLAYTIMETYPE_SECONDS = bdtSeconds
End Enum
