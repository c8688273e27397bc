''' <summary>
''' The email action format values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmEmailActionFormat
    HTML = 1
    Text = 2
    ' Other names the parts use for the members above; each reads back as that member.
    genmEmailActionFormat_HTML = HTML
    genmEmailActionFormat_Text = Text
    pfmtText = Text
End Enum
