''' <summary>
''' The state of the browser collection while windows are found and loaded; NotSet (0) is the start
''' state.
''' </summary>
Public Enum genmBrowserStatus
    NotSet = 0
    AllBrowsersLaunched = 1
    BrowserIsRefreshingCollection = 2
    Busy = 3
    FoundNewBrowser_ProcessingFrameset = 4
    gintBROWSER_LOADING_SHELLWINDOWS_WINDOWREGISTERED = 5
    Loading = 6
    PreparingToAddIEFrameTabHostedWindow = 7
    Ready = 8
    ' Aliases of the members above.
    Browsing = Busy
    entBrowserStatus_Busy = Busy
    gBrowserStatus_Loading = Loading
    genmBrowserStatus_Loading = Loading
    gintBROWSER_LOADING = Loading
    entBrowserStatus_Ready = Ready
    gBrowserStatus_Ready = Ready
    genBrowserReadyStateComplete = Ready
    genmBrowserStatus_Ready = Ready
End Enum
