''' <summary>
''' Values of the delete variable delete type setting, as the parts name them.
''' </summary>
Public Enum genmDeleteVariableDeleteType
    genmDeleteVariableDeleteType_ALL_BUT_THESE_VARIABLES = 1
    genmDeleteVariableDeleteType_ALL_VARIABLES = 2
    genmDeleteVariableDeleteType_THESE_VARIABLES = 3
End Enum
