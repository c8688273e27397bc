''' <summary>
''' The drop zone mode values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmDropZoneMode
    None = 0
    genmDropZoneMode_Excel = 1
    genmDropZoneMode_Hllapi = 2
    genmDropZoneMode_PDFAdobeAcrobat = 3
    genmDropZoneMode_PDFAdobeReader = 4
    ' Other names the parts use for the members above; each reads back as that member.
    genmDropZoneMode_None = None
End Enum
