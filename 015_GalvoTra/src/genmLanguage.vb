''' <summary>
''' Values of the language setting, as the parts name them.
''' </summary>
Public Enum genmLanguage
    Current = 1
    First = 2
End Enum
