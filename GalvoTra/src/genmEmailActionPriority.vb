''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmEmailActionPriority
    Normal = 1
    High = 2
    Low = 3
    ' Aliases of the members above.
    genmEmailActionPriority_High = High
    genmEmailActionPriority_Low = Low
    ParEmailActionPriorityNormal = Normal
End Enum
