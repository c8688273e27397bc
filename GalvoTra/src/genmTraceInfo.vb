''' <summary>
''' A single member at 1; an unset zero value has no name.
''' </summary>
Public Enum genmTraceInfo
    genmTrace_NoProcessingInfo = 1
End Enum
