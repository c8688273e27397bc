''' <summary>
''' Values of the close app save options setting, as the parts name them.
''' </summary>
Public Enum genmCloseAppSaveOptions
    csoPrompt = 1
    genmCloseApp_DISCARD = 2
    genmCloseApp_PROMPT = 3
    genmCloseApp_SAVE = 4
End Enum
