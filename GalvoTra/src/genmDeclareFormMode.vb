''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmDeclareFormMode
    BotFlow = 1
    BotFlow_ItemLimitReached = 2
    LimitReached = 3
    Normal = 4
End Enum
