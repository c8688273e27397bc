''' <summary>
''' Values of the email action priority setting, as the parts name them.
''' </summary>
Public Enum genmEmailActionPriority
    genmEmailActionPriority_High = 1
    genmEmailActionPriority_Low = 2
    ParEmailActionPriorityNormal = 3
End Enum
