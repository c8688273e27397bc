''' <summary>
''' The execution arrow type values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmExecutionArrowType
    Blank = 1
    ErrorLine = 2
    ExecutionLine = 3
    InsertLine = 4
End Enum
