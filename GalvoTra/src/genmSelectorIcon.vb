Public Enum genmSelectorIcon
   'Do not change the values of the Enum members since they are saved in the settings file - they are use in App.SelectorIcon as letters - just stored as an Integer.
   Alpha = 1
   ''' <summary>
   ''' Counting from Alpha = 1, Charlie is 3 and Zulu is 26; zero names no letter.
   ''' </summary>
   Bravo
   Charlie
   Delta
   Echo
   Foxtrot
   Golf
   Hotel
   India
   Juliet
   Kilo
   Lima
   Mike
   November
   Oscar
   Papa
   Quebec
   Romeo
   Sierra
   Tango
   Uniform
   Victor
   Whiskey
   Xray
   Yankee
   Zulu
   sicCrosshair = 27
End Enum
