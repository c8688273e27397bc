''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmDiagnosticViewDisplayType
    Browsers = 1
    Emulators = 2
    ftdvSAP_File = 3
    ftdvSAP_Inspector = 4
    ftdvUIA_DelayInspector = 5
    ftdvUIA_File = 6
    ftdvUIA_Inspector = 7
    Pdfs = 8
    Workbooks = 9
    ' Aliases of the members above.
    ftdvBROWSERS = Browsers
End Enum
