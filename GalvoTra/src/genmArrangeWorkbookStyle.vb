''' <summary>
''' Four workbook window arrangements numbered 1 to 4; 0 names no style.
''' </summary>
Public Enum genmArrangeWorkbookStyle
    genmArrangeWorkbookStyle_CASCADE = 1
    genmArrangeWorkbookStyle_HORIZONTAL = 2
    genmArrangeWorkbookStyle_TILED = 3
    genmArrangeWorkbookStyle_VERTICAL = 4
End Enum
