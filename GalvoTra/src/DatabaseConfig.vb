' Declares the kinds of row and the vertical alignments of a row; the Middle and Null members
' reuse the Center and Unknown values.
Option Explicit On
Option Strict On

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
    genmRowVerticalAlignment_Bottom = 3
    ' Aliases of the members above.
    genmRowVerticalAlignment_Middle = Center
    genmRowVerticalAlignment_Null = Unknown
End Enum
