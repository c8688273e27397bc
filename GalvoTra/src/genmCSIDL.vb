Public Enum genmCSIDL
    genmCSIDL_FONTS = &H14 ' CSIDL_FONTS, the Win32 number
End Enum
