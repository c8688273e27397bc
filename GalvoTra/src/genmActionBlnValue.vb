''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmActionBlnValue
    SetFalse = 1
    SetTrue = 2
    Toggle = 3
    ' Aliases of the members above.
    genmActionBlnSelectFalse = SetFalse
    genmBVFalse = SetFalse
    genmActionBlnSelectTrue = SetTrue
    genmBVTrue = SetTrue
    gintACTION_ON = SetTrue
    genmActionBlnToggle = Toggle
    genmBVToggle = Toggle
End Enum
