''' <summary>
''' The kind of window a browser object wraps; Unknown (0) is also the value of an unset field.
''' </summary>
Public Enum genmBrowserType
    Unknown = 0
    AmisysTridentDlgFrame = 1
    AttachmateReflectionTerminal = 2
    EmbeddedIEServer = 3
    HtmlHta = 4
    IE = 5
    IEBrowserTab = 6
    Parentless = 7
    TridentDlgFrame = 8
    WindowsExplorer = 9
    ' Aliases of the members above.
    genmEmbeddedBrowser_IESvr = EmbeddedIEServer
    OTHER_SHDOCVW_CONTROL = EmbeddedIEServer
    gBrowserType_IE = IE
    PublicObject_IE = IE
    entBrowserType_IETab = IEBrowserTab
    giBROWSERTYPE_UNKNOWN = Unknown
    None = Unknown
    NULL_TYPE = Unknown
    UNDEFINED = Unknown
End Enum
