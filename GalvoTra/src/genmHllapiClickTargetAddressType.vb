''' <summary>
''' A click target is given by cursor position (1) or by row and column (2).
''' </summary>
Public Enum genmHllapiClickTargetAddressType
    genmHllapiClickTargetAddressType_CursorPos = 1
    genmHllapiClickTargetAddressType_RowCol = 2
End Enum
