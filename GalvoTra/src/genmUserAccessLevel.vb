Public Enum genmUserAccessLevel
   ''' <summary>
   ''' Values are explicit, so reordering the lines keeps each stored number; zero names no level.
   ''' </summary>
   Unknown = 0
   FoxtrotAdmin = 1
   FoxtrotUser = 2
   FoxtrotOperator = 3
   FoxtrotScripter = 4
   'The above correspond to the Enum members in msysUserSecurity in the Foxtrot database.
   CodeX = 5
   menmBotLicensee = 6
   ' Full access: builds and runs botflows (the default user; the legacy "Admin" level, whose
   ' "Master" level is the administrator account).
   AccessFull = 8
   ' Aliases of the members above.
   ' The administrator: manages the accounts (the "admin" account), does not modify botflows.
   AccessAdministrator = FoxtrotAdmin
   Admin = FoxtrotAdmin
   constADMINISTRATOR = FoxtrotAdmin
   SysAdmin = FoxtrotAdmin
   ualMaster = FoxtrotAdmin
   genmUserFullAccess = AccessFull
   ualAdmin = AccessFull
   [Operator] = FoxtrotOperator
   AccessDeveloper = FoxtrotScripter
   genmUserCreateEditAccess = FoxtrotScripter
   Scripter = FoxtrotScripter
   ualPowerUser = FoxtrotScripter
   ' The read-only user: runs botflows, may not modify one.
   AccessBasic = FoxtrotUser
   genmUserAccessLevel_User_ReadOnly = FoxtrotUser
   genmUserReadOnlyAccess = FoxtrotUser
   Guest = FoxtrotUser
   Read_Only = FoxtrotUser
   ReadOnlyUser = FoxtrotUser
   UAL3_Reader = FoxtrotUser
   ualGuest = FoxtrotUser
   ualReadOnly = FoxtrotUser
   User = FoxtrotUser
   WriteNoEditFlow = FoxtrotUser
   AccessUnknown = Unknown
   enmAccessLevel_None = Unknown
   None = Unknown
   NotLoggedIn = Unknown
   ualNoAccess = Unknown
End Enum
