' Trace arguments CBrowsers.vb passes to CDiag by name: indent levels (intIndentLev) and the
' "no line item" target window (hwndTargetWindow).
Friend Module modTraceArgs

    Friend Const genmNormal As Integer = 0
    Friend Const genmEnterExitTrace_None As Integer = 0
    Friend Const genmIndent_StandardPlus1 As Integer = 1
    Friend Const genmLineItem_None As Integer = 0

End Module
