''' <summary>
''' Values of the bring top most behavior setting, as the parts name them.
''' </summary>
Public Enum genmBringTopMostBehavior
    enmBringScriptAppForwardAfterLaunch = 1
    enmBringTargetAppTopMostBeforeAction = 2
    eWin32 = 3
    gintBRINGTOPMOST_FRAMEWINDOW = 4
    MoveOffLinkedMonitor = 5
End Enum
