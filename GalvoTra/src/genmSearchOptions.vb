''' <summary>
''' The search options values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmSearchOptions
    All = 1
    Backwards = 2
    Forward = 3
    gintSTART_SEARCHING = 4
    ' Other names the parts use for the members above; each reads back as that member.
    genmSearchOptions_FindAll = All
    genmSearchOptions_FindPrevious = Backwards
    gintFIND_PREV = Backwards
    genmSearchOptions_FindNext = Forward
    gintFIND_NEXT = Forward
End Enum
