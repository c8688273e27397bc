''' <summary>
''' Values of the trace info setting, as the parts name them.
''' </summary>
Public Enum genmTraceInfo
    genmTrace_NoProcessingInfo = 1
End Enum
