Public Enum genmTraceLineColor
   None
   Red
   Orange
   Yellow
   Green
   Blue
   Purple
   Gray
   ''' <summary>
   ''' Each dark shade sits 100 above its base colour: Red is 1 and DarkRed is 101, Gray is 7 and
   ''' DarkGray is 107.
   ''' </summary>
   DarkRed = 101
   DarkOrange
   DarkYellow
   DarkGreen
   DarkBlue
   DarkPurple
   DarkGray
   Black = 201
   Ghost = 202
   Ogre = 301
   Princess = 302
   Donkey = 303
   McFoxtrot = 304
   Fire = 305
   Ice = 306
   ATeam = 307
   Legacy = 308
End Enum
