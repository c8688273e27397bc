''' <summary>
''' The class name match type values the parts use. Names that mean the same thing are aliases of
''' one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmClassNameMatchType
    Exact = 1
    StartsWith = 2
    ' Other names the parts use for the members above; each reads back as that member.
    genmClassMatchTypeExact = Exact
    genmClassNameMatchType_Exact = Exact
    Matches = Exact
    genmClassNameMatchType_Begins = StartsWith
End Enum
