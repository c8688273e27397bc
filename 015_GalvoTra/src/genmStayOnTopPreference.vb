Public Enum genmStayOnTopPreference
   ''' <summary>
   ''' Off is 1 and On is 2; zero names neither preference.
   ''' </summary>
   Off = 1
   [On]
   ' Meanings the parts name that the members above did not hold.
   sotAlways = 3
   Yes = 4
End Enum
