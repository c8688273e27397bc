''' <summary>
''' The clear variable clear type values the parts use. Names that mean the same thing are aliases
''' of one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmClearVariableClearType
    AllVariables = 1
    genmClearVariableClearType_THESE_VARIABLES = 2
    genmClearVariableClearType_ALL_BUT_THESE_VARIABLES = 3
    ClearValue = 4
    ' Other names the parts use for the members above; each reads back as that member.
    genmClearVariableClearType_ALL_VARIABLES = AllVariables
    cvtClearValue = ClearValue
    genmClearVariableClearTypeContents = ClearValue
End Enum
