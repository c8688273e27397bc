''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmBringTopMostBehavior
    None = 0
    enmBringScriptAppForwardAfterLaunch = 1
    enmBringTargetAppTopMostBeforeAction = 2
    gintBRINGTOPMOST_FRAMEWINDOW = 3
    MoveOffLinkedMonitor = 4
    ' Aliases of the members above.
    eWin32 = None
End Enum
