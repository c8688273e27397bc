''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmHllapiClickTargetAddressType
    genmHllapiClickTargetAddressType_CursorPos = 1
    genmHllapiClickTargetAddressType_RowCol = 2
End Enum
