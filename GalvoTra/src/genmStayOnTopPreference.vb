Public Enum genmStayOnTopPreference
   ''' <summary>
   ''' Off is 1 and On is 2; zero names neither preference.
   ''' </summary>
   Off = 1
   [On]
   ' Aliases of the members above.
   sotAlways = [On]
   Yes = [On]
End Enum
