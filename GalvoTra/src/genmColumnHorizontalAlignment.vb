''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmColumnHorizontalAlignment
    Null = 0
    genmColumnHorizontalAlignment_Left = 1
    genmColumnHorizontalAlignment_Middle = 2
    ' Aliases of the members above.
    genmColumnHorizontalAlignment_Null = Null
End Enum
