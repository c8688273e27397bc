''' <summary>
''' Values of the CSIDL setting, as the parts name them.
''' </summary>
Public Enum genmCSIDL
    genmCSIDL_FONTS = 1
End Enum
