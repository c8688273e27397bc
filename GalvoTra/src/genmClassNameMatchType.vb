''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmClassNameMatchType
    Exact = 1
    StartsWith = 2
    ' Aliases of the members above.
    genmClassMatchTypeExact = Exact
    genmClassNameMatchType_Exact = Exact
    Matches = Exact
    genmClassNameMatchType_Begins = StartsWith
End Enum
