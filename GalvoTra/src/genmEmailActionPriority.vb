''' <summary>
''' The email action priority values the parts use. Names that mean the same thing are aliases of
''' one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmEmailActionPriority
    Normal = 1
    High = 2
    Low = 3
    ' Other names the parts use for the members above; each reads back as that member.
    genmEmailActionPriority_High = High
    genmEmailActionPriority_Low = Low
    ParEmailActionPriorityNormal = Normal
End Enum
