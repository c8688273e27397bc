''' <summary>
''' Values of the action version setting, as the parts name them.
''' </summary>
Public Enum genmActionVersion
    ActionVersion_1 = 1
    eCurrentVer = 2
    enmActionVersion_IsGreaterThanOrEqualTo = 3
    enmActionVersion_IsLessThan = 4
    enmScriptVersionID = 5
    EqualTo = 6
    gAV_GreaterThanOrEqual = 7
    gAV_LessThanOrEqual = 8
    GENM_VERSION_Browser_SIUMLS_1 = 9
    GENM_VERSION_Browser_SSISIUMLS_1 = 10
    genmActionVerGreaterThan = 11
    genmActionVerGreaterThanOrEqual = 12
    genmActionVerLessThan = 13
    genmActionVerLessThanOrEqual = 14
    genmActionVersion24 = 15
    genmVersion_GreaterOrEqual = 16
    genmVersion_LessOrEqual = 17
    GreaterThan = 18
    GreaterThanOrEqualTo = 19
    LessThan = 20
    LessThanOrEqualTo = 21
    MajorVer = 22
    MinorVer = 23
    NotEqualTo = 24
    Send = 25
    V4_54 = 26
    Version_3 = 27
    Version_4 = 28
    ' Other names the parts use for the members above; each reads back as that member.
    gAV_LessThan = LessThan
End Enum
