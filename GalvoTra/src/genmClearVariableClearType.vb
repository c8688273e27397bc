''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmClearVariableClearType
    AllVariables = 1
    genmClearVariableClearType_THESE_VARIABLES = 2
    genmClearVariableClearType_ALL_BUT_THESE_VARIABLES = 3
    ClearValue = 4
    ' Aliases of the members above.
    genmClearVariableClearType_ALL_VARIABLES = AllVariables
    cvtClearValue = ClearValue
    genmClearVariableClearTypeContents = ClearValue
End Enum
