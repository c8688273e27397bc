''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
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
    ' Aliases of the members above.
    compActiveDirectoryAuth = LDAP_Authentication
    LoginLDAP = LDAP_Authentication
    genmBlockableFeatureNone = None
End Enum
