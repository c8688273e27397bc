''' <summary>
''' The case change FormatText applies. FormatText treats a value above InitCap and below Undefined
''' as invalid, so the four numbers keep that order.
''' </summary>
Public Enum genmCaseAdjustment
    None = 0
    Undefined = 4
    Down = 2
    InitCap = 3
    Up = 1
    ' Aliases of the members above.
    giCASE_ADJUST_DOWN = Down
    giCASE_ADJUST_INITCAP = InitCap
    CaseCurrent = None
    ceNoCaseAdjustment = None
    CommonCaseAdj_Inline_Off = None
    pcaNone = None
    gUNDEFINED = Undefined
    giCASE_ADJUST_UP = Up
    pcaUpperCase = Up
End Enum
