''' <summary>
''' Only TraceIteration at 1 is named; zero matches no member.
''' </summary>
Public Enum genmTraceStatus
    TraceIteration = 1
End Enum
