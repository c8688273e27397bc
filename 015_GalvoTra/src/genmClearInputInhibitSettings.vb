''' <summary>
''' Values of the clear input inhibit settings setting, as the parts name them.
''' </summary>
Public Enum genmClearInputInhibitSettings
    ClearIfInhibited = 1
    genmClrInputInh3270 = 2
    gintCLEAR_INPUT_INHIBIT_OFF = 3
    gintCLEAR_INPUT_INHIBIT_ON = 4
    WaitForUnlockState = 5
End Enum
