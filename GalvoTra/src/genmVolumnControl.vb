''' <summary>
''' Numbers seven members in order from Speaker 0 to Auxiliary 6, with no aliases.
''' </summary>
Public Enum genmVolumnControl
    Speaker = 0
    LineIn = 1
    Microphone = 2
    Synthesizer = 3
    CompactDisc = 4
    WaveOut = 5
    Auxiliary = 6
End Enum
