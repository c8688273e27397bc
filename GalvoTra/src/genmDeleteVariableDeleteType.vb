''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmDeleteVariableDeleteType
    genmDeleteVariableDeleteType_ALL_VARIABLES = 1
    genmDeleteVariableDeleteType_THESE_VARIABLES = 2
    genmDeleteVariableDeleteType_ALL_BUT_THESE_VARIABLES = 3
End Enum
