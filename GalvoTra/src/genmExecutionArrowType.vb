''' <summary>
''' Four arrow kinds numbered 1 to 4: blank, error, execution and insert line.
''' </summary>
Public Enum genmExecutionArrowType
    Blank = 1
    ErrorLine = 2
    ExecutionLine = 3
    InsertLine = 4
End Enum
