''' <summary>
''' Values of the blockable features setting, as the parts name them.
''' </summary>
Public Enum genmBlockableFeatures
    None = 0
    BrowserTargeting = 1
    compActiveDirectoryAuth = 2
    constBF_FEATURE = 3
    constBF_FEATURE_EMAIL_V2 = 4
    EmulatorTargeting = 5
    ExcelTargeting = 6
    FileFolderActions = 7
    Foxtrot_Login = 8
    FtpActions = 9
    genmBlockableFeatureNone = 10
    LDAP_Authentication = 11
    LoginLDAP = 12
    LoginSQL = 13
    PdfTargeting = 14
    ProgrammingTools = 15
    WindowsTargeting = 16
End Enum
