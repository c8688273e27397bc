''' <summary>
''' Values of the browser type setting, as the parts name them.
''' </summary>
Public Enum genmBrowserType
    None = 0
    UNDEFINED = 1
    Unknown = 2
    AmisysTridentDlgFrame = 3
    AttachmateReflectionTerminal = 4
    entBrowserType_IETab = 5
    gBrowserType_IE = 6
    genmEmbeddedBrowser_IESvr = 7
    HtmlHta = 8
    IEBrowserTab = 9
    NULL_TYPE = 10
    OTHER_SHDOCVW_CONTROL = 11
    Parentless = 12
    PublicObject_IE = 13
    TridentDlgFrame = 14
    WindowsExplorer = 15
    ' Other names the parts use for the members above; each reads back as that member.
    giBROWSERTYPE_UNKNOWN = Unknown
End Enum
