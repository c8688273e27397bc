''' <summary>
''' Values of the clear variable clear type setting, as the parts name them.
''' </summary>
Public Enum genmClearVariableClearType
    cvtClearValue = 1
    genmClearVariableClearType_ALL_BUT_THESE_VARIABLES = 2
    genmClearVariableClearType_ALL_VARIABLES = 3
    genmClearVariableClearType_THESE_VARIABLES = 4
    genmClearVariableClearTypeContents = 5
End Enum
