''' <summary>
''' Zero is its single member, Unknown, which any unset variable holds.
''' </summary>
Public Enum genmFTAT
    Unknown = 0
End Enum
