''' <summary>
''' The action detail type values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmActionDetailType
    [Boolean] = 1
    [Double] = 2
    Image = 3
    [Long] = 4
    [String] = 5
    ' Other names the parts use for the members above; each reads back as that member.
    enmActionDetailType_IsBoolean = [Boolean]
    enmActionDetailType_IsLong = [Long]
    enmActionDetailType_IsString = [String]
End Enum
