''' <summary>
''' Four form modes numbered 1 to 4; Normal is 4, not 0.
''' </summary>
Public Enum genmDeclareFormMode
    BotFlow = 1
    BotFlow_ItemLimitReached = 2
    LimitReached = 3
    Normal = 4
End Enum
