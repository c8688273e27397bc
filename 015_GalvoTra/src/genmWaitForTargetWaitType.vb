Public Enum genmWaitForTargetWaitType
    ''' <summary>
    ''' DEFAULT and ToAppear share 1, so ToString on 1 may give either name.
    ''' </summary>
    [DEFAULT] = 1
    ToAppear = 1
    ToDisappear = 2
End Enum
