''' <summary>
''' The feature permission type 2 values the parts use. Names that mean the same thing are aliases
''' of one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmFeaturePermissionType2
    None = 0
    Denied = 1
    Disabled = 2
    Enabled = 3
    NotAvailable = 4
    PreviewProd = 5
    [ReadOnly] = 6
    TrialOnly = 7
    ' Other names the parts use for the members above; each reads back as that member.
    eType2Enabled = Enabled
    constNotAvailable = NotAvailable
    constTrialOnly = TrialOnly
End Enum
