''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmEmailActionFormat
    HTML = 1
    Text = 2
    ' Aliases of the members above.
    genmEmailActionFormat_HTML = HTML
    genmEmailActionFormat_Text = Text
    pfmtText = Text
End Enum
