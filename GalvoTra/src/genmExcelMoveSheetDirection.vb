''' <summary>
''' Where a sheet moves: first, last, left, right or a specific position, numbered 1 to 5.
''' </summary>
Public Enum genmExcelMoveSheetDirection
    genmExcelMoveSheetDirection_FIRST = 1
    genmExcelMoveSheetDirection_LAST = 2
    genmExcelMoveSheetDirection_LEFT = 3
    genmExcelMoveSheetDirection_RIGHT = 4
    genmExcelMoveSheetDirection_SPECIFIC_POSITION = 5
End Enum
