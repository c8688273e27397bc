''' <summary>
''' How severe an error reported through an FTError event is (its intFlags argument).
''' </summary>
Public Enum genmErrorSeverityLevel
    FTErrorSeverityNoHalt = 0
End Enum
