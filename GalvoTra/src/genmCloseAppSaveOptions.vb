''' <summary>
''' The close app save options values the parts use. Names that mean the same thing are aliases of
''' one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmCloseAppSaveOptions
    Prompt = 1
    Save = 2
    Discard = 3
    ' Other names the parts use for the members above; each reads back as that member.
    genmCloseApp_DISCARD = Discard
    csoPrompt = Prompt
    genmCloseApp_PROMPT = Prompt
    genmCloseApp_SAVE = Save
End Enum
