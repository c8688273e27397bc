''' <summary>
''' Five startup choices numbered 1 to 5; zero, the default, names none.
''' </summary>
Public Enum genmStartupView
    enumOpenMostRecentBotflow = 1
    enumOpenNewBotflow = 2
    LastDoc = 3
    OpenWindow = 4
    Options = 5
End Enum
