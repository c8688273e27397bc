''' <summary>
''' [DEFAULT] equals ToAppear (1); WaitForDisabled (3) has no alias, while the prefixed names alias
''' 1 and 2.
''' </summary>
Public Enum genmWaitForTargetWaitType
    [DEFAULT] = 1
    ToAppear = 1
    ToDisappear = 2
    WaitForDisabled = 3
    ' Aliases of the members above.
    genmWaitForTarget_WAIT_FOR_TARGET_TO_APPEAR = ToAppear
    genmWaitForTarget_WAIT_FOR_TARGET_TO_DISAPPEAR = ToDisappear
End Enum
