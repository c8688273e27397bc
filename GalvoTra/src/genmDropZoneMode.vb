''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmDropZoneMode
    None = 0
    genmDropZoneMode_Excel = 1
    genmDropZoneMode_Hllapi = 2
    genmDropZoneMode_PDFAdobeAcrobat = 3
    genmDropZoneMode_PDFAdobeReader = 4
    ' Aliases of the members above.
    genmDropZoneMode_None = None
End Enum
