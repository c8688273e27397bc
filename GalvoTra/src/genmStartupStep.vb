''' <summary>
''' A single startup step at 1; a zero value is unnamed.
''' </summary>
Public Enum genmStartupStep
    eStep_CreateForms = 1
End Enum
