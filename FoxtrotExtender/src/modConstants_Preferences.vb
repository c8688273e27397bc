''' <summary>
''' Preference key names; each is the upper-case, underscore-separated form of a configuration field
''' name in modConstants.
''' </summary>
Module modConstants_Preferences
    Public Const gstrPREF_START_WITH_WINDOWS As String = "START_WITH_WINDOWS"
    Public Const gstrPREF_SCRIPT_PROJECT_PATH As String = "SCRIPT_PROJECT_PATH"
    Public Const gstrPREF_SCRIPT_PROJECT_UPDATE_PATH As String = "SCRIPT_PROJECT_UPDATE_PATH"
End Module 'modConstants_Preferences
