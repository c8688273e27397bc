''' <summary>
''' Which variables a delete removes: all (1), those listed (2), or all others (3).
''' </summary>
Public Enum genmDeleteVariableDeleteType
    genmDeleteVariableDeleteType_ALL_VARIABLES = 1
    genmDeleteVariableDeleteType_THESE_VARIABLES = 2
    genmDeleteVariableDeleteType_ALL_BUT_THESE_VARIABLES = 3
End Enum
