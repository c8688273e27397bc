Option Explicit On

Namespace Global.GalvoTra

    ''' <summary>
    ''' FOXEnum.menmStartupStep (FOXEnum = GalvoTra): the steps of the main window's start. The
    ''' steps set a value under one name and test it under another, so every name of one meaning is
    ''' an alias of one value:
    ''' none -> splash -> login -> licence + session -> done/home -> project.
    ''' </summary>
    Public Enum menmStartupStep
        'No step yet.
        menmInvalidStartupStep = 0
        menmStartupStepNone = menmInvalidStartupStep

        'The splash screen (first step, always).
        menmStartupStep_Splash = 1
        menmDisplaySplash = menmStartupStep_Splash
        menmPreSplash = menmStartupStep_Splash
        menmStartup = menmStartupStep_Splash
        Uninitialized = menmStartupStep_Splash

        'The login panel is shown (or the login is under way).
        menmStartupStep_Login = 2
        menmLogin = menmStartupStep_Login
        enumLogIn = menmStartupStep_Login
        LogOn = menmStartupStep_Login
        Next_Security = menmStartupStep_Login
        LogonMsg_ChooseExperienceLevel = menmStartupStep_Login
        menmStartupStep_LoggingOn = menmStartupStep_Login
        LOGGING_IN = menmStartupStep_Login

        'Get the licence and start the session (after a login, or with no login demanded).
        menmStartupStep_GetLicense_StartSession = 3
        GetLicense = menmStartupStep_GetLicense_StartSession
        Next_ClassicExperience = menmStartupStep_GetLicense_StartSession
        menmStartupStep_UpgradeSessionLog = menmStartupStep_GetLicense_StartSession

        'The final step: the main window is allowed to start.
        menmStartupStep_Done = 4
        FinalStep = menmStartupStep_Done

        'The home screen.
        Home = 5
        menmHome = Home
        HomeScreen = Home
        smActive = Home
        DONE = Home
        StartupStep_Complete = Home
        STARTUP_COMPLETED = Home
        FINISHED_STARTUP_STEPS = Home
        genmFinalCheckTimerTicked = Home
        OpenOptionsS999 = Home
        ShowCommonDialogS500 = Home

        'A project is open in the builder (author view).
        Project = 6
        menmProject = Project
        smReadyToRun = Project
        DONE_SHOW_AUTHOR = Project
        StartupStep_ProjectLoaded = Project
        genmStartupComplete = Project
        Complete = Project
        WaitingForUserToOpenProject = Project

        'Choose the experience level (welcome page).
        LogonComplete_ChooseExperienceLevelForm = 7
        Welcome = LogonComplete_ChooseExperienceLevelForm

        'The application ends.
        menmStartupStep_Exit = 8
        menmStartupStepEnd = menmStartupStep_Exit

        'Licence outcomes.
        LicenseError = 9
        menmNoLicense = LicenseError
        LicenseWarning = 10
        RestartAppStep = 11
        WaitForOkStep = 12
        DoNothingStep = 13
        BETA_PERIOD_HAS_ENDED = 14
        UNSUPPORTED_CORECOUNT = 15
        LICENSE_ACTIVATION_AUTOEMAIL = 16
        Activation_AddLicense = 17
        Activation_Start = 18
        PasswordExpired_Msg = 19
        menmStartupStep_RequestLanguage = 20
        menmStartupStep_ExclusiveLicense = 21
        menmForcedUpdate = 22

        'Account changes.
        Switch_User = 23
        Switch_Company = 24
        Logging_Off = 25

        'Other start modes.
        menmBot = 26
        menmProjectAutoAuthenticated = 27
        menmSplashAutoAuthenticated = 28
    End Enum

End Namespace
