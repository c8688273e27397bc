''' <summary>
''' Values of the action bln value setting, as the parts name them.
''' </summary>
Public Enum genmActionBlnValue
    genmActionBlnSelectFalse = 1
    genmActionBlnSelectTrue = 2
    genmBVFalse = 3
    genmBVToggle = 4
    genmBVTrue = 5
    gintACTION_ON = 6
    SetFalse = 7
    SetTrue = 8
    Toggle = 9
    ' Other names the parts use for the members above; each reads back as that member.
    genmActionBlnToggle = Toggle
End Enum
