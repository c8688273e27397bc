''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmStartupView
    enumOpenMostRecentBotflow = 1
    enumOpenNewBotflow = 2
    LastDoc = 3
    OpenWindow = 4
    Options = 5
End Enum
