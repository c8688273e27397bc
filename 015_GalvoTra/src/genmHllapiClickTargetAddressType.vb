''' <summary>
''' Values of the hllapi click target address type setting, as the parts name them.
''' </summary>
Public Enum genmHllapiClickTargetAddressType
    genmHllapiClickTargetAddressType_CursorPos = 1
    genmHllapiClickTargetAddressType_RowCol = 2
End Enum
