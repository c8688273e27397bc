Option Explicit On
Option Strict On

''' <summary>
''' No member is 0, so a field of this type left at its default matches no named row type.
''' </summary>
Public Enum genmRowType
    Item = 1
    Detail = 2
    Separator = 3
    Footer = 4
    Other = 5
    Note = 6
End Enum

Public Enum genmRowVerticalAlignment
    Unknown = 0
    Top = 1
    Center = 2
    ' Meanings the parts name that the members above did not hold.
    genmRowVerticalAlignment_Bottom = 3
    ' Other names the parts use for the members above; each reads back as that member.
    genmRowVerticalAlignment_Middle = Center
    genmRowVerticalAlignment_Null = Unknown
End Enum
