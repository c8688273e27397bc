''' <summary>
''' Values of the project read type setting, as the parts name them.
''' </summary>
Public Enum genmProjectReadType
    gintFSP = 1
    ProjectDefaultBot = 2
End Enum
