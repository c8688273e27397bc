''' <summary>
''' The mode values the parts use. Names that mean the same thing are aliases of one number, so a
''' value set under one part's name reads back under another's.
''' </summary>
Public Enum genmMode
    Normal = 1
    Running = 2
    Stopped = 3
    Remote = 4
    Web = 5
    ' Other names the parts use for the members above; each reads back as that member.
    menmNormal = Normal
    gintMODE_REMOTE = Remote
    RunRemote = Remote
    genmRunning = Running
    genmStopped = Stopped
    gintMODE_WEB = Web
End Enum
