''' <summary>
''' The comparison CAction.CompareVersion applies between a step's version and the version passed
''' in.
''' </summary>
Public Enum genmActionVersion
    ''' <summary>
    ''' The six comparisons are numbered 1 to 6 and none is 0, so a field left at its default value
    ''' names no comparison.
    ''' </summary>
    EqualTo = 1
    NotEqualTo = 2
    LessThan = 3
    LessThanOrEqualTo = 4
    GreaterThan = 5
    GreaterThanOrEqualTo = 6
    ' Aliases of the members above.
    genmActionVerGreaterThan = GreaterThan
    ''' <summary>
    ''' Each name from here through Version_4 is 6, so ToString on that value may return any of
    ''' them; compare the numbers, not the text.
    ''' </summary>
    ActionVersion_1 = GreaterThanOrEqualTo
    enmActionVersion_IsGreaterThanOrEqualTo = GreaterThanOrEqualTo
    gAV_GreaterThanOrEqual = GreaterThanOrEqualTo
    GENM_VERSION_Browser_SSISIUMLS_1 = GreaterThanOrEqualTo
    genmActionVerGreaterThanOrEqual = GreaterThanOrEqualTo
    genmActionVersion24 = GreaterThanOrEqualTo
    genmVersion_GreaterOrEqual = GreaterThanOrEqualTo
    MajorVer = GreaterThanOrEqualTo
    Send = GreaterThanOrEqualTo
    Version_4 = GreaterThanOrEqualTo
    ''' <summary>
    ''' Names from here through V4_54 are 3, and the five after them are 4.
    ''' </summary>
    eCurrentVer = LessThan
    enmActionVersion_IsLessThan = LessThan
    enmScriptVersionID = LessThan
    gAV_LessThan = LessThan
    GENM_VERSION_Browser_SIUMLS_1 = LessThan
    genmActionVerLessThan = LessThan
    V4_54 = LessThan
    gAV_LessThanOrEqual = LessThanOrEqualTo
    genmActionVerLessThanOrEqual = LessThanOrEqualTo
    genmVersion_LessOrEqual = LessThanOrEqualTo
    MinorVer = LessThanOrEqualTo
    Version_3 = LessThanOrEqualTo
End Enum
