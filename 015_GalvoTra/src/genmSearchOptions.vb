''' <summary>
''' Values of the search options setting, as the parts name them.
''' </summary>
Public Enum genmSearchOptions
    All = 1
    Backwards = 2
    Forward = 3
    genmSearchOptions_FindAll = 4
    genmSearchOptions_FindPrevious = 5
    gintFIND_NEXT = 6
    gintFIND_PREV = 7
    gintSTART_SEARCHING = 8
    ' Other names the parts use for the members above; each reads back as that member.
    genmSearchOptions_FindNext = gintFIND_NEXT
End Enum
