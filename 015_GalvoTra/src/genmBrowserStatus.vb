''' <summary>
''' Values of the browser status setting, as the parts name them.
''' </summary>
Public Enum genmBrowserStatus
    NotSet = 0
    AllBrowsersLaunched = 1
    BrowserIsRefreshingCollection = 2
    Browsing = 3
    entBrowserStatus_Busy = 4
    FoundNewBrowser_ProcessingFrameset = 5
    genBrowserReadyStateComplete = 6
    gintBROWSER_LOADING_SHELLWINDOWS_WINDOWREGISTERED = 7
    Loading = 8
    PreparingToAddIEFrameTabHostedWindow = 9
    Ready = 10
    ' Other names the parts use for the members above; each reads back as that member.
    gBrowserStatus_Loading = Loading
    genmBrowserStatus_Loading = Loading
    gintBROWSER_LOADING = Loading
    entBrowserStatus_Ready = Ready
    gBrowserStatus_Ready = Ready
    genmBrowserStatus_Ready = Ready
End Enum
