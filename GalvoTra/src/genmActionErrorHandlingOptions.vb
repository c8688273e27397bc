''' <summary>
''' The action error handling options values the parts use. Names that mean the same thing are
''' aliases of one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmActionErrorHandlingOptions
    [Stop] = 1
    [Continue] = 2
    Prompt = 3
    genmErrorHandlingFailIfNoDataCollected = 4
    ' Other names the parts use for the members above; each reads back as that member.
    genmActionErrorHandlingOptions_Continue = [Continue]
    genmErrHandlingIgnoreSuppressError = [Continue]
    genmActionErrorHandlingOptions_Stop = [Stop]
    genmErrHandlingShowErrorMessage = [Stop]
End Enum
