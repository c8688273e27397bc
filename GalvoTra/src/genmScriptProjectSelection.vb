''' <summary>
''' Chooses to create (1) or open (2) a script project, and no member is 0.
''' </summary>
Public Enum genmScriptProjectSelection
   CreateNew = 1
   OpenExisting = 2
End Enum
