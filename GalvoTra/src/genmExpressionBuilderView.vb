''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmExpressionBuilderView
    Data = 1
    Misc_Empty = 2
    Variables = 3
End Enum
