''' <summary>
''' Shared constants: an interface back colour, key names for package entry-point parameters,
''' configuration field names and two preferences file names. The colour's three bytes are all
''' &amp;HD0, so it reads the same in RGB or BGR order.
''' </summary>
Module modConstants
    Public Const goleINTERFACE_BACKCOLOR As Long = &HD0D0D0

    Public Const gstrPKG_EP_RUNTASK_TASKGUID As String = "TASKGUID"
    Public Const gstrPKG_EP_RUNTASK_SAVESCRIPTPROJECT As String = "SAVESCRIPTPROJECT"
    Public Const gstrPKG_EP_LAUNCHAPP_EXEPATH As String = "EXEPATH"
    Public Const gstrPKG_EP_LAUNCHURL_URL As String = "URL"

    Public Const gstrCONFIG_FIELDNAME_STARTWITHWINDOWS As String = "StartWithWindows"
    Public Const gstrCONFIG_FIELDNAME_SCRIPTPROJECT_PATH As String = "ScriptProjectPath"
    Public Const gstrCONFIG_FIELDNAME_SCRIPTPROJECT_UPDATE_PATH As String = "ScriptProjectUpdatePath"

    Public Const gstrCONFIG_FILENAME As String = "FoxtrotXPrefs.txt"

    Public Const gstrFOXTROTEXTENDER_CONFIG_FILENAME As String = "FoxtrotExtenderPrefs.txt"

End Module 'modConstants
