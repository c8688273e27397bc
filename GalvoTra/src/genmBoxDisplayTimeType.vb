''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmBoxDisplayTimeType
    BOXDISPLAYTIMETYPE_MILLISECONDS = 1
    bdtSeconds = 2
    ' Aliases of the members above.
    BOXDISPLAYTIMETYPE_SECONDS = bdtSeconds
End Enum
