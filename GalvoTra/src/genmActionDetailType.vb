''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmActionDetailType
    [Boolean] = 1
    [Double] = 2
    Image = 3
    [Long] = 4
    [String] = 5
    ' Aliases of the members above.
    enmActionDetailType_IsBoolean = [Boolean]
    enmActionDetailType_IsLong = [Long]
    enmActionDetailType_IsString = [String]
End Enum
