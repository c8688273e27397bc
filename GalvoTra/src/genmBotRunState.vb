''' <summary>
''' The bot run state values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmBotRunState
    Unknown = 0
    Break = 1
    ERROR_ON_START_SESSION = 2
    Idle = 3
    STARTED = 4
    STOPPED = 5
    ' Other names the parts use for the members above; each reads back as that member.
    menmBotRunState_BREAK = Break
    eBRS_Unknown = Unknown
End Enum
