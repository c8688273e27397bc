''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmSearchOptions
    All = 1
    Backwards = 2
    Forward = 3
    gintSTART_SEARCHING = 4
    ' Aliases of the members above.
    genmSearchOptions_FindAll = All
    genmSearchOptions_FindPrevious = Backwards
    gintFIND_PREV = Backwards
    genmSearchOptions_FindNext = Forward
    gintFIND_NEXT = Forward
End Enum
