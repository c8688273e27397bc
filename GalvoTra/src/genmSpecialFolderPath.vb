Public Enum genmSpecialFolderPath
   ''' <summary>
   ''' These numbers are not those of System.Environment.SpecialFolder: Desktop is 5 here but 0
   ''' there, and MyDocuments (12) and Personal (15) differ here though both are 5 there. Convert by
   ''' name, not by cast. Values start at 1, so zero names no folder, and inserting a member
   ''' renumbers every later one.
   ''' </summary>
   ApplicationData = 1 'The directory that serves as a common repository for application-specific data for the current roaming user.
   CommonApplicationData 'The directory that serves as a common repository for application-specific data that is used by all users.
   CommonProgramFiles 'The directory for components that are shared across applications.
   Cookies 'The directory that serves as a common repository for Internet cookies.
   Desktop 'The logical Desktop rather than the physical file system location.
   DesktopDirectory 'The directory used to physically store file objects on the desktop.
   Favorites 'The directory that serves as a common repository for the user's favorite items.
   History 'The directory that serves as a common repository for Internet history items.
   InternetCache 'The directory that serves as a common repository for temporary Internet files.
   LocalApplicationData 'The directory that serves as a common repository for application-specific data that is used by the current, non-roaming user.
   MyComputer 'My based directory. This value is recognized in Windows Vista for backward compatibility, but the special folder itself is no longer used.
   MyDocuments 'The My Documents folder.
   MyMusic 'The My Music folder.
   MyPictures 'The My Pictures folder.
   Personal 'The directory that serves as a common repository for documents.
   ProgramFiles 'The program files directory.
   Programs 'The directory that contains the user's program groups.
   Recent 'The directory that contains the user's most recently used documents.
   SendTo 'The directory that contains the Send To menu items.
   StartMenu 'The directory that contains the Start menu items.
   Startup 'The directory that corresponds to the user's Startup program group.
   System 'The system directory.
   Templates 'The directory that serves as a common repository for document templates.
   CommonPrograms = 24
   CommonStartMenu = 25
   CommonStartup = 26
   genmSpecialFolderPath_ApplicationTemplates = 27
   genmSpecialFolderPath_ProgramFilesCommonX86 = 28
   gSFP_ProgramFiles_X86 = 29
   gSFP_UserProfile = 30
   ' Aliases of the members above.
   genmSpecialFolderPath_ProgramFilesCommon = CommonProgramFiles
   genmSpecialFolderPath_Desktop = Desktop
   genmSpecialFolderPath_InternetCache = InternetCache
   genmSpecialFolderPath_MyDocuments = MyDocuments
   genmSpecialFolderPath_Recent = Recent
End Enum
