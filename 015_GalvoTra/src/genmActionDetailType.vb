''' <summary>
''' Values of the action detail type setting, as the parts name them.
''' </summary>
Public Enum genmActionDetailType
    [Boolean] = 1
    [Double] = 2
    enmActionDetailType_IsBoolean = 3
    enmActionDetailType_IsLong = 4
    enmActionDetailType_IsString = 5
    Image = 6
    [Long] = 7
    [String] = 8
End Enum
