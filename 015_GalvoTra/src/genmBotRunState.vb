''' <summary>
''' Values of the bot run state setting, as the parts name them.
''' </summary>
Public Enum genmBotRunState
    eBRS_Unknown = 0
    ERROR_ON_START_SESSION = 1
    Idle = 2
    menmBotRunState_BREAK = 3
    STARTED = 4
    STOPPED = 5
End Enum
