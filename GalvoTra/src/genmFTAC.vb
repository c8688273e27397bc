''' <summary>
''' Its only member, Unknown, is zero, so an unset value reads as Unknown.
''' </summary>
Public Enum genmFTAC
    Unknown = 0
End Enum
