''' <summary>
''' Values of the drop zone mode setting, as the parts name them.
''' </summary>
Public Enum genmDropZoneMode
    genmDropZoneMode_None = 0
    genmDropZoneMode_Excel = 1
    genmDropZoneMode_Hllapi = 2
    genmDropZoneMode_PDFAdobeAcrobat = 3
    genmDropZoneMode_PDFAdobeReader = 4
End Enum
