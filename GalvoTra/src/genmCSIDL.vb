''' <summary>
''' The CSIDL values the parts use. Names that mean the same thing are aliases of one number, so a
''' value set under one part's name reads back under another's.
''' </summary>
Public Enum genmCSIDL
    genmCSIDL_FONTS = &H14 ' CSIDL_FONTS, the Win32 number
End Enum
