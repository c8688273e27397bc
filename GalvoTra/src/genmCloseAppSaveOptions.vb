''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmCloseAppSaveOptions
    Prompt = 1
    Save = 2
    Discard = 3
    ' Aliases of the members above.
    genmCloseApp_DISCARD = Discard
    csoPrompt = Prompt
    genmCloseApp_PROMPT = Prompt
    genmCloseApp_SAVE = Save
End Enum
