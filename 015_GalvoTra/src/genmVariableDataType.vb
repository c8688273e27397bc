''' <summary>
''' Unknown is zero, the value a new variable of this type holds.
''' </summary>
Public Enum genmVariableDataType
    Unknown = 0
    Str = 1
    Lng = 2
    Dbl = 3
    Dat = 4
    Bln = 5
    Image = 6
    Int = 7
    Sng = 8
    Byt = 9
End Enum
