''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmArrangeWorkbookStyle
    genmArrangeWorkbookStyle_CASCADE = 1
    genmArrangeWorkbookStyle_HORIZONTAL = 2
    genmArrangeWorkbookStyle_TILED = 3
    genmArrangeWorkbookStyle_VERTICAL = 4
End Enum
