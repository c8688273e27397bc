Public Enum genmWaitForTargetWaitType
    ''' <summary>
    ''' DEFAULT and ToAppear share 1, so ToString on 1 may give either name.
    ''' </summary>
    [DEFAULT] = 1
    ToAppear = 1
    ToDisappear = 2
    ' Meanings the parts name that the members above did not hold.
    genmWaitForTarget_WAIT_FOR_TARGET_TO_APPEAR = 3
    genmWaitForTarget_WAIT_FOR_TARGET_TO_DISAPPEAR = 4
    WaitForDisabled = 5
End Enum
