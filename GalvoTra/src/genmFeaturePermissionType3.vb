''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another. The meanings it shares with genmFeaturePermissionType2 have the same numbers
''' there.
''' </summary>
Public Enum genmFeaturePermissionType3
    None = 0
    Enabled = 1
    Limited = 2
    NotAvailable = 3
    TrialOnly = 4
    ' Aliases of the members above.
    eType3Enabled = Enabled
    eType3Limited = Limited
    constNotAvailable = NotAvailable
    constTrialOnly = TrialOnly
End Enum
