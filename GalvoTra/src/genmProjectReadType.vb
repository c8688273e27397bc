''' <summary>
''' The project read type values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmProjectReadType
    gintFSP = 1
    ProjectDefaultBot = 2
End Enum
