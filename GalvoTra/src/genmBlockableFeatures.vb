''' <summary>
''' The blockable features values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmBlockableFeatures
    None = 0
    BrowserTargeting = 1
    constBF_FEATURE = 2
    constBF_FEATURE_EMAIL_V2 = 3
    EmulatorTargeting = 4
    ExcelTargeting = 5
    FileFolderActions = 6
    Foxtrot_Login = 7
    FtpActions = 8
    LDAP_Authentication = 9
    LoginSQL = 10
    PdfTargeting = 11
    ProgrammingTools = 12
    WindowsTargeting = 13
    ' Other names the parts use for the members above; each reads back as that member.
    compActiveDirectoryAuth = LDAP_Authentication
    LoginLDAP = LDAP_Authentication
    genmBlockableFeatureNone = None
End Enum
