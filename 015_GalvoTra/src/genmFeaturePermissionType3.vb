''' <summary>
''' Values of the feature permission type 3 setting, as the parts name them.
''' </summary>
Public Enum genmFeaturePermissionType3
    None = 0
    constNotAvailable = 1
    constTrialOnly = 2
    eType3Enabled = 3
    eType3Limited = 4
End Enum
