''' <summary>
''' The error source values the parts use. Names that mean the same thing are aliases of one number,
''' so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmErrorSource
    Script = 1
    ' Meanings the parts name that the members above did not hold.
    esCtrl = 2
End Enum
