''' <summary>
''' The bring top most behavior values the parts use. Names that mean the same thing are aliases of
''' one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmBringTopMostBehavior
    None = 0
    enmBringScriptAppForwardAfterLaunch = 1
    enmBringTargetAppTopMostBeforeAction = 2
    gintBRINGTOPMOST_FRAMEWINDOW = 3
    MoveOffLinkedMonitor = 4
    ' Other names the parts use for the members above; each reads back as that member.
    eWin32 = None
End Enum
