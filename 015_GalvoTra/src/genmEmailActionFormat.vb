''' <summary>
''' Values of the email action format setting, as the parts name them.
''' </summary>
Public Enum genmEmailActionFormat
    genmEmailActionFormat_HTML = 1
    genmEmailActionFormat_Text = 2
    pfmtText = 3
End Enum
