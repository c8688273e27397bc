''' <summary>
''' Values of the case adjustment setting, as the parts name them.
''' </summary>
Public Enum genmCaseAdjustment
    gUNDEFINED = 0
    None = 1
    CaseCurrent = 2
    ceNoCaseAdjustment = 3
    CommonCaseAdj_Inline_Off = 4
    giCASE_ADJUST_DOWN = 5
    giCASE_ADJUST_INITCAP = 6
    giCASE_ADJUST_UP = 7
    pcaNone = 8
    pcaUpperCase = 9
End Enum
