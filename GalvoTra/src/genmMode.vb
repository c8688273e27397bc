''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmMode
    Normal = 1
    Running = 2
    Stopped = 3
    Remote = 4
    Web = 5
    ' Aliases of the members above.
    menmNormal = Normal
    gintMODE_REMOTE = Remote
    RunRemote = Remote
    genmRunning = Running
    genmStopped = Stopped
    gintMODE_WEB = Web
End Enum
