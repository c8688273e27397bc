''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmBotRunState
    Unknown = 0
    Break = 1
    ERROR_ON_START_SESSION = 2
    Idle = 3
    STARTED = 4
    STOPPED = 5
    ' Aliases of the members above.
    menmBotRunState_BREAK = Break
    eBRS_Unknown = Unknown
End Enum
