''' <summary>
''' Two choices, Current at 1 and First at 2; zero names neither.
''' </summary>
Public Enum genmLanguage
    Current = 1
    First = 2
End Enum
