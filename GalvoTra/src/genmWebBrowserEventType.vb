''' <summary>
''' Numbers events from Unknown 0 to ProgressChange 8, one name per value.
''' </summary>
Public Enum genmWebBrowserEventType
    Unknown = 0
    BeforeNavigate2 = 1
    DocumentComplete = 2
    DownloadBegin = 3
    DownloadComplete = 4
    FileDownload = 5
    NavigateComplete2 = 6
    NewWindow2 = 7
    ProgressChange = 8
End Enum
