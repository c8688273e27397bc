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
End Enum
