''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmCSIDL
    genmCSIDL_FONTS = &H14 ' CSIDL_FONTS, the Win32 number
End Enum
