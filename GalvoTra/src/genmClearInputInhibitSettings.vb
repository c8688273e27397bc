''' <summary>
''' The clear input inhibit settings values the parts use. Names that mean the same thing are
''' aliases of one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmClearInputInhibitSettings
    Off = 0
    ClearIfInhibited = 1
    WaitForUnlockState = 2
    ' Other names the parts use for the members above; each reads back as that member.
    genmClrInputInh3270 = ClearIfInhibited
    gintCLEAR_INPUT_INHIBIT_ON = ClearIfInhibited
    gintCLEAR_INPUT_INHIBIT_OFF = Off
End Enum
