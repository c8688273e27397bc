''' <summary>
''' Values of the trace exit enter options setting, as the parts name them.
''' </summary>
Public Enum genmTraceExitEnterOptions
    FORCEINDENT = 1
End Enum
