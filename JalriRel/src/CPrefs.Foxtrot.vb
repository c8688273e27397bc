' Supplies the main window's share of the preference set. AddFoxtrotFTOPrefs registers each
' main-window FTO preference with its data type, default value and category through AddFTOPref.
' The parameterless WriteAllPrefs forwards to the overload that takes a flag. Defaults that depend
' on the machine, such as the folders, are read when the preferences are added, so they reflect
' the user running the program at that moment.
Option Explicit On

Imports GalvoTra

''' <summary>The preferences the main window (Foxtrot) reads and writes.</summary>
Partial Public Class CPrefs

    ''' <summary>Writes the preferences that changed.</summary>
    Public Function WriteAllPrefs() As Boolean
        ' Passes False as the overload's flag; what the flag controls is decided in that overload.
        Return WriteAllPrefs(False)
    End Function

    ''' <summary>The FTO preferences of the main window, with their defaults (SetupFTOPrefs adds them).</summary>
    Private Sub AddFoxtrotFTOPrefs()
        ' Enum defaults are stored as their integer value, matching the pldtInteger type.
        AddFTOPref(genmFTO.Current_Theme, genmPrefDataType.pldtInteger, CInt(genmAppThemes.eAT_Blue), genmFTOPrefCategory.General)
        AddFTOPref(genmFTO.Experience_Level, genmPrefDataType.pldtInteger, CInt(genmExperienceLevel.BeginnerXPLvl), genmFTOPrefCategory.General)
        AddFTOPref(genmFTO.UserExperienceLevelIDE, genmPrefDataType.pldtInteger, CInt(genmExperienceLevel.eelDefault), genmFTOPrefCategory.General)
        AddFTOPref(genmFTO.Startup_View_Mode, genmPrefDataType.pldtInteger, CInt(genmStartupView.Options), genmFTOPrefCategory.General)
        AddFTOPref(genmFTO.ShowSideBars, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.General)
        ' The run settings a closed project goes back to (CScriptProject.CloseScriptProject): run speed
        ' 0-10 (11 = full speed), ignore breakpoints, hide the data while running.
        AddFTOPref(genmFTO.DefaultRunSpeed, genmPrefDataType.pldtInteger, 5, genmFTOPrefCategory.RunSettings)
        AddFTOPref(genmFTO.DefaultIgnoreBreakpoints, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.RunSettings)
        AddFTOPref(genmFTO.genmFTO_DisplayMode, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.RunSettings)
        ' The default encryption folder is the current user's temporary folder as GetTempPath
        ' gives it, ending in a directory separator.
        AddFTOPref(genmFTO.ftoGEN_ENCRYPTION_FOLDER, genmPrefDataType.Str, System.IO.Path.GetTempPath(), genmFTOPrefCategory.Folders)
        ' The future-features diagnostics and the three test-language switches all default to
        ' False.
        AddFTOPref(genmFTO.ShowFutureFeaturesDiag, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.General)
        AddFTOPref(genmFTO.TestLanguageNumbered, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.General)
        AddFTOPref(genmFTO.TestLanguageSetup, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.General)
        AddFTOPref(genmFTO.DiagnosticsTestLanguageInline, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.General)
        AddFTOPref(genmFTO.PowerTargetingMode, genmPrefDataType.pldtInteger, 0, genmFTOPrefCategory.General)
        AddFTOPref(genmFTO.MainFormDividerLoc, genmPrefDataType.pldtInteger, 50, genmFTOPrefCategory.General)
        ' These sixteen window sizes, places and percentages all start at 0 as integers, added in
        ' one loop instead of sixteen separate calls.
        For Each venmWindowPref As genmFTO In {genmFTO.MainFormHeightDuringLastSave, genmFTO.MainFormLocX, genmFTO.MainFormLocY,
                                               genmFTO.MainFormWidthDuringLastSave, genmFTO.MainFormWindowHeightAsPercentageOfScreen,
                                               genmFTO.MainFormWindowWidthAsPercentageOfScreen, genmFTO.MainFormWorkingScreenLocX,
                                               genmFTO.MainFormWorkingScreenLocY, genmFTO.Preference_Bot_Primary_Height,
                                               genmFTO.Preference_Bot_Primary_Width, genmFTO.Preference_Bot_Primary_X_Coordinate,
                                               genmFTO.Preference_Bot_Primary_Y_Coordinate, genmFTO.Preference_Min_Application_Height_Percent,
                                               genmFTO.Preference_Min_Application_Width_Percent, genmFTO.Preference_Override_Height,
                                               genmFTO.Preference_Override_Width}
            AddFTOPref(venmWindowPref, genmPrefDataType.pldtInteger, 0, genmFTOPrefCategory.General)
        Next
        ' The folder the Open and Save dialogs start in; the mail server a new project's email starts from.
        AddFTOPref(genmFTO.DefaultProjectFolder, genmPrefDataType.pldtString, Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), genmFTOPrefCategory.Folders)
        ' The default SMTP settings start with no authentication, no SSL, and an empty user name,
        ' password and display name.
        AddFTOPref(genmFTO.DefaultSMTPReqAuth, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcEmail)
        AddFTOPref(genmFTO.DefaultSMTPUsername, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcEmail)
        AddFTOPref(genmFTO.DefaultSMTPPassword, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcEmail)
        AddFTOPref(genmFTO.DefaultSMTPEnableSSL, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.pfcEmail)
        AddFTOPref(genmFTO.DefaultSMTPDisplayName, genmPrefDataType.pldtString, "", genmFTOPrefCategory.pfcEmail)
        ' The user's folders of the path tokens: the desktop, and the Foxtrot data folder that holds the user's files.
        AddFTOPref(genmFTO.FTO_DESKTOPPATH, genmPrefDataType.pldtString, Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), genmFTOPrefCategory.Folders)
        ' Four path preferences share one default, the result of GetDefaultPrefsPath("", False),
        ' which is called afresh on each pass of the loop.
        For Each venmPathPref As genmFTO In {genmFTO.FTO_FOXTROTPATH, genmFTO.FTO_USERACCESSFILEPATH, genmFTO.FTO_USERPREFERENCESPATH, genmFTO.FTO_USEROVERRIDEPATH}
            AddFTOPref(venmPathPref, genmPrefDataType.pldtString, mobjFTWin32.GetDefaultPrefsPath("", False), genmFTOPrefCategory.Folders)
        Next
        ' How a web link waits and shows its window (the Extender's run settings set these values).
        AddFTOPref(genmFTO.enmFTO_WebLinkWindowState, genmPrefDataType.pldtInteger, 5, genmFTOPrefCategory.RunSettings)
        AddFTOPref(genmFTO.enmFTO_WaitForWebLinkCols, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.RunSettings)
        AddFTOPref(genmFTO.enmFTO_WaitForWebLinkNot, genmPrefDataType.pldtBoolean, True, genmFTOPrefCategory.RunSettings)
        ' The main window starts not maximized, and Preference_Override_Maximize_On_Start defaults
        ' to False.
        AddFTOPref(genmFTO.MainFormIsMaximized, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.General)
        AddFTOPref(genmFTO.Preference_Override_Maximize_On_Start, genmPrefDataType.pldtBoolean, False, genmFTOPrefCategory.General)
    End Sub

End Class
