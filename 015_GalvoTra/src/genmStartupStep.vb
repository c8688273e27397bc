''' <summary>
''' Values of the startup step setting, as the parts name them.
''' </summary>
Public Enum genmStartupStep
    eStep_CreateForms = 1
End Enum
