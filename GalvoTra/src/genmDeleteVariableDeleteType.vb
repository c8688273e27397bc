''' <summary>
''' The delete variable delete type values the parts use. Names that mean the same thing are aliases
''' of one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmDeleteVariableDeleteType
    genmDeleteVariableDeleteType_ALL_VARIABLES = 1
    genmDeleteVariableDeleteType_THESE_VARIABLES = 2
    genmDeleteVariableDeleteType_ALL_BUT_THESE_VARIABLES = 3
End Enum
