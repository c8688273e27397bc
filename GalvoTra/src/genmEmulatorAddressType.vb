''' <summary>
''' The emulator address type values the parts use. Names that mean the same thing are aliases of
''' one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmEmulatorAddressType
    Relative = 1
End Enum
