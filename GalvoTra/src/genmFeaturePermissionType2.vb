''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another. A feature's value is read both as this type and as
''' genmFeaturePermissionType3: the meanings the two share (none, enabled, not available, trial
''' only) have the same numbers in both.
''' </summary>
Public Enum genmFeaturePermissionType2
    None = 0
    Enabled = 1
    NotAvailable = 3
    TrialOnly = 4
    Denied = 5
    Disabled = 6
    PreviewProd = 7
    [ReadOnly] = 8
    ' Aliases of the members above.
    eType2Enabled = Enabled
    constNotAvailable = NotAvailable
    constTrialOnly = TrialOnly
End Enum
