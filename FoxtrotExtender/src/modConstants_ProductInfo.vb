''' <summary>
''' Product identity strings: executable and window titles, the listener form title, a DDE utility
''' name, contact and support details for two brandings, companion file names, file extensions and
''' defaults for a new task. Every entry is a compile-time constant except gstrHelpFilePath, which
''' is a shared variable. The two sets of company details line up field by field only in part: the
''' alternate set has no separate local and general phone numbers, and it splits its support address
''' into display text and a link target.
''' </summary>
Module modConstants_ProductInfo
    Public Const gstrFOXTROTONE_EXE_NAME As String = "Foxtrot.exe"
    Public Const gstrFOXTROTONE_APP_TITLE As String = "FoxtrotX" 'the title Foxtrot gives its main window when started with /FoxtrotX
    Public Const gstrPRODUCT_NAME_FOXTROTX As String = "Foxtrot Extender"

    Public Const gstrMSG_LISTENER_FORM_TITLE As String = "Foxtrot Extender Listener"
    Public Const gstrDDE_UTILITYNAME As String = "FTExtenderDDE"

    Public Const gstrCOMPANY_SHORT_NAME As String = "Contoso"
    Public Const gstrCOMPANY_LONG_NAME As String = "Contoso UK Ltd"
    Public Const gstrCOMPANY_PHONE_LOCAL As String = "(555) 010-0100"
    Public Const gstrCOMPANY_PHONE_GENERAL As String = "1-800-555-0101"
    Public Const gstrCOMPANY_SHORT_HOMEPAGE_URL As String = "www.contoso.example"
    ''' <summary>
    ''' The short and long homepage forms differ only in that the long one carries the scheme
    ''' prefix; the support URLs below follow the same pattern.
    ''' </summary>
    Public Const gstrCOMPANY_LONG_HOMEPAGE_URL As String = "https://www.contoso.example"

    Public Const gstrSUPPORT_PHONE As String = "1-800-555-0102"
    Public Const gstrSUPPORT_EMAIL As String = "foxtrotsupport@contoso.example"
    Public Const gstrSUPPORT_SHORT_URL As String = "www.contoso.example/foxtrotsupport"
    Public Const gstrSUPPORT_LONG_URL As String = "https://www.contoso.example/foxtrotsupport"

    Public Const gstrDEMO_VIDEO_URL As String = "http://www.fabrikam.example/productsServices/demovideo.aspx"

    ''' <summary>
    ''' Alternate company details; per its comment, gblnALVITRO_BRINOVO_BUILD selects the
    ''' partner build.
    ''' </summary>
    Public Const gstrALVITRO_COMPANY_SHORT_NAME As String = "Tailspin"
    Public Const gstrALVITRO_COMPANY_LONG_NAME As String = "Tailspin, Inc."
    Public Const gstrALVITRO_SHORT_HOMEPAGE_URL As String = "www.tailspin.example"
    Public Const gstrALVITRO_LONG_HOMEPAGE_URL As String = "http://www.tailspin.example"
    ''' <summary>
    ''' Holds two numbers in one string, the second in parentheses, so it is display text rather
    ''' than a single number to dial.
    ''' </summary>
    Public Const gstrALVITRO_SUPPORT_PHONE As String = "1-800-555-0103  (1-800-555-0104)"
    Public Const gstrALVITRO_SUPPORT_EMAIL As String = "support@tailspin.example"
    Public Const gstrALVITRO_SUPPORT_URL_TEXT As String = "http://support.tailspin.example"
    ''' <summary>
    ''' The same address as gstrALVITRO_SUPPORT_URL_TEXT with a query string added, so the shown
    ''' text and the link target stay separate.
    ''' </summary>
    Public Const gstrALVITRO_SUPPORT_URL_LINK As String = "http://support.tailspin.example/?=enhmenu"

    Public Const gstrPRODUCT_NAME_ALVITRO As String = "Wingtip Enabler"
    Public Const gstrALVITRO_BRINOVO_ENABLER_URL As String = "www.wingtip.example"

    Public Const gstrBETA_SUPPORT_EMAIL As String = "betasupport@fabrikam.example"

    ''' <summary>
    ''' Bare file names with no folder part; each one needs a directory joined to it before it
    ''' points to a specific file.
    ''' </summary>
    Public Const gstrFOXTROTX_FILENAME As String = "FoxtrotExtender.exe"
    Public Const gstrADMIN_CENTER_FILENAME As String = "FoxtrotAdministrator.exe"
    Public Const gstrSYSTEM_INFO_FILENAME As String = "FoxtrotSystemInfo.exe"
    Public Const gstrHELP_FILENAME As String = "FoxtrotExtenderHelp.chm"

    Public Const gstrMAIN_FILE_EXT As String = ".fsp" 'used for the extension when saving scriptprojects
    ''' <summary>
    ''' Both extensions include the leading dot, so each can be appended directly to a base name.
    ''' </summary>
    Public Const gstrDIAGNOSTIC_VIEW_FILE_EXT As String = ".dvw"

    ''' <summary>
    ''' Unlike everything around it, this is a variable: it is Nothing until something assigns it,
    ''' and every module sees the same value.
    ''' </summary>
    Public gstrHelpFilePath As String
    ''' <summary>
    ''' Name and description given to a newly created task.
    ''' </summary>
    Public Const gstrDEFAULT_TASK_NAME As String = "New Task"
    Public Const gstrDEFAULT_TASK_DESCRIPTION As String = "This is the default task."

End Module 'modConstants_ProductInfo
