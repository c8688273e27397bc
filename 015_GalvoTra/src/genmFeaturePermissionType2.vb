''' <summary>
''' Values of the feature permission type 2 setting, as the parts name them.
''' </summary>
Public Enum genmFeaturePermissionType2
    None = 0
    constNotAvailable = 1
    constTrialOnly = 2
    Denied = 3
    Disabled = 4
    eType2Enabled = 5
    PreviewProd = 6
    [ReadOnly] = 7
End Enum
