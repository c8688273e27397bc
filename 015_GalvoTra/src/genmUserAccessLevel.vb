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
   AccessAdministrator = 5
   AccessBasic = 6
   AccessDeveloper = 7
   AccessFull = 8
   AccessUnknown = 9
   CodeX = 10
   constADMINISTRATOR = 11
   enmAccessLevel_None = 12
   genmUserAccessLevel_User_ReadOnly = 13
   genmUserCreateEditAccess = 14
   genmUserFullAccess = 15
   genmUserReadOnlyAccess = 16
   Guest = 17
   menmBotLicensee = 18
   None = 19
   NotLoggedIn = 20
   [Operator] = 21
   ReadOnlyUser = 22
   Scripter = 23
   SysAdmin = 24
   UAL3_Reader = 25
   ualAdmin = 26
   ualMaster = 27
   ualNoAccess = 28
   ualPowerUser = 29
   User = 30
   WriteNoEditFlow = 31
   ' Other names the parts use for the members above; each reads back as that member.
   Read_Only = genmUserAccessLevel_User_ReadOnly
   ualReadOnly = genmUserAccessLevel_User_ReadOnly
   ualGuest = Guest
   Admin = ualAdmin
End Enum
