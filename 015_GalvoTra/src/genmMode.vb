''' <summary>
''' Values of the mode setting, as the parts name them.
''' </summary>
Public Enum genmMode
    genmRunning = 1
    genmStopped = 2
    gintMODE_REMOTE = 3
    gintMODE_WEB = 4
    menmNormal = 5
    RunRemote = 6
End Enum
