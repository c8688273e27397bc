''' <summary>
''' The column horizontal alignment values the parts use. Names that mean the same thing are aliases
''' of one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmColumnHorizontalAlignment
    Null = 0
    genmColumnHorizontalAlignment_Left = 1
    genmColumnHorizontalAlignment_Middle = 2
    ' Other names the parts use for the members above; each reads back as that member.
    genmColumnHorizontalAlignment_Null = Null
End Enum
