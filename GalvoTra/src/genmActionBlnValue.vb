''' <summary>
''' The action bln value values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmActionBlnValue
    SetFalse = 1
    SetTrue = 2
    Toggle = 3
    ' Other names the parts use for the members above; each reads back as that member.
    genmActionBlnSelectFalse = SetFalse
    genmBVFalse = SetFalse
    genmActionBlnSelectTrue = SetTrue
    genmBVTrue = SetTrue
    gintACTION_ON = SetTrue
    genmActionBlnToggle = Toggle
    genmBVToggle = Toggle
End Enum
