''' <summary>
''' Values of the system error codes setting, as the parts name them.
''' </summary>
Public Enum genmSystemErrorCodes
    genmAccess = 1
End Enum
