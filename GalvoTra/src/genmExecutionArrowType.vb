''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmExecutionArrowType
    Blank = 1
    ErrorLine = 2
    ExecutionLine = 3
    InsertLine = 4
End Enum
