''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmClearInputInhibitSettings
    Off = 0
    ClearIfInhibited = 1
    WaitForUnlockState = 2
    ' Aliases of the members above.
    genmClrInputInh3270 = ClearIfInhibited
    gintCLEAR_INPUT_INHIBIT_ON = ClearIfInhibited
    gintCLEAR_INPUT_INHIBIT_OFF = Off
End Enum
