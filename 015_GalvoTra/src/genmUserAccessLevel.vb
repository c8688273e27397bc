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
   ' Meanings the parts name that the members above did not hold.
   CodeX = 5
   menmBotLicensee = 6
   WriteNoEditFlow = 7
   ' Other names the parts use for the members above; each reads back as that member.
   AccessAdministrator = FoxtrotAdmin
   AccessFull = FoxtrotAdmin
   Admin = FoxtrotAdmin
   constADMINISTRATOR = FoxtrotAdmin
   genmUserFullAccess = FoxtrotAdmin
   SysAdmin = FoxtrotAdmin
   ualAdmin = FoxtrotAdmin
   ualMaster = FoxtrotAdmin
   [Operator] = FoxtrotOperator
   AccessDeveloper = FoxtrotScripter
   genmUserCreateEditAccess = FoxtrotScripter
   Scripter = FoxtrotScripter
   ualPowerUser = FoxtrotScripter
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
   AccessUnknown = Unknown
   enmAccessLevel_None = Unknown
   None = Unknown
   NotLoggedIn = Unknown
   ualNoAccess = Unknown
End Enum
