''' <summary>
''' Values of the FTAT setting, as the parts name them.
''' </summary>
Public Enum genmFTAT
    Unknown = 0
End Enum
