''' <summary>
''' Window states, with None at -1, below the 0 to 2 range used by Maximized, Minimized and Normal.
''' </summary>
Public Enum ENUM_WINDOWSTATE
    None = -1
    Maximized = 0
    Minimized = 1
    Normal = 2
End Enum
