''' <summary>
''' Values of the trace status setting, as the parts name them.
''' </summary>
Public Enum genmTraceStatus
    TraceIteration = 1
End Enum
