''' <summary>
''' Values of the action error handling options setting, as the parts name them.
''' </summary>
Public Enum genmActionErrorHandlingOptions
    genmActionErrorHandlingOptions_Continue = 1
    genmActionErrorHandlingOptions_Stop = 2
    genmErrHandlingIgnoreSuppressError = 3
    genmErrHandlingShowErrorMessage = 4
    genmErrorHandlingFailIfNoDataCollected = 5
    Prompt = 6
    ' Other names the parts use for the members above; each reads back as that member.
    [Continue] = genmActionErrorHandlingOptions_Continue
    [Stop] = genmActionErrorHandlingOptions_Stop
End Enum
