''' <summary>
''' Values of the emulator address type setting, as the parts name them.
''' </summary>
Public Enum genmEmulatorAddressType
    Relative = 1
End Enum
