''' <summary>
''' The trace exit enter options values the parts use. Names that mean the same thing are aliases of
''' one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmTraceExitEnterOptions
    FORCEINDENT = 1
End Enum
