''' <summary>
''' The hllapi click target address type values the parts use. Names that mean the same thing are
''' aliases of one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmHllapiClickTargetAddressType
    genmHllapiClickTargetAddressType_CursorPos = 1
    genmHllapiClickTargetAddressType_RowCol = 2
End Enum
