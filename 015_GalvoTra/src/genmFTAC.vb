''' <summary>
''' Values of the FTAC setting, as the parts name them.
''' </summary>
Public Enum genmFTAC
    Unknown = 0
End Enum
