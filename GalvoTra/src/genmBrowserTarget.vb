''' <summary>
''' The browser target values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmBrowserTarget
    None = 0
    ' Other names the parts use for the members above; each reads back as that member.
    genmBrowserTargetNone = None
End Enum
