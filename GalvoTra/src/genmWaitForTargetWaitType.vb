Public Enum genmWaitForTargetWaitType
    ''' <summary>
    ''' DEFAULT and ToAppear share 1, so ToString on 1 may give either name.
    ''' </summary>
    [DEFAULT] = 1
    ToAppear = 1
    ToDisappear = 2
    ' Meanings the parts name that the members above did not hold.
    WaitForDisabled = 3
    ' Other names the parts use for the members above; each reads back as that member.
    genmWaitForTarget_WAIT_FOR_TARGET_TO_APPEAR = ToAppear
    genmWaitForTarget_WAIT_FOR_TARGET_TO_DISAPPEAR = ToDisappear
End Enum
