''' <summary>
''' One option, FORCEINDENT, at 1; zero matches no named option.
''' </summary>
Public Enum genmTraceExitEnterOptions
    FORCEINDENT = 1
End Enum
