''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmActionErrorHandlingOptions
    [Stop] = 1
    [Continue] = 2
    Prompt = 3
    genmErrorHandlingFailIfNoDataCollected = 4
    ' Aliases of the members above.
    genmActionErrorHandlingOptions_Continue = [Continue]
    genmErrHandlingIgnoreSuppressError = [Continue]
    genmActionErrorHandlingOptions_Stop = [Stop]
    genmErrHandlingShowErrorMessage = [Stop]
End Enum
