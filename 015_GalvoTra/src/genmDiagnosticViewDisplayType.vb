''' <summary>
''' Values of the diagnostic view display type setting, as the parts name them.
''' </summary>
Public Enum genmDiagnosticViewDisplayType
    Browsers = 1
    Emulators = 2
    ftdvBROWSERS = 3
    ftdvSAP_File = 4
    ftdvSAP_Inspector = 5
    ftdvUIA_DelayInspector = 6
    ftdvUIA_File = 7
    ftdvUIA_Inspector = 8
    Pdfs = 9
    Workbooks = 10
End Enum
