''' <summary>
''' The feature permission type 3 values the parts use. Names that mean the same thing are aliases
''' of one number, so a value set under one part's name reads back under another's. The meanings
''' it shares with genmFeaturePermissionType2 have the same numbers there.
''' </summary>
Public Enum genmFeaturePermissionType3
    None = 0
    Enabled = 1
    Limited = 2
    NotAvailable = 3
    TrialOnly = 4
    ' Other names the parts use for the members above; each reads back as that member.
    eType3Enabled = Enabled
    eType3Limited = Limited
    constNotAvailable = NotAvailable
    constTrialOnly = TrialOnly
End Enum
