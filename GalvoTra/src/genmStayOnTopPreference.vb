Public Enum genmStayOnTopPreference
   ''' <summary>
   ''' Off is 1 and On is 2; zero names neither preference.
   ''' </summary>
   Off = 1
   [On]
   ' Other names the parts use for the members above; each reads back as that member.
   sotAlways = [On]
   Yes = [On]
End Enum
