''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmBrowserTarget
    None = 0
    ' Aliases of the members above.
    genmBrowserTargetNone = None
End Enum
